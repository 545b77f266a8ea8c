' Implements FormNumber command handlers that turn text arguments into matrices, numbers or stored
' objects through the GetMatrixFromVar and GetDoubleFromVar family of helpers. They evaluate those
' values elementwise or through native routines and pass the results to ShowMatrix, ShowObject or
' ShowLatex. The special functions (hypergeometric, Whittaker, Wright Bessel) and the definite
' integrals let scalar arguments broadcast against one shared matrix shape. The piecewise
' polynomial commands store a ClassByPiecewisePoly through ShowObject, and later commands read it
' back with GetObjFromVar, so the object must be created before it is evaluated. On bad input a
' method reports through DispContant or a parsing helper and returns without showing a result;
' several menu handlers open other forms and give them this form as vMain.
Imports System.Runtime.InteropServices
Imports TalteVio
Imports plugin.ClassPiecewisePolynomialFit
Imports plugin.ExportClass
Imports plugin.ModuleFun
Imports plugin.Moudle_Expression_Matlab
Imports plugin.ClassStockData
Imports plugin.ModuleExportClass
Imports plugin.ModuleExportFun

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Evaluates the function chosen by tp once per element. Each argument is a scalar or a matrix,
    ''' and all matrix arguments must share the row count L and the total size L*n; scalars
    ''' broadcast. Example for 0F1 with var = {"2", "[1 2;3 4]"}: argument 0 is a scalar, so p(0)=2,
    ''' and argument 1 sets L=2, n=2. The result is 2x2 with ddd(i,j) = 0F1(2, element(i,j)). For
    ''' mFn, arguments 0 and 1 are coefficient lists and argument 2 holds the evaluation points.
    ''' </summary>
    Sub HypergeometricFun(ByRef var As String(), tp As CalFunType_E)
        Dim m(var.Length - 1) As Matrix
        Dim p(var.Length - 1) As Double
        Dim L, n As Integer
        L = 0
        n = 0
        For i = 0 To var.Length - 1
            ' For mFn an empty coefficient list (argument 0 or 1) is skipped, so its m(i) stays
            ' Nothing and is treated as zero coefficients further down. The points argument, index
            ' 2, is never skipped.
            If var(i) = "" AndAlso tp = CalFunType_E.Hypergeometric_mFn_E AndAlso i <> 2 Then Continue For
            ' Passes the 1-based argument position along with the text.
            If GetMatrixFromVar(var(i), i + 1, m(i)) = False Then Return
            ' For mFn the coefficient lists are not shape-checked here; only their first element
            ' goes into p, and the whole matrix is read later through m(0) and m(1).
            If m(i).K1.Length = 1 OrElse (tp = CalFunType_E.Hypergeometric_mFn_E AndAlso i <> 2) Then
                p(i) = m(i).K1(0, 0)
            Else
                ' The first non-scalar argument fixes the shape, and each later one must match
                ' both its row count and its element count.
                If L = 0 Then
                    L = m(i).K1.GetLength(0)
                    n = m(i).K1.Length \ L
                Else
                    If L <> m(i).K1.GetLength(0) OrElse L * n <> m(i).K1.Length Then
                        DispContant("参数维度不一致")
                        Return
                    End If
                End If
            End If
        Next

        ' Turns the counts into upper bounds for ReDim and the loops. If every argument is a
        ' scalar, L and n stay 0 and the result is 1x1.
        If L <> 0 Then
            L = L - 1
            n = n - 1
        End If

        Dim ddd(0, 0) As Double
        ReDim ddd(L, n)
        Select Case tp
            Case CalFunType_E.Hypergeometric0F1_E
                For i = 0 To L
                    For j = 0 To n
                        For k = 0 To 1
                            ' Only matrix arguments are reloaded for each element; a scalar p(k)
                            ' keeps the value it got in the first loop.
                            If m(k).K1.Length <> 1 Then
                                p(k) = m(k).K1(i, j)
                            End If
                        Next
                        ddd(i, j) = math_Hypergeometric0F1(p(0), p(1))
                    Next
                Next
            Case CalFunType_E.Hypergeometric1F1_E
                For i = 0 To L
                    For j = 0 To n
                        For k = 0 To 2
                            If m(k).K1.Length <> 1 Then
                                p(k) = m(k).K1(i, j)
                            End If
                        Next
                        ddd(i, j) = math_Hypergeometric1F1(p(0), p(1), p(2))
                    Next
                Next
            Case CalFunType_E.Hypergeometric2F1_E
                For i = 0 To L
                    For j = 0 To n
                        For k = 0 To 3
                            If m(k).K1.Length <> 1 Then
                                p(k) = m(k).K1(i, j)
                            End If
                        Next
                        ddd(i, j) = math_Hypergeometric2F1(p(0), p(1), p(2), p(3))
                    Next
                Next
            Case CalFunType_E.HypergeometricU_E
                For i = 0 To L
                    For j = 0 To n
                        For k = 0 To 2
                            If m(k).K1.Length <> 1 Then
                                p(k) = m(k).K1(i, j)
                            End If
                        Next
                        ddd(i, j) = math_hypergeometricU(p(0), p(1), p(2))
                    Next
                Next
            Case CalFunType_E.WhittakerM_E
                For i = 0 To L
                    For j = 0 To n
                        For k = 0 To 2
                            If m(k).K1.Length <> 1 Then
                                p(k) = m(k).K1(i, j)
                            End If
                        Next
                        ddd(i, j) = math_whittakerM(p(0), p(1), p(2))
                    Next
                Next
            Case CalFunType_E.WhittakerW_E
                For i = 0 To L
                    For j = 0 To n
                        For k = 0 To 2
                            If m(k).K1.Length <> 1 Then
                                p(k) = m(k).K1(i, j)
                            End If
                        Next
                        ddd(i, j) = math_whittakerW(p(0), p(1), p(2))
                    Next
                Next
            Case CalFunType_E.WrightBessel_E
                For i = 0 To L
                    For j = 0 To n
                        For k = 0 To 2
                            If m(k).K1.Length <> 1 Then
                                p(k) = m(k).K1(i, j)
                            End If
                        Next
                        ddd(i, j) = math_wrightBessel(p(0), p(1), p(2))
                    Next
                Next
            Case CalFunType_E.Hypergeometric_mFn_E
                ' mFn takes its output shape from the points matrix alone, because the coefficient
                ' matrices were never included in the shape check.
                L = m(2).K1.GetLength(0)
                n = m(2).K1.Length \ L - 1
                L = L - 1
                ReDim ddd(L, n)
                Dim a0 As Integer
                Dim a1 As Integer
                Dim cof0(0, 0) As Double
                Dim cof1(0, 0) As Double
                ' A missing list is passed with count 0 and a dummy 1x1 array, so the reference to
                ' cof0(0, 0) or cof1(0, 0) below still exists.
                If m(0) Is Nothing Then
                    a0 = 0
                Else
                    a0 = m(0).K1.Length
                    cof0 = m(0).K1
                End If
                If m(1) Is Nothing Then
                    a1 = 0
                Else
                    a1 = m(1).K1.Length
                    cof1 = m(1).K1
                End If
                For i = 0 To L
                    For j = 0 To n
                        ' Each coefficient array is handed over as its first element together with
                        ' its element count, a0 or a1.
                        ddd(i, j) = math_Hypergeometric_mFn(cof0(0, 0), a0, cof1(0, 0), a1, m(2).K1(i, j))
                    Next
                Next
        End Select


        ShowMatrix(ddd)

    End Sub

    ''' <summary>
    ''' Opens FormRegFile without blocking and copies TopMost, so the new form is not hidden behind
    ''' this one when this form stays on top.
    ''' </summary>
    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        Dim form As New FormRegFile
        form.TopMost = Me.TopMost
        form.Show()
    End Sub

    ''' <summary>
    ''' Solves a Volterra integral equation from the symbolic matrices f and g, the lower limit a
    ''' (argument 3) and the evaluation points x (argument 4). The result p has the shape of x, and
    ''' the native solver fills it from the first elements of x and p plus the element count.
    ''' </summary>
    Private Sub IntegralEquByVolterra(f As String, g As String, a As String, x As String)
        Dim sm As ClassSymMatrix
        sm = GetSymMatrix2D(f, True)
        If sm Is Nothing Then Return
        Dim g0 As ClassSymMatrix
        g0 = GetSymMatrix2D(g, True)
        If g0 Is Nothing Then Return
        Dim d0 As Double
        If GetDoubleFromStr(a, d0, , 3) = False Then Return
        Dim m0 As Matrix
        m0 = Nothing
        If GetMatrixFromVar(x, 4, m0) = False Then Return
        Dim p(0, 0) As Double
        ' Rows come from GetLength(0) and columns from Length divided by rows; the division is
        ' exact because Length is a multiple of the row count.
        ReDim p(m0.K1.GetLength(0) - 1, m0.K1.Length / m0.K1.GetLength(0) - 1)
        sym_integralEquByVolterra(sm.ptr, g0.ptr, d0, m0.K1(0, 0), p(0, 0), m0.K1.Length)
        ShowMatrix(p)
    End Sub


    ''' <summary>
    ''' Same flow as the Volterra case, with both limits a and b. The solver's return value q is
    ''' shown as a second output after the solution matrix.
    ''' </summary>
    Private Sub IntegralEquByFredholm(f As String, g As String, a As String, b As String, x As String)
        Dim sm As ClassSymMatrix
        sm = GetSymMatrix2D(f, True)
        If sm Is Nothing Then Return
        Dim g0 As ClassSymMatrix
        g0 = GetSymMatrix2D(g, True)
        If g0 Is Nothing Then Return
        Dim da, db As Double
        ' Or, unlike OrElse, evaluates both parses even when the first one fails.
        If GetDoubleFromStr(a, da, , 3) = False Or GetDoubleFromStr(b, db, , 4) = False Then Return
        Dim m0 As Matrix
        m0 = Nothing
        If GetMatrixFromVar(x, 5, m0) = False Then Return
        Dim p(0, 0) As Double
        ReDim p(m0.K1.GetLength(0) - 1, m0.K1.Length / m0.K1.GetLength(0) - 1)
        Dim q As Double
        q = sym_integralEquByFredholm(sm.ptr, g0.ptr, da, db, m0.K1(0, 0), p(0, 0), m0.K1.Length)
        ShowMatrix(p)
        ShowMatrix(q, 1)
    End Sub
    ''' <summary>
    ''' Computes a definite integral of the symbolic var(0). With three arguments the variable is
    ''' "x" and var(1), var(2) are the limits. Otherwise var(1) names the variable (empty means "x")
    ''' and var(2), var(3) are the limits. A limit may be "inf", "-inf" or a matrix, and a scalar
    ''' limit broadcasts against a matrix one.
    ''' </summary>
    Sub IntegralFun1D(var As String())
        Dim sm As ClassSymMatrix = GetSymMatrix2D(var(0), True)
        If sm Is Nothing Then Return
        Dim str As String
        Dim p As Integer = 1
        If var.Length = 3 Then
            str = "x"
        Else
            p = 2
            str = var(1)
            If str = "" Then
                str = "x"
            End If
        End If

        Dim m0 As Matrix
        Dim m1 As Matrix
        Dim L0 As Integer = 1
        Dim L1 As Integer = 1
        m0 = Nothing
        m1 = Nothing

        ' Infinite limits skip parsing and are written straight into K1(0, 0) of a new Matrix.
        If var(p) = "inf" Then
            m0 = New Matrix
            m0.K1(0, 0) = Double.PositiveInfinity
        ElseIf var(p) = "-inf" Then
            m0 = New Matrix
            m0.K1(0, 0) = Double.NegativeInfinity
        Else
            If GetMatrixFromVar(var(p), p + 1, m0) = False Then Return
        End If
        p = p + 1
        If var(p) = "inf" Then
            m1 = New Matrix
            m1.K1(0, 0) = Double.PositiveInfinity
        ElseIf var(p) = "-inf" Then
            m1 = New Matrix
            m1.K1(0, 0) = Double.NegativeInfinity
        Else
            If GetMatrixFromVar(var(p), p + 1, m1) = False Then Return
        End If
        ' If both limits are matrices they must match in element count and row count m. Otherwise
        ' the shape comes from whichever limit is a matrix, and with two scalars the last branch
        ' takes m1's 1x1 shape.
        If m0.K1.Length <> 1 AndAlso m1.K1.Length <> 1 Then
            If m0.K1.Length <> m1.K1.Length OrElse m0.m <> m1.m Then
                DispContant("最后两个变量维度不匹配")
                Return
            End If
            L0 = m0.m
            L1 = m0.K1.Length \ L0
        ElseIf m0.K1.Length <> 1 Then
            L0 = m0.m
            L1 = m0.K1.Length \ L0
        Else
            L0 = m1.m
            L1 = m1.K1.Length \ L0
        End If

        Dim cof(0, 0) As Double
        L0 = L0 - 1
        L1 = L1 - 1
        ReDim cof(L0, L1)
        Dim ss(0, 0) As Double
        Dim isOK As Boolean

        ' The three branches mirror the broadcast: scalar lower limit, scalar upper limit, or both
        ' limits taken elementwise. Integral1D returns a matrix and only its (0, 0) entry is kept.
        If m0.K1.Length = 1 Then
            For i = 0 To L0
                For j = 0 To L1
                    ss = sm.Integral1D(str, m0.K1(0, 0), m1.K1(i, j))
                    cof(i, j) = ss(0, 0)
                Next
            Next
        ElseIf m1.K1.Length = 1 Then
            For i = 0 To L0
                For j = 0 To L1
                    ss = sm.Integral1D(str, m0.K1(i, j), m1.K1(0, 0))
                    cof(i, j) = ss(0, 0)
                Next
            Next
        Else
            For i = 0 To L0
                For j = 0 To L1
                    ss = sm.Integral1D(str, m0.K1(i, j), m1.K1(i, j))
                    cof(i, j) = ss(0, 0)
                Next
            Next
        End If
        isOK = True
        ' NaN means the integrand left the reals on the interval, and values above 1e200 are
        ' treated as divergent. A scalar result stops at the first such problem; a matrix result
        ' reports every bad element and is then not displayed.
        If cof.Length = 1 Then
            If Double.IsNaN(cof(0, 0)) Then
                DispContant("积分出现NAN,检查积分区间在对应函数里是否在实数范围内")
                Return
            End If
            If cof(0, 0) > 1.0E+200 Then
                DispContant("当前积分发散")
                Return
            End If
        Else
            L0 = cof.GetLength(0)
            L1 = cof.Length / L0 - 1
            L0 = L0 - 1
            For i = 0 To L0
                For j = 0 To L1
                    Dim ss1 As String
                    If Double.IsNaN(cof(i, j)) Then
                        ss1 = "积分出现NAN,检查积分区间在对应函数里是否在实数范围内"
                    ElseIf cof(i, j) > 1.0E+200 Then
                        ss1 = "积分发散"
                    Else
                        Continue For
                    End If
                    isOK = False
                    ' For a single row or column the position is numbered linearly from 1; for
                    ' example, element (0,2) of a 1x3 result is 0*3+2+1 = 3. Other shapes report a
                    ' (row, column) pair counted from 1.
                    If L0 = 0 Or L1 = 0 Then
                        DispContant("第" + (i * (L1 + 1) + j + 1).ToString + "个函数" + ss1)
                    Else
                        DispContant("第(" + (i + 1).ToString + "," + (j + 1).ToString + ")个函数" + ss1)
                    End If
                Next
            Next
        End If

        If isOK Then
            ShowMatrix(cof)
        End If

    End Sub
    ''' <summary>
    ''' Runs TextTransLinusAndWin on files in the direction given by isUbuntuToWin and shows the
    ''' returned count. An empty s opens a multi-select dialog and shows the sum of the counts, or 0
    ''' on cancel. An existing file or directory path is processed directly. Any other s is looked
    ''' up as a variable whose ArryValue list holds candidate paths.
    ''' </summary>
    Private Sub TxtTransLinusAndWin(s As String, isUbuntuToWin As Boolean)
        Dim p As Integer
        If s = "" Then
            Dim openf As New OpenFileDialog
            openf.Filter = "*.*|*.*|*.txt|*.txt|*.cpp|*.cpp|*.h|*.h|*.hpp|*.hpp"
            openf.Multiselect = True
            Dim t As Integer = 0
            If openf.ShowDialog() = DialogResult.OK Then
                Dim ss = openf.FileNames
                ' The loop variable reuses the parameter s, which is no longer needed at this
                ' point.
                For Each s In ss
                    t = t + TextTransLinusAndWin(s, isUbuntuToWin)
                Next
                ShowMatrix(CDbl(t))
                Return
            End If
            ShowMatrix(CDbl(0), 0)
            Return
        End If

        If My.Computer.FileSystem.FileExists(s) Or My.Computer.FileSystem.DirectoryExists(s) Then
            ShowMatrix(CDbl(TextTransLinusAndWin(s, isUbuntuToWin)))
            Return
        End If

        p = GetSymIndex(s)
        If p = -1 Then
            ShowMatrix(CDbl(0), 0)
            Return
        End If

        ' Processes the first entry that names an existing file or directory and stops. An
        ' exception on any entry shows 0 instead.
        For k = 0 To SymValue_(p).ArryValue.Count - 1
            Try
                Dim fileName As String = SymValue_(p).ArryValue.Item(k)
                If My.Computer.FileSystem.FileExists(fileName) Or My.Computer.FileSystem.DirectoryExists(fileName) Then
                    ShowMatrix(CDbl(TextTransLinusAndWin(fileName, isUbuntuToWin)))
                    Return
                End If
            Catch ex As Exception
                ShowMatrix(CDbl(0), 0)
                Return
            End Try
        Next

        ShowMatrix(CDbl(0), 0)
    End Sub


    ''' <summary>
    ''' Requires f to be a symbolic matrix with exactly one column before the names are read.
    ''' </summary>
    Private Sub SolveODE45(f As String, xName As String, yName As String, x0 As String, y0 As String, x As String)
        Dim sm As ClassSymMatrix = GetSymMatrix2D(f, True)
        If sm Is Nothing Then Return
        If sm.colNum <> 1 Then
            DispContant("第1个参数的列数不为0")
            Return
        End If
        ' Both names are lowercased. yName is split on commas after its spaces are removed, so
        ' "Y1, y2" becomes {"y1","y2"}.
        xName = GetSymOnlyItem(xName).ToLower
        Dim yNames() As String = GetSymOnlyItem(yName).Replace(" ", "").ToLower.Split(",")

    End Sub
    ''' <summary>
    ''' Detrends data a with order n. An empty n means 1, and the value is rounded to Integer and
    ''' rejected if negative. The output has the shape of a and is filled by data_Detrend from the
    ''' first elements plus the element count.
    ''' </summary>
    Private Sub DataDetrend(a As String, n As String)
        Dim k As Matrix = Nothing
        If GetMatrixFromVar(a, 1, k) = False Then Return
        Dim t As Double = 1
        If n <> "" AndAlso GetDoubleFromVar(n, t) = False Then
            DispContant("第2个参数有误")
            Return
        End If
        ' Converting Double to Integer rounds half to even, so 2.5 becomes 2 and 1.5 becomes 2.
        Dim m As Integer = t
        If m < 0 Then
            DispContant("第2个参数有误")
            Return
        End If
        Dim p(0, 0) As Double
        ReDim p(k.K1.GetLength(0) - 1, k.K1.Length \ k.K1.GetLength(0) - 1)
        data_Detrend(k.K1(0, 0), p(0, 0), p.Length, m)
        ShowMatrix(p)
    End Sub

    ''' <summary>
    ''' Integrates data a with the parameter w, which must parse and be at least 2. The order n
    ''' defaults to 1 and must be at least 1 after rounding, so 0.4 rounds to 0 and is rejected. The
    ''' output has the shape of a.
    ''' </summary>
    Private Sub DataIntegral(a As String, w As String, n As String)
        Dim k As Matrix = Nothing
        If GetMatrixFromVar(a, 1, k) = False Then Return
        Dim ww As Double = 1024
        If GetDoubleFromVar(w, ww) = False Then
            DispContant("第2个参数有误")
            Return
        End If
        If ww < 2 Then
            DispContant("第2个参数有误")
            Return
        End If
        Dim t As Double = 1
        If n <> "" AndAlso GetDoubleFromVar(n, t) = False Then
            DispContant("第3个参数有误")
            Return
        End If
        Dim m As Integer = t
        If m < 1 Then
            DispContant("第3个参数有误")
            Return
        End If
        Dim p(0, 0) As Double
        ReDim p(k.K1.GetLength(0) - 1, k.K1.Length \ k.K1.GetLength(0) - 1)
        data_Integral(k.K1(0, 0), p(0, 0), ww, p.Length, m)
        ShowMatrix(p)
    End Sub

    ''' <summary>
    ''' Fits a piecewise polynomial to data var(0), var(1), which must have equal element counts,
    ''' and passes var(2) to Init. The degree defaults to 2 and isReg to 1. Init, then SetOptData,
    ''' then CalcError must run in that order. The object is shown first and the fit error is the
    ''' second output.
    ''' </summary>
    Private Sub PiecewisePolyCreateByOpt(var As String())
        Dim m0, m1, m2 As Matrix
        m0 = Nothing
        m1 = Nothing
        m2 = Nothing
        If GetMatrixFromVar(var(0), 1, m0) = False OrElse
                GetMatrixFromVar(var(1), 2, m1) = False Then Return
        If m0.K1.Length <> m1.K1.Length Then
            DispContant("第1、2个参数维度不一致")
            Return
        End If
        If GetMatrixFromVar(var(2), 3, m2) = False Then Return
        Dim degree As Double = 2
        Dim isReg As Double = 1
        If var.Length > 3 Then
            If GetDoubleFromVar(var(3), degree) = False Then
                DispContant("第4个参数有误")
                Return
            End If
            ' The 0.98 threshold accepts values just below 1, and CInt then rounds them, so 0.99
            ' becomes degree 1.
            If degree < 0.98 Then
                DispContant("第4个参数不能小于1")
                Return
            End If
        End If
        If var.Length > 4 AndAlso GetDoubleFromVar(var(4), isReg) = False Then
            DispContant("第5个参数有误")
            Return
        End If
        Dim t As New ClassByPiecewisePoly
        If t.Init(m2.K1, CInt(degree), isReg) = False Then
            DispContant("初始化对象失败,请检查参数")
            Return
        End If
        t.SetOptData(m0.K1, m1.K1)
        Dim fitError As Double = t.CalcError()
        ShowObject(t)
        ShowMatrix(fitError, 1)
    End Sub

    ''' <summary>
    ''' Opens FormOptFun on tab 0; the handlers below use tabs 2 and 3.
    ''' </summary>
    Private Sub 多峰拟合ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 多峰拟合ToolStripMenuItem.Click
        Dim tt As New FormOptFun
        tt.vSelectIndex = 0
        tt.vMain = Me
        tt.Show()
    End Sub

    ''' <summary>
    ''' Builds the object straight from parameters. The row count of a must equal the element count
    ''' of b; for example, 3 rows need 3 values.
    ''' </summary>
    Private Sub PiecewisePolyCreateByParam(a As String, b As String)
        Dim m0, m1 As Matrix
        m0 = Nothing
        m1 = Nothing
        If GetMatrixFromVar(a, 1, m0) = False OrElse GetMatrixFromVar(b, 2, m1) = False Then Return
        If m0.K1.GetLength(0) <> m1.K1.Length Then
            DispContant("第1个参数行数与第2个参数元素个数不一致")
            Return
        End If
        Dim t As New ClassByPiecewisePoly
        t.SetParam(m0.K1, m1.K1)
        ShowObject(t)
    End Sub

    ''' <summary>
    ''' diffN 0, 1 or 2 selects the values, the first derivative or the second derivative at x. Any
    ''' other diffN shows nothing.
    ''' </summary>
    Private Sub PiecewisePolyCalcDiffFun(p As String, x As String, diffN As Integer)
        Dim cls As ClassByPiecewisePoly = Nothing
        If GetObjFromVar(p, cls, "ClassByPiecewisePoly") = False Then
            DispContant("第1个参数有误")
            Return
        End If
        Dim m As Matrix = Nothing
        If GetMatrixFromVar(x, 2, m) = False Then Return
        If diffN = 0 Then
            ShowMatrix(cls.CalcY(m.K1))
        ElseIf diffN = 1 Then
            ShowMatrix(cls.CalcFirstDiff(m.K1))
        ElseIf diffN = 2 Then
            ShowMatrix(cls.CalcSecondDiff(m.K1))
        End If
    End Sub
    ''' <summary>
    ''' tp 0 shows the parameters from GetParams, set1 first and set0 as the second output; tp 1
    ''' shows the result as LaTeX. Any other tp shows nothing.
    ''' </summary>
    Private Sub PiecewisePolyFun(p As String, tp As Byte)
        Dim cls As ClassByPiecewisePoly = Nothing
        If GetObjFromVar(p, cls, "ClassByPiecewisePoly") = False Then
            DispContant("参数有误")
            Return
        End If
        If tp = 0 Then
            Dim set0 As Double() = New Double(0) {}
            Dim set1 As Double(,) = New Double(0, 0) {}
            If cls.GetParams(set0, set1) = False Then
                DispContant("获取参数失败")
                Return
            End If
            ShowMatrix(set1)
            ShowMatrix(set0, 1)
        ElseIf tp = 1 Then
            ShowLatex(cls.GetResult())
        End If
    End Sub

    ''' <summary>
    ''' Shows the derivative of any order at x. The order is rounded to Integer and a negative order
    ''' is rejected.
    ''' </summary>
    Private Sub PiecewisePolyCalcDiffN(p As String, x As String, n As String)
        Dim cls As ClassByPiecewisePoly = Nothing
        If GetObjFromVar(p, cls, "ClassByPiecewisePoly") = False Then
            DispContant("第1个参数有误")
            Return
        End If
        Dim m As Matrix = Nothing
        If GetMatrixFromVar(x, 2, m) = False Then Return
        Dim diffN As Double
        If GetDoubleFromVar(n, diffN) = False Then
            DispContant("第3个参数有误")
            Return
        End If
        Dim df As Integer = diffN
        If df < 0 Then
            DispContant("第3个参数不能小于0")
            Return
        End If
        ShowMatrix(cls.CalcNDiff(m.K1, df))
    End Sub

    Private Sub 分段多项式拟合ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 分段多项式拟合ToolStripMenuItem.Click
        Dim tt As New FormPiecewisePolynomial
        tt.vMain = Me
        tt.Show()
    End Sub

    Private Sub ToolStripMenuItem13_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem13.Click
        Dim tt As New FormOptFun
        tt.vSelectIndex = 2
        tt.vMain = Me
        tt.Show()
    End Sub

    Private Sub ToolStripMenuItem14_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem14.Click
        Dim tt As New FormOptFun
        tt.vSelectIndex = 3
        tt.vMain = Me
        tt.Show()
    End Sub

    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        Dim tt As New FormPDFFun
        tt.vMain = Me
        tt.Show()
    End Sub

    Private Sub ToolStripMenuItem16_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem16.Click
        Dim tt As New FormStock
        tt.Show()
    End Sub

    ''' <summary>
    ''' Builds an evenly spaced sequence from a to b with at least one point. The fourth argument
    ''' islg defaults to 1 when it is missing or empty.
    ''' </summary>
    Private Sub LineSpace(ByRef var As String())
        Dim a1, b1 As Double
        If GetDoubleFromVar(var(0), a1) = False Then
            DispContant("第1个参数有误")
            Return
        End If
        If GetDoubleFromVar(var(1), b1) = False Then
            DispContant("第2个参数有误")
            Return
        End If
        Dim n1 As Integer
        If GetIntFormVar(var(2), n1) = False Then
            DispContant("第3个参数有误")
            Return
        End If
        If n1 < 1 Then
            DispContant("第3个参数不能小于1")
            Return
        End If
        Dim islg As Integer = 1
        If var.Length > 3 AndAlso var(3) <> "" AndAlso GetIntFormVar(var(3), islg) = False Then
            DispContant("第4个参数有误")
            Return
        End If
        ' The module qualifier is needed because this Sub has the same name, and an unqualified
        ' call would bind to it.
        ShowMatrix(ModuleExportFun.LineSpace(a1, b1, n1, islg))

    End Sub

    ''' <summary>
    ''' Counts the elements of x into t segments and needs t of at least 1. data_segmentCount reads
    ''' every element of x and fills two 1-by-t rows, kI shown first and kY as the second output. If
    ''' either parse fails, nothing is shown.
    ''' </summary>
    Private Sub DataSegmentCount(ByRef x As String, n As String)
        Dim m As Matrix = Nothing
        Dim t As Integer
        If GetMatrixFromVar(x, 1, m) AndAlso GetIntegerFromStr(n, t, 80, 2) Then

            If t < 1 Then
                DispContant("第2个参数必须大于0")
                Return
            End If
            Dim kI(0, 0), kY(0, 0) As Double
            ReDim kI(0, t - 1)
            ReDim kY(0, t - 1)
            data_segmentCount(m.K1(0, 0), m.K1.Length, t, kI(0, 0), kY(0, 0))
            ShowMatrix(kI)
            ShowMatrix(kY, 1)
        End If
    End Sub


End Class
