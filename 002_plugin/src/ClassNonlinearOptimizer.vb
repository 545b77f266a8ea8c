' Holds the shared state and helpers for a family of nonlinear optimizers that fit a vector of
' variables against rows of a data table, plus one subclass that only evaluates the objective. The
' caller first sizes and configures the solver through the Set methods, then calls InitSolver to
' size the work buffers from the data and to install default callbacks. During a run, CalFun
' evaluates every data row through fun_, keeps the raw residuals in f_, and sums their costs from
' targetFun_. CalDiff then reuses those residuals to build either a full chain-rule Jacobian or an
' averaged gradient. Variable values are kept inside per-variable bounds and types by NormVar,
' RandVar and the default UpdateDx.
Imports System.Reflection
Imports MathSword

Public Class ClassNonlinearOptimizer
    Enum SolveType_E As Byte
        DogLeg = 0
        LM = 1
        Grad = 2
        Newton = 3
        Adam = 4
        RAdam = 5
        Nadam2 = 6
        AMSGrad = 7
        Adadelta = 8
        GradNoEqu = 9
        Fun = 10
        NAdam = 14
        AdamW = 15
        Lion = 16
        AdEMAMix_E = 17
    End Enum
    Protected type_ As SolveType_E

    ''' <summary>
    ''' Best variable vector found so far; SetVar writes it and GetVar reads it, and every array
    ''' sized by InitVarSize has the same length varSize_ + 1.
    ''' </summary>
    Protected bestVar_() As Double = New Double(0) {}
    ''' <summary>
    ''' Per-variable kind: 2 snaps the value to 0 or 1, 1 keeps it an integer inside the bounds, and
    ''' any other value is continuous and only clamped.
    ''' </summary>
    Protected varType_() As Byte = New Byte(0) {}
    Protected varMax_() As Double = New Double(0) {}
    Protected varMin_() As Double = New Double(0) {}
    Protected data_(,) As Double = New Double(0, 0) {}
    Protected other_ As Object
    ''' <summary>
    ''' Set by SetOther; CopyTo calls on this and other_ are late-bound and happen only while
    ''' cloneOther_ is True.
    ''' </summary>
    Protected bestOther_ As Object

    Protected cloneOther_ As Boolean = False
    Protected autoDiff_ As Boolean = True

    Protected fun_ As Type_Optimizer_Fun = Nothing
    Protected diff_ As Type_Optimizer_Diff = Nothing

    Protected targetFun_ As Type_Optimizer_Target = Nothing
    Protected updateDxFun_ As Type_Optimizer_UpdateDx = Nothing
    Protected normFun_ As Type_Optimizer_NormVar = Nothing

    ''' <summary>
    ''' Count of Jacobian entries above 1e-16 for each variable, gathered in the gradient form of
    ''' CalDiff and reset to zero at its end so each call starts from zero.
    ''' </summary>
    Protected varSize_ As Integer = 0       ' n - 1
    Protected errorSize_ As Integer = 0
    Protected varDxZero_() As Integer = New Integer(0) {}

    ''' <summary>
    ''' Per-row Jacobian from Diff_Call: rows are error components and columns are variables. fer1_
    ''' and fer2_ are reused as forward/backward residuals there and as cost/derivative in CalFun.
    ''' </summary>
    Protected jacob_(,) As Double = New Double(0, 0) {}
    Protected ferror_() As Double = New Double(0) {}
    Protected fer1_() As Double = New Double(0) {}
    Protected fer2_() As Double = New Double(0) {}

    ''' <summary>
    ''' Last row index and last column index of data_, set by InitSolver.
    ''' </summary>
    Protected dataM_ As Integer
    Protected dataN_ As Integer
    Protected dataVec_() As Double = New Double(0) {}

    Protected var1_() As Double = New Double(0) {}
    Protected var2_() As Double = New Double(0) {}
    Protected dvar_() As Double = New Double(0) {}
    Protected dvar2_() As Double = New Double(0) {}

    Protected iterCount_ As Integer = 1
    Protected stopError_ As Double = 1.0E-16
    Protected bestError_ As Double = 1.0E+300
    Protected globalError_ As Double = 1.0E+300
    Protected efficError_ As Double = 0.000001

    ''' <summary>
    ''' Residuals for all rows laid out row after row, errorSize_ + 1 per row. CalFun fills it with
    ''' raw residuals and CalDiff overwrites them with their costs, so CalFun must run on the same x
    ''' before CalDiff.
    ''' </summary>
    Protected f_() As Double = New Double(0) {}

    Protected rand_ As System.Random = Nothing
    Protected isStop_ As Boolean = False

    Protected lp_ As Integer
    Protected iter_ As Integer

    Public Sub RunNormFun()
        normFun_.Invoke(bestVar_, data_, other_)
        Return
    End Sub

    Public Sub CopyOtherToBestOther()
        If (Me.cloneOther_) Then
            other_.CopyTo(bestOther_)
        End If
    End Sub

    Public Sub SetEfficError(v As Double)
        efficError_ = v
    End Sub

    Public Sub StopRun(Optional isstop As Boolean = True)
        isStop_ = isstop
    End Sub

    Public Sub SetCloneOther(isClone As Boolean)
        cloneOther_ = isClone
        Return
    End Sub

    ''' <summary>
    ''' Copies the stored best object into ret, and does nothing when cloning is off.
    ''' </summary>
    Public Sub GetBestOther(ByRef ret As Object)
        If Not Me.cloneOther_ Then
            Return
        End If
        bestOther_.CopyTo(ret)
    End Sub

    Public Sub SetBestOther(ByRef a As Object)
        If Not Me.cloneOther_ Then
            Return
        End If
        a.CopyTo(bestOther_)
    End Sub

    Public Function OptimizerType() As SolveType_E
        Return Me.type_
    End Function

    Public Sub SetLoopSum(n As Integer)
        lp_ = n
    End Sub

    Public Function GetIterSum() As Integer
        Return iter_
    End Function

    Public Sub SetStopError(v As Double)
        stopError_ = v
    End Sub

    Public Sub SetIterCount(n As Integer)
        iterCount_ = n
    End Sub

    Public Sub SetRand(ByRef r As Random)
        rand_ = r
    End Sub

    Public Sub SetGlobalError(v As Double)
        globalError_ = v
    End Sub

    Public Sub SetData(ByRef data As Double(,))
        data_ = data
    End Sub

    ''' <summary>
    ''' a becomes the best-state object and b the working object passed to every callback.
    ''' </summary>
    Public Sub SetOther(ByRef a As Object, ByRef b As Object)
        bestOther_ = a
        Me.other_ = b
    End Sub

    Public Sub SetAutoDiff(auto As Boolean)
        autoDiff_ = auto
    End Sub

    Public Sub SetFun(ByRef fun As Type_Optimizer_Fun)
        fun_ = fun
    End Sub

    Public Sub SetDiff(ByRef diff As Type_Optimizer_Diff)
        Me.diff_ = diff
    End Sub

    Public Sub SetTarget(ByRef target As Type_Optimizer_Target)
        targetFun_ = target
    End Sub

    Public Sub SetUpdateDxFun(ByRef dx As Type_Optimizer_UpdateDx)
        updateDxFun_ = dx
    End Sub

    Public Sub SetNormVarFun(ByRef v As Type_Optimizer_NormVar)
        normFun_ = v
    End Sub

    ''' <summary>
    ''' n is the variable count, stored as the last index. ReDim clears every per-variable array,
    ''' leaving types 0 and both bounds 0, so types and bounds must be set after this and before
    ''' SetVar, or NormVar clamps each value to 0.
    ''' </summary>
    Public Sub InitVarSize(n As Integer)
        varSize_ = n - 1
        ReDim bestVar_(varSize_), varType_(varSize_),
            varMax_(varSize_), varMin_(varSize_),
            var1_(varSize_), var2_(varSize_),
            dvar_(varSize_), dvar2_(varSize_),
            varDxZero_(varSize_)
    End Sub

    ''' <summary>
    ''' n is the number of residuals fun_ yields per data row, stored as the last index.
    ''' </summary>
    Public Sub SetErrorCount(n As Integer)
        errorSize_ = n - 1
    End Sub

    ''' <summary>
    ''' Copies the first varSize_ + 1 values and then applies the bounds and types, so the stored
    ''' start point may differ from x.
    ''' </summary>
    Public Sub SetVar(ByRef x As Double())
        Dim i As Integer
        For i = 0 To varSize_
            bestVar_(i) = x(i)
        Next
        NormVar(bestVar_)

    End Sub

    ''' <summary>
    ''' Gives every variable the same start value, then normalizes it per variable.
    ''' </summary>
    Public Sub SetVar(ByRef x As Double)
        Dim i As Integer
        For i = 0 To varSize_
            bestVar_(i) = x
        Next
        NormVar(bestVar_)

    End Sub

    Public Sub GetVar(ByRef x As Double())
        Dim i As Integer
        For i = 0 To varSize_
            x(i) = bestVar_(i)
        Next
        Return

    End Sub

    Public Function GetError() As Double
        Return bestError_
    End Function

    Public Sub SetVarType(ByRef type As Byte())
        Dim i As Integer
        For i = 0 To varSize_
            varType_(i) = type(i)
        Next
    End Sub

    Public Sub SetVarType(ByVal type As Byte)
        Dim i As Integer
        For i = 0 To varSize_
            varType_(i) = type
        Next
    End Sub

    Public Sub SetVarMax(ByRef max As Double())
        Dim i As Integer
        For i = 0 To varSize_
            varMax_(i) = max(i)
        Next
    End Sub

    Public Sub SetVarMax(ByRef max As Double)
        Dim i As Integer
        For i = 0 To varSize_
            varMax_(i) = max
        Next
    End Sub

    Public Sub SetVarMin(ByRef min As Double())
        Dim i As Integer
        For i = 0 To varSize_
            varMin_(i) = min(i)
        Next
    End Sub

    Public Sub SetVarMin(ByRef min As Double)
        Dim i As Integer
        For i = 0 To varSize_
            varMin_(i) = min
        Next
    End Sub

    ''' <summary>
    ''' Replaces NaN and values beyond ±1e20 with 0. count starts at -1, so it equals n = Length - 1
    ''' only when every element was replaced. The function returns False in that case and True when
    ''' at least one value survived.
    ''' </summary>
    Protected Function NormNAN(ByRef v() As Double) As Boolean
        Dim n As Integer = v.Length - 1
        Dim count As Integer = -1

        For i As Integer = 0 To n
            If Double.IsNaN(v(i)) Then
                v(i) = 0.0
                count += 1
            ElseIf v(i) > 1.0E+20 Or v(i) < -1.0E+20 Then
                v(i) = 0
                count += 1
            End If
        Next
        If count = n Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Projects x onto the feasible set in place. For an integer variable in range, the value is
    ''' rounded and then moved back one step if rounding crossed a bound. For example, with min 0.5,
    ''' Math.Round(0.5) gives 0 under banker's rounding, which is below min, so it becomes 1.
    ''' </summary>
    Public Sub NormVar(ByRef x() As Double)
        For i As Integer = 0 To varSize_
            If varType_(i) = 2 Then
                If x(i) > 0.5 Then
                    x(i) = 1.0
                Else
                    x(i) = 0.0
                End If
                Continue For
            End If
            ' An out-of-range value is clamped to the bound, and integer variables then go to the
            ' nearest integer on the inner side.
            If x(i) > varMax_(i) Then
                x(i) = varMax_(i)
                If varType_(i) = 1 Then
                    x(i) = Math.Floor(x(i))
                End If
            ElseIf x(i) < varMin_(i) Then
                x(i) = varMin_(i)
                If varType_(i) = 1 Then
                    x(i) = Math.Ceiling(x(i))
                End If
            Else
                If varType_(i) = 1 Then
                    x(i) = Math.Round(x(i))
                    If x(i) < varMin_(i) Then
                        x(i) += 1.0
                    ElseIf x(i) > varMax_(i) Then
                        x(i) -= 1
                    End If
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Fixes a proposed x1 against the current feasible x0 for variable i. Instead of clamping, an
    ''' out-of-range x1 is moved from x0 toward the bound by 90 to 100 percent of the gap; with x0 =
    ''' 2, max 4 and x1 = 7, it lands in [3.8, 4.0]. This requires rand_ to be set by SetRand.
    ''' </summary>
    Public Sub NormVar(ByRef x0 As Double, ByRef x1 As Double, ByVal i As Integer)
        If varType_(i) = 2 Then
            If x1 > 0.5 Then
                x1 = 1.0
            Else
                x1 = 0.0
            End If
            Return
        End If
        If x1 > varMax_(i) Then
            x1 = x0 + (varMax_(i) - x0) * (0.9 + 0.1 * rand_.NextDouble())
            If varType_(i) = 1 Then
                x1 = Math.Floor(x1)
            End If
        ElseIf x1 < varMin_(i) Then
            x1 = x0 + (varMin_(i) - x0) * (0.9 + 0.1 * rand_.NextDouble())
            If varType_(i) = 1 Then
                x1 = Math.Ceiling(x1)
            End If
        Else
            If varType_(i) = 1 Then
                x1 = Math.Round(x1)
                If x1 < varMin_(i) Then
                    x1 += 1.0
                ElseIf x1 > varMax_(i) Then
                    x1 -= 1.0
                End If
            End If
        End If
        Return
    End Sub

    ''' <summary>
    ''' Draws each variable uniformly from a finite window, then normalizes. Bounds at or beyond
    ''' ±10000 are treated as open and replaced by a window of about 10000 width that stays within
    ''' the real bounds; when both are open, the window is [-10000, 10000].
    ''' </summary>
    Public Sub RandVar(ByRef x() As Double)
        For i As Integer = 0 To varSize_
            Dim varMin As Double
            Dim varMax As Double
            If varMax_(i) < 10000 Then
                varMax = varMax_(i)
                If varMin_(i) > -10000 Then
                    varMin = varMin_(i)
                Else
                    ' When only the upper bound is finite, a non-negative max gives [max - 10000,
                    ' max]. A negative max uses max * 100 as the lower end, widened to -100 when
                    ' that is above -1; max = -0.005 gives -0.5, so -100 is used.
                    If varMax >= 0 Then
                        varMin = varMax - 10000
                    Else
                        varMin = varMax * 100
                        If varMin > -1 Then
                            varMin = -100
                        End If
                    End If
                    If varMin < varMin_(i) Then
                        varMin = varMin_(i)
                    End If
                End If
            ElseIf varMin_(i) > -10000 Then
                varMin = varMin_(i)
                ' When only the lower bound is finite, the upper end is min + 10000 but at least
                ' 100, or min * 100 for min of 10000 or more, and it is then capped at the real
                ' max.
                If varMin < 10000 Then
                    varMax = varMin + 10000
                    If varMax < 100 Then
                        varMax = 100
                    End If
                Else
                    varMax = varMin * 100
                End If
                If varMax > varMax_(i) Then
                    varMax = varMax_(i)
                End If
            Else
                varMin = -10000
                varMax = 10000
            End If
            x(i) = rand_.NextDouble() * (varMax - varMin) + varMin
        Next
        NormVar(x)
    End Sub

    Public Function GetVarMax(ByVal i As Integer) As Double
        Return varMax_(i)
    End Function

    Public Function GetVarMin(ByVal i As Integer) As Double
        Return varMin_(i)
    End Function

    ' 取最大值
    Public Function MaxNorm(ByRef x() As Double) As Double
        ' Starts from the first element, so x must not be empty.
        Dim maxValue As Double = Math.Abs(x(0))
        Dim m As Double = 0.0
        For Each i As Double In x
            m = Math.Abs(i)
            If m > maxValue Then
                maxValue = m
            End If
        Next
        Return maxValue
    End Function

    ''' <summary>
    ''' Sum of squares of all elements; an empty array gives 0.
    ''' </summary>
    Public Function SquaredNorm(ByRef x() As Double) As Double
        Dim resSquaredNorm As Double = 0.0
        For Each i As Double In x
            Dim mm As Double
            mm = i
            resSquaredNorm += mm * mm
        Next
        Return resSquaredNorm
    End Function

    Public Sub CopyAtoB_g(ByRef a() As Double, ByRef b() As Double)
        For i As Integer = 0 To a.Length - 1
            b(i) = a(i)
        Next
    End Sub

    Protected Sub CopyAtoB_g(ByVal a As Double, ByRef b() As Double)
        For i As Integer = 0 To b.Length - 1
            b(i) = a
        Next
    End Sub

    Protected Sub AmulBtoC_g(ByRef a() As Double, ByVal b As Double, ByRef c() As Double)
        For i As Integer = 0 To a.Length - 1
            c(i) = a(i) * b
        Next
    End Sub

    ''' <summary>
    ''' The column count is derived as total length divided by row count, the same way InitSolver
    ''' derives dataN_.
    ''' </summary>
    Protected Sub CopyAtoB_g(ByVal a As Double, ByRef b(,) As Double)
        Dim m As Integer = b.GetLength(0) - 1
        Dim n As Integer = b.Length \ (m + 1) - 1
        For i As Integer = 0 To m
            For j As Integer = 0 To n
                b(i, j) = a
            Next
        Next
    End Sub

    ''' <summary>
    ''' With autoDiff_, each Jacobian column is a central difference with step 1e-8: (f(x+h) -
    ''' f(x-h)) / 2e-8, which is the product with 50000000. x(i) is restored after each column, so x
    ''' is unchanged on return. Otherwise the user's diff_ fills jacob_ directly.
    ''' </summary>
    Protected Sub Diff_Call(ByRef x() As Double, ByRef data() As Double)
        If autoDiff_ Then
            For i As Integer = 0 To varSize_
                Dim t As Double = x(i)
                x(i) += 0.00000001
                fun_.Invoke(x, data, other_, fer1_)
                x(i) = t - 0.00000001
                fun_.Invoke(x, data, other_, fer2_)
                For j As Integer = 0 To errorSize_
                    jacob_(j, i) = (fer1_(j) - fer2_(j)) * 50000000
                Next
                x(i) = t
            Next

        Else
            diff_.Invoke(x, data, other_, jacob_)
        End If
    End Sub

    ''' <summary>
    ''' Sums the target cost of every residual over every data row. Each row is copied into dataVec_
    ''' because fun_ takes one row as a vector. With the default Target, residuals 3 and -1 cost 9 +
    ''' 1 = 10.
    ''' </summary>
    Protected Function CalFun(ByRef x() As Double) As Double
        Dim er As Double
        Dim errorSum As Double = 0.0
        Dim index As Integer = 0
        For i As Integer = 0 To dataM_
            For j As Integer = 0 To dataN_
                dataVec_(j) = data_(i, j)
            Next
            fun_.Invoke(x, dataVec_, other_, ferror_)
            For k As Integer = 0 To errorSize_
                f_(index) = ferror_(k)
                index += 1
            Next
            For k As Integer = 0 To errorSize_
                targetFun_.Invoke(ferror_(k), fer1_(k), fer2_(k))
            Next
            For k As Integer = 0 To errorSize_
                errorSum += fer1_(k)
            Next
        Next

        ' A NaN total becomes 1e300 so comparisons against the best error still reject it.
        If Double.IsNaN(errorSum) Then
            er = 1.0E+300
        Else
            er = errorSum
        End If
        Return er
    End Function

    ''' <summary>
    ''' Builds the cost Jacobian, one row per entry of f_. Each row is the residual Jacobian row
    ''' times the target derivative at the residual stored by CalFun (chain rule). With the default
    ''' Target and residual 3, the factor is 6.
    ''' </summary>
    Protected Sub CalDiff(ByRef x() As Double, ByRef jacobi(,) As Double)
        Dim vectorIndex As Integer = 0
        Dim t As Double
        Dim dt As Double
        For i As Integer = 0 To dataM_
            For j As Integer = 0 To dataN_
                dataVec_(j) = data_(i, j)
            Next
            Diff_Call(x, dataVec_)
            For j As Integer = 0 To errorSize_
                targetFun_.Invoke(f_(vectorIndex), t, dt)
                f_(vectorIndex) = t
                For vi As Integer = 0 To varSize_
                    jacobi(vectorIndex, vi) = jacob_(j, vi) * dt
                Next
                vectorIndex += 1
            Next
        Next

    End Sub

    ''' <summary>
    ''' Sums the chain-rule gradient of all costs into dx. Then, for a variable whose Jacobian was
    ''' non-negligible in more than one residual, the sum is divided by that count. For example,
    ''' four nonzero contributions summing to 8 give dx = 2, while a single contribution is left as
    ''' is.
    ''' </summary>
    Protected Sub CalDiff(ByRef x() As Double, ByRef dx() As Double)


        Dim vectorIndex As Integer = 0
        Dim t As Double
        Dim dt As Double
        CopyAtoB_g(0.0, dx)
            For i As Integer = 0 To dataM_
            For j As Integer = 0 To dataN_
                dataVec_(j) = data_(i, j)
            Next
            Diff_Call(x, dataVec_)
            For j As Integer = 0 To errorSize_
                targetFun_.Invoke(f_(vectorIndex), t, dt)
                f_(vectorIndex) = t
                vectorIndex += 1
                For vi As Integer = 0 To varSize_
                    dx(vi) += jacob_(j, vi) * dt
                    If Math.Abs(jacob_(j, vi)) > 0.0000000000000001 Then
                        varDxZero_(vi) += 1
                    End If
                Next
            Next
        Next
        For vi As Integer = 0 To varSize_
            If varDxZero_(vi) > 1 Then
                dx(vi) = dx(vi) / varDxZero_(vi)
            End If
            varDxZero_(vi) = 0
        Next

    End Sub

    ''' <summary>
    ''' Calls a static method through reflection with six arguments: variables, error, loop count,
    ''' time, data and the extra object. Because Invoke writes ByRef results back into the argument
    ''' array, reading s(1) to s(3) afterwards returns any values the method changed. CInt throws
    ''' OverflowException if costTime exceeds the Integer range.
    ''' </summary>
    Public Sub RunEnd(ByRef obj As MethodInfo, ByRef optVar() As Double, ByRef bestEr As Double, ByRef lp As Integer, ByRef costTime As Long, ByRef other As Object)
        If obj Is Nothing Then
            Return
        End If
        Dim s(5) As Object
        s(0) = optVar
        s(1) = bestEr          ' 误差
        s(2) = lp               ' 迭代次数
        s(3) = CInt(costTime)
        s(4) = data_           ' 数据集
        If other Is Nothing Then
            s(5) = other_           ' 其他额外数据
        Else
            s(5) = other           ' 其他额外数据
        End If
        obj.Invoke(Nothing, s)
        bestEr = CDbl(s(1))
        lp = CInt(s(2))
        costTime = CLng(s(3))
        Return

    End Sub

    ''' <summary>
    ''' Must run after SetData, SetErrorCount and InitVarSize, since it sizes buffers from them. For
    ''' a 10×3 data table, dataM_ = 9 and dataN_ = 30 \ 10 - 1 = 2. With two residuals per row, f_
    ''' then holds 20 entries.
    ''' </summary>
    Protected Sub InitSolver()

        ReDim ferror_(errorSize_),
         fer1_(errorSize_),
         fer2_(errorSize_), jacob_(errorSize_, varSize_)

        dataM_ = data_.GetLength(0) - 1
        dataN_ = data_.Length \ (dataM_ + 1) - 1

        ReDim dataVec_(dataN_)

        Dim n As Integer = (errorSize_ + 1) * (dataM_ + 1) - 1
        ReDim f_(n)

        ' Each callback left unset gets a default here: bounded step update, squared residual and
        ' a no-op normalizer. A missing diff_ forces finite differences.
        If updateDxFun_ Is Nothing Then
            updateDxFun_ = AddressOf UpdateDx
        End If

        If diff_ Is Nothing Then
            autoDiff_ = True
        End If

        If targetFun_ Is Nothing Then
            targetFun_ = AddressOf Target
        End If

        If normFun_ Is Nothing Then
            normFun_ = AddressOf NormFun
        End If


    End Sub

#Region ""

    ''' <summary>
    ''' Default proposal x1 = x + dx with the same type rules as NormVar. An out-of-range component
    ''' is pulled from x toward the bound by 60 to 100 percent of the gap; with x = 1, max 2 and x +
    ''' dx = 5, it lands in [1.6, 2.0].
    ''' </summary>
    Private Sub UpdateDx(ByRef x() As Double, ByRef dx() As Double, ByRef max() As Double, ByRef min() As Double,
                         ByRef vartype() As Byte, ByRef rand As System.Random, ByRef x1 As Double())
        For i As Integer = 0 To varSize_
            x1(i) = x(i) + dx(i)
            If vartype(i) = 2 Then
                If x1(i) > 0.5 Then
                    x1(i) = 1.0
                Else
                    x1(i) = 0.0
                End If
                Continue For
            End If

            If x1(i) > max(i) Then
                x1(i) = x(i) + (max(i) - x(i)) * (0.6 + 0.4 * rand.NextDouble())
                If vartype(i) = 1 Then
                    x1(i) = Math.Floor(x1(i))
                End If
            ElseIf x1(i) < min(i) Then
                x1(i) = x(i) + (min(i) - x(i)) * (0.6 + 0.4 * rand.NextDouble())
                If vartype(i) = 1 Then
                    x1(i) = Math.Ceiling(x1(i))
                End If
            Else
                If vartype(i) = 1 Then
                    x1(i) = Math.Round(x1(i))
                    If x1(i) > max(i) Then
                        x1(i) -= 1.0
                    ElseIf x1(i) < min(i) Then
                        x1(i) += 1.0
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Default cost is the squared residual r = x², with derivative 2x used by CalDiff.
    ''' </summary>
    Private Sub Target(ByRef x As Double, ByRef r As Double, ByRef dx As Double)
        r = x * x
        dx = x + x
    End Sub

    ''' <summary>
    ''' Default normalization hook that leaves variables, data and the extra object unchanged.
    ''' </summary>
    Private Sub NormFun(ByRef x() As Double, ByRef data(,) As Double, ByRef other As Object)
        Return
    End Sub

#End Region

    Public Sub DispFun(ByRef globalMinErr As Double, ByRef currentError As Double, lp As Integer, loopk As Integer)
    End Sub


End Class

''' <summary>
''' Optimizer type that performs no search: it evaluates the objective once at the current best
''' variables. Init must be called before Solve so that buffers and default callbacks exist.
''' </summary>
Public Class ClassNonOptimizer_Fun
    Inherits ClassNonlinearOptimizer
    Public Sub New()
        type_ = SolveType_E.Fun
    End Sub

    Public Sub Init()
        Me.InitSolver()
    End Sub

    ''' <summary>
    ''' When cloning is on, the working object is first reset from the best object, so the
    ''' evaluation starts from the best state. The variables are normalized before the hook and the
    ''' cost run, and the result is stored as the best error.
    ''' </summary>
    Public Sub Solve()
        iter_ = 1
        If Me.cloneOther_ Then
            bestOther_.CopyTo(other_)
        End If

        NormVar(bestVar_)
        ' normFun_ receives other_, the object that CalFun passes to fun_.
        Me.normFun_.Invoke(bestVar_, data_, Me.other_)
        Me.bestError_ = CalFun(bestVar_)
    End Sub

End Class
