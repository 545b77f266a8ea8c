' A WinForms dialog that searches for expressions fitting a one-column matrix y to a matrix x,
' built from a chosen set of functions. LoadFun fills the matrix lists, limits and function check
' boxes, then shows the form and can start a search at once. Button_Search_Click checks the inputs
' and calls Run. Run sets up a new ES_ExpressSearch_c, starts it, and launches DispFun on its own
' thread. DispFun polls the search about once a second and sends progress to the UI through
' Invoke. When the search ends it fills the result list, and menus then show, export or plot the
' results; solver and bird limits kept in the form's fields are copied into each new search.
Imports TalteVio
Imports MathSwordDraw.DrawCurve

Public Class FormES
    ''' <summary>
    ''' The current search object, replaced on every Run and freed on close; it stays Nothing before
    ''' the first search and is reset to Nothing when setXY rejects the data.
    ''' </summary>
    Dim obj_ As ES_ExpressSearch_c = Nothing
    ''' <summary>
    ''' Maps each lowercased function name to its check box; InitCheckBox builds it, LoadFun seeds
    ''' the checks from it, and Button_Search_Click collects the checked keys from it.
    ''' </summary>
    Dim mapFun_ As New Dictionary(Of String, CheckBox)
    ''' <summary>
    ''' Highest power used in arithmetic-only mode; Run passes it to the search and the 四则运算最高次数
    ''' menu edits it.
    ''' </summary>
    Dim normNum_ As Integer = 4

    Public objForm As FormNumber
    ''' <summary>
    ''' Guards CheckBox_CheckedChanged against re-entry, because that handler sets
    ''' CheckBox_show.Checked, which raises the same event again.
    ''' </summary>
    Dim isWork_ As Boolean = False
    Dim dispThread_ As System.Threading.Thread = Nothing

    ''' <summary>
    ''' Default search limits, copied into every new search by Run and editable through the 优化参数
    ''' menu; limitBirdRepeatSum_ is a Byte, so fun_Click keeps its input within 0 to 255.
    ''' </summary>
    Dim limitBirdIterSum_ As Integer = 16
    Dim limitBirdNum_ As Integer = 4
    Dim limitBirdRepeatSum_ As Byte = 3
    Dim limitSolverIterSum_ As Integer = 512
    Dim limitSolverLoopSum_ As Integer = 16
    Dim limitSolverEps_ As Double = 0.001
    Dim limitSolverError_ As Double = 1 / 1000000

    ''' <summary>
    ''' Selects the existing item whose numeric value is within 1e-16 of v, or else appends v and
    ''' selects it; e.g. items "0.99","0.999" with v "0.999" selects the second, while v "0.9" is
    ''' added and becomes the last selected item. Both v and every item must convert to Double.
    ''' </summary>
    Public Sub AddValueForComboBox(ByRef obj As ComboBox, v As String)
        Dim d As Double = v '字符串转换为double
        For Each item In obj.Items
            If Math.Abs(CDbl(item) - d) < 10 ^ -16 Then
                obj.SelectedItem = item
                Return
            End If
        Next
        '未曾选中,意味着加入到dom里
        obj.Items.Add(v)
        obj.SelectedIndex = obj.Items.Count - 1
    End Sub

    Private Sub InitCheckBox()
        ' The order of this list is the top-to-bottom order of the check boxes; the names are
        ' stored lowercased as keys.
        Dim listFun As String() = {
                            "Log", "Exp", "LogSign", "ExpSign", "Abs", "Sign",
                            "Sin", "Cos", "Tan", "Cot", "Asin", "Acos", "Atan", "ACot", "Sinh", "Cosh", "Tanh", "Coth", "ASinh", "ACosh", "ATanh", "ACoth",
                            "Erf", "Erfc", "Erfi", "Zeta", "BarnesG", "Gamma", "Dawson", "FresnelS", "FresnelC",
                            "SinIntegral", "CosIntegral", "SinhIntegral", "CoshIntegral", "LogIntegral", "ExpIntegral",
                            "LambertW", "InverseErf", "InverseErfc", "InverseErfi", "InverseGamma", "InverseZeta", "InverseSinhIntegral", "InverseCoshIntegral"}

        Dim boxY As Integer = 2
        Dim boxX As Integer = 2
        Dim arr(listFun.Length - 1) As Control
        Dim ix As Integer
        Dim formTem As Graphics = Me.CreateGraphics '采用默认字体创建控件
        For Each fName In listFun
            Dim obj As New CheckBox
            obj.Left = boxX
            obj.Top = boxY
            obj.Font = Me.Font
            obj.Text = fName
            ' Scales the measured text width by (len+5)/len to leave room for the box glyph; e.g.
            ' "Sin" measured at 20 px gives 20*8/3 ≈ 53 px, rounded to Integer.
            obj.Width = formTem.MeasureString(obj.Text, obj.Font).Width * (5 + obj.Text.Length) / (obj.Text.Length)
            ' Boxes stack in a single column with a 6 px gap, since boxX never changes.
            boxY += obj.Height + 6
            ' Dictionary.Add throws on a repeated key, so the names must be unique and this method
            ' runs once per form.
            mapFun_.Add(fName.ToLower, obj)
            arr(ix) = obj
            ix += 1
        Next
        formTem.Dispose()
        ' All boxes are added to the panel in one call after the loop.
        Panel_fun.Controls.AddRange(arr)
    End Sub

    ''' <summary>
    ''' Entry point from the caller, meant to be called once per form because InitCheckBox re-adds
    ''' the same keys. Empty x or y picks default matrices, limits are clamped into the controls'
    ''' ranges, and Nothing for setFun checks a default set of four functions.
    ''' </summary>
    Public Sub LoadFun(ByRef x As String, ByRef y As String,
                       minvar As Integer, maxvar As Integer,
                       limitSquaredError As Double, limitCorrelationR As Double,
                       ByRef setFun As HashSet(Of String), theardNum As Integer,
                       Optional isRun As Boolean = False)

        '加载可用矩阵
        For Each it As Matrix In objForm.Math1
            ComboBox_x.Items.Add(it.Name)
            ComboBox_y.Items.Add(it.Name)
        Next
        ' For x, an empty name picks the second-to-last matrix when there are several; e.g. with 3
        ' matrices x gets index 1 and y gets index 2, the last one.
        If x = "" Then
            If ComboBox_x.Items.Count > 1 Then
                ComboBox_x.SelectedIndex = ComboBox_x.Items.Count - 2
            Else
                ComboBox_x.SelectedIndex = 0
            End If
        Else
            ComboBox_x.Text = x
        End If

        If y = "" Then
            '优先匹配当前计算结果
            ComboBox_y.SelectedIndex = ComboBox_y.Items.Count - 1
        Else
            ComboBox_y.Text = y
        End If

        ' Clamps the variable counts to 2..1000 and the thread count to 1..16; e.g. minvar 0
        ' becomes 2 and theardNum 32 becomes 16.
        NumericUpDown_start.Value = Math.Min(1000, Math.Max(2, minvar))
        NumericUpDown_end.Value = Math.Min(1000, Math.Max(2, maxvar))
        NumericUpDown_thread.Value = Math.Min(16, Math.Max(1, theardNum))

        ' The ComboBox is passed through a local ByRef variable and assigned back;
        ' AddValueForComboBox never reassigns it, so the same control object is stored again.
        Dim box As ComboBox = ComboBox_r
        AddValueForComboBox(box, limitCorrelationR.ToString)
        ComboBox_r = box
        box = ComboBox_Error
        AddValueForComboBox(box, limitSquaredError.ToString)
        ComboBox_Error = box

        InitCheckBox()

        ' Names in setFun are matched without regard to case, and names that have no check box are
        ' ignored.
        If setFun Is Nothing Then
            mapFun_("log").Checked = True
            mapFun_("exp").Checked = True
            mapFun_("logsign").Checked = True
            mapFun_("expsign").Checked = True
        Else
            For Each it In setFun
                Dim key As String = it.ToLower
                If mapFun_.ContainsKey(key) Then
                    mapFun_(key).Checked = True
                End If
            Next
        End If

        ' The form is shown before the optional search so progress is visible while it runs.
        Me.Show()
        If isRun Then
            Button_Search_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Forwards to the current search, so a search object must already exist.
    ''' </summary>
    Public Sub addNewThread()
        obj_.addNewThread()
    End Sub
    ''' <summary>
    ''' Frees any previous search, copies the form's limits and options into a fresh search object,
    ''' and loads the data with setXY. Only if setXY succeeds does it start the worker threads and
    ''' the display thread that reports progress.
    ''' </summary>
    Private Sub Run(ByRef x As Double(,), ByRef y As Double(),
                    minvar As Integer, maxvar As Integer,
                    limitSquaredError As Double, limitCorrelationR As Double,
                    ByRef setFun As HashSet(Of String), theardNum As Integer, limitCandidateNum As Integer)
        If obj_ IsNot Nothing Then '如果在计算删除上一轮计算
            obj_.free()
        End If
        obj_ = New ES_ExpressSearch_c
        obj_.limitBirdIterSum_ = limitBirdIterSum_
        obj_.limitBirdNum_ = limitBirdNum_
        obj_.limitBirdRepeatSum_ = limitBirdRepeatSum_
        obj_.limitSolverEps_ = limitSolverEps_
        obj_.limitSolverError_ = limitSolverError_
        obj_.limitSolverIterSum_ = limitSolverIterSum_
        obj_.limitSolverLoopSum_ = limitSolverLoopSum_

        obj_.limitCorrelationR = limitCorrelationR
        obj_.limitSquaredError = limitSquaredError
        obj_.minVarNum = minvar
        obj_.maxVarNum = maxvar
        obj_.limitCandidateNum = limitCandidateNum
        ' Arithmetic-only mode is read from CheckBox_show.Enabled, which OpenUnNormExpress turns
        ' off in that mode.
        obj_.isOnlyNormal = Not CheckBox_show.Enabled
        obj_.normNum_ = normNum_
        obj_.setFunction(CheckBox_show.Checked, CheckBox_Implicit.Checked)
        ' If setXY rejects the data, no threads are started and no message is shown here.
        If obj_.setXY(x, y, setFun) = False Then
            obj_.free()
            obj_ = Nothing
            Return
        End If
        obj_.run(theardNum)

        ' The thread is kept in dispThread_ so FormClosing can wait for it to end.
        Dim thread = New System.Threading.Thread(AddressOf DispFun)
        dispThread_ = thread
        thread.Start()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Code 1 is the user stop; DispFun uses code 2 for its result cap and checks isStop to choose
    ''' its final message.
    ''' </summary>
    Private Sub Button_Stop_Click(sender As Object, e As EventArgs) Handles Button_Stop.Click
        If obj_ IsNot Nothing Then
            obj_.stopRun(1)
        End If
    End Sub

    ''' <summary>
    ''' Runs on a background thread and must touch controls only through Invoke. Each second it
    ''' waits while isGetResult is set and then calls getResult. If more than rr matches have
    ''' collected, it stops with code 2 and waits for isRun to clear. After the loop it gathers
    ''' results one last time, sorts them and fills the list.
    ''' </summary>
    Private Sub DispFun()
        ' The loop stops once the result count is above 512, while the final message uses >= 512,
        ' so it reports the cap only when the search was not stopped by the user.
        Const rr As Integer = 512
        ' Runs on the UI thread; tlong is elapsed milliseconds, integer-divided to whole seconds,
        ' e.g. 61500 shows 61.
        Dim dt As New Action(Of Integer)(
            Sub(tlong As Integer)
                Label_matchNum.Text = obj_.result.Count.ToString
                Label_searchNum.Text = obj_.searchNum.ToString

                Label_time.Text = (tlong \ 1000).ToString

                Label_error.Text = obj_.bestRes.squaredError.ToString
                Label_r.Text = obj_.bestRes.correlationR.ToString '相关系数
                Label_varNum.Text = obj_.getCurrentVarNum.ToString
                Me.Refresh()
                Application.DoEvents()
            End Sub)
        ' Builds one row per result, numbered from 1, with variable count, squared error and r,
        ' and adds them in a single AddRange. Selecting row 0 raises SelectedIndexChanged, which
        ' shows that result's details now that isRun is false.
        Dim dt2 As New Action(Of Boolean)(
            Sub(t As Boolean)
                If obj_.result.Count = 0 Then '并未得到结果
                Else
                    Dim maxId As Integer = obj_.result.Count - 1
                    Dim vArr(0) As ListViewItem
                    ReDim vArr(maxId)
                    For i = 0 To maxId
                        Dim re As ES_Result_c = obj_.result(i)
                        Dim item As New ListViewItem((i + 1).ToString)
                        item.SubItems.Add(re.varNum.ToString)
                        item.SubItems.Add(re.squaredError.ToString)
                        item.SubItems.Add(re.correlationR.ToString)
                        vArr(i) = item
                    Next
                    ListView_result.Items.Clear()
                    ListView_result.Items.AddRange(vArr)
                    ListView_result.Items(0).Selected = True
                    Me.Refresh()
                End If
                Application.DoEvents()
            End Sub)

        ' Environment.TickCount gives milliseconds, so each difference from systick is the elapsed
        ' time.
        Dim systick = Environment.TickCount
        While obj_.isRun

            System.Threading.Thread.Sleep(1000)
            '停止所有线程,转而进行处理
            While obj_.isGetResult

                System.Threading.Thread.Sleep(16)
            End While
            ' getResult is called only after isGetResult has cleared.
            obj_.getResult()

            If obj_.result.Count > rr Then

                obj_.stopRun(2)
                '等待收敛
                While obj_.isRun
                    System.Threading.Thread.Sleep(64)
                End While
                ' Leaving here skips this round's Invoke; the update after the loop covers it.
                Exit While
            End If
            '携带当前时间
            Me.Invoke(dt, New Object() {Environment.TickCount - systick})
        End While
        ' A final call picks up matches found since the last poll.
        obj_.getResult()

        Me.Invoke(dt, New Object() {Environment.TickCount - systick})
        '最后一轮优先填充所有的结果
        If obj_.result.Count = 0 And obj_.bestRes.squaredError < 10 ^ 200 Then
            ' When no expression met the limits, the best one seen is still listed, as long as its
            ' squared error is below 10^200.
            obj_.result.Add(obj_.bestRes)
        End If

        obj_.sort()

        Me.Invoke(dt2, New Object() {True}) '最后一轮筛选重要函数
        If obj_.result.Count >= rr And obj_.isStop = False Then
            MessageBox.Show("找到满足表达式过多,计算提前终止!")
        Else
            MessageBox.Show("计算终止!")
        End If
    End Sub

    ''' <summary>
    ''' Shows the details of the selected result once the search has finished.
    ''' </summary>
    Private Sub ListView_result_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_result.SelectedIndexChanged
        '切换索引后,更新答案
        If obj_.isRun Or obj_.result.Count = 0 Then
            Return
        End If
        If ListView_result.SelectedItems Is Nothing Then
            Return
        End If

        ' When the selection becomes empty, SelectedItems(0) throws and the empty Catch leaves the
        ' text as it was.
        Try
            Dim id As Integer = ListView_result.SelectedItems(0).Index
            If id < obj_.result.Count Then
                RichTextBox_res.Text = obj_.getResultInfo(obj_.result(id))
            Else
                RichTextBox_res.Clear()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
        RichTextBox_res.Copy()
    End Sub

    Private Sub 全选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem.Click
        RichTextBox_res.SelectAll()
    End Sub

    ''' <summary>
    ''' Writes every result of a finished search to a text file, each under a numbered header and
    ''' followed by a blank line, then passes the path to GotoFileAndSelectFile.
    ''' </summary>
    Private Sub 导出全部ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出全部ToolStripMenuItem.Click
        If obj_ Is Nothing Then
            Return
        End If
        If obj_.isRun Or obj_.result.Count = 0 Then
            Return
        End If

        Dim sfd As New SaveFileDialog
        sfd.Filter = "*.txt|*.txt"
        sfd.FileName = "ES_" + GetTimeString()
        If sfd.ShowDialog = DialogResult.OK Then
            Dim write As New IO.StreamWriter(sfd.FileName)
            Dim id As Integer = 0
            For Each it In obj_.result
                id += 1
                write.WriteLine("表达式" + id.ToString + "-----------------")
                write.WriteLine(obj_.getResultInfo(it))
                write.WriteLine("")
            Next
            write.Close()
            GotoFileAndSelectFile(sfd.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Plots the selected result: the original y in blue against the values calExpress gives for
    ''' the expression in red, both over row indices.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        If obj_ Is Nothing Then
            Return
        End If
        If obj_.isRun Or obj_.result.Count = 0 Then
            Return
        End If

        Dim id As Integer = 0

        Try
            id = ListView_result.SelectedItems(0).Index
            If id >= obj_.result.Count Then
                Return
            End If

        Catch ex As Exception
            Return
        End Try

        Dim expr As ES_Result_c = obj_.result(id)
        Dim yy() As Double = obj_.getY '原始数据
        If yy.Length = 1 Then
            Return '在loadY的时候,已经过滤了这种情况
        End If
        Dim ny() As Double = obj_.calExpress(expr)
        Dim numX(0) As Double
        ' The x axis is the row index; e.g. 5 rows give 0,1,2,3,4.
        ReDim numX(yy.Length - 1)
        For id = 0 To numX.Length - 1
            numX(id) = id
        Next

        Dim obj As New 二维绘图
        ' Makes room for two lines: slot 1 holds the original data and slot 0 the prediction.
        ReDim obj.DrawCurve1.Lines(1)
        obj.Icon = FormNumber.Icon
        '原始数据
        Dim line1 As ClassLine = New ClassLine
        line1.Name = "原始"
        line1.YAxisIsLeft = True
        line1.IsShowLine = True
        line1.IsShowDataPoint = False
        line1.x = numX
        line1.y = yy
        line1.X_Is_Incremental = True
        line1.Pen = New Pen(Brushes.Blue, 2)
        obj.DrawCurve1.Lines(1) = line1

        '预测数据
        Dim line2 As ClassLine = New ClassLine
        line2.Name = "预测"
        line2.YAxisIsLeft = True
        line2.IsShowLine = True
        line2.IsShowDataPoint = False
        line2.x = numX
        line2.y = ny
        line2.X_Is_Incremental = True
        line2.Pen = New Pen(Brushes.Red, 2)
        obj.DrawCurve1.Lines(0) = line2
        obj.TopLevel = True
        obj.TopMost = FormNumber.TopMost
        obj.Show()
        obj.DrawCurve1.Title = "误差平方 = " + expr.squaredError.ToString + ", 相关系数 = " + expr.correlationR.ToString
        obj.DrawCurve1.FunCall = New DrawCurve.FunCalls(AddressOf Me.FunCall)
        obj.DrawCurve1.X_IsSame = False
        obj.DrawCurve1.IsDoubleYAxis = False
        ' These DrawCurve calls run after Show in this order: initialise, measure pixel size, draw
        ' the axes, draw the lines, draw the labels, update; StartOK is set last.
        obj.DrawCurve1.Initialization()  '初始设置比例
        obj.DrawCurve1.Axis_X_Text = "数量"
        obj.DrawCurve1.Axis_Y_Left_Text = "数值"
        obj.DrawCurve1.IsShowLabel = True
        obj.DrawCurve1.GetBitSize() '计算坐标像素宽度
        obj.DrawCurve1.DrawAxis()
        obj.DrawCurve1.DrawLine()
        Dim dropDown As ToolStripMenuItem = obj.DrawCurve1.ContextMenuStrip.Items(0)
        dropDown.DropDownItems(0).Text = obj.DrawCurve1.Lines(0).Name
        dropDown.DropDownItems(1).Text = obj.DrawCurve1.Lines(1).Name

        obj.DrawCurve1.DrawLabel()
        obj.DrawCurve1.UpData()

        obj.DrawCurve1.StartOK = True
        obj.Focus()

    End Sub

    ''' <summary>
    ''' Callback handed to DrawCurve for text prompts, shown with this form's font.
    ''' </summary>
    Private Function FunCall(Tip As String, Title As String, ret As String) As Object
        Return InputBoxStr(Tip, Title, ret, Me.Font)
    End Function

    Private Sub FormES_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' While the display thread is alive the search is stopped and the thread is waited for.
        ' DoEvents keeps the UI thread pumping messages so its Invoke calls can finish.
        If dispThread_ IsNot Nothing AndAlso dispThread_.IsAlive Then
            If obj_ IsNot Nothing AndAlso obj_.isRun Then
                obj_.stopRun(1)
            End If
            While dispThread_.IsAlive
                Threading.Thread.Sleep(64)
                Application.DoEvents()
            End While
        End If
        ' Freed only after the display thread has ended, so DispFun no longer uses obj_.
        If obj_ IsNot Nothing Then
            obj_.free()
        End If
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        RichTextBox_res.Cut()
    End Sub

    ''' <summary>
    ''' Checks run in order: no search running, r and error limits parse, x is a known matrix, y is
    ''' a known one-column matrix, and both have the same row count. Only then are the checked
    ''' functions collected and Run called.
    ''' </summary>
    Private Sub Button_Search_Click(sender As Object, e As EventArgs) Handles Button_Search.Click
        If obj_ IsNot Nothing Then
            If obj_.isRun Then
                MessageBox.Show("当前还在查找中,如果需要重新查找,请先停止查找!")
                Return
            End If
        End If

        Dim limitCorrelationR As Double
        If Double.TryParse(ComboBox_r.Text, limitCorrelationR) = False Then
            MessageBox.Show("限制系数有误")
            Return
        End If

        Dim limitSquaredError As Double
        If Double.TryParse(ComboBox_Error.Text, limitSquaredError) = False Then
            MessageBox.Show("限制误差有误")
            Return
        End If

        Dim idx As Integer = objForm.GetMathIndex(ComboBox_x.Text)
        If idx = -1 Then
            MessageBox.Show("自变量x必须为矩阵变量")
            Return
        End If
        Dim idy As Integer = objForm.GetMathIndex(ComboBox_y.Text)
        If idy = -1 Then
GError:
            MessageBox.Show("因变量y必须为列数为1的矩阵变量")
            Return
        End If
        ' K1.Length counts every element, so it equals m only for one column; e.g. 10x1 gives 10 =
        ' 10, but 10x2 gives 20 ≠ 10.
        If objForm.Math1(idy).m <> objForm.Math1(idy).K1.Length Then
            GoTo GError
        End If

        If objForm.Math1(idy).m <> objForm.Math1(idx).m Then
            MessageBox.Show("自变量x与因变量y的行数不一致")
            Return
        End If

        ' Collects the lowercased names of the checked function boxes.
        Dim setFun As New HashSet(Of String)
        For Each it In mapFun_
            If it.Value.Checked Then
                setFun.Add(it.Key)
            End If
        Next
        RichTextBox_res.Clear()
        ListView_result.Items.Clear()
        ' Min and Max accept the two bounds in either order; e.g. start 6 and end 3 search 3 to 6
        ' variables. y is flattened to a 1-D array.
        Run(objForm.Math1(idx).K1, CopyArry2DTo1D(objForm.Math1(idy).K1),
            Math.Min(NumericUpDown_start.Value, NumericUpDown_end.Value),
            Math.Max(NumericUpDown_start.Value, NumericUpDown_end.Value),
            limitSquaredError, limitCorrelationR,
            setFun, NumericUpDown_thread.Value, NumericUpDown_selectNum.Value)
    End Sub

    Private Sub 全选ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem1.Click
        For Each it In mapFun_
            it.Value.Checked = True
        Next
    End Sub

    Private Sub 反选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 反选ToolStripMenuItem.Click
        For Each it In mapFun_
            it.Value.Checked = Not it.Value.Checked
        Next
    End Sub

    Private Sub 全不选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全不选ToolStripMenuItem.Click
        For Each it In mapFun_
            it.Value.Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Keeps at least one of the two boxes checked: clearing the last one checks CheckBox_show
    ''' again.
    ''' </summary>
    Private Sub CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_show.CheckedChanged, CheckBox_Implicit.CheckedChanged
        If isWork_ = True Then
            Return
        End If
        isWork_ = True
        If CheckBox_Implicit.Checked = False And CheckBox_show.Checked = False Then
            CheckBox_show.Checked = True
        End If
        isWork_ = False
    End Sub

    ''' <summary>
    ''' The menu item's Text selects the field, and its ToolTipText holds the current value, used as
    ''' the prompt's default. Input that is not a number is ignored. Integer and Byte fields take
    ''' the Double rounded to the nearest even, e.g. 12.5 becomes 12, and the tooltip then shows the
    ''' stored value.
    ''' </summary>
    Private Sub fun_Click(obj As ToolStripMenuItem, e As EventArgs)
        Dim val As Double
        Dim ret As String = InputBoxStr(obj.Text, "", obj.ToolTipText, Me.Font)
        If Double.TryParse(ret, val) = False Then
            Return
        End If
        Dim name As String = obj.Text
        Select Case name
            Case "solverError"
                Me.limitSolverError_ = val
                obj.ToolTipText = val.ToString
            Case "solverEps"
                If val < 0 Then
                    Return
                End If
                Me.limitSolverEps_ = val
                obj.ToolTipText = val.ToString
            Case "solverIter"
                Me.limitSolverIterSum_ = val
                obj.ToolTipText = Me.limitSolverIterSum_.ToString

            Case "solverLoop"
                Me.limitSolverLoopSum_ = val
                obj.ToolTipText = Me.limitSolverLoopSum_.ToString

            Case "birdIter"
                Me.limitBirdIterSum_ = val
                obj.ToolTipText = Me.limitBirdIterSum_.ToString

            Case "birdRepeat"
                ' Rejects values outside the Byte range, e.g. 300; 3.6 is stored as 4.
                If val < 0 Or val > 255 Then
                    Return
                End If
                Me.limitBirdRepeatSum_ = val
                obj.ToolTipText = CInt(val).ToString

            Case "birdCount"
                ' The bird count must be between 1 and 512.
                If val < 1 Or val > 512 Then
                    Return
                End If
                Me.limitBirdNum_ = val
                obj.ToolTipText = Me.limitBirdNum_.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Adds the 优化参数 submenu to ContextMenuStrip3. Item texts must match the Case labels in
    ''' fun_Click, and tooltips start from the current field values.
    ''' </summary>
    Private Sub LoadMenu()
        Dim topMenu As New ToolStripMenuItem
        topMenu.Text = "优化参数"
        Dim listName As String() = {"solverError", "solverEps", "solverIter", "solverLoop", "birdIter", "birdRepeat", "birdCount"}
        Dim listVal As Double() = {Me.limitSolverError_, Me.limitSolverEps_, Me.limitSolverIterSum_, Me.limitSolverLoopSum_,
            Me.limitBirdIterSum_, Me.limitBirdRepeatSum_, Me.limitBirdNum_}

        For i = 0 To listName.Length - 1
            Dim item As New ToolStripMenuItem
            topMenu.DropDownItems.Add(item)
            item.Text = listName(i)
            item.ToolTipText = listVal(i).ToString
            AddHandler item.Click, AddressOf fun_Click
        Next
        ContextMenuStrip3.Items.Add("-")
        ContextMenuStrip3.Items.Add(topMenu)
    End Sub

    Private Sub FormES_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadMenu()
    End Sub

    '定义函数
    Private Sub Button_define_Click(sender As Object, e As EventArgs) Handles Button_define.Click
        ' Opens the function-definition form without blocking, linked to the main form.
        Dim obj As New FormOptFun
        obj.vMain = Me.objForm
        obj.Show()
    End Sub

    Private Sub 仅四则运算开启ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 仅四则运算开启ToolStripMenuItem.Click
        OpenUnNormExpress(False)
    End Sub

    Private Sub 仅四则运算关闭ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 仅四则运算关闭ToolStripMenuItem.Click
        OpenUnNormExpress(True)
    End Sub

    ''' <summary>
    ''' flag False turns on arithmetic-only mode: it disables the mode check boxes and every
    ''' function box, and Run reads that disabled state. Each menu item is disabled while its own
    ''' mode is active.
    ''' </summary>
    Private Sub OpenUnNormExpress(flag As Boolean)

        仅四则运算开启ToolStripMenuItem.Enabled = flag
        仅四则运算关闭ToolStripMenuItem.Enabled = Not flag

        CheckBox_show.Enabled = flag
        CheckBox_Implicit.Enabled = flag
        For Each it In Panel_fun.Controls
            it.Enabled = flag
        Next
    End Sub

    ''' <summary>
    ''' Input that is not an integer leaves the value unchanged; a negative value becomes 1, e.g. -3
    ''' gives 1, while 0 is kept.
    ''' </summary>
    Private Sub 四则运算最高次数ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 四则运算最高次数ToolStripMenuItem.Click
        Dim val As Integer
        Dim ret As String = InputBoxStr("仅四则运算开启时,最高次数", "最高次数", Me.normNum_.ToString, Me.Font)
        If Integer.TryParse(ret, val) Then
            If val < 0 Then
                normNum_ = 1
            Else
                normNum_ = val
            End If
        End If
    End Sub
End Class
