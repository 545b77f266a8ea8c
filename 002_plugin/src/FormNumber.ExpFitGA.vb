' Turns the string arguments of two fitting commands into numeric arrays taken from the shared
' matrix store Math1 or parsed as literals, checks them, and passes them to routines in
' Run_Function. ExpFitGA resolves the X and Y data, then the term count, then six per-term arrays
' (two starting-value arrays and four bound arrays), then three scalar settings, and displays five
' results in output slots 0 to 4. CylindFit flattens three equal-sized matrices, calls
' Run_Function.CylindricalSurfaceFit, and shows the coefficients. When a second output name
' exists, it also stores a unit-length vector built from those coefficients, together with the
' returned value. Every argument error calls DispContant and leaves the method before any fitting
' runs.
Imports System.Math
Imports System.Threading.Thread
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
#Region "定义全局变量"
    '定义全局变量,用于存放矩阵数据,记录矩阵的个数,也用于存放其他数据
    ' 存放表达式或函数
#End Region

#Region "GA拟合"
    '变量作为中间变量,增减参数方便调控
    Public Sub ExpFitGA(ByVal x1 As String, ByVal y1 As String, ByVal n0 As String, ByVal b01 As String, ByVal c01 As String, ByVal b_max1 As String, ByVal b_min1 As String, ByVal c_max1 As String, ByVal c_min1 As String, ByVal nbird1 As String, ByVal loopSum1 As String, ByVal error_1 As String)
        Dim i1 As Integer
        Dim i2 As Integer, j As Integer, i As Integer, n1 As Integer
        Dim Xdata(0) As Double
        Dim Ydata(0, 0) As Double, X12(0) As Double
        Dim b0(0) As Double, c0(0) As Double, B_max(0) As Double, B_min(0) As Double, C_min(0) As Double, C_max(0) As Double
        Dim error0 As Double, b00 As Double
        Dim bc As Double
        Dim loopSum As Integer, n As Integer
        ' Seeded from the tick count, so the default starting values are different on each run.
        Dim ra As Random = New Random(Environment.TickCount)
        ' GetMathIndex gives -1 when the string names no matrix variable, and that -1 is the test
        ' used for every argument below.
        i1 = GetMathIndex(x1)
        If i1 = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        Xdata = CopyArry2DTo1D(Math1(i1).K1)
        i1 = GetMathIndex(y1)
        If i1 = -1 Then DispContant("第2个参数必须为矩阵变量", False) : Exit Sub
        ' Only total element counts are compared, so a 2x3 Y matrix is accepted against 6 X
        ' values.
        If Math1(i1).K1.Length <> Xdata.Length Then DispContant("第1、2个矩阵变量维数不一致", False) : Exit Sub
        ' A Y matrix whose row count equals the number of points is used as it is; any other shape
        ' is copied row by row into one column, so a 1x5 row becomes a 5x1 column.
        If Math1(i1).m = Xdata.Length Then
            Ydata = Math1(i1).K1
        Else
            Dim m1 As Integer = Math1(i1).m - 1
            n1 = Math1(i1).K1.Length \ Math1(i1).m - 1
            ReDim Ydata(Xdata.Length - 1, 0)
            i = 0
            For i2 = 0 To m1
                For j = 0 To n1
                    Ydata(i, 0) = Math1(i1).K1(i2, j)
                    i += 1
                Next
            Next
        End If
        ' The third argument is the number of terms: empty means 1, and a value below 1 or one
        ' that cannot be converted stops the command.
        If n0 = "" Then
            n = 1
        Else
            n0 = getSymMatrix(n0)
            Try
                n = CInt(n0)
                If n < 1 Then DispContant("第3个参数有误", False) : Exit Sub
            Catch ex As Exception
                DispContant("第3个参数有误", False) : Exit Sub
            End Try
        End If
        ' From here on n is the upper index, not the count, so an input of "3" gives n = 2 and
        ' arrays of three elements.
        n = n - 1
        ReDim b0(n), c0(n), B_max(n), B_min(n), C_min(n), C_max(n)
        ' X12 is sized here so that its Length can act as the required element count in the
        ' dimension checks below.
        ReDim X12(n)
        ' All six per-term arrays follow one rule: a name of a 1x1 matrix is spread to every term,
        ' a name of a matrix with n+1 elements is copied row-major, any other non-empty text is
        ' parsed as a number and spread, and an empty string uses a default.
        If b01 <> "" Then
            i1 = GetMathIndex(b01)
            If i1 <> -1 Then
                If Math1(i1).K1.Length = 1 Then
                    b00 = Math1(i1).K1(0, 0)
                    For i = 0 To n
                        b0(i) = b00
                    Next
                Else
                    ' For a multi-element matrix, the element count must equal the number of terms
                    ' whatever its shape, so a 3x1 or a 1x3 matrix both fit n = 2.
                    If Math1(i1).K1.Length <> X12.Length Then DispContant("第4个参数维数与第3个参数不对应", False) : Exit Sub
                    Dim m1 As Integer = Math1(i1).m - 1
                    n1 = Math1(i1).K1.Length \ Math1(i1).m - 1
                    i = 0
                    For i2 = 0 To m1
                        For j = 0 To n1
                            b0(i) = Math1(i1).K1(i2, j)
                            i += 1
                        Next
                    Next
                End If
            Else
                ' The branch is reached only when the text is not a matrix name; for example,
                ' "0.5" sets every b0 entry to 0.5.
                Try
                    b00 = CDbl(b01)
                Catch ex As Exception
                    DispContant("第4个参数有误", False) : Exit Sub
                End Try
                For i = 0 To n
                    b0(i) = b00
                Next
            End If
        Else
            For i = 0 To n
                ' With no starting value given, each term begins at a separate random value in [0,
                ' 3).
                b0(i) = ra.NextDouble * 3
            Next
        End If
        If c01 <> "" Then
            i1 = GetMathIndex(c01)
            If i1 <> -1 Then
                If Math1(i1).K1.Length = 1 Then
                    b00 = Math1(i1).K1(0, 0)
                    For i = 0 To n
                        c0(i) = b00
                    Next
                Else
                    If Math1(i1).K1.Length <> X12.Length Then DispContant("第5个参数维数与第3个参数不对应", False) : Exit Sub
                    Dim m1 As Integer = Math1(i1).m - 1
                    n1 = Math1(i1).K1.Length \ Math1(i1).m - 1
                    i = 0
                    For i2 = 0 To m1
                        For j = 0 To n1
                            c0(i) = Math1(i1).K1(i2, j)
                            i += 1
                        Next
                    Next
                End If
            Else
                Try
                    b00 = CDbl(c01)
                Catch ex As Exception
                    DispContant("第5个参数有误", False) : Exit Sub
                End Try
                For i = 0 To n
                    c0(i) = b00
                Next
            End If
        Else
            For i = 0 To n
                c0(i) = ra.NextDouble * 3
            Next
        End If
        If b_max1 <> "" Then
            i1 = GetMathIndex(b_max1)
            If i1 <> -1 Then
                If Math1(i1).K1.Length = 1 Then
                    b00 = Math1(i1).K1(0, 0)
                    For i = 0 To n
                        B_max(i) = b00
                    Next
                Else
                    If Math1(i1).K1.Length <> X12.Length Then DispContant("第6个参数维数与第3个参数不对应", False) : Exit Sub
                    Dim m1 As Integer = Math1(i1).m - 1
                    n1 = Math1(i1).K1.Length \ Math1(i1).m - 1

                    i = 0
                    For i2 = 0 To m1
                        For j = 0 To n1
                            B_max(i) = Math1(i1).K1(i2, j)
                            i += 1
                        Next
                    Next
                End If
            Else
                Try
                    b00 = CDbl(b_max1)
                Catch ex As Exception
                    DispContant("第6个参数有误", False) : Exit Sub
                End Try
                For i = 0 To n
                    B_max(i) = b00
                Next
            End If
        Else
            ' The default range for both the b and c bounds is -100 to 100.
            For i = 0 To n
                B_max(i) = 100
            Next
        End If
        If b_min1 <> "" Then
            i1 = GetMathIndex(b_min1)
            If i1 <> -1 Then
                If Math1(i1).K1.Length = 1 Then
                    b00 = Math1(i1).K1(0, 0)
                    For i = 0 To n
                        B_min(i) = b00
                    Next
                Else
                    If Math1(i1).K1.Length <> X12.Length Then DispContant("第7个参数维数与第3个参数不对应", False) : Exit Sub
                    Dim m1 As Integer = Math1(i1).m - 1
                    n1 = Math1(i1).K1.Length \ Math1(i1).m - 1
                    i = 0
                    For i2 = 0 To m1
                        For j = 0 To n1
                            B_min(i) = Math1(i1).K1(i2, j)
                            i += 1
                        Next
                    Next
                End If
            Else
                Try
                    b00 = CDbl(b_min1)
                Catch ex As Exception
                    DispContant("第7个参数有误", False) : Exit Sub
                End Try
                For i = 0 To n
                    B_min(i) = b00
                Next
            End If
        Else
            For i = 0 To n
                B_min(i) = -100
            Next
        End If
        If c_max1 <> "" Then
            i1 = GetMathIndex(c_max1)
            If i1 <> -1 Then
                If Math1(i1).K1.Length = 1 Then
                    b00 = Math1(i1).K1(0, 0)
                    For i = 0 To n
                        C_max(i) = b00
                    Next
                Else
                    If Math1(i1).K1.Length <> X12.Length Then DispContant("第8个参数维数与第3个参数不对应", False) : Exit Sub
                    Dim m1 As Integer = Math1(i1).m - 1
                    n1 = Math1(i1).K1.Length \ Math1(i1).m - 1
                    i = 0
                    For i2 = 0 To m1
                        For j = 0 To n1
                            C_max(i) = Math1(i1).K1(i2, j)
                            i += 1
                        Next
                    Next

                End If
            Else
                Try
                    b00 = CDbl(c_max1)
                Catch ex As Exception
                    DispContant("第8个参数有误", False) : Exit Sub
                End Try
                For i = 0 To n
                    C_max(i) = b00
                Next
            End If
        Else
            For i = 0 To n
                C_max(i) = 100
            Next
        End If
        If c_min1 <> "" Then
            i1 = GetMathIndex(c_min1)
            If i1 <> -1 Then
                If Math1(i1).K1.Length = 1 Then
                    b00 = Math1(i1).K1(0, 0)
                    For i = 0 To n
                        C_min(i) = b00
                    Next
                Else
                    If Math1(i1).K1.Length <> X12.Length Then DispContant("第9个参数维数与第3个参数不对应", False) : Exit Sub
                    Dim m1 As Integer = Math1(i1).m - 1
                    n1 = Math1(i1).K1.Length \ Math1(i1).m - 1
                    i = 0
                    For i2 = 0 To m1
                        For j = 0 To n1
                            C_min(i) = Math1(i1).K1(i2, j)
                            i += 1
                        Next
                    Next
                End If
            Else
                Try
                    b00 = CDbl(c_min1)
                Catch ex As Exception
                    DispContant("第9个参数有误", False) : Exit Sub
                End Try
                For i = 0 To n
                    C_min(i) = b00
                Next
            End If
        Else
            For i = 0 To n
                C_min(i) = -100
            Next
        End If
        ' The loop counter i is reused from here to carry the population count into the fifth
        ' argument of Run_Function.ExpFitGA, so nothing may change i before that call. A negative
        ' value or text that cannot be converted gives 200, while 0 is passed through as it is.
        If nbird1 <> "" Then
            nbird1 = getSymMatrix(nbird1)
            Try
                i = CInt(nbird1)
                If i < 0 Then i = 200
            Catch ex As Exception
                i = 200
            End Try
        Else
            i = 200
        End If
        If loopSum1 <> "" Then
            loopSum1 = getSymMatrix(loopSum1)
            Try
                ' Converting through CDbl first accepts text such as "2.5e3", which gives 2500.
                ' CInt then rounds a value ending in .5 to the nearest even integer, and a value
                ' that cannot be converted falls back to 3000.
                loopSum = CInt(CDbl(loopSum1))
            Catch ex As Exception
                loopSum = 3000
            End Try
        Else
            loopSum = 3000
        End If
        If error_1 <> "" Then
            error_1 = getSymMatrix(error_1)
            Try
                error0 = CDbl(error_1)
            Catch ex As Exception
                ' The tolerance falls back to 1e-16 when the text cannot be converted or is empty.
                error0 = 0.0000000000000001
            End Try
        Else
            error0 = 0.0000000000000001
        End If
        '无返回值
        Run_Function.ExpFitGA(Xdata, Ydata, loopSum, error0, i, b0, B_max, B_min, c0, C_max, C_min, bc, X12)
        ' The slots are 0 bc, 1 X12, 2 b0, 3 c0 and 4 error0, so the displayed values are the
        ' contents of these variables after the call.
        ShowMatrix(bc, 0)
        ShowMatrixByRow(X12, 1)
        ShowMatrixByRow(b0, 2)
        ShowMatrixByRow(c0, 3)
        ShowMatrix(error0, 4)
    End Sub
    ''' <summary>
    ''' All three arguments must name matrix variables with the same total element count; their
    ''' shapes may differ, because each one is flattened to a single array.
    ''' </summary>
    Public Sub CylindFit(ByVal x As String, ByVal y As String, ByVal z As String)
        Dim i1 As Integer
        Dim X1(0) As Double, Y1(0) As Double, Z1(0) As Double, abc(0, 0) As Double
        Dim M_X, m_y, m_z As Matrix
        Dim varC As Double
        i1 = GetMathIndex(x)
        If i1 = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        M_X = Math1(i1)
        i1 = GetMathIndex(y)
        If i1 = -1 Then DispContant("第2个参数必须为矩阵变量", False) : Exit Sub
        m_y = Math1(i1)
        ' As in ExpFitGA, only element counts are compared, and the z check below is against y, so
        ' all three counts must be equal.
        If M_X.K1.Length <> m_y.K1.Length Then DispContant("第1、2个矩阵变量维数不对应", False) : Exit Sub
        i1 = GetMathIndex(z)
        If i1 = -1 Then DispContant("第3个参数必须为矩阵变量", False) : Exit Sub
        m_z = Math1(i1)
        If m_z.K1.Length <> m_y.K1.Length Then DispContant("第2、3个矩阵变量维数不对应", False) : Exit Sub
        X1 = CopyArry2DTo1D(M_X.K1)
        Y1 = CopyArry2DTo1D(m_y.K1)
        Z1 = CopyArry2DTo1D(m_z.K1)
        '函数定义的返回值
        Dim R As Double = Run_Function.CylindricalSurfaceFit(X1, Y1, Z1, abc)
        ShowMatrix(abc, 0)
        ' The extra vector and R are produced only when more than one output name exists; with a
        ' single name, only abc is displayed.
        If Names.Length > 1 Then
            i1 = MathIndex(Names(1))
            Math1(i1).m = 1
            ReDim Math1(i1).K1(0, 2)
            ' The vector is (a, c, 1) scaled by 1/sqrt(a²+c²+1), which gives it length 1. For
            ' example, a = 1 and c = 1 give a sum of 3, varC ≈ 0.577 and a vector of (0.577,
            ' 0.577, 0.577). The middle coefficient abc(0, 1) is not used.
            varC = abc(0, 0) ^ 2 + abc(0, 2) ^ 2 + 1
            varC = Math.Sqrt(1 / varC)
            ' The target matrix is resized to 1x3 just above, so any earlier contents of that
            ' variable are discarded.
            Math1(i1).K1(0, 2) = varC
            Math1(i1).K1(0, 0) = abc(0, 0) * varC
            Math1(i1).K1(0, 1) = abc(0, 2) * varC
            显示矩阵(Math1(i1).K1, 1, i1)
            ' R goes to slot 2, after abc in slot 0 and the vector in slot 1.
            ShowMatrix(R, 2)
        End If
    End Sub
#End Region

End Class
