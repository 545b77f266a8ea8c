' Polynomial and matrix commands for the form. Polynomials arrive as 1×n coefficient rows with the
' highest power first. Leading zeros are stripped, the row goes to a Run_Function routine, and the
' result is turned into text by PolyShow or PolyFactorShow before DispContant shows it. Root
' finding builds a companion-style matrix, takes its eigenvalues and groups them into linear and
' quadratic factors. The matrix helpers reshape, slice, filter, subtract or diagonalize 2-D Double
' arrays, taking the column count as total length divided by row count, and decompositions go to
' ModuleFun2 with output arrays sized in advance.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Public Class FormNumber
    Inherits Form

#Region "内部命令运行群"

    '多项式的求根
    Private Sub PolyRoots_2(ByVal A(,) As Double, ByVal name_ As String)
        ' Finds the roots of a 1×n coefficient row, highest power first, and appends the factored
        ' form as text to the symbol named name_. Constant and linear rows are formatted directly;
        ' longer rows go through the eigenvalues of a companion-style matrix, and the coefficient
        ' row is overwritten along the way.
        Dim i As Integer
        Dim n As Integer
        Dim K(,) As Double
        ' n counts coefficients, so the degree is n-1: 1 means a constant and 2 means a linear
        ' polynomial.
        n = A.Length
        Dim showstr As String = ""
        If n = 1 Then
            showstr = A(0, 0).ToString
            ' Both short cases jump to Err1, so their text is stored and displayed the same way as
            ' computed factors.
            GoTo Err1
        ElseIf n = 2 Then
            showstr = "(" & A(0, 0).ToString & "*x"
            If A(0, 1) < 0.0# Then
                showstr = showstr & A(0, 1).ToString
            ElseIf A(0, 1) > 0.0# Then
                showstr = showstr & "+" & A(0, 1).ToString
            End If
            showstr = showstr & ")"
            GoTo Err1
        End If
        ' Makes the polynomial monic, working from the last coefficient down to index 1. A(0,0) is
        ' left undivided so it stays the divisor for every step and can be put back in front of
        ' the factors afterwards.
        While n > 1
            n = n - 1
            A(0, n) /= A(0, 0)
        End While
        '建立一个伴随Polyroots2
        n = A.Length - 2
        ' The matrix order equals the degree. The first row holds the normalized coefficients with
        ' alternating signs and the subdiagonal holds ones, so the characteristic polynomial is
        ' p(-λ) up to sign and the eigenvalues are the roots negated; Polyroots2_Call therefore
        ' writes factors as (x+λ). Example: x^2-3x+2 gives K = [[-3,-2],[1,0]], eigenvalues -1 and
        ' -2, and text such as (x-2)*(x-1).
        ReDim K(n, n)
        For i = 0 To n
            If i Mod 2 = 0 Then
                K(0, i) = A(0, i + 1)
            Else
                K(0, i) = -A(0, i + 1)
            End If
            If i < n Then K(i + 1, i) = 1.0#
        Next
        Dim kk(,) As Double = New Double(0, 0) {}
        ' kk comes back with one eigenvalue per row as (real, imaginary), which is how
        ' Polyroots2_Call reads it. On failure a message is shown and nothing is stored.
        If Run_Function.Math_Matrix_EigenValue(K, A.Length - 1, 400, 5, kk, True) Then
            showstr = Polyroots2_Call(kk)
            ' Restores the leading coefficient removed by normalization: -1 becomes a bare minus,
            ' 1 adds nothing, and any other value becomes a multiplied prefix.
            If A(0, 0) = -1.0# Then
                showstr = "-" & showstr
            ElseIf A(0, 0) <> 1.0# Then
                showstr = A(0, 0).ToString & "*" & showstr
            End If
        Else
            DispContant("执行失败请使用polyroots2函数进行尝试.", False)
            Exit Sub
        End If
' Every successful path ends here: the text is appended to the symbol's value list and the
' symbol's display is refreshed.
Err1:
        i = SymIndex(name_)
        SymValue_(i).ArryValue.Add(showstr)
        DispSyms(i)
    End Sub

    ''' <summary>
    ''' Turns eigenvalue rows (real, imaginary) into a product of real factors. Each pass consumes
    ''' row 0. A real value, or the last remaining row, becomes a linear factor; a complex value is
    ''' paired with its closest conjugate, and the two become one quadratic factor. Rows are removed
    ''' by shifting later rows up and lowering m, which overwrites a. Factors are prepended, so the
    ''' output order is the reverse of consumption.
    ''' </summary>
    Private Function Polyroots2_Call(a(,) As Double) As String
        Dim showstr As String = ""
        Dim index0 As Integer
        ' m is the row count; Length/2 yields a Double that is converted to Integer on assignment.
        Dim m As Integer = a.Length / 2
        While m > 0
            If a(0, 1) = 0.0# Or m = 1 Then
                showstr = "(x+" & a(0, 0).ToString & ")*" & showstr
                index0 = 1
                While index0 < m
                    a(index0 - 1, 0) = a(index0, 0)
                    a(index0 - 1, 1) = a(index0, 1)
                    index0 += 1
                End While
                m -= 1
            Else
                Dim partner As Integer
                Dim kk As Double
                Dim value As Double
                '寻找与a(o,1)绝对值最接近的数
                '形如 (x^2+p1*x+p2)
                value = a(0, 0) - a(1, 0)
                value = value * value
                kk = a(0, 1) + a(1, 1)
                value += kk * kk
                partner = 1
                For index0 = 2 To m - 1
                    kk = a(0, 0) - a(index0, 0)
                    kk = kk * kk
                    kk += (a(0, 1) + a(index0, 1)) * (a(0, 1) + a(index0, 1))
                    If kk < value Then
                        value = kk
                        partner = index0
                    End If
                Next
                ' For a pair u±iv, (x+λ)(x+λ̄) has x coefficient 2u, the sum of the real parts.
                ' Its constant is u²+v², computed as re0*reP - im0*imP because imP is about -im0.
                kk = a(0, 0) * a(partner, 0) - a(0, 1) * a(partner, 1)
                value = a(0, 0) + a(partner, 0)
                showstr = "(x^2+" & value.ToString & "*x+" & kk.ToString & ")*" & showstr
                ' The partner row is removed first. Because partner is at least 1, row 0 stays in
                ' place for the second shift, which removes it.
                index0 = partner + 1
                While index0 < m
                    a(index0 - 1, 0) = a(index0, 0)
                    a(index0 - 1, 1) = a(index0, 1)
                    index0 += 1
                End While
                m -= 1
                index0 = 1
                While index0 < m
                    a(index0 - 1, 0) = a(index0, 0)
                    a(index0 - 1, 1) = a(index0, 1)
                    index0 += 1
                End While
                m -= 1
            End If
        End While
        ' Folds "+-" from negative values into "-", then cuts the trailing "*" that prepending
        ' leaves at the end.
        showstr = showstr.Replace("+-", "-")
        Polyroots2_Call = Mid(showstr, 1, showstr.Length - 1)
    End Function

    ''' <summary>
    ''' Shows one polynomial (m is its row count and must be 1) and, for PolyType 1, also its
    ''' factorization. For type 1 it returns the number of factor rows in Ret; otherwise it returns
    ''' the coefficient count after trimming. A return of 0 means the input was rejected or the
    ''' factoring failed.
    ''' </summary>
    Private Function PolyType1(ByVal A(,) As Double, ByVal m As Integer, ByVal Name As String, ByVal PolyType As Integer, ByRef Ret(,) As Double) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        If m <> 1 Then
            DispContant("多项式只支持1*n的矩阵", False)
            Return 0
        End If
        n = A.Length
        i = 0
        ' Finds the first nonzero coefficient; a row of all zeros is refused.
        While i < n
            If A(0, i) <> 0.0# Then Exit While
            i += 1
        End While
        If i = n Then
            DispContant("全0多项式用此函数进行计算,豪无意义.", False)
            Return 0
        Else
            '处理系数以0打头的 以x的幂的指数最低的项数的系数为0时,要将计算向前方推
            If i <> 0 Then
                '有保存项则前移
                j = i
                ' Shifts the remaining coefficients left to drop leading zeros, so [0,0,1,2]
                ' becomes [1,2]. Arrays are reference types, so these writes reach the caller's
                ' array before ReDim Preserve gives the local variable a shorter copy. Only the
                ' last dimension changes, which ReDim Preserve permits.
                While i < n
                    A(0, i - j) = A(0, i)
                    i += 1
                End While
                n -= j
                ReDim Preserve A(0, n - 1)
            End If
        End If
        Dim NewMessage As String = Name & "="
        NewMessage = NewMessage & PolyShow(A, n) & vbCrLf

        If PolyType = 1 Then
            ' Ret receives the factor rows and n their count, with 0 signalling failure;
            ' PolyFactorShow may lower the count by merging rows.
            n = Run_Function.Math_Matrix_PolyFactor(A, n, Ret)
            If n = 0 Then
                DispContant("运算出错.", False)
                Return 0
            End If
            NewMessage = NewMessage & "=" & PolyFactorShow(Ret, n)
        End If
        DispContant(NewMessage, False)

        Return n
    End Function

    ''' <summary>
    ''' Ret rows hold (x² coefficient, x coefficient, constant, exponent). Identical rows are merged
    ''' by adding their exponents, Ret and m are replaced by the compacted rows, and each row is
    ''' printed as a parenthesized factor with ^exponent when the exponent is not 1. Example:
    ''' (0,1,-2,1),(0,1,-2,1),(1,0,1,1) prints as (x-2)^2*(x^2+1).
    ''' </summary>
    Private Function PolyFactorShow(ByRef Ret(,) As Double, ByRef m As Integer) As String
        Dim i, j, k As Integer
        Dim newRet(,) As Double = New Double(m - 1, 3) {}
        '合并同类项目
        i = 0
        j = 0
        While i < m
            ' An exponent of 0 marks a row already merged into an earlier one, so it is skipped.
            ' Matching uses exact equality of all three coefficients.
            If Ret(i, 3) <> 0.0# Then
                For k = i + 1 To m - 1
                    If Ret(k, 3) <> 0.0# Then
                        If Ret(i, 2) = Ret(k, 2) Then
                            If Ret(i, 1) = Ret(k, 1) Then
                                If Ret(i, 0) = Ret(k, 0) Then
                                    Ret(i, 3) += Ret(k, 3)
                                    Ret(k, 3) = 0.0#
                                End If
                            End If
                        End If
                    End If
                Next
                newRet(j, 0) = Ret(i, 0)
                newRet(j, 1) = Ret(i, 1)
                newRet(j, 2) = Ret(i, 2)
                newRet(j, 3) = Ret(i, 3)
                j += 1
            End If
            i += 1
        End While
        ' Ret and the ByRef count m are replaced only when merging removed rows; in both branches
        ' j ends as the last valid index.
        If j < m Then
            m = j
            j -= 1
            ReDim Ret(j, 3)
            For i = 0 To j
                Ret(i, 0) = newRet(i, 0)
                Ret(i, 1) = newRet(i, 1)
                Ret(i, 2) = newRet(i, 2)
                Ret(i, 3) = newRet(i, 3)
            Next
        Else
            j = m - 1
        End If
        Dim x As String = ""
        For i = 0 To j
            x = x & "("

            If Ret(i, 0) <> 0.0# Then
                x = x & Ret(i, 0).ToString & "x^2+"
            End If
            If Ret(i, 1) <> 0.0# Then
                x = x & Ret(i, 1).ToString & "x+"
            End If
            If Ret(i, 2) <> 0.0# Then
                x = x & Ret(i, 2).ToString
            Else

                ' With no constant the factor ends in "x+" or "x^2+", and this cuts the trailing
                ' "+".
                x = Mid(x, 1, x.Length - 1)
            End If
            x = x & ")"
            If Ret(i, 3) <> 1.0# Then
                x = x & "^" & Ret(i, 3).ToString
            End If
            x = x & "*"
        Next
        ' Drops the final "*", folds "+-" into "-", and turns the unit leading coefficients "(1x"
        ' and "(-1x" into "(x" and "(-x".
        Dim xx As String = Mid(x, 1, x.Length - 1).Replace("+-", "-")
        xx = xx.Replace("(1x", "(x")
        xx = xx.Replace("(-1x", "(-x")

        Return xx
    End Function

    ''' <summary>
    ''' Formats a coefficient row, highest power first, as text. It walks from the last entry (power
    ''' 0) upward and prepends each nonzero term as ±c*x^k, then removes ^0, unit coefficients and
    ''' ^1 exponents. Example: [1,-3,2] builds +1*x^2-3*x^1+2*x^0 and ends as x^2-3*x+2. An all-zero
    ''' row yields "0".
    ''' </summary>
    Private Function PolyShow(ByVal A(,) As Double, ByVal Size1 As Integer) As String
        Dim x As String
        Dim i As Integer
        x = ""
        i = 0
        While Size1 > 0
            Size1 -= 1
            ' A zero coefficient adds no term but still advances the power i.
            If A(0, Size1) > 0.0# Then
                x = "+" & A(0, Size1).ToString & "*x^" & i.ToString & x
            ElseIf A(0, Size1) < 0.0# Then
                x = A(0, Size1).ToString & "*x^" & i.ToString & x
            End If
            i += 1
        End While
        x = x.Replace("*x^0", "")
        x = x.Replace("+1*x", "+x")
        x = x.Replace("-1*x", "-x")
        x = x.Replace("x^1+", "x+")
        x = x.Replace("x^1-", "x-")
        If x.StartsWith("+") Then
            x = Mid(x, 2, x.Length - 1)
        End If
        ' Handles an x^1 term at the very end, which the "x^1+" and "x^1-" replacements cannot
        ' reach.
        If x.EndsWith("x^1") Then
            x = Mid(x, 1, x.Length - 2)
        End If
        If x = "" Then x = "0"
        PolyShow = x
    End Function

    ''' <summary>
    ''' Applies a two-operand operation chosen by PolyType and labels the result %, /, *, (A,B), -
    ''' or + for types 1 to 6. Both rows have their leading zeros stripped the same way PolyType1
    ''' does, and both inputs and the result are displayed. Ret is treated as a single row, since
    ''' its whole length goes to PolyShow. Returns 1 once the inputs pass the checks and 0
    ''' otherwise.
    ''' </summary>
    Private Function PolyType2(ByVal A(,) As Double, ByVal B(,) As Double, ByVal A_m As Integer, ByVal B_m As Integer, ByVal A_Name As String, ByVal B_Name As String, ByVal PolyType As Integer, ByRef Ret(,) As Double) As Integer
        Dim i As Integer
        Dim j As Integer
        ' Both row counts must be 1; Or evaluates both comparisons.
        If A_m <> 1 Or A_m <> B_m Then
            DispContant("矩阵维数不正确.多项式的矩阵必须是1*n的矩阵.", False)
            Return 0
        End If
        A_m = A.Length
        B_m = B.Length
        i = 0
        While i < A_m
            If A(0, i) <> 0.0# Then Exit While
            i += 1
        End While
        If i = A_m Then
            DispContant("第一个多项式矩阵全为0元素,用函数运算毫无意义.", False)
            Return 0
        Else
            '处理系数以0打头的 以x的幂的指数最低的项数的系数为0时,要将计算向前方推
            If i <> 0 Then
                '有保存项则前移
                j = i
                While i < A_m
                    A(0, i - j) = A(0, i)
                    i += 1
                End While
                A_m -= j
                ReDim Preserve A(0, A_m - 1)
            End If
        End If
        i = 0
        While i < B_m
            If B(0, i) <> 0.0# Then Exit While
            i += 1
        End While
        If i = B_m Then
            DispContant("第二个多项式矩阵全为0元素,用函数运算毫无意义.", False)
            Return 0
        Else
            '处理系数以0打头的 以x的幂的指数最低的项数的系数为0时,要将计算向前方推
            If i <> 0 Then
                '有保存项则前移
                j = i
                While i < B_m
                    B(0, i - j) = B(0, i)
                    i += 1
                End While
                B_m -= j
                ReDim Preserve B(0, B_m - 1)
            End If
        End If
        Dim NewMessage As String = A_Name & "=" & PolyShow(A, A_m)
        NewMessage = NewMessage & vbCrLf & B_Name & "=" & PolyShow(B, B_m)
        ' For a PolyType outside 1 to 6, Ret is displayed as passed in and the label stays B_Name.
        If PolyType = 1 Then
            Run_Function.Math_Matrix_PolyMod(A, B, Ret, 10)
            B_Name = A_Name & "%" & B_Name
        ElseIf PolyType = 2 Then
            Run_Function.Math_Matrix_PolyDiv(A, B, Nothing, Ret, 10)
            B_Name = A_Name & "/" & B_Name
        ElseIf PolyType = 3 Then
            Run_Function.Math_Matrix_PolyMul(A, B, Ret)
            B_Name = A_Name & "*" & B_Name
        ElseIf PolyType = 4 Then
            Run_Function.Math_Matrix_PolyGCF(A, A_m, B, B_m, Ret, 10)
            B_Name = "(" & A_Name & "," & B_Name & ")"
        ElseIf PolyType = 5 Then
            B_Name = A_Name & "-" & B_Name
            PolyAddandSub(A, B, Ret, False)
        ElseIf PolyType = 6 Then
            B_Name = A_Name & "+" & B_Name
            PolyAddandSub(A, B, Ret, True)
        End If
        NewMessage = NewMessage & vbCrLf & B_Name & "=" & PolyShow(Ret, Ret.Length)
        DispContant(NewMessage, False)

        Return 1
    End Function

    ''' <summary>
    ''' Trims leading zeros and returns -1 for an all-zero row; otherwise it returns
    ''' Math_Matrix_PolySturm's result for A at x. The incoming A_m is ignored and replaced by
    ''' A.Length.
    ''' </summary>
    Private Function PolySturm(ByVal A(,) As Double, ByVal A_m As Integer, ByVal Name As String, ByVal x As Double) As Integer
        Dim i As Integer
        Dim j As Integer
        A_m = A.Length
        i = 0
        While i < A_m
            If A(0, i) <> 0.0# Then Exit While
            i += 1
        End While
        If i = A_m Then
            '所有项系数一样=0
            Return -1
        Else
            '处理系数以0打头的 以x的幂的指数最低的项数的系数为0时,要将计算向前方推
            If i > 0 Then
                '有保存项则前移
                j = i
                While i < A_m
                    A(0, i - j) = A(0, i)
                    i += 1
                End While
                A_m -= j
                ReDim Preserve A(0, A_m - 1)
            End If
        End If
        A_m = Run_Function.Math_Matrix_PolySturm(A, x)
        Return A_m
    End Function

    ''' <summary>
    ''' Computes A·x − B for an Am-row A. Ret column 0 gets A times x's first column minus B, and
    ''' column 1 gets A times x's second column with nothing subtracted. Returns Xm, or 0 when B is
    ''' not Am×1 or Xm differs from A's column count.
    ''' </summary>
    Private Function Polyeigs2(ByVal A(,) As Double, ByVal B(,) As Double, ByVal x(,) As Double, ByVal Am As Integer, ByVal Bm As Integer, ByVal Xm As Integer, ByRef Ret(,) As Double) As Integer

        'X是1*n的矩阵
        Dim Xn As Integer
        Dim i As Integer
        Dim j As Integer
        Xn = A.Length / Am
        If B.Length <> Bm Or Bm <> Am Or Xm <> Xn Then
            Return 0
        End If
        Am -= 1
        Xn -= 1
        Dim kk(,) As Double
        ReDim kk(Xn, 1)
        ReDim Ret(Am, 1)
        For i = 0 To Xn
            kk(i, 0) = x(i, 0)
        Next
        ' A second column is read only when x holds more than Xm elements; otherwise kk column 1
        ' stays zero, and so does Ret(i,1).
        If x.Length > Xm Then
            For i = 0 To Xn
                kk(i, 1) = x(i, 1)
            Next
        End If
        ' Ret is zero after ReDim, so the sums accumulate from zero.
        For i = 0 To Am
            For j = 0 To Xn
                Ret(i, 0) += A(i, j) * kk(j, 0)
                Ret(i, 1) += A(i, j) * kk(j, 1)
            Next
            Ret(i, 0) -= B(i, 0)
        Next
        Polyeigs2 = Xm
    End Function

    ''' <summary>
    ''' Reshapes A (m1 rows) into newm×newn, reading and writing in row-major order. Surplus source
    ''' elements are dropped and unfilled cells stay zero. Example: [[1,2,3],[4,5,6]] into 3×2 gives
    ''' [[1,2],[3,4],[5,6]]. Returns the new row count, or 0 for a non-positive size.
    ''' </summary>
    Private Function Build(ByRef A(,) As Double, ByVal m1 As Integer, ByVal newm As Integer, ByVal newn As Integer, ByRef Ret(,) As Double) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim i1 As Integer
        Dim j1 As Integer
        Dim n1 As Integer
        If newm < 1 Or newn < 1 Then
            Return 0
        End If
        newm -= 1
        newn -= 1
        ReDim Ret(newm, newn)
        i1 = 0
        j1 = 0
        n1 = (A.Length / m1) - 1
        m1 -= 1
        For j = 0 To m1
            For i = 0 To n1
                ' Wraps to the next target row before writing. Once the target rows run out, j is
                ' set past m1 and the inner loop exits, so the outer Next ends both loops.
                If j1 > newn Then
                    j1 = 0
                    i1 += 1
                    If i1 > newm Then
                        j = m1 + 1
                        Exit For
                    End If
                End If
                Ret(i1, j1) = A(j, i)
                j1 += 1
            Next
        Next
        Return newm + 1
    End Function

    ''' <summary>
    ''' Allocates full-size outputs for an m×n matrix (U m×m, S m×n, V n×n) before the call, because
    ''' only each array's first element and the dimensions are handed to ModuleFun2.matrixSVD. The
    ''' results are shown in slots 0, 1 and 2.
    ''' </summary>
    Private Sub SVD(ByRef p As Matrix)
        Dim m, n As Integer
        m = p.K1.GetLength(0)
        ' m is the row count here, while n ends as the last column index.
        n = (p.K1.Length / m) - 1
        m -= 1
        Dim U(,) As Double = New Double(0, 0) {}
        Dim S(,) As Double = New Double(0, 0) {}
        Dim V(,) As Double = New Double(0, 0) {}
        ReDim U(m, m)
        ReDim S(m, n)
        ReDim V(n, n)
        ModuleFun2.matrixSVD(p.K1(0, 0), m + 1, n + 1, U(0, 0), S(0, 0), V(0, 0))
        ShowMatrix(U, 0)
        ShowMatrix(S, 1)
        ShowMatrix(V, 2)
    End Sub

    ''' <summary>
    ''' Accepts only square matrices. K and v are both m×m and are shown only when
    ''' ModuleFun2.matrixEVD returns True.
    ''' </summary>
    Private Sub EVD(ByRef p As Matrix)
        Dim m As Integer
        m = p.K1.GetLength(0)
        If m * m <> p.K1.Length Then
            DispContant("参数必须为方阵", False)
            Exit Sub
        End If
        Dim K(,) As Double = New Double(0, 0) {}
        Dim v(,) As Double = New Double(0, 0) {}
        m -= 1
        ReDim K(m, m)
        ReDim v(m, m)
        If ModuleFun2.matrixEVD(p.K1(0, 0), m + 1, K(0, 0), v(0, 0)) Then
            ShowMatrix(K, 0)
            ShowMatrix(v, 1)
        Else
            DispContant("分解失败", False)
        End If

    End Sub

    ''' <summary>
    ''' Same call pattern as SVD but with reduced sizes. When rows exceed columns, U is m×n and S
    ''' and V are n×n; otherwise U and S are m×m and V is m×n. Example: a 4×2 input gives U 4×2, S
    ''' 2×2, V 2×2. Note that m and n are already last indices when they are compared.
    ''' </summary>
    Private Sub SVD2(ByRef p As Matrix)
        Dim m, n As Integer
        m = p.K1.GetLength(0)
        n = (p.K1.Length / m) - 1
        m -= 1
        Dim U(,) As Double = New Double(0, 0) {}
        Dim S(,) As Double = New Double(0, 0) {}
        Dim V(,) As Double = New Double(0, 0) {}
        If m > n Then
            ReDim U(m, n)
            ReDim S(n, n)
            ReDim V(n, n)
        Else
            ReDim U(m, m)
            ReDim S(m, m)
            ReDim V(m, n)
        End If
        ModuleFun2.matrixSVD2(p.K1(0, 0), m + 1, n + 1, U(0, 0), S(0, 0), V(0, 0))
        ShowMatrix(U, 0)
        ShowMatrix(S, 1)
        ShowMatrix(V, 2)
    End Sub

    ''' <summary>
    ''' Collects the elements of matrix a that satisfy a comparison with value into a 1×k row named
    ''' name_. Each branch makes two row-major passes: the first counts matches to size ret, the
    ''' second copies them. Example: [[1,5],[7,3]] with "&gt;" and 4 gives [5,7]. No match, or an
    ''' unknown operator, shows a message and stores nothing.
    ''' </summary>
    Private Sub FindMath(ByVal a As String, ByVal value As String, ByVal type_ As String, ByVal name_ As String)
        Dim index As Integer
        index = GetMathIndex(a)
        If index = -1 Then
            DispContant("无法识别的矩阵变量:" & a, False)
            Exit Sub
        End If
        ' value may be a symbol reference; it is resolved first and must then convert with CDbl.
        value = getSymMatrix(value)
        Dim v As Double
        Try
            v = CDbl(value)
        Catch ex As Exception
            DispContant("错误的数字变量:" & value, False)
            Exit Sub
        End Try
        Dim K(,) As Double = New Double(0, 0) {}
        Dim ret(,) As Double = New Double(0, 0) {}
        ' Math1(index) is read here, before index is reused as the row counter in the loops below.
        Math1(index).GetK(K)
        Dim m0 As Integer = Math1(index).m
        ' n0 is the last column index, found by integer division.
        Dim n0 As Integer = K.Length \ m0 - 1
        m0 -= 1
        Dim symIdx As Integer = GetSymIndex(type_)
        Dim i As Integer
        Dim j As Integer
        ' type_ may also name a symbol, whose first stored value then supplies the operator text.
        If symIdx <> -1 Then
            type_ = CStr(SymValue_.Item(symIdx).ArryValue.item(0))
        End If
        i = 0
        If type_ = ">" Then
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) > v Then
                        i += 1
                    End If
                Next
            Next
            If i = 0 Then
                DispContant("没有发现满足条件的数据", False)
                Exit Sub
            End If
            i -= 1
            ReDim ret(0, i)
            i = 0
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) > v Then
                        ret(0, i) = K(index, j)
                        i += 1
                    End If
                Next
            Next
        ElseIf type_ = "<" Then
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) < v Then
                        i += 1
                    End If
                Next
            Next
            If i = 0 Then
                DispContant("没有发现满足条件的数据", False)
                Exit Sub
            End If
            i -= 1
            ReDim ret(0, i)
            i = 0
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) < v Then
                        ret(0, i) = K(index, j)
                        i += 1
                    End If
                Next
            Next
        ElseIf type_ = ">=" Or type_ = "=>" Then
            ' "=>" is accepted as another spelling of >=, just as "=<" is for <= below.
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) >= v Then
                        i += 1
                    End If
                Next
            Next
            If i = 0 Then
                DispContant("没有发现满足条件的数据", False)
                Exit Sub
            End If
            i -= 1
            ReDim ret(0, i)
            i = 0
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) >= v Then
                        ret(0, i) = K(index, j)
                        i += 1
                    End If
                Next
            Next
        ElseIf type_ = "<=" Or type_ = "=<" Then
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) <= v Then
                        i += 1
                    End If
                Next
            Next
            If i = 0 Then
                DispContant("没有发现满足条件的数据", False)
                Exit Sub
            End If
            i -= 1
            ReDim ret(0, i)
            i = 0
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) <= v Then
                        ret(0, i) = K(index, j)
                        i += 1
                    End If
                Next
            Next
        ElseIf type_ = "=" Then
            ' Uses exact Double equality, so values that differ only in their last bits do not
            ' match.
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) = v Then
                        i += 1
                    End If
                Next
            Next
            If i = 0 Then
                DispContant("没有发现满足条件的数据", False)
                Exit Sub
            End If
            i -= 1
            ReDim ret(0, i)
            i = 0
            For index = 0 To m0
                For j = 0 To n0
                    If K(index, j) = v Then
                        ret(0, i) = K(index, j)
                        i += 1
                    End If
                Next
            Next
        Else
            DispContant("第2个参数有误", False)
            Exit Sub
        End If
        ShowMatrix(ret, name_)

    End Sub

    ''' <summary>
    ''' Returns True when the matrix is square and the products of its transpose with itself, in
    ''' both orders, agree within 1e-12 as judged by Isequ. A non-square input returns False before
    ''' any work.
    ''' </summary>
    Private Function Spd(ByVal arry(,) As Double, ByVal m1 As Integer) As Boolean
        Dim K1(,) As Double = New Double(0, 0) {}
        Dim K2(,) As Double = New Double(0, 0) {}
        Dim K3(,) As Double = New Double(0, 0) {}
        If m1 * m1 <> arry.Length Then Return False
        Run_Function.Math_Matrix_T(arry, K1)
        Run_Function.Math_Matrix_Mul(K1, arry, m1, K2)
        Run_Function.Math_Matrix_Mul(arry, K1, m1, K3)
        Return Isequ(K2, K3, 0.000000000001)
    End Function

    ''' <summary>
    ''' Extracts by 1-based indices, where 0 means all: (0,0) copies the matrix, (0,c) gives column
    ''' c as m×1, (r,0) gives row r as 1×n, and (r,c) gives a 1×1 element. Returns the result's row
    ''' count, or 0 for indices outside 0..m or 0..n.
    ''' </summary>
    Private Function GetMatrix(ByVal K(,) As Double, ByVal m As Integer, ByVal CommantM As Integer, ByVal CommantN As Integer, ByRef Ret(,) As Double) As Integer
        Dim n As Integer
        Dim i As Integer
        Dim j As Integer
        n = K.Length / m
        If CommantM < 0 Or CommantM > m Or CommantN < 0 Or CommantN > n Then
            Return 0
        End If
        If CommantM = 0 Then
            If CommantN = 0 Then
                n -= 1
                m -= 1
                ReDim Ret(m, n)
                For i = 0 To m
                    For j = 0 To n
                        Ret(i, j) = K(i, j)
                    Next
                Next
                ' Restores m after using it as an upper bound, so the whole-matrix case returns
                ' the row count.
                m += 1
            Else
                CommantN -= 1
                ReDim Ret(m - 1, 0)
                For i = 0 To m - 1
                    Ret(i, 0) = K(i, CommantN)
                Next
            End If
        Else
            m = 1
            If CommantN = 0 Then
                CommantM -= 1
                n -= 1
                ReDim Ret(0, n)
                For i = 0 To n
                    Ret(0, i) = K(CommantM, i)
                Next
            Else
                ReDim Ret(0, 0)
                Ret(0, 0) = K(CommantM - 1, CommantN - 1)
            End If
        End If
        Return m

    End Function

    ''' <summary>
    ''' Subtracts sub2 from sub1 element by element. Both share m rows and the result takes sub2's
    ''' column count, so a wider sub1 contributes only its leftmost columns; a 2×3 minus a 2×2 gives
    ''' the difference of the first two columns.
    ''' </summary>
    Private Function SubMatrix(ByVal sub1(,) As Double, ByVal sub2(,) As Double, ByRef ret(,) As Double, ByVal m As Integer) As Boolean
        Dim n As Integer
        Dim i As Integer
        Dim j As Integer
        ' "/" yields a Double that is rounded into n, so the product check rejects lengths not
        ' divisible by m; for example, length 7 with m = 2 gives n = 4, and 8 ≠ 7.
        n = sub1.Length / m
        If m * n <> sub1.Length Then
            Return False
        End If
        n = sub2.Length / m
        If m * n <> sub2.Length Then
            Return False
        End If
        ' With equal row counts, this keeps sub1 at least as wide as sub2, so reading sub1 stays
        ' inside its columns.
        If sub1.Length < sub2.Length Then
            Return False
        End If
        m -= 1
        n -= 1
        ReDim ret(m, n)
        For i = 0 To m
            For j = 0 To n
                ret(i, j) = sub1(i, j) - sub2(i, j)
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Builds a diagonal matrix from 1-based indices, where 0 means all. (0,0) lays every element
    ''' on the diagonal in row-major order, (0,c) uses column c, (r,0) uses row r, and (r,c) copies
    ''' the diagonal that starts at element (r,c) and runs down-right. Returns the diagonal length.
    ''' </summary>
    Private Function Diag(ByVal K(,) As Double, ByVal m As Integer, ByVal CommantM As Integer, ByVal CommantN As Integer, ByRef Ret(,) As Double) As Integer
        Dim n As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k1 As Integer
        n = K.Length / m
        If CommantM < 0 Or CommantN < 0 Or CommantM > m Or CommantN > n Then
            Return 0
        End If
        If CommantM = 0 Then
            If CommantN = 0 Then
                k1 = m * n - 1
                ReDim Ret(k1, k1)
                k1 = 0
                n -= 1
                m -= 1
                For i = 0 To m
                    For j = 0 To n
                        Ret(k1, k1) = K(i, j)
                        k1 += 1
                    Next
                Next
            Else
                k1 = m
                m -= 1
                CommantN -= 1
                ReDim Ret(m, m)
                For i = 0 To m
                    Ret(i, i) = K(i, CommantN)
                Next
            End If
        ElseIf CommantN = 0 Then
            k1 = n
            n -= 1
            CommantM -= 1
            ReDim Ret(n, n)
            For i = 0 To n
                Ret(i, i) = K(CommantM, i)
            Next
        Else
            ' The down-right diagonal's size comes from the shorter remaining run. In a 3×4 matrix
            ' starting at (2,3), k1 = min(1,1) = 1, so Ret is 2×2 and holds K(1,2) and K(2,3); the
            ' loop then leaves k1 = 2 as the return value.
            k1 = m - CommantM
            i = n - CommantN
            If k1 > i Then k1 = i
            ReDim Ret(k1, k1)
            k1 = 0
            i = CommantM - 1
            j = CommantN - 1
            While i < m
                If j >= n Then
                    Exit While
                End If
                Ret(k1, k1) = K(i, j)
                k1 += 1
                i += 1
                j += 1
            End While
        End If
        Diag = k1

    End Function

    ''' <summary>
    ''' Resizes K (km rows) into retm×retn. With Is1, the overlapping top-left block is copied and
    ''' the rest stays zero. Otherwise elements are copied in row order, but when a source row ends
    ''' partway through a target row, the rest of that target row stays zero and the next source row
    ''' starts a new target row: [[1,2,3],[4,5,6]] into 3×2 gives [[1,2],[3,0],[4,5]].
    ''' </summary>
    Private Sub disp2(ByVal K(,) As Double, ByVal km As Integer, ByVal retm As Integer, ByVal retn As Integer, ByVal Is1 As Boolean, ByRef ret(,) As Double)
        Dim K_n As Integer
        Dim i As Integer
        Dim j As Integer
        K_n = (K.Length / km) - 1
        km = km - 1
        retm -= 1
        retn -= 1
        ReDim ret(retm, retn)
        If Is1 Then
            ' Clamps each copy bound to the smaller of the source and target sizes.
            If km > retm Then km = retm
            If K_n > retn Then K_n = retn
            For i = 0 To km
                For j = 0 To K_n
                    ret(i, j) = K(i, j)
                Next
            Next
            Exit Sub
        Else
            Dim i1 As Integer
            Dim j1 As Integer
            i1 = 0
            j1 = 0
            For i = 0 To retm
                For j = 0 To retn
                    ret(i, j) = K(i1, j1)
                    j1 += 1
                    ' Leaving the inner loop here is what makes the next source row start on a
                    ' fresh target row.
                    If j1 > K_n Then Exit For
                Next
                If j1 > K_n Then
                    i1 += 1
                    If i1 > km Then Exit For
                    j1 = 0
                End If
            Next
        End If
    End Sub

#End Region

End Class
