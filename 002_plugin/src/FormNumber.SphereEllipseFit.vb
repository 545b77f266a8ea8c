' Implements matrix commands: least-squares circle or sphere fitting, ellipse and ellipsoid
' parameter conversion, normalization of ellipse and ellipsoid equation coefficients, ellipse and
' ellipsoid fitting, and numeric substitution into a symbolic expression. Each command resolves
' its string arguments to stored matrix or symbol variables through GetMathIndex, GetMatrixFromVar
' or GetSymIndex. On any mismatch it reports a message through DispContant and returns early;
' otherwise it passes the numbers to a data_* routine or a Run_Function solver. Results go back
' through ShowMatrix, 显示矩阵 or ShowSym, with the number argument picking the output position.
' Option Strict Off allows the implicit string-to-number conversions used below.
Option Strict Off
Option Explicit On

Imports TalteVio
Imports System.Drawing.Drawing2D

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Fits a circle (two matrices) or a sphere (three matrices) by linear least squares. Each
    ''' point gives one row of x²+y²(+z²) = 2a·x + 2b·y (+2c·z) + d, so the unknowns are the centre
    ''' and d. Points are read from every matrix in the same row-major order, so the matrices must
    ''' have matching shapes.
    ''' </summary>
    Public Sub SphereFit(ByVal x0 As String, ByVal y0 As String, ByVal z0 As String)
        Dim A As Matrix, B As Matrix, c As Matrix
        Dim n As Integer, i As Integer, j As Integer
        Dim r As Integer, c1 As Integer
        Dim A1 As Integer
        Dim S1(0, 0) As Double, A2(0, 0) As Double
        Dim x(0, 0) As Double
        Dim S As Double
        Dim C3 As Integer

        ' GetMathIndex returns -1 when the name is not a stored matrix variable.
        n = GetMathIndex(x0)
        If n = -1 Then
            DispContant("第1个参数必须为矩阵变量", False)
            Exit Sub
        Else
            A = Math1(n)
        End If
        n = GetMathIndex(y0)
        If n = -1 Then
            DispContant("第2个参数必须为矩阵变量", False)
            Exit Sub
        Else
            B = Math1(n)
        End If
        If (B.M <> A.M) Or (B.K1.Length <> A.K1.Length) Then
            DispContant("第1、2个矩阵变量维数不对应", False)
            Exit Sub
        End If
        ' r and c1 are the last row and column index, and A1 is the last index of the flattened
        ' point list, which has one equation row per element.
        r = A.M - 1
        c1 = A.K1.Length \ A.M - 1
        A1 = A.K1.Length - 1
        ' An empty third argument selects the planar circle fit, whose three unknowns need at
        ' least 3 points.
        If z0 = "" Then
            If A.K1.Length < 3 Then
                DispContant("第1、2个参数里数据不能少于3个", False)
                Exit Sub
            Else
                ReDim S1(A1, 0)
                ReDim A2(A1, 2)

                C3 = 0
                For i = 0 To r
                    For j = 0 To c1
                        S1(C3, 0) = A.K1(i, j) ^ 2 + B.K1(i, j) ^ 2
                        ' Adding the value to itself gives the 2x coefficient; the last column is
                        ' the constant 1 that multiplies d.
                        A2(C3, 0) = A.K1(i, j) + A.K1(i, j)
                        A2(C3, 1) = B.K1(i, j) + B.K1(i, j)
                        A2(C3, 2) = 1
                        C3 = C3 + 1
                    Next j
                Next i

            End If
        Else
            n = GetMathIndex(z0)
            If n = -1 Then
                DispContant("第3个参数必须为矩阵变量", False)
                Exit Sub
            Else
                c = Math1(n)
            End If
            If (c.M <> A.M) Or (c.K1.Length <> A.K1.Length) Then
                DispContant("第2、3个矩阵变量维数不对应", False)
                Exit Sub
            End If

            ' The sphere has four unknowns, so at least 4 points are needed.
            If c.K1.Length < 4 Then
                DispContant("矩阵变量里的数据不能少于4个", False)
                Exit Sub
            Else
                ReDim S1(A1, 0)
                ReDim A2(A1, 3)

                C3 = 0
                For i = 0 To r
                    For j = 0 To c1
                        S1(C3, 0) = A.K1(i, j) ^ 2 + B.K1(i, j) ^ 2 + c.K1(i, j) ^ 2
                        A2(C3, 0) = A.K1(i, j) + A.K1(i, j)
                        A2(C3, 1) = B.K1(i, j) + B.K1(i, j)
                        A2(C3, 2) = c.K1(i, j) + c.K1(i, j)
                        A2(C3, 3) = 1
                        C3 = C3 + 1
                    Next j
                Next i
            End If
        End If
        '一定要加精度，不然有就有可能求不出来，
        If Not Run_Function.Math_Matrix_GolubSolve(A2, A1 + 1, S1, 0.000000000001, x) Then x = Run_Function.Math_Matrix_Div_Gauss(A2, S1, False)

        ' x now holds the column [a, b, (c), d]; if the Golub solve with tolerance 1e-12 failed,
        ' it came from Gauss elimination instead. The result is written into the first output
        ' variable in Names.
        n = MathIndex(Names(0))
        A = Math1(n)

        ' r is 3 for a circle and 4 for a sphere.
        r = x.Length
        ReDim A.K1(0, r - 1)
        S = 0

        ' Copies the centre coordinates and sums their squares, so the last entry becomes d +
        ' |centre|², the squared radius. Example: points (1,0), (0,1), (-1,0) solve to a=0, b=0,
        ' d=1 and give [0, 0, 1].
        For c1 = 0 To r - 2
            A.K1(0, c1) = x(c1, 0)
            S = S + A.K1(0, c1) ^ 2
        Next c1
        A.K1(0, r - 1) = x(r - 1, 0) + S
        A.M = 1
        显示矩阵(A.K1, 1, n)

        ' When a second output is named, it receives the residual sum of squares Σ(A2·x − S1)²
        ' over all points.
        If Names.Length > 1 Then

            Dim tk(0, 0) As Double
            Run_Function.Math_Matrix_Mul(A2, x, r, tk)
            S = 0
            For n = 0 To A1
                S = S + (tk(n, 0) - S1(n, 0)) ^ 2
            Next n

            ShowMatrix(S, 1)

        End If
    End Sub
    ''' <summary>
    ''' A single value in either argument is applied against every element of the other. Otherwise
    ''' both arguments must match in element count and row count. Each pair goes to
    ''' data_calcEllipseParam, whose two outputs fill Width (shown first) and Height (shown second).
    ''' </summary>
    Private Sub EllipseParam(a As String, b As String)
        '根据椭圆的短轴（x）和扁率求长轴（y）
        Dim ox As Matrix = Nothing
        Dim ef As Matrix = Nothing
        If Not GetMatrixFromVar(a, 1, ox) Then Exit Sub
        If Not GetMatrixFromVar(b, 2, ef) Then Exit Sub
        Dim w As Integer, M As Integer
        Dim Width(0, 0) As Double
        Dim Height(0, 0) As Double
        If ox.K1.Length <> ef.K1.Length Then
            If ox.K1.Length = 1 Then
                M = ef.K1.GetLength(0)
                ' w is the last column index. Here `/` is floating division converted back to
                ' Integer, which is exact for a rectangular array.
                w = ef.K1.Length / M - 1
                M = M - 1
                ReDim Width(M, w), Height(M, w)
                For n1 As Integer = 0 To M
                    For n2 As Integer = 0 To w
                        data_calcEllipseParam(ox.K1(0, 0), ef.K1(n1, n2), Width(n1, n2), Height(n1, n2))
                    Next n2
                Next n1
            ElseIf ef.K1.Length = 1 Then
                M = ox.K1.GetLength(0)
                w = ox.K1.Length / M - 1
                M = M - 1
                ReDim Width(M, w), Height(M, w)
                For n1 As Integer = 0 To M
                    For n2 As Integer = 0 To w
                        data_calcEllipseParam(ox.K1(n1, n2), ef.K1(0, 0), Width(n1, n2), Height(n1, n2))
                    Next n2
                Next n1
            Else
                DispContant("两个参数维数不匹配", False)
                Exit Sub
            End If
        Else
            ' Equal counts can still hide different shapes, for example 2x3 against 3x2, so the
            ' row counts are compared too.
            If ox.K1.GetLength(0) <> ef.K1.GetLength(0) Then
                DispContant("两个参数维数不匹配", False)
                Exit Sub
            End If
            M = ef.K1.GetLength(0)
            w = ef.K1.Length / M - 1
            M = M - 1
            ReDim Width(M, w), Height(M, w)
            For n1 As Integer = 0 To M
                For n2 As Integer = 0 To w
                    data_calcEllipseParam(ox.K1(n1, n2), ef.K1(n1, n2), Width(n1, n2), Height(n1, n2))
                Next n2
            Next n1
        End If
        ShowMatrix(Width, 0)
        ShowMatrix(Height, 1)
    End Sub
    ''' <summary>
    ''' Each of the three arguments may be a single value or a matrix. data_calcEllipsoidParam is
    ''' called per element, with YX shown first and YZ second.
    ''' </summary>
    Private Sub EllipsoidParam(a As String, b As String, c As String)
        'x为长轴长，z为扁率，求y赤道半径
        'z为扁率，求y赤道半径
        Dim X() As Matrix = New Matrix(2) {}
        If Not GetMatrixFromVar(a, 1, X(0)) Then Exit Sub
        If Not GetMatrixFromVar(b, 2, X(1)) Then Exit Sub
        If Not GetMatrixFromVar(c, 3, X(2)) Then Exit Sub

        ' Expands single values to the shape of a matrix argument, keeping each argument in its
        ' own position. X(0) is then a matrix whenever any argument is one, and if X(1) is a single
        ' value then X(2) is too. The later branches rely on this.
        For k As Integer = 0 To 2
            If X(k).K1.Length = 1 Then
                For k2 As Integer = 0 To 2
                    If X(k2).K1.Length <> 1 Then
                        Dim temp As New Matrix
                        ReDim temp.K1(X(k2).K1.GetLength(0) - 1, X(k2).K1.GetLength(1) - 1)
                        For e1 As Integer = 0 To X(k2).K1.GetLength(0) - 1
                            For e2 As Integer = 0 To X(k2).K1.GetLength(1) - 1
                                temp.K1(e1, e2) = X(k).K1(0, 0)
                            Next e2
                        Next e1
                        temp.M = X(k2).K1.GetLength(0)
                        X(k) = temp
                        Exit For
                    End If
                Next k2
            End If
        Next k


        Dim Width As Double, height As Double
        Dim M As Integer, w As Integer
        Dim YZ(0, 0) As Double 'X,Z
        Dim YX(0, 0) As Double 'Z,X
        ' The shape comes from X(0), which after the expansion is a matrix whenever any argument
        ' was one.
        M = X(0).K1.GetLength(0)
        w = X(0).K1.Length / M

        If X(1).K1.Length <> 1 Then
            ' Or evaluates both sides, so either a count mismatch or a row mismatch aborts.
            If X(1).K1.Length <> X(0).K1.Length Or X(1).K1.GetLength(0) <> M Then
                DispContant("参数维数不匹配", False)
                Exit Sub
            End If

            If X(2).K1.Length <> 1 Then
                If X(2).K1.Length <> X(0).K1.Length Or X(2).K1.GetLength(0) <> M Then
                    DispContant("参数维数不匹配", False)
                    Exit Sub
                End If

                M = M - 1
                w = w - 1
                ReDim YZ(M, w), YX(M, w)
                For n1 As Integer = 0 To M
                    For n2 As Integer = 0 To w
                        data_calcEllipsoidParam(X(0).K1(n1, n2), X(1).K1(n1, n2), X(2).K1(n1, n2), YZ(n1, n2), YX(n1, n2))
                    Next n2
                Next n1

            Else
                height = X(2).K1(0, 0)
                M = M - 1
                w = w - 1
                ReDim YZ(M, w), YX(M, w)
                For n1 As Integer = 0 To M
                    For n2 As Integer = 0 To w
                        data_calcEllipsoidParam(X(0).K1(n1, n2), X(1).K1(n1, n2), height, YZ(n1, n2), YX(n1, n2))
                    Next n2
                Next n1
            End If
        Else
            ' Reached only when X(1) stayed a single value. After the expansion this means every
            ' argument was a single value, so M and w are 1 and the results are 1x1.
            Width = X(1).K1(0, 0)
            height = X(2).K1(0, 0)
            M = M - 1
            w = w - 1
            ReDim YZ(M, w), YX(M, w)
            For n1 As Integer = 0 To M
                For n2 As Integer = 0 To w
                    data_calcEllipsoidParam(X(0).K1(n1, n2), Width, height, YZ(n1, n2), YX(n1, n2))
                Next n2
            Next n1
        End If

        ShowMatrix(YX, 0)
        ShowMatrix(YZ, 1)
    End Sub
    ''' <summary>
    ''' Takes six equation coefficients. The input and output arrays are passed through their first
    ''' elements, and the sizes fixed here are 2x2 for c, 2x1 for z and 1x2 for d. A return of 0
    ''' rejects the coefficients as not an ellipse, and nothing is shown. Otherwise d, c and z are
    ''' shown in that order.
    ''' </summary>
    Private Sub EllipseNorm(x As String)
        Dim X1 As Matrix = Nothing
        If Not GetMatrixFromVar(x, 1, X1) Then Exit Sub
        If X1.K1.Length <> 6 Then DispContant("矩阵变量元素个数必须为6", False) : Exit Sub
        Dim c(1, 1) As Double
        Dim z(1, 0) As Double
        Dim d(0, 1) As Double
        If data_normEllipse(X1.K1(0, 0), c(0, 0), z(0, 0), d(0, 0)) = 0 Then DispContant("当前参数不是一个椭圆方程", False) : Exit Sub
        ShowMatrix(d, 0)
        ShowMatrix(c, 1)
        ShowMatrix(z, 2)
    End Sub
    ''' <summary>
    ''' Same flow as EllipseNorm for ten coefficients, with a 3x3 c, a 3x1 z and a 1x3 d. A return
    ''' of 0 rejects the input as not an ellipsoid.
    ''' </summary>
    Private Sub EllipsoidNorm(x As String)
        Dim X1 As Matrix = Nothing
        If Not GetMatrixFromVar(x, 1, X1) Then Exit Sub
        If X1.K1.Length <> 10 Then DispContant("矩阵变量元素个数必须为10", False) : Exit Sub
        Dim c(2, 2) As Double
        Dim z(2, 0) As Double
        Dim d(0, 2) As Double
        If data_normEllipsoid(X1.K1(0, 0), c(0, 0), z(0, 0), d(0, 0)) = 0 Then DispContant("当前参数不是一个椭球方程", False) : Exit Sub
        ShowMatrix(d, 0)
        ShowMatrix(c, 1)
        ShowMatrix(z, 2)
    End Sub
    ''' <summary>
    ''' Only total element counts are compared, so a 1x6 and a 2x3 argument are accepted and paired
    ''' in storage order. data_fitEllipse receives the point count and fills the six entries of res
    ''' from its first element; its return value is shown second.
    ''' </summary>
    Private Sub EllipseFit(x As String, y As String)
        Dim X1 As Matrix = Nothing, Y1 As Matrix = Nothing
        If Not GetMatrixFromVar(x, 1, X1) Then Exit Sub
        If Not GetMatrixFromVar(y, 2, Y1) Then Exit Sub
        If X1.K1.Length <> Y1.K1.Length Then DispContant("第1、2个参数维度不匹配", False) : Exit Sub
        Dim res(5) As Double
        Dim sigma As Double = data_fitEllipse(X1.K1(0, 0), Y1.K1(0, 0), X1.K1.Length, res(0))
        '椭圆的六个参数
        ShowMatrix(res, 0)
        ShowMatrix(sigma, 1)
    End Sub
    ''' <summary>
    ''' Same flow as EllipseFit in three dimensions, with ten result coefficients. All three element
    ''' counts must agree.
    ''' </summary>
    Sub EllipsoidFit(x As String, y As String, z As String)
        Dim X1 As Matrix = Nothing, Y1 As Matrix = Nothing, Z1 As Matrix = Nothing
        If Not GetMatrixFromVar(x, 1, X1) Then Exit Sub
        If Not GetMatrixFromVar(y, 2, Y1) Then Exit Sub
        If Not GetMatrixFromVar(z, 3, Z1) Then Exit Sub
        If X1.K1.Length <> Y1.K1.Length Then DispContant("第1、2个参数维度不匹配", False) : Exit Sub
        If Z1.K1.Length <> Y1.K1.Length Then DispContant("第2、3个参数维度不匹配", False) : Exit Sub
        Dim res(9) As Double
        Dim sigma As Double = data_fitEllipsoid(X1.K1(0, 0), Y1.K1(0, 0), Z1.K1(0, 0), X1.K1.Length, res(0))
        ShowMatrix(res, 0)
        ShowMatrix(sigma, 1)
    End Sub
    ''' <summary>
    ''' Substitutes numbers for named variables in the expression text f. If f or var names a symbol
    ''' variable, its first stored value is used instead. var is a comma-separated name list, and
    ''' varReplace is either a matrix whose elements pair with the names in row-major order or one
    ''' number applied to every name.
    ''' </summary>
    Private Sub ReplaceValue(f As String, var As String, varReplace As String)
        Dim num As Integer = GetSymIndex(f)
        If num <> -1 Then f = SymValue_(num).ArryValue.Item(0)
        num = GetSymIndex(var)
        If num <> -1 Then var = SymValue_(num).ArryValue.Item(0)

        Dim sp() As String = var.Split(","c)
        Dim t As Integer, r As Integer
        Dim t1 As Integer

        t = sp.Length - 1

        num = GetMathIndex(varReplace)
        Dim A As Matrix
        If num = -1 Then
            Dim con As Double
            Try
                ' Implicit string-to-Double conversion; a non-numeric string throws and is
                ' reported as a bad third argument.
                con = varReplace
            Catch ex As Exception
                DispContant("第3个参数有误", False)
                Exit Sub
            End Try
            A = New Matrix
            ReDim A.K1(0, t)
            A.M = 1
            For num = 0 To t
                A.K1(0, num) = con
            Next num
        Else
            A = Math1(num)
            If A.K1.Length <> t + 1 Then
                DispContant("第2、3个参数不对应", False)
                Exit Sub
            End If
        End If

        ' The outer For bound r is evaluated once when the loop starts, so reusing r as the inner
        ' counter does not change the row count.
        r = A.M - 1
        t1 = A.K1.Length \ A.M - 1

        num = 0
        Try
            For t = 0 To r
                For r = 0 To t1
                    var = A.K1(t, r).ToString
                    '对负数要加以处理
                    If A.K1(t, r) >= 0 Then
                        ' Names are matched on word boundaries, so a name "a" leaves "ab"
                        ' untouched.
                        f = RegReplace(f, "\b" & sp(num) & "\b", var)
                    Else
                        ' A negative value is inserted in stages so that no "--" or "+-" appears.
                        ' With name a and value -2, "x-a" becomes "x+2" and "x+a" becomes "x-2".
                        ' Both "a*x" and "x^a" get "(-2)", and any remaining standalone a becomes
                        ' -2.
                        var = "(" & var & ")"
                        f = RegReplace(f, "-" & sp(num) & "\b", "+" & Math.Abs(A.K1(t, r)).ToString)
                        f = RegReplace(f, "\+" & sp(num) & "\b", A.K1(t, r).ToString)
                        f = RegReplace(f, "\b" & sp(num) & "(?=[\*\/\^\\])", var)
                        f = RegReplace(f, "(?<=[\*\/\^\\])" & sp(num) & "\b", var)

                        f = RegReplace(f, "\b" & sp(num) & "\b", A.K1(t, r).ToString)
                    End If
                    num = num + 1
                Next r
            Next t
        Catch ex As Exception
            ' Any exception raised during substitution is reported against the names argument, and
            ' f is left unshown.
            DispContant("第2个参数有误", False)
            Exit Sub
        End Try

        ShowSym(f, 0)
    End Sub
End Class
