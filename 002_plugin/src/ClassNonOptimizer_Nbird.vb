''' <summary>
''' Runs a population search in which each of nBird_ candidate points, one row of nbirdx_, is
''' refined by the late-bound solver in method_. Init must come first: it sizes the arrays, shares
''' one seeded Random with method_ and fills the rows through RandVar. The first Solve refines every
''' row once and accepts each result. Each later Solve perturbs a row with CreateVar, refines it,
''' and keeps the result only when it beats that row's error in y_. The best row's point, error and
''' optional cloned auxiliary object are tracked separately.
''' </summary>
Public Class ClassNonOptimizer_Nbird
    Private method_ As Object
    Private nBird_ As Integer
    Private varSize_ As Integer
    ''' <summary>
    ''' One row per bird and one column per variable; Push and Pop move a row to and from var_, the
    ''' vector passed to method_.
    ''' </summary>
    Private nbirdx_(,) As Double = New Double(0, 0) {}
    ''' <summary>
    ''' Last accepted error of each bird; a later trial must beat this value, not bestError_, to
    ''' replace the row.
    ''' </summary>
    Private y_() As Double = New Double(0) {}
    Private r_ As Random
    Private isStop_ As Boolean = False
    Private updateGlobelError_ As Type_Sub
    Private stopError_ As Double
    Private bestError_ As Double
    Private bestVar_() As Double = New Double(0) {}
    Private var_() As Double = New Double(0) {}
    Private globalError_ As Double
    ''' <summary>
    ''' Row holding bestError_, used by CreateVar as the attractor.
    ''' </summary>
    Private bestIndex_ As Integer = 0
    Private isFirstRun_ As Boolean
    Private cloneOther_ As Boolean = False
    Private bestOther_ As Object
    ''' <summary>
    ''' Per-bird auxiliary objects, filled only when cloneOther_ is set; Pop hands the bird's object
    ''' to method_.
    ''' </summary>
    Private birdOther_() As Object = New Object(0) {}
    Private errorCode_ As String = ""

    Public Function GetErrorCode() As String
        Return errorCode_
    End Function

    ''' <summary>
    ''' errorCode_ is written only when bird 0's first local solve throws, so only that failure is
    ''' reported here.
    ''' </summary>
    Public Function RunIsError() As Boolean
        If errorCode_.Length = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub GetBestOther(ByRef ret As Object)
        If cloneOther_ = True Then
            bestOther_.CopyTo(ret)
        End If
    End Sub

    Public Sub Init(ByRef method As Object, varSize As Integer, nbird As Integer, seed As Integer, stopError As Double, ByRef gl As Type_Sub, cloneOther As Boolean, ByRef obj As ClassNonOptimizer)
        method_ = method
        ' VB bounds are inclusive, so nbird − 1 and varSize − 1 give exactly nbird rows and
        ' varSize columns.
        ReDim nbirdx_(nbird - 1, varSize - 1)
        ReDim y_(nbird - 1)
        ReDim bestVar_(varSize - 1)
        ReDim var_(varSize - 1)
        ReDim birdOther_(nbird - 1)
        varSize_ = varSize
        nBird_ = nbird
        r_ = New Random(seed)
        ' Sharing r_ with method_ lets one seed fix both the starting rows and any draws method_
        ' makes from it.
        method_.SetRand(r_)
        stopError_ = stopError
        isFirstRun_ = True
        Dim i As Integer = 0
        While i < nBird_
            ' Rows are stored before any error is known, and y_ holds zeros until the first Solve
            ' fills it.
            method_.RandVar(var_)
            Push(i)
            i += 1
        End While
        updateGlobelError_ = gl
        cloneOther_ = cloneOther
        If cloneOther_ = True Then
            bestOther_ = obj.CloneOther()
            Dim j As Integer = 0
            While j < y_.Length
                birdOther_(j) = obj.CloneOther()
                j += 1
            End While
        End If
    End Sub

    Public Function GetMethod() As Object
        Return method_
    End Function


    Public Function GetIterSum() As Integer
        Return method_.GetIterSum
    End Function

    Public Sub SetLoopSum(n As Integer)
        method_.SetLoopSum(n)
    End Sub

    ''' <summary>
    ''' Overwrites row 0 only, so it takes effect only after Init; the first Solve then refines that
    ''' point as bird 0.
    ''' </summary>
    Public Sub SetInitVar(ByRef x() As Double)
        Dim i As Integer = 0
        While i < varSize_ - 0
            nbirdx_(0, i) = x(i)
            i += 1
        End While
    End Sub


    Public Sub SetBestVar(ByRef x() As Double)
        Dim i As Integer = 0
        While i < varSize_ - 0
            bestVar_(i) = x(i)
            i += 1
        End While
    End Sub

    Public Sub GetBestVar(ByRef x() As Double)
        Dim i As Integer = 0
        While i < varSize_ - 0
            x(i) = bestVar_(i)
            i += 1
        End While
    End Sub

    Public Function GetBestError() As Double
        Return bestError_
    End Function


    ''' <summary>
    ''' Passes the flag on so that a local solve already running can also stop.
    ''' </summary>
    Public Sub StopRun(Optional isstop As Boolean = True)
        isStop_ = isstop
        method_.StopRun(isStop_)
    End Sub

    Public Sub SetGlobalError(v As Double)
        globalError_ = v
        method_.SetGlobalError(v)
    End Sub
    Public Function GetGlobalError() As Double
        Return globalError_
    End Function

    '粒子群寻优方法
    Public Sub Solve()
        Dim i As Integer
        ' bestError_ starts at Double.MaxValue, so any finite first error becomes the first best.
        If isFirstRun_ = True Then
            bestError_ = Double.MaxValue
            isFirstRun_ = False
            i = 0
            While i < nBird_
                Pop(i)
                method_.SetVar(var_)
                method_.RunNormFun()
                method_.CopyOtherToBestOther()
                ' Only bird 0's first solve is guarded: an exception there is stored in errorCode_
                ' and ends Solve, while later exceptions propagate.
                If i = 0 Then
                    Try
                        method_.Solve()
                    Catch ex As Exception
                        errorCode_ = ex.ToString()
                        Return
                    End Try
                Else
                    method_.Solve()
                End If
                ' In the first round every result goes into y_ and the row, with no comparison.
                SolveNbirdUpdate(i, method_.GetError)
                If True = isStop_ Then
                    Return
                End If
                i += 1
            End While
        Else
            ' Later rounds check the stop flag after each bird and leave the remaining birds
            ' untouched.
            i = 0
            While i < nBird_
                SolveNbird(i)
                If True = isStop_ Then
                    Exit While
                End If
                i += 1
            End While
        End If

    End Sub


    ''' <summary>
    ''' Records f as the bird's error and replaces its row with the solver's final variables and
    ''' auxiliary object. A new overall best updates bestIndex_, bestVar_ and bestOther_. Reaching
    ''' stopError_ stops all runs and returns before globalError_ or the callback are touched.
    ''' </summary>
    Private Sub SolveNbirdUpdate(i As Integer, f As Double)
        y_(i) = f
        method_.GetVar(var_)
        method_.GetBestOther(birdOther_(i))
        Push(i)
        If y_(i) < bestError_ Then
            bestIndex_ = i
            bestError_ = y_(i)
            method_.CopyAtoB_g(var_, bestVar_)
            If cloneOther_ = True Then
                birdOther_(i).CopyTo(bestOther_)
            End If
            If bestError_ <= stopError_ Then
                StopRun()
                Return
            End If
            ' globalError_ can also be set from outside through SetGlobalError; the callback fires
            ' only when this population beats that value.
            If bestError_ < globalError_ Then
                globalError_ = bestError_
                updateGlobelError_.Invoke()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Greedy replacement: the refined point replaces the row only when its error is below the
    ''' row's y_ entry, and the return value tells which case occurred.
    ''' </summary>
    Private Function SolveNbird(i As Integer) As Boolean
        Pop(i)
        CreateVar(i)
        method_.SetVar(var_)
        method_.RunNormFun()
        method_.Solve()
        Dim f As Double = method_.GetError
        If f < y_(i) Then
            SolveNbirdUpdate(i, f)
            Return True
        Else
            Return False
        End If
    End Function


    Private Sub Push(i As Integer)
        Dim j As Integer = 0
        While j < varSize_ - 0
            nbirdx_(i, j) = var_(j)
            j += 1
        End While
    End Sub

    Private Sub Pop(i As Integer)
        Dim j As Integer = 0
        While j < varSize_ - 0
            var_(j) = nbirdx_(i, j)
            j += 1
        End While
        method_.SetBestOther(birdOther_(i))
    End Sub

    ''' <summary>
    ''' A uniform v in [0, 1) picks one of five moves, about 20% each. Above 0.8 and above 0.6 the
    ''' point moves toward the best row, above 0.4 it blends two other rows, above 0.2 it moves
    ''' toward one other row, and otherwise it adds a scaled row difference. For the best bird, a v
    ''' above 0.599 drops by 0.599, so 0.9 becomes 0.301, and that bird never takes the two
    ''' best-attraction moves.
    ''' </summary>
    Private Sub CreateVar(index As Integer)
        Dim w As Double
        Dim v As Double = r_.NextDouble()
        If index = bestIndex_ AndAlso v > 0.599 Then
            v -= 0.599
        End If
        If v > 0.8 Then
            v = r_.NextDouble()
            Dim i As Integer = 0
            While i < varSize_ - 0
                ' Each coordinate moves by v·(best − c·x), with one shared v and a fresh c in
                ' [0.8, 1.8). For example, v = 0.5, c = 1, x = 2 and best = 4 give 3, halfway to
                ' the best.
                var_(i) = var_(i) + (v) * (nbirdx_(bestIndex_, i) - (0.8 + r_.NextDouble()) * var_(i))
                i += 1
            End While
        ElseIf v > 0.6 Then
            Dim j As Integer = 0
            While j < varSize_ - 0
                ' Same form, but a fresh step coefficient is drawn for every coordinate.
                var_(j) = var_(j) + r_.NextDouble() * (nbirdx_(bestIndex_, j) - (0.8 + r_.NextDouble()) * var_(j))
                j += 1
            End While
        ElseIf v > 0.4 Then
            Dim i1 As Integer = GetRandIndex(index)
            Dim i2 As Integer = GetRandIndex(index)
            If i2 = i1 Then
                i2 = bestIndex_
            End If
            Dim j As Integer = 0
            While j < varSize_ - 0
                w = 2 * (r_.NextDouble() - 0.5)
                Dim d2 As Double = 2 * (r_.NextDouble() - 0.5)
                ' The weights 1 − w − d2, w and d2 sum to 1, with w and d2 in [−1, 1), so the
                ' result is an affine mix that may extrapolate beyond the three points.
                var_(j) = var_(j) * (1 - w - d2) + nbirdx_(i1, j) * w + nbirdx_(i2, j) * d2
                j += 1
            End While
        ElseIf v > 0.2 Then
            Dim i As Integer = GetRandIndex(index)
            Dim j As Integer = 0
            While j < varSize_ - 0
                ' The branch's own v, in (0.2, 0.4], serves as the step toward a random other row.
                var_(j) = var_(j) + (v) * (nbirdx_(i, j) - (0.8 + r_.NextDouble()) * var_(j))
                j += 1
            End While
        Else
            Dim i1 As Integer = GetRandIndex(index)
            Dim i2 As Integer = GetRandIndex(index)
            If i2 = i1 Then
                i2 = GetRandIndex(index)
            End If
            Dim j As Integer = 0
            While j < varSize_ - 0
                ' The factor 10·u·(s − 0.5) lies in (−5, 5); if both indices still coincide the
                ' difference is zero and the point does not move.
                var_(j) = var_(j) + 10 * r_.NextDouble() * ((r_.NextDouble() - 0.5)) * (nbirdx_(i1, j) - nbirdx_(i2, j))
                j += 1
            End While
        End If
        method_.SetBestOther(birdOther_(index))
    End Sub


    ''' <summary>
    ''' Draws up to 64 times for a row other than dstIndex. If every draw misses, it returns
    ''' dstIndex − 1, or row 1 for dstIndex 0. With a single bird (a = 0) it can only return 0, the
    ''' same row.
    ''' </summary>
    Private Function GetRandIndex(dstIndex As Integer) As Integer
        ' Row count minus one, that is nBird_ − 1; Next(0, a + 1) draws from 0 to a.
        Dim a As Integer = CInt((nbirdx_.Length / varSize_) - 1)
        Dim i As Integer = 1
        While i <= 64
            Dim j As Integer = r_.Next(0, a + 1)
            If j <> dstIndex Then
                Return j
            End If
            i += 1
        End While
        If dstIndex <> 0 Then
            Return dstIndex - 1
        Else
            If a <> 0 Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function


End Class
