' Hosts an editor for optimizer scripts. It colours keywords, calls and comments inside the
' "Parameter = {…}" and "code = {…}" blocks, pops up completion tips and auto-closes blocks on
' Enter. On run, it hands the text to ClassNonOptimizer, solves it on one thread and polls
' progress on another. A separate clipboard tool turns pasted inequalities into penalty code. The
' shared IsColor flag is raised around every programmatic edit so TextChanged neither recolours
' nor pops tips in response. When started through RunOpt the form runs unattended, pushes its
' results into FormNumber and disposes itself.
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Text

Public Class FormSpecialFit
    ''' <summary>
    ''' Completion source queried by Pop; it stays Nothing until LoadVB copies it from FormNumber.
    ''' </summary>
    Private keyWord As ClassKeyTip
    ''' <summary>
    ''' reg_All comes from FormNumber in LoadVB; a match ending in "(" is treated as a call and any
    ''' other match as a keyword. reg_all2 matches a comment from "//" or "'" to the end of the
    ''' line.
    ''' </summary>
    Dim reg_All As Regex, reg_all2 As New Regex("//.*|'.*")
    ''' <summary>
    ''' Re-entry guard: while True, ColorFun returns at once and TextChanged skips recolouring and
    ''' tips.
    ''' </summary>
    Private IsColor As Boolean = False

    ''' <summary>
    ''' Recolours only the first Parameter block and the first code block of the whole text,
    ''' matching over the full text and keeping matches whose index lies strictly inside each
    ''' block's span; comments are painted last so green wins over red or blue.
    ''' </summary>
    Private Sub ColorFun()
        If IsColor = True Then Return
        Dim REG = New Regex("(?i)(\bParameter *=[ \n]*\{)[^}]+")
        Dim m As Match, Start As Integer, Stop_ As Integer
        IsColor = True
        ' Freezes redrawing of the box while the selection jumps around; it is released at the end
        ' of the method.
        LockWindowUpdate(RichTextBox_Code.Handle.ToInt32)

        If REG.IsMatch(RichTextBox_Code.Text) = True Then
            m = REG.Match(RichTextBox_Code.Text)
            Start = m.Index
            Stop_ = m.Index + m.Length
            ' The lookbehind needs a newline and optional spaces before the name. So in "Parameter
            ' = {\n  a = 1\n}" the "a" is painted, but a name on the same line as "{" is not.
            REG = New Regex("(?i)(?<=\n *)[a-z_\d]+(?= *=)")
            For Each m In REG.Matches(RichTextBox_Code.Text)
                If m.Index > Start And m.Index < Stop_ Then
                    RichTextBox_Code.SelectionStart = m.Index
                    RichTextBox_Code.SelectionLength = m.Length
                    RichTextBox_Code.SelectionColor = Color.DarkRed
                End If
            Next

            For Each m In reg_all2.Matches(RichTextBox_Code.Text)
                If m.Index > Start And m.Index < Stop_ Then
                    RichTextBox_Code.SelectionStart = m.Index
                    RichTextBox_Code.SelectionLength = m.Length
                    RichTextBox_Code.SelectionColor = Color.DarkGreen
                End If
            Next
        End If

        REG = New Regex("(?i)(\bcode *=[\n ]*\{)[^}]+")
        If REG.IsMatch(RichTextBox_Code.Text) = True Then
            m = REG.Match(RichTextBox_Code.Text)
            Start = m.Index
            Stop_ = m.Index + m.Length
            ' Calls are painted dark red without their "(" and everything else reg_All matches is
            ' painted dark blue.
            For Each m In reg_All.Matches(RichTextBox_Code.Text)
                If m.Index > Start And m.Index < Stop_ Then
                    If m.Value.EndsWith("(") Then
                        Dim pos As Integer = m.Index, s As String
                        ' Walks back over spaces before the call, then reads the 5 characters
                        ' ending there. Example: in "  ByVal x(" the match is at 8, pos stops at 7
                        ' ("l"), and Mid(text,3,5) gives "ByVal", so this parameter is left
                        ' uncoloured.
                        If pos > 6 Then
                            Do While pos > 6
                                If Mid(RichTextBox_Code.Text, pos, 1) <> " " Then Exit Do
                                pos -= 1
                            Loop
                            s = Mid(RichTextBox_Code.Text, pos - 4, 5).ToLower
                            '确保ByRef or ByVal的参数的函数不再可选范围内
                            If s = "byref" Or s = "byval" Then Continue For
                        End If

                        RichTextBox_Code.SelectionStart = m.Index
                        RichTextBox_Code.SelectionLength = m.Length - 1 ' "("
                        RichTextBox_Code.SelectionColor = Color.DarkRed
                    Else
                        RichTextBox_Code.SelectionStart = m.Index
                        RichTextBox_Code.SelectionLength = m.Length
                        RichTextBox_Code.SelectionColor = Color.DarkBlue
                    End If
                End If
            Next
            For Each m In reg_all2.Matches(RichTextBox_Code.Text)
                If m.Index > Start And m.Index < Stop_ Then
                    RichTextBox_Code.SelectionStart = m.Index
                    RichTextBox_Code.SelectionLength = m.Length
                    RichTextBox_Code.SelectionColor = Color.DarkGreen
                End If
            Next
        End If

        ' Collapses the selection to the end of the text so later typing is not in a coloured
        ' selection, then unlocks, repaints and drops the guard.
        RichTextBox_Code.SelectionLength = 0
        RichTextBox_Code.SelectionStart = RichTextBox_Code.TextLength
        LockWindowUpdate(0)
        RichTextBox_Code.Refresh()
        IsColor = False
    End Sub
    Private Sub FormSpecialFit_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' In RunOpt mode the flag is already set before Show, so the editor setup and script
        ' listing are skipped.
        If isHide_ = True Then Return
        RichTextBox_Code.Font = FormNumber.RichTextBox_math1.Font
        RichTextBox_Cout.Font = FormNumber.RichTextBox_math1.Font
        ListBox_Tip.Font = RichTextBox_Cout.Font
        ContextMenuStrip1.Font = RichTextBox_Cout.Font
        ContextMenuStrip2.Font = RichTextBox_Cout.Font

        RichTextBox_Code.AcceptsTab = True
        ' Held True until LoadVB has run: selecting an item below fires SelectedIndexChanged, and
        ' ColorFun would otherwise use reg_All while it is still Nothing.
        IsColor = True
        Dim sFile As String = My.Computer.FileSystem.GetFileInfo(GetType(FormNumber).Assembly.Location).DirectoryName
        sFile += "\Calculator\OptFun"
        ' Lists every .vb file in Calculator\OptFun beside the FormNumber assembly, dropping the
        ' 3-character ".vb" suffix from each name.
        For Each s As String In My.Computer.FileSystem.GetFiles(sFile)
            If s.ToLower.EndsWith(".vb") = True Then
                Dim sItem As String = My.Computer.FileSystem.GetFileInfo(s).Name
                ComboBox_Fun.Items.Add(Mid(sItem, 1, sItem.Length - 3))
            End If
        Next

        ' Appends onto the OptFun folder path. A model.vb there is loaded directly; otherwise the
        ' first listed script is selected, and its change handler loads it.
        sFile += "\model.vb"
        If My.Computer.FileSystem.FileExists(sFile) = True Then
            ComboBox_Fun.Text = "model"
            RichTextBox_Code.Text = My.Computer.FileSystem.ReadAllText(sFile, Encoding.UTF8)
        ElseIf ComboBox_Fun.Items.Count <> 0 Then
            ComboBox_Fun.SelectedIndex = 0
        End If

        Me.TopMost = FormNumber.TopMost
        Me.BringToFront()


        ' LoadVB must come before ColorFun; the guard is then lowered so ColorFun actually runs.
        LoadVB()
        IsColor = False
        ColorFun()
        IsColor = False

    End Sub

    ''' <summary>
    ''' Reuses FormNumber's VB keyword regex and tip table so both editors colour and complete
    ''' alike.
    ''' </summary>
    Private Sub LoadVB()
        reg_All = FormNumber.vbReg_
        keyWord = FormNumber.keyTipVB_
    End Sub
    Private Sub ComboBox_Fun_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Fun.SelectedIndexChanged
        ' A missing file leaves the current text unchanged. Setting Text triggers TextChanged for
        ' the caret line, and ColorFun then recolours the blocks.
        Dim s As String = My.Computer.FileSystem.GetFileInfo(GetType(FormNumber).Assembly.Location).DirectoryName
        s += "\Calculator\OptFun\" + ComboBox_Fun.SelectedItem + ".vb"
        If My.Computer.FileSystem.FileExists(s) = False Then
            Return
        End If

        RichTextBox_Code.Text = My.Computer.FileSystem.ReadAllText(s, Encoding.UTF8)
        ColorFun()
    End Sub

    '对RichTextBox_Code进行显示
    Private Sub 复制ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem1.Click
        RichTextBox_Code.Copy()
    End Sub
    Private Sub 剪切ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem.Click
        RichTextBox_Code.Cut()
    End Sub

    Private Sub 粘贴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem.Click
        Dim i As Integer, k As Integer
        i = RichTextBox_Code.GetLineFromCharIndex(RichTextBox_Code.SelectionStart)
        If i < 0 Or i >= RichTextBox_Code.Lines.Count Then i = 0

        ' The guard keeps TextChanged from recolouring only one line; every line from the old
        ' caret line to the new one is coloured below instead.
        IsColor = True
        RichTextBox_Code.Paste()

        k = RichTextBox_Code.GetLineFromCharIndex(RichTextBox_Code.SelectionStart)
        ' An out-of-range end line is clamped to the last line.
        If k < 0 Or k >= RichTextBox_Code.Lines.Count Then k = RichTextBox_Code.Lines.Count - 1

        Dim Start As Integer = RichTextBox_Code.SelectionStart
        Application.DoEvents()
        LockWindowUpdate(RichTextBox_Code.Handle.ToInt32)

        For j = i To k
            ColorLine(j)
        Next

        LockWindowUpdate(0)
        IsColor = False

        RichTextBox_Code.SelectionStart = Start
    End Sub

    Private Sub 全选ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem1.Click
        RichTextBox_Code.SelectAll()
    End Sub

    Private Sub 情空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 情空ToolStripMenuItem.Click
        ' The TextChanged this raises finds no line at caret 0 in empty text and returns without
        ' colouring.
        RichTextBox_Code.Clear()
    End Sub

    Private Sub 打开ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开ToolStripMenuItem.Click
        Dim sFile As String = My.Computer.FileSystem.GetFileInfo(GetType(FormNumber).Assembly.Location).DirectoryName
        sFile += "\Calculator\OptFun"

        Dim O As New OpenFileDialog
        O.Filter = "*.vb|*.vb|*.txt|*.txt|*.*|*.*"
        If My.Computer.FileSystem.DirectoryExists(sFile) = True Then
            O.InitialDirectory = sFile
        End If

        If O.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Lowered so ColorFun is not skipped after the file text replaces the editor contents.
            IsColor = False
            ' The encoding is the one Run_Function.GetFileEncoding reports for the chosen file,
            ' rather than a fixed UTF-8.
            RichTextBox_Code.Text = My.Computer.FileSystem.ReadAllText(O.FileName, FormNumber.Run_Function.GetFileEncoding(O.FileName))
            ColorFun()
        End If
    End Sub

    Private Sub 另存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 另存ToolStripMenuItem.Click
        Dim sFile As String = My.Computer.FileSystem.GetFileInfo(GetType(FormNumber).Assembly.Location).DirectoryName
        sFile += "\Calculator\OptFun"

        Dim O As New SaveFileDialog
        O.Filter = "*.vb|*.vb|*.txt|*.txt|*.*|*.*"
        ' Suggests a file name from GetTimeString; the False argument overwrites rather than
        ' appends.
        O.FileName = GetTimeString()
        If My.Computer.FileSystem.DirectoryExists(sFile) = True Then
            O.InitialDirectory = sFile
        End If

        If O.ShowDialog = Windows.Forms.DialogResult.OK Then
            My.Computer.FileSystem.WriteAllText(O.FileName, RichTextBox_Code.Text, False)
        End If
    End Sub

    '对输出结果进行操作
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        RichTextBox_Cout.Copy()
    End Sub
    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        RichTextBox_Cout.Clear()
    End Sub
    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        RichTextBox_Cout.SelectAll()
    End Sub

    '对某一行代码进行颜色设置
    Private Sub ColorLine(i As Integer)
        ' Resets the whole line to black first, so stale colours from before the edit are cleared.
        Dim Start As Integer = RichTextBox_Code.GetFirstCharIndexFromLine(i), s As String = RichTextBox_Code.Lines(i)
        RichTextBox_Code.SelectionStart = Start
        RichTextBox_Code.SelectionLength = s.Length
        RichTextBox_Code.SelectionColor = Color.Black


        For Each m As Match In reg_All.Matches(s)
            RichTextBox_Code.SelectionStart = Start + m.Index
            If m.Value.EndsWith("(") Then
                ' A call is coloured only if the line has no "=" or the first "=" is at or before
                ' the call. In "f(1) = x" the "=" is at 2, past the match at 0, so f is not
                ' coloured. A keyword is always coloured.
                Dim j As Integer = s.IndexOf("="), s1 As String
                If j <= m.Index Then
                    If m.Index > 6 Then
                        j = m.Index
                        Do While j > 6
                            If Mid(s, j, 1) <> " " Then Exit Do
                            j -= 1
                        Loop
                        ' Same ByRef/ByVal check as ColorFun, but on line-relative positions.
                        s1 = Mid(s, j - 4, 5).ToLower
                        If s1 = "byval" Or s1 = "byref" Then Continue For
                    End If

                    RichTextBox_Code.SelectionLength = m.Length - 1
                    RichTextBox_Code.SelectionColor = Color.DarkRed
                End If
            Else
                RichTextBox_Code.SelectionLength = m.Length
                RichTextBox_Code.SelectionColor = Color.DarkBlue
            End If
        Next
        ' Comments are painted after keywords so a keyword inside a comment ends up green.
        For Each m As Match In reg_all2.Matches(RichTextBox_Code.Lines(i))
            RichTextBox_Code.SelectionStart = Start + m.Index
            RichTextBox_Code.SelectionLength = m.Length
            RichTextBox_Code.SelectionColor = Color.DarkGreen
        Next
        RichTextBox_Code.SelectionLength = 0
    End Sub
    Private Sub RichTextBox_Code_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox_Code.TextChanged
        If IsColor = True Then Return
        ' Recolours only the caret's line for speed, then restores the caret and offers completion
        ' tips for the word being typed.
        Dim Start As Integer = RichTextBox_Code.SelectionStart
        ListBox_Tip.Hide()

        IsColor = True
        Application.DoEvents()

        LockWindowUpdate(RichTextBox_Code.Handle.ToInt32)
        Dim i As Integer = RichTextBox_Code.GetLineFromCharIndex(Start)
        ' An empty text or a caret past the last line needs no colouring; the lock and the guard
        ' must still be released.
        If i < 0 Or i >= RichTextBox_Code.Lines.Count Then
            IsColor = False
            LockWindowUpdate(0)
            Return
        End If

        ColorLine(i)

        LockWindowUpdate(0)
        RichTextBox_Code.Refresh()
        RichTextBox_Code.SelectionStart = Start
        IsColor = False

        Application.DoEvents()



        ' Runs after the guard is lowered, so its own list changes do not recolour.
        Pop()
    End Sub

    ''' <summary>
    ''' reg_Code_Start captures a line's leading spaces. reg_VB_AddSpace finds a block opener:
    ''' Sub/Function/Class/Structure at line start or after an access or Shared modifier, or
    ''' If/For/While/Do/Select at line start.
    ''' </summary>
    Private reg_Code_Start As New Regex("^ *"), reg_VB_AddSpace As New Regex("(?<=(Public|Private|Protected|Shared) +|^ *)\b(Sub|Function|Class|Structure)(?= |$)|(?<=^ *)(If|For|While|Do|Select)\b", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Replaces the Enter key. A line that opens a block gets its closing line inserted below, and
    ''' the caret moves to a new line indented four more spaces. Any other line just keeps its
    ''' indentation.
    ''' </summary>
    Private Sub CodeIsDown(ByRef e As KeyEventArgs)
        Dim First As Integer = RichTextBox_Code.SelectionStart, SubCode As String, Space As String
        ' InStrRev is 1-based, so caret 0 is moved to 1. Start becomes the 1-based first character
        ' of the caret line.
        If First = 0 Then First = 1
        Dim Start As Integer = InStrRev(RichTextBox_Code.Text, vbLf, First)
        Start += 1
        ' If no newline follows the caret, the rest of the text is taken; otherwise only the text
        ' up to the caret is examined.
        If InStr(First, RichTextBox_Code.Text, vbLf) = 0 Then
            SubCode = Mid(RichTextBox_Code.Text, Start, RichTextBox_Code.TextLength + 1 - Start)
        Else
            SubCode = Mid(RichTextBox_Code.Text, Start, RichTextBox_Code.SelectionStart + 1 - Start)
        End If
        Space = reg_VB_AddSpace.Match(SubCode).Value
        If Space <> "" Then
            Dim s As String = Space.ToLower
            Select Case s
                Case "sub" : s = "Sub"
                Case "function" : s = "Function"
                Case "if" : s = "If"
                ' For and Do close with Next and Loop, so they jump past the "End " prefix the
                ' other keywords get.
                Case "for" : s = "Next" : GoTo Run
                Case "while" : s = "While"
                Case "select" : s = "Select"
                Case "class" : s = "Class"
                Case "structure" : s = "Structure"
                Case Else
                    If s.StartsWith("do") Then s = "Loop" : GoTo Run
                    GoTo Indent
            End Select

            s = "End " + s
Run:
            ' The closer gets the opener's indentation. Example: at the end of "    If a > b Then"
            ' this inserts "\r\n    End If" after the caret.
            Space = vbCrLf + reg_Code_Start.Match(SubCode).Value
            IsColor = True

            Start = RichTextBox_Code.SelectionStart
            RichTextBox_Code.SelectedText = Space + s
            ' The box stores the inserted CRLF as a single newline, so 1 is subtracted to land on
            ' the closer's first character when colouring it.
            RichTextBox_Code.SelectionStart = Start + Space.Length - 1
            RichTextBox_Code.SelectionLength = s.Length
            RichTextBox_Code.SelectionColor = Color.DarkBlue

            RichTextBox_Code.SelectionLength = 0
            ' The caret returns to just after the opener, so the body line is inserted between the
            ' opener and the closer.
            RichTextBox_Code.SelectionStart = Start
Indent:
            Space = reg_Code_Start.Match(SubCode).Value & "    "
        Else
            Space = reg_Code_Start.Match(SubCode).Value
        End If
        IsColor = True
        ' The guard stops TextChanged during the insert. Suppressing the key keeps the box from
        ' adding its own newline too.
        RichTextBox_Code.SelectedText = vbLf + Space
        RichTextBox_Code.SelectionLength = 0
        IsColor = False
        e.SuppressKeyPress = True
    End Sub
    Private Sub RichTextBox_Code_KeyDown(sender As Object, e As KeyEventArgs) Handles RichTextBox_Code.KeyDown
        Dim i As Integer
        Select Case e.KeyValue
            Case Keys.Down
                ' Down and Up move focus into a visible tip list at its first or last entry; with
                ' no list they keep their normal caret movement.
                If ListBox_Tip.Visible = False Then Return
                ListBox_Tip.SelectedIndex = 0
                ListBox_Tip.Focus()
            Case Keys.Up
                If ListBox_Tip.Visible = False Then Return
                ListBox_Tip.SelectedIndex = ListBox_Tip.Items.Count - 1
                ListBox_Tip.Focus()
            Case Keys.Enter
                ListBox_Tip.Hide()
                CodeIsDown(e)

            Case Keys.Oemplus
                ' Mid is 1-based, so position i reads the character just before the caret. When it
                ' is not a space, "=" is typed as " = " and the caret goes after it.
                i = RichTextBox_Code.SelectionStart

                If i <= 0 OrElse Mid(RichTextBox_Code.Text, i, 1) = " " Then Return
                RichTextBox_Code.SelectedText = " = "
                RichTextBox_Code.SelectionLength = 0
                RichTextBox_Code.SelectionStart = i + 3
                e.SuppressKeyPress = True
            Case Keys.Tab
                ' Tab inserts four spaces instead of a tab character.
                i = RichTextBox_Code.SelectionStart
                RichTextBox_Code.SelectedText = "    "
                RichTextBox_Code.SelectionStart = i + 4
                RichTextBox_Code.SelectionLength = 0
                e.SuppressKeyPress = True
        End Select
    End Sub
    Private Sub ListBox_Tip_DoubleClick(sender As Object, e As EventArgs) Handles ListBox_Tip.DoubleClick
        If ListBox_Tip.SelectedItem Is Nothing Then Return
        ' Replaces the partial word Pop recorded with the chosen tip. The edit raises TextChanged,
        ' which may reopen the list, so the list is hidden afterwards.
        RichTextBox_Code.SelectionStart = Pop_i
        RichTextBox_Code.SelectionLength = Pop_Len
        RichTextBox_Code.SelectedText = ListBox_Tip.SelectedItem
        ListBox_Tip.Hide()
        RichTextBox_Code.Focus()
        RichTextBox_Code.SelectionLength = 0
        RichTextBox_Code.SelectionStart = Pop_i + CStr(ListBox_Tip.SelectedItem).Length
    End Sub
    Private Sub ListBox_Tip_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBox_Tip.KeyDown
        ' Enter, Right or Space accept the tip. Down on the last entry and Up on the first wrap
        ' around, and the key is suppressed so the list does not move again. Any other key closes
        ' the list and returns focus to the editor.
        If e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Right Or e.KeyValue = Keys.Space Then
            ListBox_Tip_DoubleClick(Nothing, Nothing)
            Return
        ElseIf e.KeyValue = Keys.Down Then
            If sender.SelectedIndex = sender.Items.count - 1 Then
                sender.SelectedIndex = 0
                e.SuppressKeyPress = True
            End If
        ElseIf e.KeyValue = Keys.Up Then
            If sender.SelectedIndex = 0 Then
                sender.SelectedIndex = sender.Items.count - 1
                e.SuppressKeyPress = True
            End If
        Else
            ListBox_Tip.Hide()
            RichTextBox_Code.Focus()
        End If
    End Sub

    Private Sub FormSpecialFit_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Form-level "=" handling: when the character before the caret is not a space, one space
        ' goes at the caret and another two places on, and the caret ends at i+3. The event is
        ' marked handled but the key press is not suppressed.
        If e.KeyValue = Keys.Oemplus Then
            Dim i As Integer = RichTextBox_Code.SelectionStart
            If i > 0 AndAlso Mid(RichTextBox_Code.Text, i, 1) <> " " Then
                RichTextBox_Code.SelectedText = " "
                RichTextBox_Code.SelectionLength = 0
                RichTextBox_Code.SelectionStart = i + 2
                RichTextBox_Code.SelectedText = " "
                RichTextBox_Code.SelectionLength = 0
                RichTextBox_Code.SelectionStart = i + 3
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' The current or most recent run. It is replaced on each accepted run and read by the DispFun
    ''' thread while the run lasts.
    ''' </summary>
    Dim cal_ As ClassNonOptimizer = Nothing
    Private Sub Button_Stop_Click(sender As Object, e As EventArgs) Handles Button_Stop.Click
        If cal_ IsNot Nothing Then
            cal_.StopFun()
        End If
    End Sub
    Private Sub Button_Run_Click(sender As Object, e As EventArgs) Handles Button_Run.Click
        ' The copy is passed ByRef, so the error text from Init overwrites only this local
        ' variable.
        Dim s As String = RichTextBox_Code.Text
        RunCode(s)
    End Sub

    Private Function RunCode(ByRef s As String) As Boolean
        '不允许运行两次计算
        If cal_ IsNot Nothing AndAlso cal_.IsRun Then
            MessageBox.Show("当前程序还在运行,请先终止")
            Return False
        End If

        cal_ = New ClassNonOptimizer


        '初始化各种数值
        s = cal_.Init(s)
        If s <> "" Then
            MessageBox.Show(s)
            Return False
        End If

        RichTextBox_Cout.Text = "计算中..."

        cal_.SetForm(FormNumber)
        cal_.SetStatus(True)

        ' DispFun polls cal_ on its own thread while Solve runs on a second thread set to STA.
        Dim t1 As New Thread(AddressOf DispFun)
        t1.Start()

        Dim t2 As New Thread(AddressOf cal_.Solve)
        t2.SetApartmentState(ApartmentState.STA)
        t2.Start()

        Return True
    End Function

    ''' <summary>
    ''' While the run lasts, pushes the four counters to the labels every 128 ms through Invoke.
    ''' Afterwards it shows either the run's error or a summary of the result, and in RunOpt mode
    ''' hands the results to FormNumber.
    ''' </summary>
    Private Sub DispFun()
        Dim sub_disp As Action(Of Boolean) = Sub(v)
                                                 Label_CurrentError.Text = cal_.GetIterError().ToString
                                                 Label_MinError.Text = cal_.GetBestError().ToString
                                                 Label_LoopSum.Text = cal_.GetLoopSum().ToString
                                                 Label_IterSum.Text = cal_.GetIterSum().ToString
                                                 Application.DoEvents()
                                             End Sub

        While cal_.IsRun
            ' The form may be closed mid-run; a disposed form or a failed Invoke ends polling
            ' quietly.
            If IsDisposed Then Return
            Try
                If InvokeRequired = True Then Invoke(sub_disp, True) Else sub_disp(True)
            Catch ex As ObjectDisposedException
                Return
            Catch ex As InvalidOperationException
                Return
            End Try
            Thread.Sleep(128)
        End While

        ' A non-empty error code means no result is shown; only the error text replaces the
        ' output.
        If cal_.GetErrorCode().Length <> 0 Then
            Dim s As String = "运行出现错误:" + cal_.GetErrorCode()
            If InvokeRequired = True Then
                Dim a As Action(Of String) = Sub(s1 As String)
                                                 RichTextBox_Cout.Text = s1
                                             End Sub
                Invoke(a, s)
            Else
                RichTextBox_Cout.Text = s
            End If
            Return
        End If

        If InvokeRequired = True Then
            ' One last label update, since the loop may stop between samples.
            Invoke(sub_disp, True)
        Else
            sub_disp(True)
        End If

        '有显示结果,则没有终止程序,此时可以开始显示结果
        Dim disp As Func(Of Double, String)

        disp = New Func(Of Double, String)(
            Function(v As Double) As String
                ' Prints whole numbers without decimals. 3.0 gives r=3 and a zero difference, so
                ' "3"; 2.5 converts to 2 and differs by 0.5, so "2.5". NaN and values at or past
                ' Long.MaxValue skip the Long conversion, which would overflow.
                If Double.IsNaN(v) OrElse Math.Abs(v) >= Long.MaxValue Then Return v.ToString
                Dim r As Long = v
                If Math.Abs(r - v) < 0.0000000000000001 Then Return r.ToString Else Return v.ToString
            End Function)

        ' A 1×1 placeholder that GetVar is given to fill; the values are then read from its first
        ' row.
        Dim var(,) As Double = New Double(0, 0) {}
        cal_.GetVar(var)

        '读取模型特定的参数
        Dim sCout As New StringBuilder()
        ' The cost time is divided by 1000 and shown in seconds.
        sCout.Append("计算耗时: " + (cal_.GetCostTime / 1000).ToString() + "s")
        sCout.Append(vbCrLf)
        sCout.Append("最小误差: " + cal_.GetBestError().ToString)
        sCout.Append(vbCrLf)
        sCout.Append("迭代次数: " + cal_.GetLoopSum().ToString)
        sCout.Append(vbCrLf)
        sCout.Append("最终结果: " + disp(var(0, 0)))
        For i As Integer = 1 To var.Length - 1
            sCout.Append(", " + disp(var(0, i)))
        Next
        '最后显示到窗体上
        If InvokeRequired = True Then
            Dim sub1 As Action(Of String) = Sub(s As String)
                                                RichTextBox_Cout.Text = s
                                            End Sub
            Invoke(sub1, sCout.ToString)
        Else
            RichTextBox_Cout.Text = sCout.ToString
        End If
        '显示到窗体上

        If isHide_ = True Then
            ' The names go as String: an Object made the calls late-bound, reading FormNumber as the class.
            Dim Show As Action(Of Boolean) = Sub(s As Boolean)
                                                 ' Runs on the UI thread. The variables go to the
                                                 ' matrix named by varList_(0); the best error, loop
                                                 ' count and cost time go to names 1–3 only if the
                                                 ' list has that many entries. The form then disposes
                                                 ' itself.
                                                 FormNumber.ShowMatrix(var, CStr(varList_(0)))
                                                 If varList_.Count > 1 Then
                                                     FormNumber.ShowMatrix(cal_.GetBestError(), CStr(varList_(1)))
                                                 End If
                                                 If varList_.Count > 2 Then
                                                     FormNumber.ShowMatrix(cal_.GetLoopSum(), CStr(varList_(2)))
                                                 End If
                                                 If varList_.Count > 3 Then
                                                     FormNumber.ShowMatrix(cal_.GetCostTime(), CStr(varList_(3)))
                                                 End If
                                                 FormNumber.RichTextBox_math1.AppendText(vbCrLf)
                                                 Dispose()

                                             End Sub
            Invoke(Show, True)
        End If
    End Sub

    ''' <summary>
    ''' Start and length of the partial word that a chosen tip replaces; Pop sets them and
    ''' ListBox_Tip_DoubleClick reads them.
    ''' </summary>
    Private Pop_i As Integer, Pop_Len As Integer
    Private regPop As New Regex("(?i)[a-z][a-z\d_]*$")
    ''' <summary>
    ''' Takes the caret line up to the caret and pulls off its trailing identifier, a letter
    ''' followed by letters, digits or underscores. If GetTip finds candidates for it, the list is
    ''' shown next to the caret.
    ''' </summary>
    Private Sub Pop()
        Dim pos As Integer = RichTextBox_Code.GetLineFromCharIndex(RichTextBox_Code.SelectionStart)
        If pos < 0 Or pos >= RichTextBox_Code.Lines.Count Then Return
        Dim s As String = RichTextBox_Code.Lines(pos)
        pos = RichTextBox_Code.SelectionStart - RichTextBox_Code.GetFirstCharIndexFromLine(pos)
        ' At the start of a line there is nothing to complete.
        If pos <= 0 Then Return
        s = Mid(s, 1, pos) '计算截至光标的字符串
        s = regPop.Match(s).Value
        If s = "" Then
            Return
        End If

        Pop_i = RichTextBox_Code.SelectionStart - s.Length
        Pop_Len = s.Length
        Dim m(0) As String
        ' The contents of m after GetTip returns True become the list entries; False leaves any
        ' earlier list as it was.
        If keyWord.GetTip(s, m) = False Then
            Return
        End If

        ListBox_Tip.Items.Clear()
        ListBox_Tip.Items.AddRange(m)

        Dim pos1 As Point = RichTextBox_Code.GetPositionFromCharIndex(RichTextBox_Code.SelectionStart - 1)


        ' The list is shifted right of the character before the caret by the font size in pixels,
        ' plus 2.
        pos1.X += RichTextBox_Code.Font.Size

        ListBox_Tip.Left = pos1.X + 2
        ' Wanted height is the item count times ItemHeight plus 16. Example: 5 items of 15 px
        ' gives 91.
        pos = ListBox_Tip.Items.Count * ListBox_Tip.ItemHeight + 16
        ' In the top three quarters of the box the list opens below the caret, clipped to the box
        ' height plus 40. Lower down it opens above, cut so its top stays at least 40 px down.
        If pos1.Y < RichTextBox_Code.Height * 0.75 Then
            pos1.Y += ListBox_Tip.ItemHeight

            If pos1.Y + pos > RichTextBox_Code.Height Then
                pos = RichTextBox_Code.Height - pos1.Y
            End If

            ListBox_Tip.Top = pos1.Y - ListBox_Tip.ItemHeight * 0.1
            ListBox_Tip.Height = pos
            If ListBox_Tip.Height + ListBox_Tip.Top > RichTextBox_Code.Height + 40 Then
                ListBox_Tip.Height = RichTextBox_Code.Height + 40 - ListBox_Tip.Top
            End If

        Else
            If pos1.Y - pos < 40 Then pos = pos1.Y - 40
            pos1.Y -= pos

            ListBox_Tip.Top = pos1.Y + ListBox_Tip.ItemHeight * 0.9
            ListBox_Tip.Height = pos
        End If

        ListBox_Tip.Show()
    End Sub

    Private Sub 说明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 说明ToolStripMenuItem.Click
        ' Opens the help page for advanced optimization with this form's colour and topmost
        ' setting.
        Dim form As New FormHelp With {.BackColor = BackColor, .TopMost = TopMost, .SetText = "常见问题\高级优化"}
        form.Show()
    End Sub
    ''' <summary>
    ''' Turns clipboard constraints into penalty code and puts the code back on the clipboard. Each
    ''' satisfied constraint adds 0, and each broken one adds the squared gap scaled by damp.
    ''' </summary>
    Private Sub 格式化ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 格式化ToolStripMenuItem.Click
        Dim s As String = Clipboard.GetText
        If s = "" Then
            MessageBox.Show("剪贴板没有任何文本内容")
            Return
        End If

        ' Line feeds and tabs are dropped, while carriage returns and ";" become commas, so each
        ' line or ";"-piece is one constraint.
        s = s.Replace(vbLf, "").Replace(vbTab, "").Replace(vbCr, ",").Replace(";", ",")
        Dim reg As Regex

        '处理变量中间有空格的情况
        reg = New Regex("< *=|= *<")
        s = reg.Replace(s, "<=")
        reg = New Regex("> *=|= *>")
        s = reg.Replace(s, ">=")
        reg = New Regex("> *<|< *>")
        s = reg.Replace(s, "<>")

        s = s.Replace("≤", "<=")
        s = s.Replace("≥", ">=")

        ' An operand made only of letters, digits, "." and "_" is used as is; anything else is
        ' first assigned to tmp1 or tmp2.
        reg = New Regex("[A-Za-z\d\._]+")

        Dim L() As String = s.Split(",")
        Dim out As New StringBuilder
        Dim sLeft As String, sRight As String, Num As Integer = 0, space As String = "    "
        out.Append(space)
        out.Append("Dim tmp1, tmp2 As Double")
        space = vbCrLf + space
        out.Append(space)
        out.Append("Const damp As Double = 1e10")

        ' Returns 2 when sp is absent, so the caller tries the next operator. It returns 0 when sp
        ' is at either end, and 1 once code is emitted. Example: "x+y<=3" splits at 3 into "x+y"
        ' and "3", emits "tmp1 = x+y", then "If tmp1 <= 3 Then f(1) = 0 Else f(1) = Abs(tmp1 -
        ' 3)".
        Dim sub_format As Func(Of String, String, Byte) = Function(v As String, sp As String) As Byte
                                                              Dim i As Integer = v.IndexOf(sp)
                                                              If i = -1 Then Return 2
                                                              If i = 0 Or i + sp.Length = v.Length Then Return 0

                                                              sLeft = Mid(v, 1, i)
                                                              ' Mid is 1-based: the right side starts just past
                                                              ' the operator and runs to the end.
                                                              sRight = Mid(v, i + sp.Length + 1, v.Length - sp.Length - i)
                                                              Dim sa As String

                                                              If reg.Match(sLeft).Length = sLeft.Length Then sa = sLeft Else out.Append(space) : out.Append("tmp1 = ") : out.Append(sLeft) : sa = "tmp1"
                                                              Dim sb As String

                                                              If reg.Match(sRight).Length = sRight.Length Then sb = sRight Else out.Append(space) : out.Append("tmp2 = ") : out.Append(sRight) : sb = "tmp2"
                                                              Num += 1
                                                              out.Append(space) : out.Append("If ") : out.Append(sa) : out.Append(" ") : out.Append(sp) : out.Append(" ") : out.Append(sb) : out.Append(" Then")
                                                              out.Append(space) : out.Append("    ") : out.Append("f(" + Num.ToString + ") = 0")
                                                              out.Append(space) : out.Append("Else") : out.Append(space) : out.Append("    ") : out.Append("f(" + Num.ToString + ") = Abs(") : out.Append(sa) : out.Append(" - ") : out.Append(sb) : out.Append(")") : out.Append(space) : out.Append("End If")

                                                              Return 1
                                                          End Function

        For Each sub_s As String In L
            sub_s = Trim(sub_s)
            If sub_s.Length = 0 Then Continue For


            ' Two-character operators are tried before ">" , "<" and "=" so that ">=" is not split
            ' on its first character. An operator at either end aborts silently.
            Select Case sub_format(sub_s, ">=")
                Case 0 : Return
                Case 1
                    Continue For
            End Select
            Select Case sub_format(sub_s, "<=")
                Case 0 : Return
                Case 1
                    Continue For
            End Select
            Select Case sub_format(sub_s, "<>")
                Case 0 : Return
                Case 1
                    Continue For
            End Select
            Select Case sub_format(sub_s, ">")
                Case 0 : Return
                Case 1
                    Continue For
            End Select
            Select Case sub_format(sub_s, "<")
                Case 0 : Return
                Case 1
                    Continue For
            End Select
            ' A result of 0 or 2 for "=" falls through to the error message for that piece.
            Select Case sub_format(sub_s, "=")
                Case 1
                    Continue For
            End Select

            MessageBox.Show("剪贴板数据有误:" + sub_s)
            Return
        Next

        ' Fails if no constraint was found.
        If Num = 0 Then
            MessageBox.Show("剪贴板数据有误")
            Return
        End If

        ' The closing loop squares each penalty term and scales it by damp.
        out.Append(space)
        out.Append("For j As Integer = 1 To " + Num.ToString)
        out.Append(space)
        out.Append("    f(j）= f(j)^2 * damp")
        out.Append(space)
        out.Append("Next")

        Clipboard.SetText(out.ToString)
        MessageBox.Show("格式化成功,数据已经在剪贴板")
    End Sub
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        Dim D As New FontDialog
        D.Font = RichTextBox_Code.Font
        If D.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The chosen font is applied to both the editor and the output box.
            RichTextBox_Code.Font = D.Font
            RichTextBox_Cout.Font = D.Font
        End If
    End Sub

    Private isHide_ As Boolean = False, varList_ As ArrayList
    ''' <summary>
    ''' Unattended mode: the form is shown read-only and runs s at once, and results reach
    ''' FormNumber under the names in var. It returns False if a run is still active or Init rejects
    ''' the script.
    ''' </summary>
    Public Function RunOpt(ByRef s As String, ByRef var As ArrayList) As Boolean
        isHide_ = True
        varList_ = var
        ' isHide_ is set first, so the Load this raises skips the editor setup.
        Me.Show()
        ComboBox_Fun.Enabled = False
        RichTextBox_Code.Enabled = False
        Button_Run.Enabled = False
        If RunCode(s) = False Then
            Return False
        End If
        Return True
    End Function
End Class
