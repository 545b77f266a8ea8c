' Script-command handlers for the main form. Each one turns its string arguments into matrices or
' numbers through GetMatrixFromVar or GetDoubleFromVar, checks their shapes, and calls a numeric
' routine. It then shows the result with ShowMatrix or reports a message through DispContant. The
' handlers cover code-line counting, first-order differences, activation functions, a two-sample
' test, cylinder plots, FIR/IIR and window smoothing, binary file read/write, and coordinate
' transforms. Most numeric routines receive the first array element by reference plus an element
' count, so every output array is sized before the call. Toolbar handlers open companion windows.
Imports MathSwordDraw.MathSword

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both arguments go through getSymMatrix before use, so tp is parsed from that result rather
    ''' than from the raw text.
    ''' </summary>
    Private Sub CountCodeLine(ByVal obj As String, ByVal tp As String)
        obj = getSymMatrix(obj)
        tp = getSymMatrix(tp)
        Dim codeType As ModuleFun2.CodeType_E = ModuleFun2.CodeType_E.C_E
        ' A one-element array acts as the out target for TryParse.
        Dim n(0) As Integer
        ' Text that is not an integer keeps the default C_E. An integer from 0 to 5 becomes that
        ' enum value directly, and any other integer becomes Max_E. For example, "3" gives value
        ' 3, "9" gives Max_E and "abc" gives C_E.
        If Integer.TryParse(tp, n(0)) Then
            If n(0) >= 0 And n(0) < 6 Then
                codeType = n(0)
            Else
                codeType = ModuleFun2.CodeType_E.Max_E
            End If
        End If
        ShowMatrix(ModuleFun2.CountCodeLine(obj, codeType), 0)
    End Sub

    Private Sub CalFirstOrderDiff(ByRef t As String, ByRef y As String)
        Dim txa As Matrix = Nothing
        If GetMatrixFromVar(t, 1, txa) = False Then Return
        Dim mb As Matrix = Nothing
        If GetMatrixFromVar(y, 2, mb) = False Then Return
        ' With a row-vector t, or a column t whose length is not y's row count, each row of y is
        ' one series over t, so y needs as many columns as t has elements. For example, t 1x4 and
        ' y 3x4 give a 3x4 result.
        If txa.m = 1 OrElse (txa.K1.Length = txa.m AndAlso mb.m <> txa.m) Then
            ' y must hold exactly t-length values per row. For example, t 1x4 with y 3x5 fails
            ' because 3*4 is not 15.
            If mb.m * txa.K1.Length <> mb.K1.Length Then
                DispContant("两个变量维度不匹配", False)
                Return
            End If
            Dim b(0, 0) As Double
            ReDim b(mb.m - 1, txa.K1.Length - 1)
            ' The routine reads both inputs as contiguous blocks starting at their first element,
            ' so b is sized rows-of-y by length-of-t before the call.
            ModuleFun2.calFirstOrderDiff(txa.K1(0, 0), mb.K1(0, 0), b(0, 0), mb.m, txa.K1.Length)
            ShowMatrix(b, 0)
        Else
            ' This branch is reached when t has more than one row. It then requires t to be a
            ' column, so a 3x2 t is rejected here.
            If txa.K1.Length <> txa.m Then
                DispContant("第1个参数的行数与列数至少有一个为1", False)
                Return
            End If
            If mb.m <> txa.m Then
                DispContant("两个变量维度不匹配", False)
                Return
            End If
            Dim bc(0, 0) As Double
            Dim c(0, 0) As Double
            ' Here each column of y is one series. y is transposed so the series become rows,
            ' differenced with one series per column of y, then transposed back. For example, t
            ' 5x1 and y 5x2 become bc 2x5, then c 2x5, then a 5x2 result.
            Run_Function.Math_Matrix_T(mb.K1, bc)
            ReDim c(bc.GetLength(0) - 1, bc.Length \ bc.GetLength(0) - 1)
            ModuleFun2.calFirstOrderDiff(txa.K1(0, 0), bc(0, 0), c(0, 0), mb.K1.Length \ mb.m, txa.m)
            Run_Function.Math_Matrix_T(c, bc)
            ShowMatrix(bc, 0)
        End If
    End Sub

    ''' <summary>
    ''' Opens no window itself: a new solver form is linked back to this form and receives every
    ''' argument unchanged.
    ''' </summary>
    Public Sub OptimizerInit(ByVal title As String, ByVal maxVarName As String, ByVal minVarName As String,
                                 ByVal initVarName As String, ByVal varSize As Integer, ByVal code As String,
                                 ByVal saveVar As String, ByVal saveError As String, ByVal doneFun As ModuleFun2.OneFunPtr)
        Dim node As New FormRCSolver
        node.setForm(Me)
        node.OptimizerInit(title, maxVarName, minVarName, initVarName, varSize, code, saveVar, saveError, doneFun)
    End Sub


    ''' <summary>
    ''' Opens a solver window linked to this form without calling OptimizerInit on it.
    ''' </summary>
    Private Sub ToolStripButton_randSolver_Click(sender As Object, e As EventArgs) Handles ToolStripButton_randSolver.Click
        Dim tpFrom As New FormRCSolver
        tpFrom.setForm(Me)
        tpFrom.Show()
    End Sub

    ''' <summary>
    ''' Unlike the other toolbar handlers, this one creates no new instance and shows FormCom as it
    ''' stands.
    ''' </summary>
    Private Sub 串口调试ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 串口调试ToolStripMenuItem.Click
        FormCom.Show()
    End Sub
    ''' <summary>
    ''' Returns True whenever the name is recognised, even if the argument count is wrong and only a
    ''' message is shown. It returns False only for an unknown name. Matching is case-insensitive
    ''' because the name is lowercased, and the two-argument table is checked before the
    ''' one-argument table. For example, "NetFunByELU" with two arguments calls NetFunByTwo, while
    ''' three arguments give a message and True.
    ''' </summary>
    Private Function NetFunByOneTwoVar(ByRef arry() As String, ByVal fun As String) As Boolean
        Dim listFun As New Dictionary(Of String, LayerFunType_E) From {
            {"netfunbysqnl", LayerFunType_E.NetFunSQNL_E},
            {"netfunbyelu", LayerFunType_E.NetFunELU_E},
            {"netfunbyisrlu", LayerFunType_E.NetFunISRLU_E},
            {"netfunbyswish", LayerFunType_E.NetFunSwish_E},
            {"netfunbyprelu", LayerFunType_E.NetFunPReLU_E},
             {"netfunbysline", LayerFunType_E.NetFunSLine_E}
        }
        Dim key0 As String = (fun).ToLower()
        If listFun.ContainsKey(key0) Then
            If arry.Length <> 2 Then
                DispContant(fun + "函数仅接收2个参数", False)
            Else
                NetFunByTwo(arry(0), arry(1), listFun(key0))
            End If
            Return True
        Else
            Dim listFunOne As New Dictionary(Of String, LayerFunType_E) From {
            {"netfunbyantisym", LayerFunType_E.NetFunAntisymmetric_E},
            {"netfunbysigmod", LayerFunType_E.NetFunSigmod_E},
            {"netfunbygelu", LayerFunType_E.NetFunGELU_E},
            {"netfunbyrelu", LayerFunType_E.NetFunReLU_E},
            {"netfunbyselu", LayerFunType_E.NetFunSELU_E},
            {"netfunbymish", LayerFunType_E.NetFunMish_E},
            {"netfunbyxtanhexp", LayerFunType_E.NetFunXExpXp1_E},
            {"netfunbysoftmax", LayerFunType_E.NetFunSoftMax_E},
            {"netfunbysoftplus", LayerFunType_E.NetFunSoftPlus_E},
            {"netfunbysoftsign", LayerFunType_E.NetFunSoftSign_E},
            {"netfunbylline", LayerFunType_E.NetFunLine_E},
            {"netfunbylinenorm", LayerFunType_E.NetFunLineNorm_E},
            {"netfunbysqrtnorm", LayerFunType_E.NetFunSqrtNorm_E}
            }
            If listFunOne.ContainsKey(key0) Then
                If arry.Length <> 1 Then
                    DispContant(fun + "函数仅接收1个参数", False)
                Else
                    NetFunByOne(arry(0), listFunOne(key0))
                End If
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' vMain is assigned before Show so the filter window can refer back to this form.
    ''' </summary>
    Private Sub ToolStripButton_FIR_Click(sender As Object, e As EventArgs) Handles ToolStripButton_FIR.Click
        Dim pen As New FormFIR
        pen.vMain = Me
        pen.Show()
    End Sub

    ''' <summary>
    ''' OrElse skips the variable lookup when x is a plain number. In that case xa stays Nothing,
    ''' and the scalar branch writes one value into the 1x1 w1.
    ''' </summary>
    Private Sub NetFunByOne(ByRef x As String, ByVal tp As LayerFunType_E)
        Dim d As Double
        Dim xa As Matrix = Nothing
        If Double.TryParse(x, d) OrElse GetMatrixFromVar(x, 1, xa) Then
            Dim w1(0, 0) As Double
            If xa IsNot Nothing Then
                ' The output takes the input's shape, and the routine walks all elements as one
                ' flat block.
                ReDim w1(xa.m - 1, xa.K1.GetLength(1) - 1)
                math_netFunByOneVar(xa.K1(0, 0), xa.K1.Length, w1(0, 0), tp)
            Else
                math_netFunByOneVar(d, 1, w1(0, 0), tp)
            End If
            ShowMatrix(w1, 0)
        End If
    End Sub

    ''' <summary>
    ''' Works like NetFunByOne, with a scalar parameter k passed first to the routine.
    ''' </summary>
    Private Sub NetFunByTwo(ByRef x As String, ByRef a As String, ByVal tp As LayerFunType_E)
        Dim d As Double
        Dim xa As Matrix = Nothing
        If Double.TryParse(x, d) OrElse GetMatrixFromVar(x, 1, xa) Then
            Dim k#
            ' a may be a number or a variable holding exactly one element. For example, "0.1"
            ' gives k = 0.1, a 1x1 matrix [2] gives k = 2, and a 2x2 matrix is rejected.
            If Double.TryParse(a, k) = False Then
                Dim m As Matrix = Nothing
                If GetMatrixFromVar(a, 2, m) = False Then Return
                If m.K1.Length <> 1 Then
                    DispContant("第2个参数的元素个数必须为1", False)
                    Return
                End If
                k = m.K1(0, 0)
            End If
            Dim w2(0, 0) As Double
            If xa IsNot Nothing Then
                ReDim w2(xa.m - 1, xa.K1.GetLength(1) - 1)
                math_netFunByTwoVar(k, xa.K1(0, 0), xa.K1.Length, w2(0, 0), tp)
            Else
                math_netFunByTwoVar(k, d, 1, w2(0, 0), tp)
            End If
            ShowMatrix(w2, 0)
        End If
    End Sub

    ''' <summary>
    ''' The samples are passed as flat arrays with their own element counts, so their shapes and
    ''' sizes may differ.
    ''' </summary>
    Private Sub DataTwoTest(ByRef a As String, ByRef b As String, ByVal tp As Byte)
        Dim ma As Matrix = Nothing
        If GetMatrixFromVar(a, 1, ma) = False Then Return
        Dim mb As Matrix = Nothing
        If GetMatrixFromVar(b, 2, mb) = False Then Return
        Dim ret As Double
        ' tp 0 selects the Kolmogorov-Smirnov two-sample statistic.
        If tp = 0 Then
            ret = ModuleFun2.data_twoTestByKolmogorovSmirnov(ma.K1(0, 0), ma.K1.Length, mb.K1(0, 0), mb.K1.Length)
        End If
        ShowMatrix(ret, 0)
    End Sub


    ''' <summary>
    ''' The first argument holds five cylinder values, and every later argument is a point matrix
    ''' with at least three columns.
    ''' </summary>
    Private Sub PlotCylindPoints(ByVal ar() As String, ByVal isSamplePoint As Boolean)
        Dim maxr As New List(Of Matrix)
        Dim al(4) As Double
        For i As Integer = 0 To ar.Length - 1
            Dim ma As Matrix = Nothing
            If GetMatrixFromVar(ar(i), i + 1, ma) = False Then Return
            If i = 0 Then
                If ma.K1.Length <> 5 Then
                    DispContant("第1个参数必须包含5个元素", False)
                    Return
                End If
                ' The five values are flattened in CopyArry2DTo1D order; the 4th and 5th must be
                ' at least 1e-16.
                al = CopyArry2DTo1D(ma.K1)
                If al(3) < 1.0E-16 Then
                    DispContant("第1个参数的第4个元素必须大于0", False)
                    Return
                End If
                If al(4) < 1.0E-16 Then
                    DispContant("第1个参数的第5个元素必须大于0", False)
                    Return
                End If
                Continue For
            End If
            ' m*3 > Length means fewer than three columns. For example, a 4x2 matrix gives 12 > 8
            ' and is rejected.
            If ma.m * 3 > ma.K1.Length Then
                DispContant("第" & (i + 1).ToString & "个参数的列数不能少于3", False)
                Return
            End If
            maxr.Add(ma)
        Next
        Dim cylinder As New FormSpecimen3D
        cylinder.SetCyclinder(al(0), al(1), al(2), al(3), al(4))
        ' In sample mode only the first point matrix is used, and each row is added on its own as
        ' a 1xN array. A 4x3 matrix therefore makes four AddPoints calls. Otherwise each matrix is
        ' added whole.
        If isSamplePoint Then
            Dim ma As Matrix = maxr.Item(0)
            Dim n As Integer = ma.K1.Length \ ma.m - 1
            Dim re(0, n) As Double
            For k As Integer = 0 To ma.m - 1
                For i As Integer = 0 To n
                    re(0, i) = ma.K1(k, i)
                Next
                cylinder.AddPoints(re)
            Next
        Else
            For Each ma As Matrix In maxr
                cylinder.AddPoints(ma.K1)
            Next
        End If
        cylinder.DispShow()
        cylinder.Focus()
    End Sub

    Private Sub DataFilterByFIR(ByVal x As String, ByVal h As String)
        Dim ma As Matrix = Nothing
        Dim n As Matrix = Nothing
        If GetMatrixFromVar(x, 1, ma) = False Then Return
        If GetMatrixFromVar(h, 2, n) = False Then Return
        ' Both matrices are passed whole, and the routine's result is shown as returned.
        ShowMatrix(ModuleFun2.DataFilterByFIR(ma.K1, n.K1), 0)
    End Sub

    ''' <summary>
    ''' The second argument supplies the first coefficient set and the third the second set, both
    ''' handed to SetIIRCoefficient in that order.
    ''' </summary>
    Private Sub DataFilterByIIR(ByVal x As String, ByVal a As String, ByVal b As String)
        Dim ma As Matrix = Nothing
        Dim n As Matrix = Nothing
        Dim coffB As Matrix = Nothing
        If GetMatrixFromVar(x, 1, ma) = False Then Return
        If GetMatrixFromVar(a, 2, n) = False Then Return
        If GetMatrixFromVar(b, 3, coffB) = False Then Return
        ' A third argument whose first element is below 1e-12 in magnitude is rejected before any
        ' filter is built.
        If Math.Abs(coffB.K1(0, 0)) < 0.000000000001 Then
            DispContant("第3个参数的第1个元素值的绝对值太小", False)
            Return
        End If
        Dim v As New ClassFIR
        v.NewIIRFilter()
        v.SetIIRCoefficient(n.K1, coffB.K1)
        ' re starts as 1x1 and is handed to Filter to receive the output.
        Dim re(0, 0) As Double
        v.Filter(ma.K1, re)
        ShowMatrix(re, 0)
    End Sub

    Private Sub DataSmoothWin(ByVal x As String, ByVal w As String, ByVal tp As Byte)
        Dim ma As Matrix = Nothing
        Dim n As Double
        If GetMatrixFromVar(x, 1, ma) = False Then Return
        If GetDoubleFromVar(w, n) = False Then
            DispContant("第2个参数有误", False)
            Return
        End If

        Dim re(0, 0) As Double
        ' re takes x's shape. The division is exact because Length is a multiple of m, and
        ' re.Length is the element count passed on.
        ReDim re(ma.m - 1, ma.K1.Length / ma.m - 1)
        ' tp 0 selects a moving mean and tp 1 a moving median, both over a window of width n.
        If tp = 0 Then
            data_smoothByWindowMean(ma.K1(0, 0), re.Length, n, re(0, 0))
        ElseIf tp = 1 Then
            data_smoothByWindowMedian(ma.K1(0, 0), re.Length, n, re(0, 0))
        End If
        ShowMatrix(re, 0)
    End Sub

    Private Sub DataSmooth(ByVal x As String, ByVal w As String, ByVal isMethod2 As Boolean)
        Dim ma As Matrix = Nothing
        Dim maw As Matrix = Nothing
        If GetMatrixFromVar(x, 1, ma) = False Then Return
        If GetMatrixFromVar(w, 2, maw) = False Then Return
        ' The kernel needs an odd element count, such as 3 or 5, so it has a centre element.
        If maw.K1.Length Mod 2 <> 1 Then
            DispContant("第2个参数的元素个数必须为奇数", False)
            Return
        End If
        Dim re(0, 0) As Double
        ' The output has x's shape, and the kernel is passed as a flat block with its length.
        ReDim re(ma.m - 1, ma.K1.Length \ ma.m - 1)
        If isMethod2 Then
            data_Smooth1D2(ma.K1(0, 0), re(0, 0), re.Length, maw.K1(0, 0), maw.K1.Length)
        Else
            data_Smooth1D(ma.K1(0, 0), re(0, 0), re.Length, maw.K1(0, 0), maw.K1.Length)
        End If
        ShowMatrix(re, 0)
    End Sub

    ''' <summary>
    ''' Each click opens a new, independent web window.
    ''' </summary>
    Private Sub ToolStripMenuItem_web_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_web.Click
        Dim f As New FormWeb
        f.Show()
    End Sub

    ''' <summary>
    ''' Each click opens a new, independent 2D mesh window.
    ''' </summary>
    Private Sub ToolStripMenuItem11_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem11.Click
        Dim pr As New FormMesh2D
        pr.Show()
    End Sub

    ''' <summary>
    ''' An empty path opens a file dialog, and cancelling it ends the command. pa holds a row/column
    ''' pair for each entry of Names, and flag chooses whether a header is expected. An empty flag
    ''' means yes, a nonzero integer means yes, 0 means no, and non-integer text is rejected.
    ''' </summary>
    Private Sub ReadFromBin(ByVal sf As String, ByVal pa As String, ByVal flag As String)
        If sf = "" Then
            Dim opf As New OpenFileDialog
            opf.Title = "选择读取路径"
            opf.Filter = "*.bin|*.bin"
            If opf.ShowDialog = Windows.Forms.DialogResult.OK Then sf = opf.FileName Else Return
        End If
        Dim ma As Matrix = Nothing
        If GetMatrixFromVar(pa, 2, ma) = False Then Return
        Dim withHead As Boolean = True
        If flag <> "" Then
            Dim n As Integer
            If Integer.TryParse(flag, n) Then
                withHead = (n <> 0)
            Else
                DispContant("第3个参数有误", False)
                Return
            End If
        End If

        Dim num As Integer = Names.Length
        ' For example, with two names pa needs four elements, read in storage order as rows1,
        ' cols1, rows2, cols2.
        If ma.K1.Length <> num * 2 Then
            DispContant("第2个参数与名称个数不一致", False)
            Return
        End If
        Dim pl As New List(Of Integer)
        Dim iv As Integer
        Dim d As Double
        For Each d In ma.K1
            ' The implicit Double-to-Integer conversion rounds to the nearest even integer. For
            ' example, 1.5 becomes 2, and 0.4 becomes 0 and is rejected.
            iv = d
            If iv < 1 Then
                DispContant("第2个参数中的元素不能小于1", False)
                Return
            End If
            pl.Add(iv)
        Next d
        Dim varList As New List(Of Matrix)
        Dim varflag As New List(Of Integer)
        Dim hasRepeat As Boolean = False
        For i As Integer = 0 To Names.Length - 1
            ' The flag ends True when Names(i) does not appear again later. For a repeated name
            ' only the last occurrence gets a matrix, so Names {a,b,a} reads entries 1 and 2 and
            ' skips entry 0.
            hasRepeat = True
            For j As Integer = i + 1 To Names.Length - 1
                If Names(i) = Names(j) Then
                    hasRepeat = False
                    Exit For
                End If
            Next
            Dim m, k As Integer
            m = pl.Item(i * 2)
            k = pl.Item(i * 2 + 1)
            If hasRepeat Then
                Dim a As New Matrix
                a.m = m
                ' Each kept entry gets an m-by-k matrix that ReadDataFromBin is expected to fill
                ' in file order.
                ReDim a.K1(m - 1, k - 1)
                varList.Add(a)
                varflag.Add(0)
            Else
                varList.Add(Nothing)
                ' A skipped entry is passed its size in bytes, 8 per element.
                varflag.Add(m * k * 8)
            End If
        Next
        If ReadDataFromBin(sf, varList, varflag, withHead) Then
            ' Index i is passed to ShowMatrix, so each matrix goes to the output slot of its own
            ' name, and skipped entries leave their slot untouched.
            For i As Integer = 0 To Names.Count - 1
                If varList.Item(i) IsNot Nothing Then
                    ShowMatrix(varList.Item(i).K1, i)
                End If
            Next
            Return
        Else
            DispContant("读取数据失败, 请检查文件是否有误:" + sf, False)
        End If
    End Sub

    ''' <summary>
    ''' arry(0) is the path, and an empty path opens a save dialog with a time-based default name. A
    ''' numeric last argument is taken as a flag, not a variable, and every argument between them is
    ''' saved.
    ''' </summary>
    Private Sub SaveToBin(ByRef arry() As String)
        Dim sf As String = ""
        Dim pn As Integer = arry.Length - 1
        Dim p As Boolean = True
        If arry(0) = "" Then
            Dim opf As New SaveFileDialog
            opf.Title = "选择保存路径"
            opf.Filter = "*.bin|*.bin"
            opf.FileName = GetTimeString()
            If opf.ShowDialog = Windows.Forms.DialogResult.OK Then sf = opf.FileName Else Return
        Else
            sf = arry(0)
        End If
        Dim n As Double
        If Double.TryParse(arry(pn), n) Then
            pn -= 1
            ' pn 0 means only a path and a flag were given.
            If pn = 0 Then
                DispContant("没有要保存的变量", False)
                Return
            End If
            ' The flag is rounded to Long, so 0 or 0.4 gives False and any other value gives True.
            p = CBool(CLng(n))
        End If
        ' The Boolean key records the kind of each entry: True for a Matrix and False for a
        ' ClassData2d.
        Dim varList As New List(Of KeyValuePair(Of Boolean, Object))
        Dim g, h As Integer
        For i As Integer = 1 To pn
            Dim ma As Matrix = Nothing
            Dim raw As ClassData2d = Nothing
            If GetMaxtrOrData2dFromVar(arry(i), i + 1, ma, raw, g, h) = False Then Return
            If ma IsNot Nothing Then
                varList.Add(New KeyValuePair(Of Boolean, Object)(True, ma))
            Else
                varList.Add(New KeyValuePair(Of Boolean, Object)(False, raw))
            End If
        Next
        If SaveDataToBin(sf, varList, p) Then
            DispContant("成功保存数据到:" + sf, False)
            Return
        Else
            DispContant("保存数据失败, 请检查文件是否有误:" + sf, False)
        End If
    End Sub

    ''' <summary>
    ''' Reads optional doubles from params(index) and params(index+1) into a and e. A missing or
    ''' empty entry keeps the caller's current value. The result is False only when an entry is
    ''' present but unreadable, and the message gives the 1-based position. It is reused for L0/B0
    ''' as well as A/E.
    ''' </summary>
    Private Function CoorGetAE(ByRef params() As String, ByVal index As Integer, ByRef a As Double, ByRef e As Double) As Boolean
        If params.Length > index AndAlso params(index) <> "" AndAlso GetDoubleFromVar(params(index), a) = False Then
            DispContant("第" & (index + 1).ToString & "参数有误", False)
            Return False
        End If
        index += 1
        If params.Length > index AndAlso params(index) <> "" AndAlso GetDoubleFromVar(params(index), e) = False Then
            DispContant("第" & (index + 1).ToString & "参数有误", False)
            Return False
        End If
        Return True
    End Function

    Public Sub CoorFun(ByRef params() As String, ByVal tp As ModuleFun2.SLAMFunType_E)
        Dim va As Matrix = Nothing
        Dim vb As Matrix = Nothing
        If GetMatrixFromVar(params(0), 1, va) = False Then Return
        ' Default values for A, E, L0 and B0; the optional trailing arguments may override them.
        Dim A As Double = 6378137
        Dim E As Double = 0.0818191908426215
        Dim L0 As Double = 105
        Dim B0 As Double = 35
        ' The distance mode takes two 3-element points, with optional A and E in params 2 and 3,
        ' and shows one value.
        If tp = ModuleFun2.SLAMFunType_E.CoorDistForLLA_E Then
            If va.K1.Length <> 3 Then
                DispContant("第1个参数维度有误", False)
                Return
            End If
            If GetMatrixFromVar(params(1), 2, vb) = False Then Return
            If vb.K1.Length <> 3 Then
                DispContant("第2个参数维度有误", False)
                Return
            End If
            If CoorGetAE(params, 2, A, E) Then
                ShowMatrix(ModuleFun2.slam_coorDistByLLA(va.K1(0, 0), vb.K1(0, 0), A, E), 0)
            Else
                Return
            End If
        Else
            ' Every other mode needs va with three columns per row.
            If va.K1.Length <> va.m * 3 Then
                DispContant(params(0) & "的列数不为3", False)
                Return
            End If
            Dim re(0, 0) As Double
            Dim re1(0) As Double
            If tp = ModuleFun2.SLAMFunType_E.CoorWGS84ToGCJ02_E Or tp = ModuleFun2.SLAMFunType_E.CoorGCJ02ToWGS84_E Or tp = ModuleFun2.SLAMFunType_E.CoorBD09ToWGS84_E Or tp = ModuleFun2.SLAMFunType_E.CoorWGS84ToBD09_E Or tp = ModuleFun2.SLAMFunType_E.CoorBD09ToGCJ02_E Or tp = ModuleFun2.SLAMFunType_E.CoorGCJ02ToBD09_E Then
                If va.K1.GetLength(0) * 3 <> va.K1.Length Then
                    DispContant(params(0) & "的列数不为3", False)
                    Return
                End If
                ' For GCJ02/BD09 conversions, params 1 and 2 override L0 and B0 and params 3 and 4
                ' override A and E. The output has one 3-value row per input row.
                If CoorGetAE(params, 1, L0, B0) AndAlso CoorGetAE(params, 3, A, E) Then
                    ReDim re(va.m - 1, 2)
                Else
                    Return
                End If
            ElseIf tp = ModuleFun2.SLAMFunType_E.CoorLLAtoECEF_E Or tp = ModuleFun2.SLAMFunType_E.CoorECEFtoLLA_E Then
                ' For LLA/ECEF conversions only A and E are optional, in params 1 and 2.
                If CoorGetAE(params, 1, A, E) Then
                    ReDim re(va.m - 1, 2)
                Else
                    Return
                End If
            Else
                ' The remaining ENU-related modes take va as a single 3-element reference row and
                ' params(1) as an N-by-3 point list. The output has N rows. For example,
                ' CoorLLAtoENU with a 1x3 va and a 10x3 vb gives a 10x3 result.
                If va.m <> 1 Then
                    DispContant(params(0) & "的行数不为1", False)
                    Return
                End If
                If GetMatrixFromVar(params(1), 2, vb) = False Then Return
                If vb.K1.Length <> vb.m * 3 Then
                    DispContant(params(1) & "的列数不为3", False)
                    Return
                End If
                If CoorGetAE(params, 2, A, E) Then
                    ReDim re(vb.m - 1, 2)
                Else
                    Return
                End If
            End If

            Select Case tp
                Case ModuleFun2.SLAMFunType_E.CoorLLAtoECEF_E
                    slam_coorLLAtoECEF(va.K1(0, 0), re(0, 0), va.m, A, E)
                Case ModuleFun2.SLAMFunType_E.CoorLLAtoENU_E
                    slam_coorLLAtoENU(va.K1(0, 0), vb.K1(0, 0), re(0, 0), vb.m, A, E)
                Case ModuleFun2.SLAMFunType_E.CoorECEFtoLLA_E
                    slam_coorECEFtoLLA(va.K1(0, 0), re(0, 0), va.m, A, E)
                Case ModuleFun2.SLAMFunType_E.CoorECEFtoENU_E
                    slam_coorECEFtoENU(va.K1(0, 0), vb.K1(0, 0), re(0, 0), vb.m, A, E)
                Case ModuleFun2.SLAMFunType_E.CoorENUtoLLA_E
                    slam_coorENUtoLLA(va.K1(0, 0), vb.K1(0, 0), re(0, 0), vb.m, A, E)
                Case ModuleFun2.SLAMFunType_E.CoorENUtoECEF_E
                    slam_coorENUtoECEF(va.K1(0, 0), vb.K1(0, 0), re(0, 0), vb.m, A, E)
                Case ModuleFun2.SLAMFunType_E.CoorWGS84ToGCJ02_E
                    slam_coorLLAtoGCJ02(va.K1(0, 0), re(0, 0), va.m, L0, B0, A, E)
                Case ModuleFun2.SLAMFunType_E.CoorGCJ02ToWGS84_E
                    slam_coorGCJ02toLLA(va.K1(0, 0), re(0, 0), va.m, L0, B0, A, E)
                Case ModuleFun2.SLAMFunType_E.CoorBD09ToWGS84_E
                    ' No direct routine is called here; the conversion runs in two steps through a
                    ' flat buffer re1. It goes from BD09 to GCJ02 and then from GCJ02 to LLA with
                    ' the current L0, B0, A and E.
                    ReDim re1(va.K1.Length)
                    slam_coorBD09ToGCJ02(va.K1(0, 0), re1(0), va.m)
                    slam_coorGCJ02toLLA(re1(0), re(0, 0), va.m, L0, B0, A, E)
                Case ModuleFun2.SLAMFunType_E.CoorWGS84ToBD09_E
                    ' This is the reverse two-step path: LLA to GCJ02 into re1, then GCJ02 to BD09
                    ' into re.
                    ReDim re1(va.K1.Length)
                    slam_coorLLAtoGCJ02(va.K1(0, 0), re1(0), va.m, L0, B0, A, E)
                    slam_coorGCJ02ToBD09(re1(0), re(0, 0), va.m)
                Case ModuleFun2.SLAMFunType_E.CoorBD09ToGCJ02_E
                    slam_coorBD09ToGCJ02(va.K1(0, 0), re(0, 0), va.m)
                Case ModuleFun2.SLAMFunType_E.CoorGCJ02ToBD09_E
                    slam_coorGCJ02ToBD09(va.K1(0, 0), re(0, 0), va.m)
            End Select
            ShowMatrix(re, 0)
        End If
    End Sub


End Class
