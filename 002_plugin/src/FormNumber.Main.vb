Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Start-up of the main window (Load_Main), command files, the function notes, and the handlers
''' of the main window's own buttons, lists and menus.
''' </summary>
Partial Public Class FormNumber

#Region "启动"
    ''' <summary>
    ''' Runs after LoadInformation when the window loads: the first (unnamed) slots of the symbol
    ''' and object stores, the function names and notes for the input tips (from the help folders
    ''' Help\矩阵运算 and Help\算式解析 and the command files Data\矩阵运算), and the history file.
    ''' </summary>
    Private Sub Load_Main()
        If SymValue_.Count = 0 Then SymValue_.Add(New ClassSym With {.Name = ""})
        If ObjVar_.Count = 0 Then ObjVar_.Add(New ClassObj With {.Name = ""})
        Dim baseDir As String = IO.Path.GetDirectoryName(GetType(FormNumber).Assembly.Location)
        LoadNotes(keyTipMatrix_, IO.Path.Combine(baseDir, "Calculator", "Help", "矩阵运算"))
        LoadNotes(keyTipMatrix_, IO.Path.Combine(baseDir, "Data", "矩阵运算"))
        LoadNotes(keyTipPlural_, IO.Path.Combine(baseDir, "Calculator", "Help", "算式解析"))
        For Each f As String In New String() {"sin", "cos", "tan", "asin", "acos", "atan", "sinh", "cosh", "tanh", "exp", "log", "ln", "lg", "sqrt", "abs", "inv", "det", "trace", "trans"}
            If Not keyTipMatrix_.isFunKey(f) Then keyTipMatrix_.AddKey(f, True)
        Next
        If History = "" Then
            Try
                Dim hdir As String = IO.Path.Combine(baseDir, "Calculator")
                IO.Directory.CreateDirectory(hdir)
                ' The files and the session line of the ini's history setting (LoadInformation), which a
                ' closing saves: the next start reads the same file, and the session line ends the last
                ' session's last command with the line break that LoadCommandLine needs to read it.
                History = IO.Path.Combine(hdir, "HistoryMatrix.sk")
                HistoryPlural = IO.Path.Combine(hdir, "HistoryPlural.sk")
                Dim str As String = vbCrLf + "//" + Now.Year.ToString + "/" + Now.Month.ToString + "/" + Now.Day.ToString + " " + Now.Hour.ToString + ":" + Now.Minute.ToString + ":" + Now.Second.ToString + vbCrLf
                My.Computer.FileSystem.WriteAllText(History, str, True)
                My.Computer.FileSystem.WriteAllText(HistoryPlural, str, True)
            Catch ex As Exception
                History = ""
            End Try
        End If
    End Sub

    ''' <summary>Each file NAME.* of dir is a function; its first line is the note shown while typing.</summary>
    Private Shared Sub LoadNotes(ByVal tip As ClassKeyTip, ByVal dir As String)
        If Not IO.Directory.Exists(dir) Then Exit Sub
        For Each f As String In IO.Directory.GetFiles(dir)
            Dim name As String = IO.Path.GetFileNameWithoutExtension(f).ToLower
            If name = "" OrElse tip.mapNote_.ContainsKey(name) Then Continue For
            Dim note As String = ""
            Try
                Using r As New IO.StreamReader(f, True)
                    note = r.ReadLine()
                End Using
            Catch ex As Exception
            End Try
            tip.mapNote_(name) = If(note, "")
            tip.AddKey(name, True)
        Next
    End Sub

    ''' <summary>Runs the command file path (command lines, see RunProgromCode).</summary>
    Private Sub RunMyCode_(ByVal path As String, ByVal isHide As Boolean, ByRef e As KeyEventArgs)
        If Not My.Computer.FileSystem.FileExists(path) Then
            DispContant("文件不存在:" & path, True)
            Exit Sub
        End If
        Dim code As String = My.Computer.FileSystem.ReadAllText(path, Run_Function.GetFileEncoding(path))
        If isHide Then Me.Hide()
        RunProgromCode(code, e)
    End Sub

    ''' <summary>Compiles and runs VB.NET code (RunExe's "_vbCode:"); its result is shown.</summary>
    Private Sub RunVBNETCode(ByVal code As String, ByVal entry As String, ByRef e As KeyEventArgs)
        Dim r As String = RunCode(code, True)
        If r <> "" Then DispContant(r, True)
    End Sub

    ''' <summary>Sets the font of the command and expression boxes (settings file).</summary>
    Private Sub SetFont(ByVal f As Font)
        If f Is Nothing Then Exit Sub
        RichTextBox_math1.Font = f
        RichTextBox_express.Font = f
        RichTextBox_HighlightFunction.Font = f
    End Sub

    ''' <summary>A key of the on-screen keypad types its text into the active box.</summary>
    Private Sub ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim b As Button = TryCast(sender, Button)
        If b Is Nothing Then Exit Sub
        Dim box As RichTextBox = If(RichTextBox_express.Visible, RichTextBox_express, RichTextBox_math1)
        box.SelectedText = b.Text
        box.Focus()
    End Sub
#End Region

#Region "提示"
    ''' <summary>"2(" → "2*(" (a number before a bracket means a product).</summary>
    Private Function ReplaceData(ByVal m As Match) As String
        Return m.Value & "*"
    End Function

    ''' <summary>")2" → ")*2", ")(" → ")*(".</summary>
    Private Function ReplaceData2(ByVal m As Match) As String
        Return "*" & m.Value
    End Function

    ''' <summary>"{text&lt;link&gt;}" in a note shows as text.</summary>
    Public Function NoteRep(ByVal m As Match) As String
        Dim v As String = m.Value
        Dim i As Integer = v.IndexOf("<"c)
        If i < 1 Then Return v
        Return v.Substring(1, i - 1)
    End Function

    ''' <summary>
    ''' While a function call is typed, shows its note (first line of its help file) under the
    ''' caret; isMatrix picks the matrix or the complex-number functions.
    ''' </summary>
    Private Sub ShowNote(ByVal obj As RichTextBox, ByVal isMatrix As Boolean)
        If Not IsShowNote OrElse PopIsTrue Then RichTextBox_Note.Hide() : Exit Sub
        Try
            Dim row As Integer = obj.GetLineFromCharIndex(obj.SelectionStart)
            If row < 0 OrElse row >= obj.Lines.Length Then RichTextBox_Note.Hide() : Exit Sub
            Dim lineText As String = obj.Lines(row)
            Dim col As Integer = obj.SelectionStart - obj.GetFirstCharIndexFromLine(row)
            If col < lineText.Length Then lineText = lineText.Substring(0, Math.Max(col, 0))
            Dim fun As Match = RegNote.Match(lineText)
            Dim tip As ClassKeyTip = If(isMatrix, keyTipMatrix_, keyTipPlural_)
            If Not fun.Success OrElse Not tip.mapNote_.ContainsKey(fun.Value.ToLower) Then RichTextBox_Note.Hide() : Exit Sub
            Dim note As String = tip.mapNote_(fun.Value.ToLower)
            If note = "" Then RichTextBox_Note.Hide() : Exit Sub
            RichTextBox_Note.Text = RegNoteClc.Replace(note, AddressOf NoteRep)
            Dim p As Point = obj.GetPositionFromCharIndex(obj.GetFirstCharIndexFromLine(row) + fun.Index)
            RichTextBox_Note.Left = obj.Left + p.X + 2
            RichTextBox_Note.Top = obj.Top + p.Y + CInt(obj.Font.Height * 1.5)
            RichTextBox_Note.Show()
            RichTextBox_Note.BringToFront()
        Catch ex As Exception
            RichTextBox_Note.Hide()
        End Try
    End Sub

    ''' <summary>
    ''' After highlighting: shows the list of variable and function names that start with the word
    ''' being typed (ListBox1 for the command box, ListBox2 for the expression box).
    ''' </summary>
    Private Sub PopUpSk(ByVal obj As RichTextBox)
        If PopIsTrue OrElse Not IsNoteOK Then Exit Sub
        Dim lb As ListBox = If(obj Is RichTextBox_express, ListBox2, ListBox1)
        Dim tip As ClassKeyTip = If(obj Is RichTextBox_express, keyTipPlural_, keyTipMatrix_)
        Try
            Dim st As Integer = obj.SelectionStart
            Dim i As Integer = st
            While i > 0 AndAlso (Char.IsLetterOrDigit(obj.Text(i - 1)) OrElse obj.Text(i - 1) = "_"c)
                i -= 1
            End While
            Dim word As String = obj.Text.Substring(i, st - i)
            If word.Length < 2 OrElse Char.IsDigit(word(0)) Then lb.Hide() : Exit Sub
            Dim res() As String = Nothing
            If Not tip.GetTip(word, res) OrElse res Is Nothing OrElse res.Length = 0 Then lb.Hide() : Exit Sub
            lb.Items.Clear()
            For Each s As String In res
                If s IsNot Nothing AndAlso s <> "" AndAlso s.ToLower <> word.ToLower Then lb.Items.Add(s)
                If lb.Items.Count >= 30 Then Exit For
            Next
            If lb.Items.Count = 0 Then lb.Hide() : Exit Sub
            Dim p As Point = obj.GetPositionFromCharIndex(i)
            lb.Left = obj.Left + p.X
            lb.Top = obj.Top + p.Y + obj.Font.Height + 4
            lb.Height = Math.Min(lb.Items.Count, 8) * lb.ItemHeight + 6
            lb.Tag = i
            lb.Show()
            lb.BringToFront()
        Catch ex As Exception
            lb.Hide()
        End Try
    End Sub

    ''' <summary>Puts the chosen name of a tip list in place of the word being typed.</summary>
    Private Sub AcceptTip(ByVal lb As ListBox, ByVal obj As RichTextBox)
        If lb.SelectedItem Is Nothing Then lb.Hide() : obj.Focus() : Exit Sub
        Dim st As Integer = If(TypeOf lb.Tag Is Integer, CInt(lb.Tag), obj.SelectionStart)
        Dim en As Integer = obj.SelectionStart
        If st > en Then st = en
        PopIsTrue = True
        obj.SelectionStart = st
        obj.SelectionLength = en - st
        obj.SelectedText = CStr(lb.SelectedItem)
        PopIsTrue = False
        lb.Hide()
        obj.Focus()
    End Sub
#End Region

#Region "Case_i"
    ''' <summary>
    ''' Commands starting with i: inv(A) inverse, isprime(n) prime test (element by element),
    ''' imag/integer helpers, int(A) rounding to the nearest integer, halves to even (CLng);
    ''' anything else is tried as a variable index or reported as an unknown command by 命令2补充.
    ''' </summary>
    Private Sub Case_i(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        Select Case comment
            Case "inv"
                If n <> 1 Then DispContant("Inv只接受1个参数", False) : Exit Select
                Dim p As Matrix = Nothing
                If Not GetMatrixFromVar(arry(0), 1, p) Then Exit Select
                Try
                    ShowMatrix(EvalMatrix("inv(" & arry(0) & ")"), 0)
                Catch ex As Exception
                    DispContant(ex.Message, False)
                End Try
            Case "isprime"
                If n <> 1 Then DispContant("IsPrime只接受1个参数", False) : Exit Select
                Dim p As Matrix = Nothing
                If Not GetMatrixFromVar(arry(0), 1, p) Then Exit Select
                Dim r(p.K1.GetLength(0) - 1, p.K1.GetLength(1) - 1) As Double
                For i As Integer = 0 To r.GetLength(0) - 1
                    For j As Integer = 0 To r.GetLength(1) - 1
                        Dim v As Double = p.K1(i, j)
                        Dim isP As Boolean = v >= 2 AndAlso v = Math.Floor(v)
                        If isP Then
                            Dim q As Long = CLng(v)
                            Dim d As Long = 2
                            While d * d <= q
                                If q Mod d = 0 Then isP = False : Exit While
                                d += 1
                            End While
                        End If
                        r(i, j) = If(isP, 1, 0)
                    Next
                Next
                ShowMatrix(r, 0)
            Case "int", "integer"
                If n <> 1 Then DispContant("Int只接受1个参数", False) : Exit Select
                Dim p As Matrix = Nothing
                If Not GetMatrixFromVar(arry(0), 1, p) Then Exit Select
                Dim r(,) As Double = Nothing
                Int1(p.K1, p.K1.GetLength(0), r)
                If r Is Nothing Then DispContant("数值超出整数范围", False) Else ShowMatrix(r, 0)
            Case Else
                IsRun = True
        End Select
    End Sub
#End Region

#Region "处理程序"
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        If RichTextBox_express.Visible Then
            RichTextBox_express_KeyDown(RichTextBox_express, New KeyEventArgs(Keys.Enter))
            RichTextBox_express.AppendText(vbCrLf)
        Else
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            RunCaretLine()
        End If
    End Sub

    ''' <summary>← deletes the character before the caret.</summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Dim box As RichTextBox = If(RichTextBox_express.Visible, RichTextBox_express, RichTextBox_math1)
        If box.SelectionLength = 0 AndAlso box.SelectionStart > 0 Then
            box.SelectionStart -= 1
            box.SelectionLength = 1
        End If
        box.SelectedText = ""
        box.Focus()
    End Sub

    ''' <summary>U/d shows or hides the keypad.</summary>
    Private Sub Button_Trans_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Trans.Click
        Panel_Key.Visible = Not Panel_Key.Visible
    End Sub

    Private Sub ContextMenuStrip11_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip11.Opening
        Dim hasSel As Boolean = RichTextBox_math1.SelectionLength > 0
        复制ToolStripMenuItem10.Enabled = hasSel
        剪切ToolStripMenuItem10.Enabled = hasSel
        粘贴ToolStripMenuItem10.Enabled = Clipboard.ContainsText
    End Sub

    Private Sub ContextMenuStrip13_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip13.Opening
        Dim hasSel As Boolean = RichTextBox_express.SelectionLength > 0
        复制ToolStripMenuItem12.Enabled = hasSel
        剪切ToolStripMenuItem12.Enabled = hasSel
        粘贴ToolStripMenuItem12.Enabled = Clipboard.ContainsText
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox1.DoubleClick
        AcceptTip(ListBox1, RichTextBox_math1)
    End Sub

    Private Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ListBox1.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            e.SuppressKeyPress = True : AcceptTip(ListBox1, RichTextBox_math1)
        ElseIf e.KeyCode = Keys.Escape Then
            ListBox1.Hide() : RichTextBox_math1.Focus()
        End If
    End Sub

    Private Sub ListBox2_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox2.DoubleClick
        AcceptTip(ListBox2, RichTextBox_express)
    End Sub

    Private Sub ListBox2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ListBox2.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            e.SuppressKeyPress = True : AcceptTip(ListBox2, RichTextBox_express)
        ElseIf e.KeyCode = Keys.Escape Then
            ListBox2.Hide() : RichTextBox_express.Focus()
        End If
    End Sub

    Private Sub RichTextBox_LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs) Handles RichTextBox_math1.LinkClicked, RichTextBox_express.LinkClicked
        OpenLink(e.LinkText)
    End Sub

    Private Sub OpenLink(ByVal link As String)
        Try
            Process.Start(link)
        Catch ex As Exception
            DispContant("无法打开:" & link, True)
            RichTextBox_math1.AppendText(vbCrLf)
        End Try
    End Sub

    Private Sub MathWorldToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MathWorldToolStripMenuItem1.Click
        OpenLink("https://mathworld.wolfram.com/")
    End Sub

    Private Sub MathicsToolStripMenuItem2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MathicsToolStripMenuItem2.Click
        OpenLink("https://mathics.org/")
    End Sub

    ''' <summary>矩阵运算 (index 0) uses the command box, 算式解析 (1) the complex-number expression box.</summary>
    Private Sub ToolStripComboBox_Type_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripComboBox_Type.SelectedIndexChanged, ToolStripComboBox_Type.TextChanged
        Dim plural As Boolean = ToolStripComboBox_Type.SelectedIndex = 1 OrElse ToolStripComboBox_Type.Text = "算式解析"
        RichTextBox_Note.Hide() : ListBox1.Hide() : ListBox2.Hide()
        If plural Then
            RichTextBox_express.Show() : RichTextBox_express.BringToFront() : RichTextBox_math1.Hide()
            RichTextBox_express.Focus()
        Else
            RichTextBox_math1.Show() : RichTextBox_math1.BringToFront() : RichTextBox_express.Hide()
            RichTextBox_math1.Focus()
        End If
    End Sub

    Private Sub ToolStripDropDownButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripDropDownButton1.Click
        ToolStripDropDownButton1.ShowDropDown()
    End Sub

    ''' <summary>命令帮助: the help of the command under the caret (or the help window).</summary>
    Private Sub CommandHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem1.Click, ToolStripMenuItem2.Click, ToolStripMenuItem10.Click
        Dim box As RichTextBox = If(sender Is ToolStripMenuItem2, RichTextBox_express, RichTextBox_math1)
        Dim word As String = box.SelectedText.Trim
        If word = "" Then
            Dim row As Integer = box.GetLineFromCharIndex(box.SelectionStart)
            If row >= 0 AndAlso row < box.Lines.Length Then
                Dim m As Match = Regex.Match(box.Lines(row), "[A-Za-z_][A-Za-z0-9_]*")
                If m.Success Then word = m.Value
            End If
        End If
        ShowCommandHelp(word.ToLower, box Is RichTextBox_math1)
    End Sub

    ''' <summary>Shows the help text of a command (its help file), or lists the known commands.</summary>
    Public Sub ShowCommandHelp(ByVal word As String, ByVal isMatrix As Boolean)
        Dim tip As ClassKeyTip = If(isMatrix, keyTipMatrix_, keyTipPlural_)
        Dim dir As String = If(isMatrix, DirectoryNoteMatrix, DirectoryNotePlural)
        Dim text As String = Nothing
        If word <> "" AndAlso dir <> "" Then
            For Each ext As String In New String() {"", ".txt", ".sk"}
                Dim f As String = dir & word & ext
                If My.Computer.FileSystem.FileExists(f) Then
                    text = My.Computer.FileSystem.ReadAllText(f, Run_Function.GetFileEncoding(f)).TrimEnd
                    Exit For
                End If
            Next
        End If
        If text Is Nothing AndAlso word <> "" AndAlso tip.mapNote_.ContainsKey(word) Then text = tip.mapNote_(word)
        If text Is Nothing Then
            Dim names As New List(Of String)(tip.mapNote_.Keys)
            names.Sort()
            text = If(word = "", "", "没有" & word & "的帮助. ") & "命令: " & String.Join(", ", names)
        End If
        ' Help asked from the expression box (算式解析) is shown there.
        If isMatrix Then
            DispContant(text, True)
            RichTextBox_math1.AppendText(vbCrLf)
        Else
            RichTextBox_express.AppendText(vbCrLf & text & vbCrLf)
            RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
        End If
    End Sub

    ''' <summary>打开: runs a command file.</summary>
    Private Sub ToolStripMenuItem18_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem18.Click
        Using d As New OpenFileDialog
            d.Filter = "命令文件|*.txt;*.sk;*.m|所有文件|*.*"
            If d.ShowDialog <> DialogResult.OK Then Exit Sub
            RunMyCode_(d.FileName, False, Nothing)
        End Using
        RichTextBox_math1.AppendText(vbCrLf)
    End Sub

    ''' <summary>保存: saves the selected text of the command box, or all of it when nothing is selected.</summary>
    Private Sub ToolStripMenuItem19_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem19.Click
        Using d As New SaveFileDialog
            d.Filter = "命令文件|*.txt|所有文件|*.*"
            If d.ShowDialog <> DialogResult.OK Then Exit Sub
            My.Computer.FileSystem.WriteAllText(d.FileName, If(RichTextBox_math1.SelectionLength > 0, RichTextBox_math1.SelectedText, RichTextBox_math1.Text), False, Encoding.UTF8)
        End Using
    End Sub

    Private Sub 停止ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 停止ToolStripMenuItem.Click
        StopRun_ = True
        playStop = True
    End Sub

    Private Sub 全选ToolStripMenuItem10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 全选ToolStripMenuItem10.Click
        RichTextBox_math1.SelectAll()
    End Sub

    Private Sub 剪切ToolStripMenuItem10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 剪切ToolStripMenuItem10.Click
        RichTextBox_math1.Cut()
    End Sub

    Private Sub 复制ToolStripMenuItem10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 复制ToolStripMenuItem10.Click
        RichTextBox_math1.Copy()
    End Sub

    Private Sub 清空ToolStripMenuItem10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 清空ToolStripMenuItem10.Click
        RichTextBox_math1.Clear()
    End Sub

    Private Sub 粘贴ToolStripMenuItem10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 粘贴ToolStripMenuItem10.Click
        Paste_Rich(RichTextBox_math1, Clipboard.GetText, False)
    End Sub

    ''' <summary>添加……: adds a command file (NAME.txt with the command's note) to the command tips.</summary>
    Private Sub 添加ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 添加ToolStripMenuItem.Click
        Using d As New OpenFileDialog
            d.Filter = "命令说明|*.txt;*.sk|所有文件|*.*"
            If d.ShowDialog <> DialogResult.OK Then Exit Sub
            Dim dir As String = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "Calculator", "Help", "矩阵运算")
            IO.Directory.CreateDirectory(dir)
            Dim target As String = IO.Path.Combine(dir, IO.Path.GetFileName(d.FileName))
            IO.File.Copy(d.FileName, target, True)
            LoadNotes(keyTipMatrix_, dir)
            DispContant("已添加:" & IO.Path.GetFileNameWithoutExtension(d.FileName), True)
            RichTextBox_math1.AppendText(vbCrLf)
        End Using
    End Sub

    ''' <summary>执行代码: runs the selected lines of the command box, or the code of an open code editor.</summary>
    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton1.Click
        Dim code As String = RichTextBox_math1.SelectedText
        If code.Trim = "" Then
            For Each f As Form In Application.OpenForms
                If TypeOf f Is FormProgram Then
                    Dim rc As Control() = f.Controls.Find("RichTextBox_Code", True)
                    If rc.Length > 0 Then code = rc(0).Text
                    Exit For
                End If
            Next
        End If
        If code.Trim = "" Then
            Using d As New OpenFileDialog
                d.Filter = "命令文件|*.txt;*.sk;*.m|所有文件|*.*"
                If d.ShowDialog <> DialogResult.OK Then Exit Sub
                RunMyCode_(d.FileName, False, Nothing)
            End Using
        Else
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            RunProgromCode(code, Nothing)
        End If
        RichTextBox_math1.AppendText(vbCrLf)
    End Sub
#End Region


#Region "多项式与文件"
    ''' <summary>A ± B of two coefficient rows (highest power first), aligned at the constant term.</summary>
    Private Sub PolyAddandSub(ByVal A(,) As Double, ByVal B(,) As Double, ByRef Ret(,) As Double, ByVal isAdd As Boolean)
        Dim na As Integer = A.Length, nb As Integer = B.Length
        Dim n As Integer = Math.Max(na, nb)
        Dim r(n - 1) As Double
        For i As Integer = 0 To na - 1
            r(n - na + i) += A(0, i)
        Next
        For i As Integer = 0 To nb - 1
            r(n - nb + i) += If(isAdd, 1, -1) * B(0, i)
        Next
        Dim st As Integer = 0
        While st < n - 1 AndAlso r(st) = 0
            st += 1
        End While
        ReDim Ret(0, n - st - 1)
        For i As Integer = st To n - 1
            Ret(0, i - st) = r(i)
        Next
    End Sub

    ''' <summary>"#RRGGBB" of an ARGB colour value.</summary>
    Public Function GetHtmlColor(ByVal argb As Integer) As String
        Dim c As Color = Color.FromArgb(argb)
        Return "#" & c.R.ToString("X2") & c.G.ToString("X2") & c.B.ToString("X2")
    End Function

    ''' <summary>Saves command code as an HTML page (monospaced, in the command box's colours).</summary>
    Public Sub SaveAsHtml(ByVal text As String, ByVal file As String)
        Dim sb As New StringBuilder
        sb.AppendLine("<!DOCTYPE html><html><head><meta charset=""utf-8""/><title>" & Net.WebUtility.HtmlEncode(IO.Path.GetFileNameWithoutExtension(file)) & "</title></head>")
        sb.Append("<body style=""background:").Append(GetHtmlColor(RichTextBox_math1.BackColor.ToArgb)).Append(""">")
        sb.Append("<pre style=""color:").Append(GetHtmlColor(RichTextBox_math1.ForeColor.ToArgb)).Append(";font-family:Consolas,monospace"">")
        sb.Append(Net.WebUtility.HtmlEncode(If(text, "")))
        sb.AppendLine("</pre></body></html>")
        My.Computer.FileSystem.WriteAllText(file, sb.ToString, False, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Runs a user function from DefineFunction\VBNET: a .vb/.txt source is compiled (its
    ''' functions sit in RunC.Test), an .exe/.dll is loaded; the public static method named
    ''' FunctionName gets the arguments (numbers, matrices or texts as its parameters ask) and its
    ''' result is stored in Names(0). False when the function cannot be found or run.
    ''' </summary>
    Private Function RunDefineFunctionVBNET(ByVal name_ As String, ByVal FunctionName As String, ByVal var() As String, ByVal path As String) As Boolean
        Dim asm As Reflection.Assembly = Nothing
        Try
            Dim ext As String = IO.Path.GetExtension(path).ToLower
            If ext = ".exe" OrElse ext = ".dll" Then
                asm = Reflection.Assembly.LoadFrom(path)
            Else
                Dim code As String = My.Computer.FileSystem.ReadAllText(path, Run_Function.GetFileEncoding(path))
                Dim err As String = ModuleFun.RunVBCode(code, asm, "")
                If err <> "" Then DispContant("自定义函数编译出错:" & err, False) : Return True
            End If
        Catch ex As Exception
            DispContant("自定义函数加载出错:" & ex.Message, False)
            Return True
        End Try
        Dim mi As Reflection.MethodInfo = Nothing
        For Each t As Type In asm.GetTypes
            For Each m As Reflection.MethodInfo In t.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                If String.Equals(m.Name, FunctionName, StringComparison.OrdinalIgnoreCase) AndAlso m.GetParameters.Length = var.Length Then mi = m : Exit For
            Next
            If mi IsNot Nothing Then Exit For
        Next
        If mi Is Nothing Then Return False
        Dim ps() As Reflection.ParameterInfo = mi.GetParameters
        Dim args(ps.Length - 1) As Object
        For i As Integer = 0 To ps.Length - 1
            Dim pt As Type = ps(i).ParameterType
            If pt.IsByRef Then pt = pt.GetElementType
            Dim m As Matrix = Nothing
            If pt Is GetType(String) Then
                args(i) = getSymMatrix(var(i))
            ElseIf pt Is GetType(Double(,)) Then
                If Not GetMatrixFromVar(var(i), i + 1, m) Then Return True
                args(i) = m.K1.Clone
            ElseIf pt Is GetType(Double()) Then
                If Not GetMatrixFromVar(var(i), i + 1, m) Then Return True
                args(i) = CopyArry2DTo1D(m.K1)
            Else
                Dim d As Double
                If Not GetDoubleFromStr(var(i), d, 0, i + 1) Then Return True
                args(i) = System.Convert.ChangeType(d, pt)
            End If
        Next
        Dim r As Object
        Try
            r = mi.Invoke(Nothing, args)
        Catch ex As Exception
            DispContant("运行自定义函数出错:" & If(ex.InnerException, ex).Message, False)
            Return True
        End Try
        If TypeOf r Is Double(,) Then
            ShowMatrix(CType(r, Double(,)), 0)
        ElseIf TypeOf r Is Double() Then
            ShowMatrix(CType(r, Double()), 0)
        ElseIf TypeOf r Is String Then
            ShowSym(CStr(r), 0)
        ElseIf r IsNot Nothing AndAlso r.GetType.IsPrimitive Then
            ShowMatrix(CDbl(r), 0)
        ElseIf r IsNot Nothing Then
            ShowObject(r, 0)
        End If
        Return True
    End Function
#End Region


#Region "时间与对象"
    ''' <summary>Stores a symbolic matrix (or any object) as the object variable Names(i), shown when show is set.</summary>
    Public Sub SaveSymMatrix(ByVal obj As Object, ByVal i As Integer, ByVal show As Boolean)
        If Names Is Nothing OrElse i >= Names.Length OrElse Names(i) = "" Then Exit Sub
        Dim k As Integer = ObjIndex(Names(i))
        ObjVar_(k).Value = obj
        If show Then DispObj(k, False)
    End Sub

    Private button_Close_ As Button
    Private button_Min_ As Button

    ''' <summary>The close button image that the borderless tool windows borrow (a drawn ×).</summary>
    Public ReadOnly Property Button_Close As Button
        Get
            If button_Close_ Is Nothing Then button_Close_ = TitleButton(True)
            Return button_Close_
        End Get
    End Property

    ''' <summary>The minimize button image that the borderless tool windows borrow (a drawn —).</summary>
    Public ReadOnly Property Button_Min As Button
        Get
            If button_Min_ Is Nothing Then button_Min_ = TitleButton(False)
            Return button_Min_
        End Get
    End Property

    Private Shared Function TitleButton(ByVal isClose As Boolean) As Button
        Dim bmp As New Bitmap(24, 24)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using p As New Pen(Color.DimGray, 2)
                If isClose Then
                    g.DrawLine(p, 6, 6, 18, 18)
                    g.DrawLine(p, 18, 6, 6, 18)
                Else
                    g.DrawLine(p, 6, 16, 18, 16)
                End If
            End Using
        End Using
        Return New Button With {.BackgroundImage = bmp, .BackgroundImageLayout = ImageLayout.Center, .Size = New Size(24, 24), .Visible = False}
    End Function
#End Region

End Class
