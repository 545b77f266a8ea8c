' Implements script commands for optimisation, probability distributions, kernel density
' estimates, curve smoothing, matrix powers and a multi-peak vibration model. Each command method
' resolves its named arguments through GetMatrixFromVar, GetObjFromVar or GetDoubleFromVar. On bad
' input it reports a message through DispContant and returns early. Results go to ShowMatrix,
' ShowObject, ShowSym or ShowLatex, where the trailing index picks output slot 0 or 1.
' ExternalProgramCallOptimizer and ExternalProgramCallOptimizerDone share the saveDataDir_ field:
' the first stores the output folder and hands the second to FormRCSolver as its completion
' callback.
Imports plugin.ModuleGlobal
Imports System.Text.RegularExpressions
Imports System.Text
Imports plugin.ModuleFun2
Imports plugin.ModuleFun
Imports plugin.ModuleExportFun
Imports TalteVio
Imports plugin.ModuleFun4
Partial Public Class FormNumber
   Inherits Form

   ''' <summary>
   ''' Solves a quadratic program from G and vg, or a linear program from vg alone when G is empty.
   ''' A with va and B with vb are optional constraint pairs. The solution vector goes to slot 0 and
   ''' the objective value to slot 1. The problem size is the column count shared by every matrix.
   ''' </summary>
   Private Sub QuadProg(ByRef G As String, ByRef vg As String, ByRef A As String, ByRef va As String, ByRef B As String, ByRef vb As String)
      Dim G_ As Matrix = Nothing
      Dim vg_ As Matrix = Nothing
      Dim A_ As Matrix = Nothing
      Dim va_ As Matrix = Nothing
      Dim B_ As Matrix = Nothing
      Dim vb_ As Matrix = Nothing
      Dim size As Integer = 0
      ' Without G the size is the element count of vg, so vg may be a row or a column.
      If G = "" Then
         G_ = Nothing
         '第一个参数为空,则第2个参数必定存在
         If vg = "" Then
            DispContant("前2个参数不能都为空", False)
            Return
         End If
         If GetMatrixFromVar(vg, 2, vg_) = False Then Return
         size = vg_.K1.Length
      Else
         If GetMatrixFromVar(G, 1, G_) = False Then Return
         size = G_.K1.GetLength(0)
         ' A matrix is square only when its element count equals its row count squared; for
         ' example, a 3×2 matrix has 6 elements, not 9, and is rejected.
         If G_.K1.Length <> size * size Then DispContant("第1个参数必须为方阵", False) : Return
         If vg = "" Then
            ' A missing linear term becomes a 1×size row of zeros, leaving only the quadratic
            ' part.
            vg_ = New Matrix
            vg_.K1 = New Double(0, size - 1) {}
         Else
            If GetMatrixFromVar(vg, 2, vg_) = False Then Return
            If vg_.K1.Length <> size Then DispContant("第2个参数维数与第1个参数不匹配", False) : Return
         End If
      End If

      If A = "" Then
         ' Each constraint matrix and its right-hand side must be both empty or both given.
         If va <> "" Then DispContant("第3个参数有误", False) : Return
         A_ = Nothing
         va_ = Nothing
      Else
         If va = "" Then DispContant("第4个参数有误", False) : Return
         If GetMatrixFromVar(A, 3, A_) = False Then Return
         ' The element count must be rows×size. With size 3, a 2-row A needs 6 elements, and va
         ' must then hold 2 values, one per row of A.
         If A_.K1.Length <> A_.K1.GetLength(0) * size Then DispContant("第3个参数列数与求解变量维度不一致", False) : Return
         If GetMatrixFromVar(va, 4, va_) = False Then Return
         If va_.K1.Length * size <> A_.K1.Length Then DispContant("第4个参数维数与第3个参数不匹配", False) : Return
      End If
      If B = "" Then
         If vb <> "" Then DispContant("第5个参数有误", False) : Return
         B_ = Nothing
         vb_ = Nothing
      Else
         If vb = "" Then DispContant("第6个参数有误", False) : Return
         If GetMatrixFromVar(B, 5, B_) = False Then Return
         If B_.K1.Length <> B_.K1.GetLength(0) * size Then DispContant("第5个参数列数与求解变量维度不一致", False) : Return
         If GetMatrixFromVar(vb, 6, vb_) = False Then Return
         If vb_.K1.Length * size <> B_.K1.Length Then DispContant("第6个参数维数与第5个参数不匹配", False) : Return
      End If
      ' The solvers write the solution into x_res and return the objective, or NaN on failure.
      Dim x_res(size - 1) As Double
      Dim result_ As Double
      If G_ Is Nothing Then
         Dim c(0) As Double
         ' The linear coefficients are negated here, and the returned value is negated back below.
         ' The reported objective therefore matches the coefficients the user supplied.
         c = CopyArry2DTo1D(vg_.K1)
         For i = 0 To c.Length - 1
            c(i) = -c(i)
         Next
         If A_ Is Nothing Then
            If B_ Is Nothing Then
               ' An absent constraint set is passed as zeros with a row count of 0. The solver
               ' receives the first element of each array together with the counts.
               result_ = lineProg_solve2(c(0), 0, 0, 0, 0, size, 0, 0, x_res(0))
            Else
               result_ = lineProg_solve2(c(0), 0, 0, B_.K1(0, 0), vb_.K1(0, 0), size, 0, vb_.K1.Length, x_res(0))
            End If
         Else
            If B_ Is Nothing Then
               result_ = lineProg_solve2(c(0), A_.K1(0, 0), va_.K1(0, 0), 0, 0, size, va_.K1.Length, 0, x_res(0))
            Else
               result_ = lineProg_solve2(c(0), A_.K1(0, 0), va_.K1(0, 0), B_.K1(0, 0), vb_.K1(0, 0), size, va_.K1.Length, vb_.K1.Length, x_res(0))
            End If
         End If
         If Double.IsNaN(result_) = False Then result_ = -result_
      Else
         If A_ Is Nothing Then
            If B_ Is Nothing Then
               result_ = quadProg_solve(G_.K1(0, 0), vg_.K1(0, 0), 0, 0, 0, 0, size, 0, 0, x_res(0))
            Else
               result_ = quadProg_solve(G_.K1(0, 0), vg_.K1(0, 0), 0, 0, B_.K1(0, 0), vb_.K1(0, 0), size, 0, vb_.K1.Length, x_res(0))

            End If
         Else
            If B_ Is Nothing Then

               result_ = quadProg_solve(G_.K1(0, 0), vg_.K1(0, 0), A_.K1(0, 0), va_.K1(0, 0), 0, 0, size, va_.K1.Length, 0, x_res(0))
            Else
               result_ = quadProg_solve(G_.K1(0, 0), vg_.K1(0, 0), A_.K1(0, 0), va_.K1(0, 0), B_.K1(0, 0), vb_.K1(0, 0), size, va_.K1.Length, vb_.K1.Length, x_res(0))
            End If
         End If
      End If
      ' NaN is the only failure signal checked; on failure nothing is shown.
      If Double.IsNaN(result_) Then DispContant("求解出错,请检查参数", False) : Return
      ShowMatrix(x_res, 0)
      ShowMatrix(result_, 1)

   End Sub

   ''' <summary>
   ''' Opens FormDataTable modally and collects its result through the shared ClassResultData. When
   ''' the dialog is cancelled during a key event, the key press is suppressed and a plain line
   ''' break is typed instead, with the caret moved to the end of the text.
   ''' </summary>
   Private Sub DataFrom3DTable(ByRef e As KeyEventArgs)
      Dim res_ As New ClassResultData
      Dim f As New FormDataTable
      f.vForm = Me
      f.vRes = res_
      f.ShowDialog()
      f.Dispose()
      If res_.ok Then
         ShowMatrix(res_.data2D, 0)
      Else
         If e IsNot Nothing Then e.SuppressKeyPress = True : RichTextBox_math1.AppendText(vbCrLf) : RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
      End If
   End Sub

   ''' <summary>
   ''' tp 0 builds a distribution object from a function name. tp 1 to 7 act on an existing object
   ''' variable: 1 PDF, 2 CDF, 3 set parameters, 4 get parameters, 5 name, 6 formula, 7 parameter
   ''' count.
   ''' </summary>
   Private Sub DataStatisticFun(obj As String, param As String, tp As Byte)
      Dim cdf_ As ClassPDFFun = Nothing
      If tp = 0 Then
         cdf_ = New ClassPDFFun(obj)
         If cdf_.IsNothing Then DispContant("无法识别的函数名称:" & obj, False) : Return
         ShowObject(cdf_, 0)
         Return
      End If
      If Not GetObjFromVar(obj, cdf_, "ClassPDFFun") Then DispContant("无法识别变量:" & obj, False) : Return
      Dim v As Matrix = Nothing
      If tp = 1 Then
         If GetMatrixFromVar(param, 2, v) = False Then Return
         ShowMatrix(cdf_.CalcPDF(v.K1), 0)

      ElseIf tp = 2 Then
         If GetMatrixFromVar(param, 2, v) = False Then Return
         ShowMatrix(cdf_.CalcCDF(v.K1), 0)
      ElseIf tp = 3 Then
         '设置参数
         If cdf_.GetParamSize = 0 Then DispContant("当前概率分布函数没有额外参数需要设置", False) : ShowMatrix(0.0, 0) : Return
         If GetMatrixFromVar(param, 2, v) = False Then Return
         ' Setting parameters reports 1.0 in slot 0 on success and 0.0 on failure, so scripts can
         ' test the outcome.
         If cdf_.SetParams(v.K1) = False Then DispContant(obj & "参数个数必须为:" & cdf_.GetParamSize.ToString, False) : ShowMatrix(0.0, 0) : Return
         ShowMatrix(1.0, 0)
      ElseIf tp = 4 Then
         '获取参数
         If cdf_.GetParamSize = 0 Then DispContant("当前概率分布函数没有额外参数", False) : Return
         ShowMatrix(cdf_.GetParams(), 0)
      ElseIf tp = 5 Then
         '获取名称
         ShowSym(cdf_.GetName(), 0)
      ElseIf tp = 6 Then
         '获取表示式
         ShowLatex(cdf_.GetExpress, "")
      End If
      ' This check sits outside the If chain above, so it runs only when none of the earlier tp
      ' branches returned or matched.
      If tp = 7 Then
         ShowMatrix(CDbl(cdf_.GetParamSize), 0)
      End If
   End Sub

   ''' <summary>
   ''' Hides the form and reads a UTF-8 control file whose lines start with var:, xyz:, out:, title:
   ''' and code:. It then starts a FormRCSolver run over the variables this builds.
   ''' </summary>
   Private Sub ExternalProgramCallOptimizer(f As String)
      Visible = False
      ' Carriage returns are stripped so each lookbehind match, which stops at the line feed, does
      ' not keep a trailing CR in paths or titles.
      Dim strA As String = My.Computer.FileSystem.ReadAllText(f, System.Text.Encoding.UTF8).Replace(vbCr, "")

      Dim obj As New Regex("(?<=var:).+")
      Dim s_ As String = "v=filedata(""" & obj.Match(strA).Value & """)"
      RunProgromCode(s_, Nothing)

      obj = New Regex("(?<=xyz:).+")
      s_ = "xyz=filedata(""" & obj.Match(strA).Value & """)"
      RunProgromCode(s_, Nothing)

      ' Rows 1, 2 and 3 of the loaded table v become the separate variables a0, maxa and mina,
      ' which are passed to the solver by name.
      s_ = "a0=v(1,)"
      RunProgromCode(s_, Nothing)
      s_ = "maxa=v(2,)"
      RunProgromCode(s_, Nothing)
      s_ = "mina=v(3,)"
      RunProgromCode(s_, Nothing)

      obj = New Regex("(?<=out:).+")
      ' Stored for ExternalProgramCallOptimizerDone, which writes its result file into this
      ' folder.
      saveDataDir_ = obj.Match(strA).Value

      obj = New Regex("(?<=title:).+")
      Dim title_ As String = obj.Match(strA).Value

      obj = New Regex("(?<=code:).+")
      ' The code: entry is a file path; that file's full text is the script handed to the solver.
      strA = obj.Match(strA).Value
      strA = My.Computer.FileSystem.ReadAllText(strA, System.Text.Encoding.UTF8)

      ' The number of optimised values equals the element count of maxa.
      Dim maxN As Integer = Math1(GetMathIndex("maxa")).K1.Length

      Dim f_ As OneFunPtr = New OneFunPtr(AddressOf ExternalProgramCallOptimizerDone)

      Dim opt_ As New FormRCSolver
      opt_.setForm(Me)
      opt_.OptimizerInit(title_, "maxa", "mina", "a0", maxN, strA, "a", "er", f_)
   End Sub

   ''' <summary>
   ''' Runs when the solver finishes. It writes every element of variable a, then the first element
   ''' of er, as one comma-separated line to res.txt. For example, a=[1,2] and er=0.5 give
   ''' "1,2,0.5".
   ''' </summary>
   Private Sub ExternalProgramCallOptimizerDone()
      Dim ia As Integer = GetMathIndex("a")
      Dim ie As Integer = GetMathIndex("er")
      ' If either variable is missing, nothing is written, but the form is still disposed below.
      If ia <> -1 And ie <> -1 Then
         '存储数据到指定目录
         Dim t As New StringBuilder
         ' For Each walks a two-dimensional array row by row, so values are written in row-major
         ' order.
         For Each p As Double In Math1(ia).K1
            t.Append(p.ToString & ",")
         Next
         t.Append(Math1(ie).K1(0, 0).ToString)

         Dim fs_ As String = saveDataDir_
         ' A separator is added only when missing, so folders given with or without a trailing
         ' backslash both work.
         If saveDataDir_.EndsWith("\") = False Then fs_ &= "\"
         fs_ &= "res.txt"
         My.Computer.FileSystem.WriteAllText(fs_, t.ToString, False, System.Text.Encoding.UTF8)
      End If
      ' The callback may arrive on another thread, so Dispose is marshalled to the UI thread. The
      ' Boolean argument is ignored.
      Dim d_ As Action(Of Boolean) = New Action(Of Boolean)(Sub(b As Boolean) Dispose())
      If InvokeRequired Then
         Invoke(d_, False)
      Else
         d_.Invoke(False)
      End If
   End Sub

   ''' <summary>
   ''' Unwraps the three symbol arguments before copying. A non-empty return string from
   ''' FileCopyByList is treated as an error message.
   ''' </summary>
   Private Sub CopyFileFromList(srcDir As String, dstDir As String, f As String)
      srcDir = GetSymOnlyItem(srcDir)
      dstDir = GetSymOnlyItem(dstDir)
      f = GetSymOnlyItem(f)
      Dim res_ As String = FileCopyByList(srcDir, dstDir, f)
      If res_ <> "" Then DispContant(res_, False)
   End Sub

   ''' <summary>
   ''' Loads the data into a ClassPDFManger and outputs its estimated PDF or CDF values in slot 0.
   ''' The buffers are sized from GetDataSize after SetData, because the manager reports how many
   ''' points it produces.
   ''' </summary>
   Private Sub DataPDFAndCDF(x As String, isPDF As Boolean)
      Dim n As Matrix = Nothing
      If GetMatrixFromVar(x, 1, n) = False Then Return
      Dim mgr_ As New ClassPDFManger
      mgr_.SetData(n)
      Dim maxN As Integer = mgr_.GetDataSize - 1
      Dim c(0) As Double
      Dim s(0) As Double
      ReDim c(0 To maxN)
      ReDim s(0 To maxN)
      If isPDF Then mgr_.GetPDFData(c) Else mgr_.GetCDFData(c)
      ShowMatrix(c, 0)
      ' The source data is output in slot 1 only when Names does not hold exactly one entry.
      If Names.Length <> 1 Then
         '不是多组数据
         mgr_.GetSrcData(s)
         ShowMatrix(s, 1)
      End If
      mgr_.Dispose()
      mgr_ = Nothing
   End Sub

   ''' <summary>
   ''' Opens the kernel density window non-modally with a reference back to this form.
   ''' </summary>
   Private Sub ToolStripMenuItem17_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem17.Click
      Dim fk_ As New FormKDE
      fk_.vMain = Me
      fk_.Show()

   End Sub
   Private Sub InitKDEByType(tp As String)
      Dim n_ As Double
      If GetDoubleFromVar(tp, n_) = False Then DispContant("参数有误", False) : Return
      ' The range check keeps CInt from overflowing. CInt rounds half to even, so 2.5 selects
      ' kernel 2, while 3.5 becomes 4 and is rejected.
      If n_ < 0 Or n_ > 255 Then DispContant("参数有误", False) : Return
      Dim kde_ As New ClassKDE
      Select Case CInt(n_)
         Case 0
            kde_.Init(ModuleFun4.KDEType_E.Epanechnikov)
         Case 1
            kde_.Init(ModuleFun4.KDEType_E.RaisedCosine)
         Case 2
            kde_.Init(ModuleFun4.KDEType_E.Rectangular)
         Case 3
            kde_.Init(ModuleFun4.KDEType_E.Gaussian)
         Case Else
            DispContant("参数有误", False) : Return
      End Select
      ShowObject(kde_, 0)
   End Sub

   ''' <summary>
   ''' Builds a density estimator from paired data x and c, which must have equal element counts.
   ''' IsNothing after Init signals that initialisation failed.
   ''' </summary>
   Private Sub InitKDEByAuto(x As String, c As String)
      Dim vx_ As Matrix = Nothing
      Dim vc_ As Matrix = Nothing
      If GetMatrixFromVar(x, 1, vx_) = False Or GetMatrixFromVar(c, 2, vc_) = False Then Return
      If vx_.K1.Length <> vc_.K1.Length Then DispContant("两个参数维度不一致", False) : Return
      Dim kde_ As New ClassKDE
      kde_.Init(vx_, vc_)
      If kde_.IsNothing Then DispContant("初始化失败,请检查参数", False) : Return
      ShowObject(kde_, 0)

   End Sub

   ''' <summary>
   ''' tp 0 returns the parameter count and tp 1 the formula. Higher codes first resolve x as a
   ''' matrix variable or a literal number. Then 10 sets one shared width, 11 sets all parameters,
   ''' 12 evaluates the CDF and 13 the PDF.
   ''' </summary>
   Private Sub KDEFun(kde As String, x As String, tp As Byte)
      Dim v As ClassKDE = Nothing
      If GetObjFromVar(kde, v, "ClassKDE") = False Then DispContant("无法识别的参数:" & kde, False) : Return
      If tp = 0 Then
         ShowMatrix(CDbl(v.GetParamSize), 0)
      ElseIf tp = 1 Then
         ShowLatex(v.GetExpress, "")
      Else
         Dim vx_ As Matrix = Nothing
         Dim index_ As Integer = GetMathIndex(x)


         If index_ <> -1 Then
            vx_ = Math1(index_)
         Else
            Dim d_ As Double
            ' A literal number becomes a one-element matrix, so a single value can be passed
            ' without a variable.
            If Double.TryParse(x, d_) Then
               vx_ = New Matrix
               vx_.m = 1
               vx_.K1(0, 0) = d_
            Else
               DispContant("第2个参数有误", False) : Return
            End If
         End If
         If tp = 10 Then
            ' Only the first element is used as the common width.
            v.SetWidthBySame(vx_.K1(0, 0))
         ElseIf tp = 11 Then
            If v.GetParamSize <> vx_.K1.Length Then DispContant("参数个数有误", False) : Return
            v.SetParam(vx_.K1)
         ElseIf tp = 12 Then
            ShowMatrix(v.CaclCDF(vx_.K1), 0)
         ElseIf tp = 13 Then
            ShowMatrix(v.CaclPDF(vx_.K1), 0)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Opens the capture window non-modally using this form's icon.
   ''' </summary>
   Private Sub ToolStripMenuItem20_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem20.Click
      Dim f_ As New FormCapture
      f_.Icon = Me.Icon
      f_.Show()
   End Sub

   ''' <summary>
   ''' Argument v must have four rows and two or three columns, where each column describes one
   ''' curve. Argument n sets the points per curve. The output has one column per curve.
   ''' </summary>
   Private Sub DataSmoothLineIn2Point(v As String, n As String)
      Dim v_ As Matrix = Nothing
      If GetMatrixFromVar(v, 1, v_) = False Then Return
      If v_.K1.GetLength(0) <> 4 Then DispContant("第1个参数行数不为4", False) : Return
      If v_.K1.Length <> 8 And v_.K1.Length <> 12 Then
         DispContant("第1个参数列数只能为2或者3", False) : Return
      End If
      Dim n_ As Double = 0
      If GetDoubleFromVar(n, n_) = False Then Return
      If n_ < 1.9 Or n_ > 100000000.0 Then DispContant("第2个参数范围有误", False) : Return
      ' Ceiling turns 1.9 into 2 and 50.2 into 51, so at least two points are produced per curve.
      Dim nCurvePointN As Integer = CInt(Math.Ceiling(n_))
      ' Dividing the element count by the four rows gives the column count, which is 2 or 3.
      Dim nCurcveN As Integer = CInt(Math.Round(v_.K1.Length / 4))
      Dim data1(,) As Double = New Double(0, 0) {}
      ReDim data1(0 To nCurvePointN - 1, 0 To nCurcveN - 1)
      ' The first element of each of the four rows is passed.
      data_calcSmoothLineIn2Point(v_.K1(0, 0), v_.K1(1, 0), v_.K1(2, 0), v_.K1(3, 0), nCurcveN, nCurvePointN, data1(0, 0))
      ShowMatrix(data1, 0)
   End Sub

   ''' <summary>
   ''' Computes a matrix function for a square matrix with a single scalar exponent. It outputs u in
   ''' slot 0 and v in slot 1. A zero return from matrixFunForPow means failure.
   ''' </summary>
   Private Sub PowMatrix(a As String, n As String)
      Dim v_ As Matrix, n_ As Matrix
      If GetMatrixFromVar(a, 1, v_) = False Or GetMatrixFromVar(n, 2, n_) = False Then Return
      Dim size As Integer = v_.K1.GetLength(0)
      If size * size <> v_.K1.Length Then DispContant("参数必须为方阵", False) : Return
      If n_.K1.Length <> 1 Then DispContant("第2个参数元素个数必须为1", False) : Return
      Dim nMax_ As Integer = size - 1
      Dim u(0, 0) As Double
      Dim v(0, 0) As Double
      ReDim u(0 To nMax_, 0 To nMax_)
      ReDim v(0 To nMax_, 0 To nMax_)
      If matrixFunForPow(v_.K1(0, 0), size, u(0, 0), v(0, 0), n_.K1(0, 0)) = 0 Then DispContant("矩阵函数计算失败", False) : Return
      ShowMatrix(u, 0)
      ShowMatrix(v, 1)
   End Sub

   ''' <summary>
   ''' type 0 builds a vibration model from six integer counts plus a parameter vector. type 1 to 7
   ''' query an existing model: parameter count, parameters, counts, formula, value, first
   ''' derivative and second derivative at x.
   ''' </summary>
   Private Sub mulPeakFun(var() As String, type As Byte)
      If type = 0 Then
         Dim vN As Matrix = Nothing
         If GetMatrixFromVar(var(0), 1, vN) = False Then Return
         If vN.K1.Length <> 6 Then DispContant("第1个参数必须是元素为6的矩阵变量", False) : Return
         Dim n(5) As Integer
         Dim v1 As Double() = CopyArry2DTo1D(vN.K1)
         For i = 0 To 5
            ' Each count must lie between 0 and 10000. CInt then rounds fractional inputs to the
            ' nearest integer.
            If v1(i) < 0 Or v1(i) > 10000 Then DispContant("第1个参数里元素值有误[" & v1(i).ToString, False) : Return
            n(i) = CInt(v1(i))
         Next
         Dim ParamMatrix As Matrix = Nothing
         If GetMatrixFromVar(var(1), 2, ParamMatrix) = False Then Return
         Dim fun As New ModuleExportClass.ClassByOptFunForVibration
         fun.Init(n(0), n(1), n(2), n(3), n(4), n(5))
         ' The expected parameter count is known only after Init. On a mismatch the new object is
         ' closed before returning.
         If fun.GetParamSize <> ParamMatrix.K1.Length Then DispContant("第2个变量元素个数与第一个参数不匹配,第2个参数元素个数应该为:" & fun.GetParamSize.ToString, False) : fun.Close() : Return
         fun.SetAllParam(ParamMatrix.K1)
         ShowObject(fun, 0)
      Else
         Dim obj_ As ModuleExportClass.ClassByOptFunForVibration = Nothing
         If GetObjFromVar(var(0), obj_, "ClassByOptFunForVibration") = False Then DispContant("第1个参数有误", False) : Return

         If type = 1 Then
            ShowMatrix(CDbl(obj_.GetParamSize), 0)
         ElseIf type = 2 Then
            ShowMatrix(obj_.GetAllParam, 0)
         ElseIf type = 3 Then
            ShowMatrix(obj_.GetN, 0)
         ElseIf type = 4 Then
            ShowLatex(obj_.GetResult, "2D振动-多峰模型")
         Else
            ' Types 5 to 7 need the evaluation points. Any other type above 4 reads them but shows
            ' nothing.
            Dim x As Matrix = Nothing
            If GetMatrixFromVar(var(1), 2, x) = False Then Return
            If type = 5 Then
               ShowMatrix(obj_.CalcExpress(x.K1), 0)
            ElseIf type = 6 Then
               ShowMatrix(obj_.CalcFirstDiff(x.K1), 0)
            ElseIf type = 7 Then
               ShowMatrix(obj_.CalcSecondDiff(x.K1), 0)
            End If
         End If
      End If
   End Sub
End Class
