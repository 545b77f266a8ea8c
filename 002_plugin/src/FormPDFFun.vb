''' <summary>
''' Shows probability density functions obtained from a native module and fits them all to a chosen
''' data sample on background threads. Each selected function appears as a LaTeX formula in a web
''' browser. Solve copies the settings into fields, sets the run flag and starts two threads: Run
''' drives the optimizer, and UpdateThread polls every 128 ms. Each poll copies sorted handles and
''' errors into pdf_ and pdfEr_ and refreshes the result list through Invoke. The flag is shared
''' under vLock_, and state_ decides whether selecting a function shows only its formula or also
''' plots it against the sample.
''' </summary>
Public Class FormPDFFun
    Public vMain As FormNumber = Nothing

    ''' <summary>
    ''' One wrapper per native function id, in the same order as the rows of ListView_, so a row
    ''' index is also an index into this array.
    ''' </summary>
    Private vecPDF_() As ClassPDFFun = New ClassPDFFun(0) {}

    ''' <summary>
    ''' 0 makes the selection handlers do nothing, 1 shows only the formula, and 2 also plots the
    ''' selected function against the data held by vOptimizer_.
    ''' </summary>
    Private state_ As Byte = 0
    Private vCode_ As String
    ''' <summary>
    ''' Guards only vIsRun_, which Run, UpdateThread and the UI thread all read or write.
    ''' </summary>
    Private vLock_ = New Object
    Private vUpdateLock_ = New Object
    Private vUpdateThread_ As Threading.Thread = Nothing

    Private vIsRun_ As Boolean = False
    Private vOptimizer_ As ClassPDFManger = Nothing
    Private threadNum_ As Integer
    Private nbirdNum_ As Integer
    Private iterNum_ As Integer
    Private stopError_ As Double

    Private solver_() As RandSolverType_E = New RandSolverType_E(0) {}
    Private data_ As Matrix
    ''' <summary>
    ''' pdf_ and pdfEr_ receive the sorted function handles and their errors from the native
    ''' manager. pdfUp_ and pdfUpEr_ keep what was last written to ListView_res, so later refreshes
    ''' rewrite only rows that changed. Solve resizes all four to the number of functions.
    ''' </summary>
    Private pdf_() As ULong = New ULong(0) {}
    Private pdfUp_() As ULong = New ULong(0) {}
    Private pdfEr_() As Double = New Double(0) {}
    Private pdfUpEr_() As Double = New Double(0) {}

    ''' <summary>
    ''' Name of the sample last solved. Plotting is only offered when the combo box shows this same
    ''' name, because vOptimizer_ holds that sample's data.
    ''' </summary>
    Private upDataName_ As String = ""
    Private Function IsRun() As Boolean
        Dim flag As Boolean
        SyncLock vLock_
            flag = vIsRun_
        End SyncLock
        Return flag
    End Function
    ''' <summary>
    ''' Sets up the two-axis chart, fills the function list and the sample list, and builds the HTML
    ''' prefix before enabling the selection handlers.
    ''' </summary>
    Private Sub FormPDFFun_Load(sender As Object, e As EventArgs) Handles Me.Load

        DrawCurve_.IsShowLabel = True
        DrawCurve_.Axis_X_Text = "样本"
        DrawCurve_.Axis_Y_Left_Text = "PDF值"
        DrawCurve_.Axis_Y_Right_Text = "CDF值"
        ' The right axis shows CDF values, so it is fixed from 0 to 1 in steps of 0.2.
        DrawCurve_.Axis_Y_Right_Start = 0.0
        DrawCurve_.Axis_Y_Right_Step = 0.2
        DrawCurve_.MaxYRight = 1.0
        DrawCurve_.Title = "数据"

        DrawCurve_.AxisTextFont = New Font(Font.FontFamily, 12)
        DrawCurve_.GetBitSize()
        DrawCurve_.DrawAxis()
        DrawCurve_.UpData()


        HideProcess()

        Me.Icon = FormNumber.Icon

        Dim num As Integer
        Dim nums As Integer = 0
        ' The first call passes a count of 0 and only returns how many functions exist. The second
        ' call passes ids(0) with that count, so the native side fills the id array.
        num = ModuleFun4.pdf_getAllPDFFun(nums, 0)
        Dim ids() As Integer
        If num <> 0 Then
            ReDim ids(0 To num)
            ModuleFun4.pdf_getAllPDFFun(ids(0), num)
            Dim pdfitems As List(Of ListViewItem) = New List(Of ListViewItem)
            Dim itm As ListViewItem
            ' num becomes the last index. With 5 ids, vecPDF_ gets entries 0 to 4, and the rows
            ' are numbered 1 to 5.
            num -= 1
            ReDim vecPDF_(0 To num)
            For i As Integer = 0 To num
                vecPDF_(i) = New ClassPDFFun(ids(i))
                itm = New ListViewItem((i + 1).ToString())
                itm.SubItems.Add(vecPDF_(i).GetName)
                pdfitems.Add(itm)
            Next
            Me.ListView_.Items.Clear()
            Me.ListView_.Items.AddRange(pdfitems.ToArray)
        End If
        If vMain IsNot Nothing Then
            ' Solve later finds the matrix again by matching the trimmed combo text against these
            ' names.
            For Each mat In vMain.Math1
                ComboBox_data.Items.Add(mat.Name)
            Next
        End If

        ' Opening HTML for the formula view: the form's font and a gbk charset. The selection
        ' handler appends the formula between $$ marks and closes the div.
        vCode_ = "<div style=""MARGIN:0cm 0cm 0pt;FONT-FAMILY:" & Font.Name & ";FONT-SIZE:14.5pt;""><meta http-equiv=""content-type"" content=""text/html;charset=gbk""/><P>"

        ' From here on, selection events are handled; any raised while the lists were being filled
        ' were ignored.
        state_ = 1
    End Sub


    ''' <summary>
    ''' Shows the formula for the single selected function. In state 2 it also plots the function;
    ''' otherwise it hides any existing curves. 查看 and the combo handler also call it directly with
    ''' Nothing arguments.
    ''' </summary>
    Private Sub ListView__SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_.SelectedIndexChanged
        If state_ = 0 Then
            Return
        End If
        If IsRun() Then
            MessageBox.Show("计算过程中,不进行显示")
            Return
        End If
        If ListView_.SelectedItems Is Nothing Then
            Return
        End If
        If ListView_.SelectedItems.Count <> 1 Then
            Return
        End If

        Dim idx As Integer
        idx = ListView_.SelectedItems(0).Index
        If idx >= vecPDF_.Length Then
            Return
        End If

        WebBrowser_.DocumentText = ModuleFun.ConstLatexLink & vCode_ & "$$" & vecPDF_(idx).GetExpress() & "$$</div>"

        If state_ = 2 Then
            PlotPDF(vecPDF_(idx))
            Return
        End If

        ' Lines are hidden rather than removed, so PlotPDF can find four lines and reuse their
        ' arrays. A Nothing entry ends the handler before the redraw.
        If DrawCurve_.Lines.Count <> 0 Then
            For Each line__ In DrawCurve_.Lines
                If line__ Is Nothing Then
                    Return
                End If
                line__.IsShowLine = False
            Next
        End If

        DrawCurve_.Title = ""
        DrawCurve_.IsShowLabel = False
        DrawCurve_.X_IsSame = True
        DrawCurve_.IsDoubleYAxis = True

        DrawCurve_.DrawLine()
        DrawCurve_.DrawLabel()
        DrawCurve_.UpData()
        DrawCurve_.StartOK = True
    End Sub
    ''' <summary>
    ''' If any y value is NaN or beyond ±1e100, including infinities, the whole curve is zeroed. For
    ''' example, {0.1, NaN, 0.3} becomes {0, 0, 0}, so a flat line is drawn instead of unusable
    ''' values.
    ''' </summary>
    Private Sub NormY(ByVal p As ClassLine)
        Dim n__ As Integer = p.y.Length - 1

        Dim isAbs As Boolean = False
        For i As Integer = 0 To n__
            If Double.IsNaN(p.y(i)) Then
                isAbs = True
                Exit For
            End If
            If p.y(i) < -1.0E+100 Or p.y(i) > 1.0E+100 Then
                isAbs = True
                Exit For
            End If
        Next
        If isAbs Then
            For i As Integer = 0 To n__
                p.y(i) = 0.0
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws four lines that share the sample x values from GetSrcData: 0 source CDF and 3
    ''' predicted CDF on the right axis, 1 source PDF and 2 predicted PDF on the left. It needs a
    ''' previous Run to have loaded at least two samples into vOptimizer_.
    ''' </summary>
    Private Sub PlotPDF(ByVal pdf As ClassPDFFun)
        If vOptimizer_ Is Nothing Then
            Return
        End If
        Dim n As Integer = vOptimizer_.GetDataSize()

        If n < 2 Then
            Return
        End If

        ' An error of 1e100 or more is taken to mean the function has not been optimized yet.
        If pdf.GetError() < 1.0E+100 Then
            DrawCurve_.Title = pdf.GetName() & ", 误差:" & pdf.GetError().ToString()
        Else
            DrawCurve_.Title = pdf.GetName() & ", 当前模型没有优化"
        End If

        Dim line__ As ClassLine
        ' When the chart does not hold exactly four lines, for example on the first plot, all four
        ' are built. Otherwise the arrays are reused and reallocated only when the sample count
        ' changed. The source values are refilled every time because a later solve may have loaded
        ' different data.
        If DrawCurve_.Lines.Count <> 4 Then
            ReDim DrawCurve_.Lines(0 To 3)
            line__ = New ClassLine
            ReDim line__.x(0 To n - 1)
            ReDim line__.y(0 To n - 1)

            line__.X_Is_Incremental = True
            line__.YAxisIsLeft = False
            line__.Name = "原始CDF"
            line__.Pen = New Pen(Brushes.Green, 2)
            vOptimizer_.GetSrcData(line__.x)
            vOptimizer_.GetCDFData(line__.y)
            DrawCurve_.Lines(0) = line__

            line__ = New ClassLine
            ReDim line__.x(0 To n - 1)
            ReDim line__.y(0 To n - 1)

            line__.X_Is_Incremental = True
            line__.YAxisIsLeft = True
            line__.Name = "原始PDF"
            line__.Pen = New Pen(Brushes.Black, 2)
            vOptimizer_.GetSrcData(line__.x)
            vOptimizer_.GetPDFData(line__.y)
            DrawCurve_.Lines(1) = line__

            line__ = New ClassLine
            ReDim line__.x(0 To n - 1)
            ReDim line__.y(0 To n - 1)

            line__.X_Is_Incremental = True
            line__.YAxisIsLeft = True
            line__.Name = "预测PDF"
            line__.Pen = New Pen(Brushes.Red, 2)
            vOptimizer_.GetSrcData(line__.x)
            DrawCurve_.Lines(2) = line__

            line__ = New ClassLine
            ReDim line__.x(0 To n - 1)
            ReDim line__.y(0 To n - 1)

            line__.X_Is_Incremental = True
            line__.YAxisIsLeft = False
            line__.Name = "预测CDF"
            line__.Pen = New Pen(Brushes.Blue, 2)
            vOptimizer_.GetSrcData(line__.x)
            DrawCurve_.Lines(3) = line__
        Else
            If DrawCurve_.Lines(0).x.Length <> n Then

                line__ = DrawCurve_.Lines(0)
                ReDim line__.x(0 To n - 1)
                ReDim line__.y(0 To n - 1)
                vOptimizer_.GetSrcData(line__.x)
                vOptimizer_.GetCDFData(line__.y)

                line__ = DrawCurve_.Lines(1)
                ReDim line__.x(0 To n - 1)
                ReDim line__.y(0 To n - 1)
                vOptimizer_.GetPDFData(line__.y)
                vOptimizer_.GetSrcData(line__.x)

                line__ = DrawCurve_.Lines(2)
                ReDim line__.x(0 To n - 1)
                ReDim line__.y(0 To n - 1)
                vOptimizer_.GetSrcData(line__.x)

                line__ = DrawCurve_.Lines(3)
                ReDim line__.x(0 To n - 1)
                ReDim line__.y(0 To n - 1)
                vOptimizer_.GetSrcData(line__.x)
            Else
                line__ = DrawCurve_.Lines(0)
                vOptimizer_.GetSrcData(line__.x)
                vOptimizer_.GetCDFData(line__.y)

                line__ = DrawCurve_.Lines(1)
                vOptimizer_.GetSrcData(line__.x)
                vOptimizer_.GetPDFData(line__.y)

                line__ = DrawCurve_.Lines(2)
                vOptimizer_.GetSrcData(line__.x)

                line__ = DrawCurve_.Lines(3)
                vOptimizer_.GetSrcData(line__.x)
            End If
        End If

        For Each p In DrawCurve_.Lines
            p.IsShowLine = True
        Next

        line__ = DrawCurve_.Lines(2)
        ' The native code evaluates the function at each x value and writes the results into y
        ' from index 0 for x.Length points. The CDF call below works the same way.
        ModuleFun4.pdf_calcPDF(pdf.GetPtr(), line__.x(0), line__.y(0), line__.x.Length)

        NormY(line__)

        line__ = DrawCurve_.Lines(3)
        ModuleFun4.pdf_calcCDF(pdf.GetPtr(), line__.x(0), line__.y(0), line__.x.Length)

        NormY(line__)


        ' Axis and label settings are restored here because the selection handler turns labels
        ' off. Initialization runs before the axes are sized and drawn.
        DrawCurve_.Axis_Y_Right_Start = 0
        DrawCurve_.Axis_Y_Right_Step = 0.2
        DrawCurve_.MaxYRight = 1.0
        DrawCurve_.IsShowLabel = True
        DrawCurve_.X_IsSame = True
        DrawCurve_.IsDoubleYAxis = True
        DrawCurve_.Initialization()

        DrawCurve_.GetBitSize()
        DrawCurve_.DrawAxis()
        DrawCurve_.DrawLine()
        DrawCurve_.DrawLabel()
        DrawCurve_.UpData()
        DrawCurve_.StartOK = True
    End Sub
    Private Sub FormPDFFun_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If Width > 100 And Height > 100 Then
            WebBrowser_.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Hides the progress bar and stretches the result list up into its space. The work is
    ''' marshalled with Invoke because UpdateThread calls this at the end of a run.
    ''' </summary>
    Private Sub HideProcess()
        Dim act__ As Action(Of Boolean) = Sub(v As Boolean)
                                              ProgressBar_Process.Hide()
                                              Dim h As Integer
                                              h = (ListView_res.Top - ProgressBar_Process.Top) + ListView_res.Height
                                              ListView_res.Top = ProgressBar_Process.Top
                                              ListView_res.Height = h
                                          End Sub
        If InvokeRequired Then
            Invoke(act__, New Object() {True})
        Else
            act__(True)
        End If
    End Sub
    ''' <summary>
    ''' Moves the result list down by the bar height plus a 6 px gap. HideProcess undoes this
    ''' exactly: with the bar at top 10 and height 20, a list at top 10 and height 300 becomes top
    ''' 36 and height 274. HideProcess then computes (36 - 10) + 274 = 300 and sets the top back to
    ''' 10.
    ''' </summary>
    Private Sub ShowProcess()
        ContextMenuStrip1.Hide()
        ProgressBar_Process.Value = 0
        Dim h As Integer
        h = ProgressBar_Process.Height + 6
        Dim top As Integer
        top = ProgressBar_Process.Top + h
        Dim newh As Integer
        newh = ListView_res.Height - h
        ListView_res.Top = top
        ListView_res.Height = newh
        ProgressBar_Process.Visible = True
    End Sub
    ''' <summary>
    ''' Validates the sample, stopping error and solver choice. It then copies every setting into
    ''' fields, so the worker threads never read controls.
    ''' </summary>
    Private Sub Button_Solve_Click(sender As Object, e As EventArgs) Handles Button_Solve.Click
        If IsRun() Then
            MessageBox.Show("当前正在匹配优化")
            Return
        End If

        Dim i As Integer
        i = vMain.GetMathIndex(ComboBox_data.Text.Trim())
        If i = -1 Then
            MessageBox.Show("没有设置【数据样本】")
            Return
        End If

        Me.data_ = vMain.Math1(i)
        ' K1 must hold at least two entries, matching the two-sample minimum that PlotPDF later
        ' requires.
        If data_.K1.Length < 2 Then
            MessageBox.Show("【数据样本】数据太少")
            Return
        End If

        ' Parsed with the current culture's number format.
        If Not Double.TryParse(Me.TextBox_error.Text, stopError_) Then
            MessageBox.Show("【" & Me.Label_error.Text & "】有误")
            Return
        End If

        Dim solver As List(Of RandSolverType_E) = New List(Of RandSolverType_E)
        If CheckBox_LG.Checked Then
            solver.Add(RandSolverType_E.LG_E)
        End If
        If CheckBox_SWO.Checked Then
            solver.Add(RandSolverType_E.SWO1_E)
        End If
        If CheckBox_SWO2.Checked Then
            solver.Add(RandSolverType_E.SWO2_E)
        End If
        If CheckBox_LG2.Checked Then
            solver.Add(RandSolverType_E.LG2_E)
        End If
        If CheckBox_SC_Fast.Checked Then
            solver.Add(RandSolverType_E.SC2_E)
        End If
        If CheckBox_SC_Slow.Checked Then
            solver.Add(RandSolverType_E.SC_E)
        End If
        If CheckBox_GTO.Checked Then
            solver.Add(RandSolverType_E.GTO_E)
        End If
        If CheckBox_Run.Checked Then
            solver.Add(RandSolverType_E.RUN_E)
        End If

        If solver.Count = 0 Then
            MessageBox.Show("必须至少选择一个求解器")
            Return
        End If
        threadNum_ = Convert.ToInt32(Me.NumericUpDown_threadNum.Value)
        nbirdNum_ = Convert.ToInt32(Me.NumericUpDown_nbirdNum.Value)
        iterNum_ = Convert.ToInt32(Me.NumericUpDown_IterNum.Value)
        solver_ = solver.ToArray
        Me.upDataName_ = ComboBox_data.Text.Trim()
        ReDim pdf_(0 To vecPDF_.Length - 1)
        ReDim pdfEr_(0 To vecPDF_.Length - 1)
        ReDim pdfUp_(0 To vecPDF_.Length - 1)
        ReDim pdfUpEr_(0 To vecPDF_.Length - 1)
        ' The flag is set here, before either thread starts. If it were set only inside Run,
        ' UpdateThread could see false on its first check and exit at once.
        vIsRun_ = True
        ShowProcess()
        Dim t__ As Threading.Thread = New Threading.Thread(AddressOf Run)
        t__.Start()
        vUpdateThread_ = New Threading.Thread(AddressOf UpdateThread)
        vUpdateThread_.Start()

    End Sub
    ''' <summary>
    ''' Runs on a worker thread. The optimizer is created once and reused by later solves. The last
    ''' UpdateOptimizerInfo call shows the final results even if UpdateThread's last poll came
    ''' before RunOptimizer returned. Clearing the flag then ends UpdateThread's loop.
    ''' </summary>
    Private Sub Run()
        SetRun(True)

        If vOptimizer_ Is Nothing Then
            vOptimizer_ = New ClassPDFManger
        End If
        ' SetData returns False for this sample; the run ends and no optimization starts.
        If vOptimizer_.SetData(data_) = False Then
            MessageBox.Show("数据样本第2列有小于0的数据", "出错")
            SetRun(False)
            Return
        End If

        vOptimizer_.RunOptimizer(vecPDF_, solver_, threadNum_, nbirdNum_, iterNum_, stopError_)
        UpdateOptimizerInfo()
        SetRun(False)
    End Sub
    ''' <summary>
    ''' Finds the function behind the selected result row by comparing native handles, then selects
    ''' that function's row in ListView_. The bound works because pdf_ was sized from vecPDF_.
    ''' </summary>
    Private Sub 查看ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 查看ToolStripMenuItem.Click

        If ListView_res.Items.Count = 0 OrElse ListView_res.SelectedItems.Count <> 1 Then
            Return
        End If
        Dim i As Integer
        i = ListView_res.SelectedItems(0).Index
        If pdf_.Length <= i Then
            Return
        End If
        Dim ptr As ULong
        Dim n As Integer
        ptr = pdf_(i)
        n = pdf_.Count - 1
        For i = 0 To n
            If vecPDF_(i).GetPtr() = ptr Then

                ' State 0 makes the selection event raised by the next lines do nothing. The
                ' handler is then called once in state 2 to show the formula and the plot.
                state_ = 0
                TabControl1.SelectedTab = TabPage1
                ListView_.Items(i).Selected = True
                state_ = 2
                ListView__SelectedIndexChanged(Nothing, Nothing)
                ListView_res.Focus()
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Enables plotting only when the chosen sample is the one last solved. During a run, or for
    ''' any other sample, only formulas are shown.
    ''' </summary>
    Private Sub ComboBox_data_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_data.SelectedIndexChanged
        If state_ = 0 Then
            Return
        End If
        If IsRun() Then
            state_ = 1
            Return
        End If

        If vOptimizer_ IsNot Nothing Then
            If upDataName_ = ComboBox_data.Text.Trim() Then
                state_ = 2
                ListView__SelectedIndexChanged(Nothing, Nothing)
            Else
                state_ = 1
            End If
        Else
            state_ = 1
        End If
    End Sub

    ''' <summary>
    ''' The result menu stays closed while a run is writing pdf_.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If IsRun() Then
            e.Cancel = True
            Return
        End If
    End Sub
    ''' <summary>
    ''' Refreshes progress and results every 128 ms while the flag is set, then restores the layout.
    ''' </summary>
    Private Sub UpdateThread()
        While IsRun() = True
            Threading.Thread.Sleep(128)
            UpdateOptimizerInfo()
        End While
        HideProcess()
    End Sub
    ''' <summary>
    ''' Asks for a variable name, removes its spaces and lowercases it. After vMain accepts the
    ''' name, a clone of the selected function is shown in vMain under that name.
    ''' </summary>
    Private Sub 导出ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出ToolStripMenuItem.Click
        If ListView_.SelectedItems.Count <> 1 Then
            Return
        End If
        Dim i As Integer
        i = ListView_.SelectedItems(0).Index
        If i >= vecPDF_.Length Then
            Return
        End If

        Dim s As String
        s = InputBox("输入变量名称", "导出", "p").Replace(" ", "")
        If s = "" Then
            Return
        End If
        s = s.ToLower
        If vMain.NameIsApply(s) = False Then
            MessageBox.Show("此名称禁用")
            Return
        End If

        vMain.Names(0) = s

        vMain.ShowObject(vecPDF_(i).ClonePDF(), 0)
        vMain.RichTextBox_math1.AppendText(vbLf)
        vMain.Show()
        vMain.Focus()
    End Sub
    Private Sub SetRun(ByVal flag As Boolean)
        SyncLock vLock_
            vIsRun_ = flag
        End SyncLock
    End Sub
    ''' <summary>
    ''' Only asks the optimizer to stop. The run flag is cleared later by Run once RunOptimizer
    ''' returns.
    ''' </summary>
    Private Sub Button_Stop_Click(sender As Object, e As EventArgs) Handles Button_Stop.Click
        If IsRun() = False Then
            Return
        End If
        If vOptimizer_ Is Nothing Then
            Return
        End If
        vOptimizer_.StopRun()
    End Sub

    ''' <summary>
    ''' Asks the optimizer to stop, then polls every 64 ms, still handling messages, until Run clears the flag
    ''' and UpdateThread, which invokes on this form, has ended.
    ''' </summary>
    Private Sub FormPDFFun_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If IsRun() Then
            vOptimizer_.StopRun()
            Me.Hide()
            ' Without DoEvents, the Invoke calls in UpdateOptimizerInfo could never run on this
            ' thread, so neither this loop nor UpdateThread would finish.
            While (IsRun() OrElse vUpdateThread_.IsAlive)
                Application.DoEvents()
                Threading.Thread.Sleep(64)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Pulls the progress and the sorted results from the optimizer and shows them on the UI
    ''' thread.
    ''' </summary>
    Private Sub UpdateOptimizerInfo()
        Dim setProcess As Action(Of Integer)
        setProcess = Sub(v As Integer)
                         ' The progress bar only moves forward; a lower reported value is ignored.
                         If v > ProgressBar_Process.Value Then
                             ProgressBar_Process.Value = v
                         End If
                     End Sub
        Dim act__ As Action(Of Integer)

        act__ = Sub(s As Integer)
                    Dim i, n As Integer
                    n = pdf_.Length - 1
                    ' When the row count does not match the array, for example on the first
                    ' refresh of a run, all rows are rebuilt and the copies are taken.
                    If ListView_res.Items.Count <> pdf_.Length Then
                        Dim pdfitems As List(Of ListViewItem) = New List(Of ListViewItem)
                        Dim itm As ListViewItem
                        Dim p As ClassPDFFun
                        For i = 0 To n
                            itm = New ListViewItem((i + 1).ToString())
                            ' A temporary wrapper pointed at the handle, used only to read the
                            ' function's name.
                            p = New ClassPDFFun
                            p.SetPtr(pdf_(i))
                            itm.SubItems.Add(p.GetName)
                            itm.SubItems.Add(pdfEr_(i).ToString())
                            pdfitems.Add(itm)
                            pdfUp_(i) = pdf_(i)
                            pdfUpEr_(i) = pdfEr_(i)
                        Next
                        ListView_res.Items.Clear()
                        ListView_res.Items.AddRange(pdfitems.ToArray)
                        Return
                    End If
                    For i = 0 To n
                        ' An unchanged handle updates only the error text, and only when it moved
                        ' by more than 1e-12. For example, 0.5 becoming 0.4 rewrites column 2
                        ' alone. A different handle means the sort order changed, so both the name
                        ' and the error are rewritten.
                        If pdf_(i) = pdfUp_(i) Then
                            If Math.Abs(pdfUpEr_(i) - pdfEr_(i)) > 0.000000000001 Then
                                ListView_res.Items(i).SubItems(2).Text = pdfEr_(i).ToString()
                            End If
                            pdfUpEr_(i) = pdfEr_(i)
                        Else
                            Dim p As ClassPDFFun
                            p = New ClassPDFFun
                            p.SetPtr(pdf_(i))
                            Dim itm As ListViewItem
                            itm = ListView_res.Items(i)
                            itm.SubItems(1).Text = p.GetName
                            itm.SubItems(2).Text = pdfEr_(i).ToString()
                            pdfUp_(i) = pdf_(i)
                            pdfUpEr_(i) = pdfEr_(i)
                        End If
                    Next
                End Sub

        ' The lock keeps Run's final refresh and UpdateThread's refreshes from writing pdf_ and
        ' pdfEr_ at the same time. It is separate from the run flag lock, so IsRun and SetRun do
        ' not wait while a refresh is underway.
        SyncLock vUpdateLock_

            ' Invoke blocks until the UI thread has run the delegate.
            Me.Invoke(setProcess, vOptimizer_.GetProcess())
            ' The native manager writes the sorted handles into pdf_ and their errors into pdfEr_,
            ' starting at index 0.
            ModuleFun4.pdfManger_getSortPDF(vOptimizer_.GetPtr(), pdf_(0), pdfEr_(0))
            Me.Invoke(act__, 1)
        End SyncLock
    End Sub

End Class
