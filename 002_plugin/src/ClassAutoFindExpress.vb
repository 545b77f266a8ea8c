' Searches fixed-size sets of column indices for one rational term y ≈ (a0 + Σ a·x[aIndex]) / (1 +
' Σ b·x[bIndex]) and keeps the set with the lowest squared error. Run scales y, init sizes the
' work arrays, and CallFun enumerates every increasing numerator index set and, for each one,
' every denominator set. At each leaf, initA builds least-squares normal equations for the
' linearised form y = a0 + Σ a·x − Σ b·x·y. solve then recovers the coefficients, and Update keeps
' them with their predictions in abY whenever the error drops. CopyValueToObject exports the
' winning term.
Option Strict On
Option Explicit On


Public Class ClassAutoFindExpress
    Private a() As Double = New Double(0) {}
    Private b() As Double = New Double(0) {}

    ''' <summary>
    ''' Predictions of the best candidate so far, in the original units of y.
    ''' </summary>
    Public abY() As Double = New Double(0) {} '预测值

    Private aIndex() As Integer = New Integer(0) {}
    Private bIndex() As Integer = New Integer(0) {}

    Public x_(,) As Double = New Double(0, 0) {}
    Public y_() As Double = New Double(0) {}
    Public y1_() As Double = New Double(0) {}

    Private var_a() As Double = New Double(0) {}
    Private var_b() As Double = New Double(0) {}

    ''' <summary>
    ''' Squared error of the best candidate; reset to 1e200 on each Run.
    ''' </summary>
    Public maxError_ As Double

    Private LimieError_ As Double

    Private A_(,) As Double = New Double(0, 0) {}
    Private A1_(,) As Double = New Double(0, 0) {}
    Private b1_() As Double = New Double(0) {}
    Private L_(,) As Double = New Double(0, 0) {}
    Private varx_() As Double = New Double(0) {}

    ''' <summary>
    ''' m_ is the last row index; an_ and bn_ are the last indexes of the numerator and denominator
    ''' index sets, with -1 meaning none.
    ''' </summary>
    Public m_ As Integer '数据数
    Public an_ As Integer '分子
    Public bn_ As Integer '分母

    Private aIndex_() As Integer = New Integer(0) {}
    Private bIndex_() As Integer = New Integer(0) {}
    Private tmpY_() As Double = New Double(0) {}

    Private cal_ As New ClassMatrix

    ''' <summary>
    ''' Factor applied to y before fitting; solve divides the numerator coefficients by it.
    ''' </summary>
    Private zoom_ As Double '缩放系数

    Public isStop_ As Boolean = False

    ''' <summary>
    ''' Exports the best term after Run: a(0) becomes the constant c, and the remaining numerator
    ''' coefficients shift down by one to align with aIndex.
    ''' </summary>
    Public Sub CopyValueToObject(ByRef obj As ClassExpress)
        obj.aNum = an_
        obj.bNum = bn_
        obj.c = a(0)
        If obj.aNum >= 0 Then
            ReDim obj.a(obj.aNum)
            ReDim obj.aIndex(obj.aNum)
            For i As Integer = 0 To obj.aNum
                obj.aIndex(i) = aIndex(i)
                obj.a(i) = a(i + 1)
            Next
        End If
        If obj.bNum >= 0 Then
            ReDim obj.b(obj.bNum)
            ReDim obj.bIndex(obj.bNum)
            For i As Integer = 0 To obj.bNum
                obj.bIndex(i) = bIndex(i)
                obj.b(i) = b(i)
            Next
        End If
    End Sub

    '对x进行缩放变换获取最大的值
    Private Sub Zoom(ByVal v As Double)
        Dim max As Double = 0

        Dim vTmp As Double
        Dim vAbs As Double

        For Each vTmp In y_
            vAbs = System.Math.Abs(vTmp)
            If vAbs > max Then max = vAbs
        Next
        ' Brings the largest |y| down to v when it exceeds v. Example: v = 4 and a maximum of 200
        ' give 0.02, while data already within ±4, or all zero, keeps 1.
        If max <= v Then
            zoom_ = 1
        Else
            zoom_ = v / max
        End If
    End Sub

    '得到满足要求的表达式,newLine表示是否生成新行
    Public Sub Run(ByRef xx(,) As Double, ByRef yy() As Double, ByVal an As Integer, ByVal bn As Integer, ByVal limitError As Double)
        maxError_ = 1.0E+200
        LimieError_ = limitError
        x_ = xx : y_ = yy
        ' an counts the constant, so an = 2 means one numerator column (an_ = 0) and an = 1 means
        ' a constant only; bn = 0 leaves no denominator columns.
        an_ = an - 2 : bn_ = bn - 1

        Zoom(4)
        init()

        ' With only a constant in the numerator, enumeration starts directly with the denominator
        ' sets.
        CallFun(0, 0, an <> 1)
    End Sub

    ''' <summary>
    ''' Recursively fills aIndex_ and then bIndex_ with strictly increasing column indices. The
    ''' denominator search restarts at 0, so the two sets may share columns; for example, 3 columns
    ''' with one of each give 3 × 3 = 9 fits. Each loop exits once isStop_ is set or the limit error
    ''' is reached.
    ''' </summary>
    Private Sub CallFun(ByVal startIndex As Integer, ByVal j As Integer, ByVal isA As Boolean)
        Dim xn As Integer = x_.Length \ y_.Length - 1

        If isA Then
            For i As Integer = startIndex To xn
                aIndex_(j) = i
                If j < an_ Then
                    CallFun(i + 1, j + 1, True)
                Else
                    CallFun(0, 0, False)
                End If
                If isStop_ Or (maxError_ <= LimieError_) Then Exit For
            Next
        Else
            ' Past the last denominator slot (immediately when bn_ is -1) both sets are complete,
            ' and one fit is made.
            If j > bn_ Then
                initA()
                solve()
                Update()
            Else
                For i As Integer = startIndex To xn
                    bIndex_(j) = i
                    CallFun(i + 1, j + 1, False)
                    If isStop_ Or (maxError_ <= LimieError_) Then Exit For
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Evaluates a candidate on every row, storing its predictions in y, and returns the summed
    ''' squared error against y_.
    ''' </summary>
    Private Function CalY(ByRef xa() As Double, ByRef xb() As Double, ByRef indexA() As Integer, ByRef indexB() As Integer, ByRef y() As Double) As Double
        Dim sumError As Double = 0.0

        For i As Integer = 0 To m_
            Dim v As Double = xa(0)
            Dim v1 As Double = 1

            For j As Integer = 0 To an_
                v += x_(i, indexA(j)) * xa(j + 1)
            Next


            For j As Integer = 0 To bn_
                v1 += x_(i, indexB(j)) * xb(j)
            Next
            ' A near-zero denominator returns 1e300, above the starting 1e200, so that candidate
            ' is never kept.
            If System.Math.Abs(v1) < 0.000000000001 Then
                Return 1.0E+300
            End If
            v /= v1
            y(i) = v


            sumError += (v - y_(i)) ^ 2.0
        Next
        Return sumError
    End Function

    Private Sub init()

        m_ = y_.Length - 1
        ' nn is the last unknown index, covering the constant, an_ + 1 numerator coefficients and
        ' bn_ + 1 denominator coefficients.
        Dim nn As Integer = an_ + bn_ + 2

        ReDim tmpY_(m_)
        ReDim abY(m_)
        ReDim y1_(m_)

        ReDim A_(m_, nn)
        ReDim A1_(nn, nn)
        ReDim L_(nn, nn)
        ReDim b1_(nn)
        ReDim varx_(nn)
        ReDim var_a(an_ + 1)
        ReDim a(an_ + 1)


        If an_ >= 0 Then
            ReDim aIndex_(an_)
            ReDim aIndex(an_)
        End If

        If bn_ >= 0 Then
            ReDim bIndex_(bn_)
            ReDim bIndex(bn_)
            ReDim var_b(bn_)
            ReDim b(bn_)
        End If

        ' Column 0 of the design matrix is the constant term and does not change between
        ' candidates.
        For i As Integer = 0 To m_
            A_(i, 0) = 1
        Next

        For i As Integer = 0 To m_
            y1_(i) = y_(i) * zoom_
        Next
    End Sub


    Private Sub initA()
        Dim indexl As Integer = 0
        Dim index As Integer

        '形成系数矩阵A
        For j As Integer = 0 To an_
            indexl += 1
            index = aIndex_(j)
            For i As Integer = 0 To m_

                A_(i, indexl) = x_(i, index)

            Next
        Next


        ' Denominator columns hold x·y, from moving the denominator across in y = num / (1 + Σ
        ' b·x); their solved coefficients are the negated b values.
        For j As Integer = 0 To bn_
            indexl += 1
            index = bIndex_(j)
            For i As Integer = 0 To m_
                A_(i, indexl) = x_(i, index) * y1_(i)
            Next
        Next

        ' Forms the normal equations AᵀA and Aᵀy1, filling the symmetric matrix from its upper
        ' triangle.
        Dim n As Integer = A1_.GetLength(0) - 1
        Dim t As Double

        For j As Integer = 0 To n
            For i As Integer = j To n
                t = 0

                For Index1 As Integer = 0 To m_
                    t += A_(Index1, j) * A_(Index1, i)
                Next
                A1_(j, i) = t
                A1_(i, j) = t
            Next

            t = 0
            For Index1 As Integer = 0 To m_
                t += A_(Index1, j) * y1_(Index1)
            Next
            b1_(j) = t
        Next

    End Sub

    Private Sub solve()
        Dim tmpScale As Double
        Dim tmpindex As Integer

        SolveEquationByLLT(A1_, L_, b1_, varx_, 0, False)

        ' Undoes the scaling of y: since y1 = zoom·y, the numerator comes out zoom times too
        ' large, while the denominator is unaffected.
        tmpScale = 1 / zoom_

        For i As Integer = 0 To an_ + 1
            var_a(i) = varx_(i) * tmpScale
        Next
        tmpindex = an_ + 1
        For i As Integer = 0 To bn_
            tmpindex += 1
            var_b(i) = -varx_(tmpindex)
        Next
    End Sub

    Private Sub Update()

        Dim sumError As Double = CalY(var_a, var_b, aIndex_, bIndex_, tmpY_)

        ' Keeps only a strict improvement, so among equal errors the first set enumerated wins.
        If sumError < maxError_ Then


            For i As Integer = 0 To an_ + 1
                a(i) = var_a(i)
            Next

            For i As Integer = 0 To an_
                aIndex(i) = aIndex_(i)
            Next


            For i As Integer = 0 To bn_
                b(i) = var_b(i)
                bIndex(i) = bIndex_(i)
            Next
            For i As Integer = 0 To m_
                abY(i) = tmpY_(i)
            Next
            maxError_ = sumError
        End If
    End Sub

End Class
