' A WinForms dialog that gathers the settings for a ClassRandSolver run, checks them, and starts,
' continues, restarts or stops that solver. It also works as a small code editor for the solver's
' code: it colors keywords, shows a completion list and function notes, and inserts closing block
' lines. setForm must run before OptimizerInit, because OptimizerInit calls Show, which raises
' Load, and Load reads vForm_; coloring also needs the regex that setForm supplies. Each setting
' can be typed as a number or as the name of a matrix held by the FormNumber. The solver reports
' back through ShowText. vUpdate_ marks edits to the code or settings, and vIsColor_ stops the
' editor's own changes from being handled as user typing.
Imports System.Text.RegularExpressions
Public Class FormRCSolver
    ''' <summary>
    ''' The solver that Init configures and runs. Button_calc swaps it for a fresh instance whenever
    ''' vUpdate_ is set, and copies vForm across to the new one.
    ''' </summary>
    Dim optimizer_ As ClassRandSolver = New ClassRandSolver
    ''' <summary>
    ''' Re-entrancy flag. While it is True, RichTextBox_code_TextChanged returns at once and
    ''' ColorFun does nothing, so text and colors changed by code are not treated as user edits.
    ''' </summary>
    Dim vIsColor_ As Boolean = False
    Dim vKeyWord_ As ClassKeyTip
    ''' <summary>
    ''' Keyword and function regex taken from the FormNumber in setForm. ColorLine treats a match
    ''' that ends in "(" as a function name and any other match as a keyword.
    ''' </summary>
    Dim vRegAll_ As Regex
    ''' <summary>
    ''' Matches from // or ' to the end of the line. ColorLine applies it after the keyword pass, so
    ''' its green overrides keyword colors inside comments.
    ''' </summary>
    Dim vRegAll2_ As Regex = New Regex("//.*|'.*") ' 注释
    ''' <summary>
    ''' Takes the identifier that ends the text before the caret. For "y = sq" it gives "sq", and
    ''' for "x1_" it gives the whole word; that word is the prefix handed to the completion lookup.
    ''' </summary>
    Dim vRegPop_ As Regex = New Regex("(?i)[a-z][a-z\d_]*$")
    ''' <summary>
    ''' Finds a block keyword that opens a line or follows an access modifier. "    If a Then" gives
    ''' "If", and "Private Function F()" gives "Function". Sub, Function, Class and Structure must
    ''' be followed by a space or the end of the text.
    ''' </summary>
    Dim vRegVBAddSpace_ As Regex = New Regex("(?<=(Public|Private|Protected|Shared) +|^ *)\b(Sub|Function|Class|Structure)(?= |$)|(?<=^ *)(If|For|While|Do|Select)\b", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Matches the leading spaces of a line, so a new line can copy the indentation of the current
    ''' one.
    ''' </summary>
    Dim vRegCodeStart_ As Regex = New Regex("^ *")
    ''' <summary>
    ''' Start index and length of the partial word that Pop found; ListBox_Tip_DoubleClick replaces
    ''' exactly that range.
    ''' </summary>
    Dim vPopi_ As Integer
    Dim vPopLen_ As Integer
    ''' <summary>
    ''' Dirty flag. Edits to the code or to any setting set it, and Button_calc builds a new solver
    ''' only while it is True, then clears it.
    ''' </summary>
    Dim vUpdate_ As Boolean = True
    Dim vFunctionPop_ As ClassKeyTip
    ''' <summary>
    ''' Extra code appended to the solver code in Init. It is used only when it is longer than 10
    ''' characters and the code does not already define Sub NormVar.
    ''' </summary>
    Public normCode As String = ""
    Public varName As List(Of String) = New List(Of String)
    Public vDoneFunPtr As ModuleFun2.OneFunPtr = Nothing
    ''' <summary>
    ''' Show raises Load, which fills every combo with default selections, so the values assigned
    ''' after Show override those defaults. The variable size, diffNum, save-variable and save-error
    ''' combos are then locked, which keeps them at the values the caller passed in.
    ''' </summary>
    Public Sub OptimizerInit(title As String, maxVarName As String, minVarName As String, initVarName As String, varSize As Integer, code As String, saveVar As String, saveError As String, doneFun As ModuleFun2.OneFunPtr)
        vDoneFunPtr = doneFun
        Me.Text = title
        Me.Show()
        ComboBox_VarSize.Text = varSize.ToString
        ComboBox_VarSize.Enabled = False
        ComboBox_MaxVar.Text = maxVarName
        ComboBox_MinVar.Text = minVarName
        ComboBox_diffNum.Enabled = False '锁住,不让其改
        ComboBox_initValue.Text = initVarName

        ComboBox_saveVar.Text = saveVar
        ComboBox_saveVar.Enabled = False
        ComboBox_saveError.Text = saveError
        ComboBox_saveError.Enabled = False
        RichTextBox_code.Text = code
        ComboBox_VarSize.Enabled = False ' 暂时只支持一维变量
        ColorCode()
    End Sub
    ''' <summary>
    ''' Colors every line of the code box, with no line limit, unlike ColorFun.
    ''' </summary>
    Public Sub ColorCode()
        For i As Integer = 0 To RichTextBox_code.Lines.Count - 1
            ColorLine(i, RichTextBox_code)
        Next
    End Sub
    ''' <summary>
    ''' Binds this dialog to its FormNumber and shares that form with the solver. It then sizes the
    ''' window to at most 80% of the screen working area with height equal to 0.68 times width. For
    ''' a 1920x1040 working area, the start is 1536x832; 1536*0.68 = 1044 exceeds 832, so the width
    ''' becomes 832/0.68, which rounds to 1224, and the window is 1224x832.
    ''' </summary>
    Public Sub setForm(f As FormNumber)
        vForm_ = f
        optimizer_.vForm = f 'vForm_是私有类型
        vRegAll_ = f.vbReg_
        vKeyWord_ = f.keyTipVB_
        ColorFun()
        Dim maxW As Integer = My.Computer.Screen.WorkingArea.Width * 0.8
        Dim maxH As Integer = My.Computer.Screen.WorkingArea.Height * 0.8
        If maxW * 0.68 > maxH Then
            maxW = maxH / 0.68
        Else
            maxH = maxW * 0.68
        End If
        Me.Width = maxW
        Me.Height = maxH
    End Sub
    ''' <summary>
    ''' Copies fonts and note-box styling from the main form, then fills the combos through loadFun.
    ''' It then overrides some of loadFun's choices: runNum goes to index 1, IterCount to index 1,
    ''' and StopError to its last item.
    ''' </summary>
    Private Sub FormRCSolver_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RichTextBox_code.Font = vForm_.RichTextBox_math1.Font
        RichTextBox_Result.Font = RichTextBox_code.Font
        ListBox_Tip.Font = RichTextBox_code.Font
        ContextMenuStrip1.Font = vForm_.ContextMenuStrip11.Font
        ComboBox_diffNum.SelectedIndex = 0
        vFunctionPop_ = vForm_.keyTipVB_
        RichTextBox_Note.Width = vForm_.RichTextBox_Note.Width
        RichTextBox_Note.Height = vForm_.RichTextBox_Note.Height
        RichTextBox_Note.BackColor = vForm_.RichTextBox_Note.BackColor
        RichTextBox_Note.ForeColor = vForm_.RichTextBox_Note.ForeColor
        RichTextBox_Note.Font = vForm_.RichTextBox_Note.Font
        RichTextBox_Note.Hide()
        loadFun()
        ColorFun()
        ComboBox_runNum.SelectedIndex = 1
        ComboBox_SolverType.SelectedIndex = 0
        ComboBox_IterCount.SelectedIndex = 1
        ComboBox_StopError.SelectedIndex = ComboBox_StopError.Items.Count - 1
    End Sub
    '----------------------上色(VB关键字);用于以后存文件--------

    Private Sub ColorFun()
        If vIsColor_ Then
            Return
        End If
        vIsColor_ = True
        Dim optimal As Integer = RichTextBox_code.Lines.Count - 1
        If optimal > 1000 Then
            optimal = 1000 ' 数据太多了，不色上色
        End If
        For j As Integer = 0 To optimal
            ColorLine(j, RichTextBox_code)
        Next
        vIsColor_ = False
    End Sub
    ' 其实并不比Sub更智能,最智能的是保持最新修改,但这样耗时过多,可以把全局计算并行化,加速运转[不过,生成工具中,就是主线程计算]
    Public Sub Init()
        If GetInt(ComboBox_IterCount, Label_IterCount, optimizer_.vIterCount) = False Then
            Return
        End If
        ' 先检查是不是数字,再检查是不是符合条件，不要反过来，不然检查数字还得判断是否为空了，看的是文本，不是内容
        If GetDouble(ComboBox_StopError, Label_stopError, optimizer_.vStopError) = False Then
            Return
        End If
        If GetInt(ComboBox_Population, Label_Population, optimizer_.vPopulationNum) = False Then
            Return
        End If
        If GetInt32(ComboBox_localIter, Label_localIter, optimizer_.vLocalIter) = False Then
            Return
        End If
        If GetInt32(ComboBox_anchorIter, Label_anchor, optimizer_.vLocalAnchorIter) = False Then
            Return
        End If
        ' Population must lie in 3..1000000. Or evaluates both sides, which is harmless here.
        If optimizer_.vPopulationNum < 3 Or optimizer_.vPopulationNum > 1000000 Then
            MessageBox.Show("[" + Label_Population.Text + "]范围有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        If GetInt(ComboBox_VarSize, Label_varSize, optimizer_.vVarDim) = False Then
            Return
        End If
        If optimizer_.vVarDim < 1 Or optimizer_.vVarDim > 1000000 Then
            MessageBox.Show("[" + Label_varSize.Text + "]范围有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        If GetInt(ComboBox_runNum, Label_runCount, optimizer_.vRunNum) = False Then
            Return
        End If
        If GetInt(ComboBox_diffNum, Label_DiffNum, optimizer_.vDiffNum) = False Then
            Return
        End If
        If GetValue(ComboBox_MaxVar, Label_MaxVar, optimizer_.vVarMax) = False Then
            Return
        End If
        If GetValue(ComboBox_MinVar, Label_MinVar, optimizer_.vVarMin) = False Then
            Return
        End If
        ' A single bound value is spread across every dimension. For example, with vVarDim 3 and
        ' max "5", vVarMax becomes {5, 5, 5}.
        If optimizer_.vVarMax.Length = 1 Then
            Dim v1 = optimizer_.vVarMax(0)
            ReDim optimizer_.vVarMax(optimizer_.vVarDim - 1)
            For i As Long = 0 To optimizer_.vVarDim - 1
                optimizer_.vVarMax(i) = v1
            Next
        End If
        If optimizer_.vVarMin.Length = 1 Then
            Dim v1 = optimizer_.vVarMin(0)
            ReDim optimizer_.vVarMin(optimizer_.vVarDim - 1)
            For i As Long = 0 To optimizer_.vVarDim - 1
                optimizer_.vVarMin(i) = v1
            Next
        End If
        ' Swaps any pair where max is below min, so the order in which the user typed bounds does
        ' not matter. Max {1, 1} with min {2, 0} becomes max {2, 1} and min {1, 0}. The loop limit
        ' is the shortest of the three lengths, so mismatched matrices are not indexed past their
        ' end before the checks below report them.
        For i As Long = 0 To Math.Min(optimizer_.vVarDim, Math.Min(optimizer_.vVarMax.Length, optimizer_.vVarMin.Length)) - 1
            If optimizer_.vVarMax(i) < optimizer_.vVarMin(i) Then
                Dim v = optimizer_.vVarMin(i)
                optimizer_.vVarMin(i) = optimizer_.vVarMax(i)
                optimizer_.vVarMax(i) = v
            End If
        Next
        If optimizer_.vVarDim <> optimizer_.vVarMax.Length Then
            MessageBox.Show("[" + Label_varSize.Text + "]与[" + Label_MaxVar.Text + "]维度不匹配", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        If optimizer_.vVarDim <> optimizer_.vVarMin.Length Then
            MessageBox.Show("[" + Label_varSize.Text + "]与[" + Label_MinVar.Text + "]维度不匹配", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        If GetVar(ComboBox_saveError, Label_saveError, optimizer_.vSaveErrorName) = False Then
            Return
        End If
        If GetVar(ComboBox_saveVar, Label_saveVar, optimizer_.vSaveVarName) = False Then
            Return
        End If
        ' The solver writes its progress back into this form through ShowText.
        optimizer_.vResultBox = Me
        optimizer_.vCode = RichTextBox_code.Text
        ' The NormVar test ignores case and allows spaces before the parenthesis, so "sub  NormVar
        ' (" also counts as already defined.
        If normCode.Length > 10 Then
            If New Regex("(?i)\bsub +NormVar *\(").IsMatch(optimizer_.vCode) = False Then
                optimizer_.vCode += vbCrLf + normCode
            End If
        End If
        optimizer_.vSolverType = ComboBox_SolverType.SelectedIndex
        optimizer_.IsDefineTargetDiff()
        If InitVarValue() = False Then
            Return
        End If
        optimizer_.vDoneFunPtr = vDoneFunPtr
        If optimizer_.Init() Then
            optimizer_.SetStopFlag(False)
            optimizer_.SetInitValue()
            optimizer_.Run()
        End If
    End Sub
    ''' <summary>
    ''' Fills vInitValue from the initial-value combo, after spaces are removed and the text is
    ''' lowercased. "..." leaves the list empty, meaning no explicit start point. A number is
    ''' clamped into each dimension's range: 7 with bounds [0,5] and [0,10] gives {5, 7}. It relies
    ''' on Init having already made vVarMax and vVarMin the same length.
    ''' </summary>
    Private Function InitVarValue() As Boolean ' 因为设置的var的长度一样，可以初始化了
        Dim a_ As String = ComboBox_initValue.Text.Replace(" ", "").ToLower
        Dim initValue As Double
        optimizer_.vInitValue.Clear()
        If a_ = "..." Then '用户选择由软件初始化变量
            Return True
        Else
            If Not Double.TryParse(a_, initValue) Then
                ' The text is not a number, so it is looked up as a matrix name in the main form.
                Dim vi1_ As Integer = vForm_.GetMathIndex(a_)   '可能ans发生了修改
                If vi1_ = -1 Then
                    MessageBox.Show("变量初值有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                Dim vMS As Matrix = vForm_.Math1(vi1_)
                ' A 1x1 matrix is treated like a typed number and spread across all dimensions at
                ' L1.
                If vMS.K1.Length = 1 Then
                    initValue = vMS.K1(0, 0)
                    GoTo L1
                End If
                If vMS.K1.Length <> optimizer_.vVarMax.Length Then
                    MessageBox.Show("变量初值维度与变量个数不一致", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                ' Elements are read row by row and clamped against the bounds at the same flat
                ' index. kk_ is that flat index; the length check above keeps it within vVarMax.
                Dim kk_ As Integer = 0
                For i As Integer = 0 To vMS.m - 1
                    For j = 0 To vMS.K1.Length \ vMS.m - 1 ' 因为class 矩阵最后不会变，没有超越，一定只在范围里
                        initValue = vMS.K1(i, j)
                        If initValue > optimizer_.vVarMax(kk_) Then
                            optimizer_.vInitValue.Add(optimizer_.vVarMax(kk_))
                        ElseIf initValue < optimizer_.vVarMin(kk_) Then
                            optimizer_.vInitValue.Add(optimizer_.vVarMin(kk_))
                        Else
                            optimizer_.vInitValue.Add(initValue)
                        End If
                        kk_ += 1
                    Next
                Next
                Return True
            End If
L1:
            For i As Integer = 0 To optimizer_.vVarMax.Count - 1
                If initValue > optimizer_.vVarMax(i) Then
                    optimizer_.vInitValue.Add(optimizer_.vVarMax(i))
                ElseIf initValue < optimizer_.vVarMin(i) Then
                    optimizer_.vInitValue.Add(optimizer_.vVarMin(i))
                Else
                    optimizer_.vInitValue.Add(initValue)
                End If

            Next
            Return True
        End If
    End Function
    ''' <summary>
    ''' Lowercases the name and removes its spaces. An empty name is accepted and leaves s empty;
    ''' any other name must pass the main form's naming rule.
    ''' </summary>
    Private Function GetVar(ByRef obj As ComboBox, ByRef tip As Label, ByRef s As String) As Boolean
        s = obj.Text.ToLower.Replace(" ", "")
        If s <> "" AndAlso vForm_.NameIsApply(s) = False Then
            MessageBox.Show("[" + tip.Text + "]名称不符合命名规则", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Lists every matrix except "ans" as a choice for the bounds and the initial value. Only
    ''' single-element matrices are also offered for the scalar settings.
    ''' </summary>
    Private Sub loadFun()
        For Each i In vForm_.Math1
            If i.Name.ToLower = "ans" Then
                Continue For
            End If
            ComboBox_MaxVar.Items.Add(i.Name)
            ComboBox_MinVar.Items.Add(i.Name)
            ComboBox_initValue.Items.Add(i.Name)
            If i.K1.Length = 1 Then
                ComboBox_Population.Items.Add(i.Name)
                ComboBox_runNum.Items.Add(i.Name)
                ComboBox_IterCount.Items.Add(i.Name)
                ComboBox_StopError.Items.Add(i.Name)
                ComboBox_VarSize.Items.Add(i.Name)
                ComboBox_anchorIter.Items.Add(i.Name)
                ComboBox_localIter.Items.Add(i.Name)
            End If
        Next
        ' Defaults are chosen by index, so each combo must already hold at least that many
        ' entries. For example, VarSize needs six, or setting the index throws.
        ComboBox_MaxVar.SelectedIndex = 0
        ComboBox_MinVar.SelectedIndex = 0
        ComboBox_Population.SelectedIndex = 0
        ComboBox_runNum.SelectedIndex = 0
        ComboBox_IterCount.SelectedIndex = 0
        ComboBox_VarSize.SelectedIndex = 5
        ComboBox_SolverType.SelectedIndex = 0
        ComboBox_saveError.SelectedIndex = 0 '自动选择第一个
        ComboBox_saveVar.SelectedIndex = 0
        ComboBox_initValue.SelectedIndex = 0
        ComboBox_StopError.SelectedIndex = 1
        ComboBox_anchorIter.SelectedIndex = 2
        ComboBox_localIter.SelectedIndex = 1
    End Sub
    ''' <summary>
    ''' Can be called from the solver's thread. Invoke marshals the append onto the UI thread and
    ''' waits for it, and the caret is then moved to the end so the newest output stays in view.
    ''' </summary>
    Public Sub ShowText(ByRef s As String)
        Dim vAppendText As Action(Of String) = Sub(v As String)
                                                   RichTextBox_Result.AppendText(v)
                                                   RichTextBox_Result.SelectionStart = RichTextBox_Result.Text.Length
                                                   RichTextBox_Result.ScrollToCaret()
                                               End Sub
        If Me.InvokeRequired Then
            Me.Invoke(vAppendText, s)
        Else
            vAppendText(s)
        End If
    End Sub
    ''' <summary>
    ''' A matrix name is tried first and yields that matrix's (0,0) element. Otherwise the text must
    ''' parse as a Double, so "1e-6" is accepted.
    ''' </summary>
    Function GetDouble(ByRef obj As ComboBox, ByRef tip As Label, ByRef ret As Double) As Boolean
        Dim a_ As String = obj.Text.ToLower.Replace(" ", "")
        Dim x As Integer = vForm_.GetMathIndex(a_)
        If x = -1 Then
            If Not Double.TryParse(a_, ret) Then
                MessageBox.Show("参数[" + tip.Text + "]有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Else
            ret = vForm_.Math1(x).K1(0, 0)
        End If
        Return True
    End Function
    ''' <summary>
    ''' The parsed Double is stored in a Long by implicit conversion, which rounds half to even, so
    ''' 2.5 becomes 2 and 3.5 becomes 4. Values at or beyond Long.MaxValue in size are rejected with
    ''' a warning.
    ''' </summary>
    Public Function GetInt(ByRef obj As ComboBox, ByRef tip As Label, ByRef ret As Long) As Boolean
        Dim a_ As String = obj.Text.ToLower.Replace(" ", "")
        Dim x As Integer = vForm_.GetMathIndex(a_)
        If x = -1 Then
            Dim v_ As Double
            If Double.TryParse(a_, v_) AndAlso Math.Abs(v_) < Long.MaxValue Then
                ret = v_
            Else
                MessageBox.Show("参数[" + tip.Text + "]有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Else
            ret = vForm_.Math1(x).K1(0, 0)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same lookup order as GetInt, but the result is an Integer and the parsed value must lie
    ''' within Integer's range.
    ''' </summary>
    Public Function GetInt32(ByRef obj As ComboBox, ByRef tip As Label, ByRef ret As Integer) As Boolean
        Dim a_ As String = obj.Text.ToLower.Replace(" ", "")
        Dim x As Integer = vForm_.GetMathIndex(a_)
        If x = -1 Then
            Dim v_ As Double
            If Double.TryParse(a_, v_) AndAlso v_ >= Integer.MinValue AndAlso v_ <= Integer.MaxValue Then
                ' Same rounding as GetInt; a value outside Integer range is reported as invalid
                ' below.
                ret = v_
            Else
                MessageBox.Show("参数[" + tip.Text + "]有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Else
            ret = vForm_.Math1(x).K1(0, 0)
        End If
        Return True
    End Function
    ''' <summary>
    ''' A typed number becomes a one-element array. A matrix name becomes its elements flattened to
    ''' one dimension, which Init then checks against the variable count.
    ''' </summary>
    Public Function GetValue(ByRef obj As ComboBox, ByRef tip As Label, ByRef ret() As Double) As Boolean
        Dim a_ As String = obj.Text.ToLower.Replace(" ", "")
        Dim x As Integer = vForm_.GetMathIndex(a_)
        If x = -1 Then
            ' The array is resized first so that TryParse can write straight into element 0 of the
            ' caller's array.
            ReDim ret(0)
            If Double.TryParse(a_, ret(0)) = False Then
                MessageBox.Show("参数[" + tip.Text + "]有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Else
            ret = ModuleFun.CopyArry2DTo1D(vForm_.Math1(x).K1)
        End If
        Return True
    End Function
    ''' <summary>
    ''' If a run is still going, the form asks it to stop and blocks until it has ended before
    ''' closing.
    ''' </summary>
    Private Sub FormRCSolver_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If optimizer_ IsNot Nothing Then
            If optimizer_.IsRun() Then
                optimizer_.StopRun()
                optimizer_.WaitExit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a fresh calculation. It refuses while a run is in progress, rebuilds the solver only
    ''' when something changed, and makes the solver list hold just the current solver. vUpdate_ is
    ''' cleared even when Init stopped at a validation error, so the next click reuses this solver
    ''' unless another edit sets the flag again.
    ''' </summary>
    Private Sub Button_calc_Click(sender As Object, e As EventArgs) Handles Button_calc.Click
        If optimizer_ IsNot Nothing Then
            If optimizer_.IsRun() Then
                MessageBox.Show("当前程序还在运行", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            If vUpdate_ = True Then
                Dim v_ = optimizer_.vForm
                optimizer_.Dispose()
                optimizer_ = New ClassRandSolver
                optimizer_.vForm = v_
            End If
        Else
            Dim v_ = optimizer_.vForm
            optimizer_ = New ClassRandSolver
            optimizer_.vForm = v_
        End If
        RichTextBox_Result.Clear()
        optimizer_.vecListSolver.Clear()
        optimizer_.vecListSolver.Add(optimizer_)
        Init()
        vUpdate_ = False
    End Sub

    ''' <summary>
    ''' Continues from the current solver's state. Only the solver type is re-read from the form; no
    ''' other setting is parsed again. The stop flag is cleared before Init and Run.
    ''' </summary>
    Private Sub Button_Continue_Click(sender As Object, e As EventArgs) Handles Button_Continue.Click
        If optimizer_ IsNot Nothing Then
            If optimizer_.IsRun() Then
                MessageBox.Show("当前程序还在运行", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            optimizer_.vSolverType = ComboBox_SolverType.SelectedIndex
            optimizer_.SetStopFlag(False)
            If optimizer_.Init() Then
                optimizer_.Run()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same guard as Continue, but after Init it calls ResetAndRun and does not clear the stop
    ''' flag.
    ''' </summary>
    Private Sub Button_resetRun_Click(sender As Object, e As EventArgs) Handles Button_resetRun.Click
        If optimizer_ IsNot Nothing Then
            If optimizer_.IsRun() Then
                MessageBox.Show("当前程序还在运行", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            optimizer_.vSolverType = ComboBox_SolverType.SelectedIndex
            If optimizer_.Init() Then
                optimizer_.ResetAndRun()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only signals a stop; unlike closing the form, it does not wait for the run to end.
    ''' </summary>
    Private Sub Button_stop_Click(sender As Object, e As EventArgs) Handles Button_stop.Click
        If optimizer_ IsNot Nothing Then
            optimizer_.StopRun()
        End If
    End Sub
    Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
        RichTextBox_code.Copy()
    End Sub

    Private Sub 粘贴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem.Click
        If Clipboard.ContainsText Then
            Dim vbox_ As New RichTextBox
            vbox_.WordWrap = RichTextBox_code.WordWrap
            vbox_.Font = RichTextBox_code.Font
            vbox_.Width = RichTextBox_code.Width
            vbox_.ZoomFactor = RichTextBox_code.ZoomFactor
            vbox_.BackColor = RichTextBox_code.BackColor
            vbox_.ForeColor = RichTextBox_code.ForeColor
            vbox_.Rtf = RichTextBox_code.Rtf
            vbox_.SelectionStart = RichTextBox_code.SelectionStart
            vbox_.SelectionLength = RichTextBox_code.SelectionLength
            vbox_.Paste()
            Dim n3 = vbox_.GetLineFromCharIndex(RichTextBox_code.SelectionStart)
            Dim n4 = vbox_.GetLineFromCharIndex(vbox_.SelectionStart)
            Dim ns = vbox_.SelectionStart
            For n5 = 0 To n4
                ColorLine(n5, vbox_)
            Next
            RichTextBox_code.Rtf = vbox_.Rtf
            vbox_.Dispose()
            RichTextBox_code.SelectionStart = ns
            RichTextBox_code.SelectionLength = 0
            vUpdate_ = True
        End If
    End Sub

    Private Sub 剪切ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem.Click
        RichTextBox_code.Cut()
        vUpdate_ = True
    End Sub
    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        RichTextBox_code.Clear()
    End Sub

    ''' <summary>
    ''' A .rs file restores a saved solver state through LoadRS. Any other file is read as UTF-8
    ''' text and recolored by ColorFun, which covers only the first 1001 lines.
    ''' </summary>
    Private Sub 打开ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开ToolStripMenuItem.Click
        Dim odlg = New OpenFileDialog
        odlg.Filter = "*.vb|*.vb|*.txt|*.txt|*.rs|*.rs"
        If odlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            If odlg.FileName.ToLower.EndsWith(".rs") Then
                LoadRS(odlg.FileName)
            Else
                RichTextBox_code.Text = My.Computer.FileSystem.ReadAllText(odlg.FileName, System.Text.Encoding.UTF8)
                ColorFun()
            End If
            vUpdate_ = True
        End If
    End Sub

    ''' <summary>
    ''' Saving as .rs stores the solver's state, and only when it is idle and has been initialised.
    ''' Any other extension writes the editor text as UTF-8, replacing the file.
    ''' </summary>
    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click
        Dim sdlg = New SaveFileDialog
        sdlg.Filter = "*.vb|*.vb|*.rs|*.rs"
        If sdlg.ShowDialog = DialogResult.OK Then
            If sdlg.FileName.ToLower.EndsWith(".rs") Then
                If optimizer_.IsRun() Then
                    MessageBox.Show("当前还在计算,无法保存", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                If optimizer_.IsInit = False Then
                    MessageBox.Show("当前设置没有正常计算过,不能保存", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                optimizer_.Save(sdlg.FileName)
            Else
                My.Computer.FileSystem.WriteAllText(sdlg.FileName, RichTextBox_code.Text, False, System.Text.Encoding.UTF8)
            End If
        End If
    End Sub

    Private Sub 复制ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem1.Click
        RichTextBox_Result.Copy()
    End Sub

    Private Sub 清空ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem1.Click
        RichTextBox_Result.Clear()
    End Sub

    Private Sub 全选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem.Click
        RichTextBox_Result.SelectAll()
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        RichTextBox_code.SelectAll()
    End Sub

    ''' <summary>
    ''' Handles user typing. It marks the settings dirty, hides both popups and recolors only the
    ''' caret's line, with window drawing locked so the box does not flicker. It then restores the
    ''' caret, offers completions, and shows a function note only when no completion list appeared.
    ''' </summary>
    Private Sub RichTextBox_code_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox_code.TextChanged
        If vIsColor_ Then
            Return
        End If
        vUpdate_ = True
        Dim n As Integer = RichTextBox_code.SelectionStart
        ListBox_Tip.Hide()
        RichTextBox_Note.Hide()
        vIsColor_ = True
        Application.DoEvents()
        Dim n2 = RichTextBox_code.GetLineFromCharIndex(n)
        LockWindowUpdate(RichTextBox_code.Handle.ToInt32)
        ' The caret line can fall outside Lines, for example just after a clear. In that case the
        ' guard and window lock are released before returning.
        If n2 < 0 Or n2 >= RichTextBox_code.Lines.Count Then
            vIsColor_ = False
            LockWindowUpdate(0)
            Return
        End If
        ColorLine(n2, RichTextBox_code)
        LockWindowUpdate(0)
        RichTextBox_code.Refresh()
        RichTextBox_code.SelectionStart = n
        vIsColor_ = False
        Application.DoEvents() ' 保证焦点是对的,不然不能Pop
        Pop()
        If ListBox_Tip.Visible = False Then
            ShowNoteByNewMapNote(RichTextBox_code)
        End If
    End Sub
    ''' <summary>
    ''' Offers completions for the identifier that ends at the caret on the current line. Its start
    ''' and length are kept for ListBox_Tip_DoubleClick. The list opens below the caret when the
    ''' caret is in the top 75% of the box, otherwise above it. Its height is the item count times
    ''' ItemHeight plus 16, so 5 items at 15 px give 91 px, clipped to the room available.
    ''' </summary>
    Private Sub Pop()
        Dim n2 = RichTextBox_code.GetLineFromCharIndex(RichTextBox_code.SelectionStart)
        If n2 < 0 Or n2 >= RichTextBox_code.Lines.Count Then
            Return
        End If
        Dim s_ As String = RichTextBox_code.Lines(n2)
        Dim i As Integer = RichTextBox_code.SelectionStart - RichTextBox_code.GetFirstCharIndexFromLine(n2)
        If i > 0 Then
            ' Mid is 1-based, so this keeps the first i characters, which is the text from the
            ' start of the line to the caret.
            s_ = Mid(s_, 1, i)
            s_ = vRegPop_.Match(s_).Value
            If s_ <> "" Then
                vPopi_ = RichTextBox_code.SelectionStart - s_.Length
                vPopLen_ = s_.Length
                Dim strs(0) As String
                If vKeyWord_.GetTip(s_, strs) Then
                    ListBox_Tip.Items.Clear()
                    ListBox_Tip.Items.AddRange(strs)
                    Dim pt = RichTextBox_code.GetPositionFromCharIndex(RichTextBox_code.SelectionStart - 1)
                    pt.X = pt.X + RichTextBox_code.Font.Size
                    ListBox_Tip.Left = pt.X + 2
                    i = ListBox_Tip.Items.Count * ListBox_Tip.ItemHeight + 16
                    If pt.Y < RichTextBox_code.Height * 0.75 Then
                        pt.Y = pt.Y + ListBox_Tip.ItemHeight
                        If pt.Y + i > RichTextBox_code.Height Then
                            i = RichTextBox_code.Height - pt.Y
                        End If
                        ListBox_Tip.Top = pt.Y - ListBox_Tip.ItemHeight * 0.1
                        ListBox_Tip.Height = i
                        If ListBox_Tip.Height + ListBox_Tip.Top > RichTextBox_code.Height + 40 Then
                            ListBox_Tip.Height = RichTextBox_code.Height + 40 - ListBox_Tip.Top
                        End If
                    Else
                        If pt.Y - i < 40 Then
                            i = pt.Y - 40
                        End If
                        pt.Y = pt.Y - i
                        ListBox_Tip.Top = pt.Y + ListBox_Tip.ItemHeight * 0.9
                        ListBox_Tip.Height = i
                    End If
                    ListBox_Tip.Show()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the recorded partial word with the chosen item and puts the caret just after the
    ''' inserted text.
    ''' </summary>
    Private Sub ListBox_Tip_DoubleClick(sender As Object, e As EventArgs) Handles ListBox_Tip.DoubleClick
        If ListBox_Tip.SelectedItem Is Nothing Then
            Return
        End If
        RichTextBox_code.SelectionStart = vPopi_
        RichTextBox_code.SelectionLength = vPopLen_
        RichTextBox_code.SelectedText = CStr(ListBox_Tip.SelectedItem)
        ListBox_Tip.Hide()
        RichTextBox_code.Focus()
        RichTextBox_code.SelectionLength = 0
        RichTextBox_code.SelectionStart = vPopi_ + CStr(ListBox_Tip.SelectedItem).Length
    End Sub

    ''' <summary>
    ''' Enter, Right and Space accept the selected item. Down on the last item wraps to the first
    ''' and Up on the first wraps to the last; suppressing the key keeps the list's default move
    ''' from also happening. Any other key closes the list and returns focus to the editor.
    ''' </summary>
    Private Sub ListBox_Tip_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBox_Tip.KeyDown
        If e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Right Or e.KeyValue = Keys.Space Then
            ListBox_Tip_DoubleClick(Nothing, Nothing)
        ElseIf e.KeyValue = Keys.Down Then
            If sender.SelectedIndex = sender.Items.Count - 1 Then
                sender.SelectedIndex = 0
                e.SuppressKeyPress = True ' 模拟是否Handle = True
                Return
            End If
        ElseIf e.KeyValue = Keys.Up Then
            If sender.SelectedIndex = 0 Then
                sender.SelectedIndex = sender.Items.Count - 1
                e.SuppressKeyPress = True ' 模拟是否Handle = True
                Return
            End If
        Else
            ListBox_Tip.Hide() ' 其他键缩回去并backspace
            RichTextBox_code.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Handles Enter. s1 is the current line up to the caret. If that line starts a block, the
    ''' matching close ("End If", "Next" for For, "Loop" for Do) is inserted on a new line with the
    ''' same indentation, whether or not one already follows. The caret line then gets that
    ''' indentation plus four spaces. Typing Enter after "    If a Then" gives an eight-space line
    ''' with "    End If" below it.
    ''' </summary>
    Private Sub CodeIsDown(ByRef e As KeyEventArgs)
        Dim n0 = RichTextBox_code.SelectionStart
        ' InStrRev needs a start position of at least 1, so a caret at the very start is treated
        ' as position 1.
        If n0 = 0 Then '如果你选择了一行的开头,这时按enter,则检测第一行,其实应该是上一行
            n0 = 1
        End If
        Dim n As Integer = InStrRev(RichTextBox_code.Text, vbLf, n0)
        n += 1
        Dim s1 As String
        Dim s_ As String
        ' InStr returns 0 when there is no line break after the caret, so the line is taken to the
        ' end of the text.
        If InStr(n0, RichTextBox_code.Text, vbLf) = 0 Then
            s1 = Mid(RichTextBox_code.Text, n, RichTextBox_code.TextLength + 1 - n)
        Else
            s1 = Mid(RichTextBox_code.Text, n, RichTextBox_code.SelectionStart + 1 - n)
        End If
        ' 检测时，规定第一个单词一定是关键符号
        s_ = vRegVBAddSpace_.Match(s1).Value  '第一个单元必应该是方法
        If s_ <> "" Then
            Dim s = s_.ToLower()
            Select Case s
                Case "sub"
                    s = "Sub"
                Case "function"
                    s = "Function"
                Case "if"
                    s = "If"
                Case "for"
                    s = "Next"
                    GoTo L1
                Case "while"
                    s = "While"
                Case "select"
                    s = "Select"
                Case "class"
                    s = "Class"
                Case "structure"
                    s = "Structure"
                Case Else
                    If s.StartsWith("do") Then
                        s = "Loop"
                        GoTo L1
                    End If
                    GoTo L2
            End Select
            s = "End " + s
' The CR LF is inserted before the closing word; minus one in the caret offset allows for the
' RichTextBox storing that break as a single character. Only the closing word is then colored dark
' blue.
L1:
            s_ = vbCrLf + vRegCodeStart_.Match(s1).Value
            vIsColor_ = True
            Dim ni = RichTextBox_code.SelectionStart
            RichTextBox_code.SelectedText = s_ + s ' 包括自己的Width
            RichTextBox_code.SelectionStart = ni + s_.Length - 1
            RichTextBox_code.SelectionLength = s.Length
            RichTextBox_code.SelectionColor = Color.DarkBlue
            RichTextBox_code.SelectionLength = 0
            RichTextBox_code.SelectionStart = ni
L2:
            s_ = vRegCodeStart_.Match(s1).Value + "    " '后面的会进行一次修正
        Else  ' 这个编辑器不一样，编辑器代码是写好的，所以按下回车不会更新
            s_ = vRegCodeStart_.Match(s1).Value  ' 减少不必要的SelectionChange事件
        End If
        ' The default key press is suppressed so the newline is not inserted twice. vIsColor_
        ' keeps this insertion from being handled as typing.
        vIsColor_ = True
        RichTextBox_code.SelectedText = vbLf + s_
        RichTextBox_code.SelectionLength = 0
        vIsColor_ = False
        e.SuppressKeyPress = True
    End Sub
    ''' <summary>
    ''' Up and Down move focus into an open completion list, at its last or first item. Enter runs
    ''' auto-indent, and Tab inserts four spaces instead of a tab character.
    ''' </summary>
    Private Sub RichTextBox_code_KeyDown(sender As Object, e As KeyEventArgs) Handles RichTextBox_code.KeyDown
        Select Case e.KeyValue
            Case Keys.Down
                If ListBox_Tip.Visible Then
                    ListBox_Tip.SelectedIndex = 0
                    ListBox_Tip.Focus()
                End If
            Case Keys.Up
                If ListBox_Tip.Visible Then
                    ListBox_Tip.SelectedIndex = ListBox_Tip.Items.Count - 1
                    ListBox_Tip.Focus()
                End If
            Case Keys.Enter
                ListBox_Tip.Hide()
                CodeIsDown(e)
            Case Keys.Oemplus
                Dim n = RichTextBox_code.SelectionStart
                ' Oemplus is the = / + key. Nothing is inserted at the start of the text, or when
                ' the character before the caret is already a space; Mid is 1-based, so position n
                ' is the character just before the caret.
                If n <= 0 OrElse Mid(RichTextBox_code.Text, n, 1) = " " Then
                Else
                    RichTextBox_code.SelectedText = " "
                    RichTextBox_code.SelectionLength = 0
                    RichTextBox_code.SelectionStart = n + 2
                    RichTextBox_code.SelectedText = " "
                    RichTextBox_code.SelectionStart = n + 3
                End If
            Case Keys.Tab
                Dim n = RichTextBox_code.SelectionStart
                RichTextBox_code.SelectedText = "    "
                RichTextBox_code.SelectionStart = n + 4
                RichTextBox_code.SelectionLength = 0
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Saves the solver state to a .rs file, under the same idle and initialised checks as the
    ''' menu's Save.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If optimizer_.IsRun() Then
            MessageBox.Show("当前还在计算,无法保存", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        If optimizer_.IsInit = False Then
            MessageBox.Show("当前设置没有正常计算过,不能保存", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim sdlg = New SaveFileDialog
        sdlg.Filter = "*.rs|*.rs"
        If sdlg.ShowDialog = DialogResult.OK Then
            optimizer_.Save(sdlg.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Loads a .rs file into the current solver, but only while no run is in progress.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If optimizer_.IsRun() Then
            MessageBox.Show("当前还在计算,无法加载", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim odlg = New OpenFileDialog
        odlg.Filter = "*.rs|*.rs"
        If odlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            LoadRS(odlg.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Restores a saved solver and writes its values back into the form. Each assignment raises the
    ''' change handlers, which set vUpdate_, so the next Calculate builds a fresh solver from these
    ''' values, while Continue keeps using the loaded state. The initial value is shown only when
    ''' exactly one value was stored.
    ''' </summary>
    Private Sub LoadRS(ByRef f As String)
        If optimizer_.Load(f) = False Then
            MessageBox.Show("加载失败,文件格式有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ComboBox_anchorIter.Text = optimizer_.vLocalAnchorIter.ToString
        ComboBox_localIter.Text = optimizer_.vLocalIter.ToString
        ComboBox_IterCount.Text = optimizer_.vIterCount.ToString
        ComboBox_Population.Text = optimizer_.vPopulationNum.ToString
        ComboBox_runNum.Text = optimizer_.vRunNum.ToString
        ComboBox_StopError.Text = optimizer_.vStopError.ToString
        ComboBox_VarSize.Text = optimizer_.vVarDim.ToString
        ComboBox_SolverType.SelectedIndex = 0
        ComboBox_MaxVar.Text = setData(optimizer_.vVarMax)
        ComboBox_MinVar.Text = setData(optimizer_.vVarMin)
        RichTextBox_code.Text = optimizer_.vCode
        If optimizer_.vInitValue.Count = 1 Then
            ComboBox_initValue.Text = optimizer_.vInitValue(0).ToString
        Else
            ComboBox_initValue.SelectedIndex = 0
        End If
        ColorFun()
    End Sub
    ''' <summary>
    ''' Turns a bounds array back into combo text and expects at least one element. If all
    ''' neighbouring values agree, the first value is returned as text, so {1, 1, 1} gives "1".
    ''' Otherwise the array is stored in the main form under the first free name rc1, rc2, and so
    ''' on, and that name is returned, so {0, 2} gives "rc1" when no rc1 exists.
    ''' </summary>
    Private Function setData(ByRef x() As Double) As String
        If x.Length > 1 Then
            For i As Integer = 1 To x.Length - 1
                If Math.Abs(x(i) - x(i - 1)) > 0.0000000000000001 Then  ' 还得避免好多极小误差造成的矩阵，但这个函数原则上不会调用
                    Dim v(x.Length - 1) As Double
                    For j As Integer = 0 To x.Length - 1
                        v(j) = x(j)
                    Next
                    Dim s_ = "rc"
                    Dim i__ = 1
                    While optimizer_.vForm.GetMathIndex(s_ + i__.ToString) <> -1
                        i__ = i__ + 1
                    End While
                    s_ += i__.ToString
                    optimizer_.vForm.AddMatrix(v, s_)
                    Return s_
                End If
            Next
        End If
        Return x(0)
    End Function

    ''' <summary>
    ''' Any change to any setting marks the form dirty, so the next Calculate rebuilds the solver.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_diffNum.SelectedIndexChanged, ComboBox_IterCount.SelectedIndexChanged, ComboBox_initValue.SelectedIndexChanged, ComboBox_runNum.SelectedIndexChanged, ComboBox_saveError.SelectedIndexChanged, ComboBox_saveVar.SelectedIndexChanged, ComboBox_SolverType.SelectedIndexChanged, ComboBox_StopError.SelectedIndexChanged, ComboBox_Population.SelectedIndexChanged, ComboBox_MinVar.SelectedIndexChanged, ComboBox_MaxVar.SelectedIndexChanged, ComboBox_localIter.SelectedIndexChanged, ComboBox_VarSize.SelectedIndexChanged, ComboBox_anchorIter.SelectedIndexChanged
        vUpdate_ = True
    End Sub

    Private Sub ComboBox_TextChanged(sender As Object, e As EventArgs) Handles ComboBox_diffNum.TextChanged, ComboBox_IterCount.TextChanged, ComboBox_initValue.TextChanged, ComboBox_runNum.TextChanged, ComboBox_saveError.TextChanged, ComboBox_saveVar.TextChanged, ComboBox_SolverType.TextChanged, ComboBox_StopError.TextChanged, ComboBox_Population.TextChanged, ComboBox_MinVar.TextChanged, ComboBox_MaxVar.TextChanged, ComboBox_localIter.TextChanged, ComboBox_VarSize.TextChanged, ComboBox_anchorIter.TextChanged
        vUpdate_ = True
    End Sub
    ''' <summary>
    ''' Recolors one line. The whole line is reset to black, then keywords are set to dark blue and
    ''' function names to dark red, and comments are set to green last so they win. The selection is
    ''' left at length 0 but not moved back, so callers restore the caret themselves.
    ''' </summary>
    Private Sub ColorLine(i As Integer, ByRef rich As RichTextBox)
        If i < 0 Or i >= rich.Lines.Count Then
            Return
        End If
        Dim n = rich.GetFirstCharIndexFromLine(i)
        Dim mc As Match
        Dim s = rich.Lines(i)
        rich.SelectionStart = n
        rich.SelectionLength = s.Length
        rich.SelectionColor = Color.Black
        ' 这个版本函数带() 就是方法 没带就是参数
        For Each mc In vRegAll_.Matches(s)
            rich.SelectionStart = n + mc.Index
            ' A name written directly before "(" is colored only when the line has no "=" or the
            ' "=" comes before the name. The target on the left of an assignment stays black, and
            ' the parenthesis itself is never colored.
            If mc.Value.EndsWith("(") Then
                Dim n0 = s.IndexOf("=")
                If n0 <= mc.Index Then
                    If mc.Index > 6 Then    'byref 等于两都可以T.Select最短几率有8位，但最现实的就是6，即Byref+一个空格
                        n0 = mc.Index
                        ' This walks back over spaces to the last non-space character before the
                        ' name; Mid is 1-based, so position n0 is the character at index n0 - 1.
                        ' The five characters ending there are then compared. In "Sub F(ByRef
                        ' xs(", the name "xs(" starts at index 12 and the walk stops at "f", so
                        ' "ByRef" is found and the name is skipped as a parameter.
                        While n0 > 6
                            If Mid(s, n0, 1) <> " " Then
                                Exit While
                            End If
                            n0 -= 1
                        End While
                        Select Case Mid(s, n0 - 4, 5).ToLower
                            Case "byval", "byref"
                                Continue For
                        End Select
                    End If
                    rich.SelectionLength = mc.Length - 1
                    rich.SelectionColor = Color.DarkRed
                End If
            Else
                rich.SelectionLength = mc.Length ' 这又不是函数调用
                rich.SelectionColor = Color.DarkBlue
            End If
        Next
        For Each mc In vRegAll2_.Matches(rich.Lines(i))
            rich.SelectionStart = n + mc.Index
            rich.SelectionLength = mc.Length
            rich.SelectionColor = Color.DarkGreen
        Next
        rich.SelectionLength = 0
    End Sub

    Private vForm_ As FormNumber = Nothing
    ''' <summary>
    ''' Finds an identifier directly followed by "(" whose argument text reaches the end of the
    ''' line, with no other parenthesis and at most one closing ")" at the very end. "y = Max(a, b"
    ''' and "y = Max(a, b)" both give "Max".
    ''' </summary>
    Private vRegNote_ As Regex = New Regex("(?i)\b[a-z][a-z\d_]*(?=\([^)\(]*(\)$|$))") ' 一定是以(结尾)
    ''' <summary>
    ''' Shows the stored note for the function on the caret's line, placed under the function name.
    ''' The note goes above the name only when it would run past the bottom and the name sits in the
    ''' lowest quarter of the box; otherwise it sits 1.7 font sizes below. A caret at the start of a
    ''' line shows nothing, and any exception hides the note.
    ''' </summary>
    Private Sub ShowNoteByNewMapNote(ByRef obj As RichTextBox)
        If vFunctionPop_ IsNot Nothing Then
            Try ' class会有溢出
                If obj.GetFirstCharIndexOfCurrentLine = obj.SelectionStart Then
                    Return
                End If
                Dim n = obj.GetLineFromCharIndex(obj.SelectionStart)
                Dim vMatch As Match = vRegNote_.Match(obj.Lines(n))
                Dim note As String = ""
                If vFunctionPop_.mapNote_.TryGetValue(vMatch.Value.ToLower, note) = False Then Return
                If note.Length = 0 Then Return
                n = obj.GetFirstCharIndexFromLine(n)
                n += vMatch.Index
                Dim pt As Point = obj.GetPositionFromCharIndex(n)
                pt.X = pt.X + (obj.Left + 2)
                If pt.Y + RichTextBox_Note.Height > obj.Height AndAlso pt.Y > obj.Height * 3 / 4 Then
                    RichTextBox_Note.Top = pt.Y + obj.Top - RichTextBox_Note.Height - 2
                Else
                    RichTextBox_Note.Top = pt.Y + obj.Top + obj.Font.Size * 1.7
                End If
                RichTextBox_Note.Text = note
                RichTextBox_Note.Left = pt.X
                RichTextBox_Note.Visible = True
            Catch ex As Exception
                RichTextBox_Note.Visible = False
            End Try
        End If
    End Sub
End Class
