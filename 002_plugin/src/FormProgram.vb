' Provides a code editor window with a command-line mode and a VB.NET mode, each with its own
' completion source (FunctionPop) and colouring pattern (RegGreen). Colouring never happens in
' RichTextBox_Code directly: its Rtf is copied into the shared off-screen box
' RichTextBox_HighlightFunction, ranges are coloured there, and the Rtf is copied back. IsPop is
' the shared guard for this. Programmatic edits set it to -1 so RichTextBox_Code_TextChanged skips
' recolouring and the completion list, then restore it. Typing drives per-line colouring, the
' ListBox_Code completion list and the RichTextBox_Note tooltip. Code can also be run, tested,
' saved in several formats or compiled into a launcher executable.
Imports System.Text
Imports System.Text.RegularExpressions

Public Class FormProgram
    ''' <summary>
    ''' Set when Ctrl goes down in either text box and cleared by key-up or by any other key;
    ''' together with MouseLeftDown it turns a mouse drag into a window move.
    ''' </summary>
    Private CtrlDown As Boolean = False '控制按键状况
    Private MouseLeftDown As Boolean = False '判断鼠标按键状况
    ''' <summary>
    ''' Screen position of the cursor when a Ctrl+drag starts; the window offset is the current
    ''' cursor position minus this.
    ''' </summary>
    Private MouseLocation As Point '当前鼠标坐标
    Private MeLocation As Point '窗体坐标
    ''' <summary>
    ''' Cursor saved before it is switched to SizeAll for a drag, so mouse-up or key-up can put it
    ''' back.
    ''' </summary>
    Private MouseCursor As Cursor 'ctrl按下改变的鼠标
    ''' <summary>
    ''' Assigned in Load from the main form's box; until then RichTextBox_Code_TextChanged does
    ''' nothing, because it checks this field for Nothing first.
    ''' </summary>
    Public RichTextBox_HighlightFunction As RichTextBox '用于高亮
    ''' <summary>
    ''' Zero-based index where the word being completed starts; it is stored as text and used as
    ''' SelectionStart when a list item is accepted.
    ''' </summary>
    Private PopStart As String '用于编写窗口时窗口出现位宜
    ''' <summary>
    ''' Number of characters from PopStart that an accepted completion item replaces.
    ''' </summary>
    Private PopLength As String 'popstart 计算长度
    ''' <summary>
    ''' A value of 1 is set only by ListBox_Code_DoubleClick, so the TextChanged that follows
    ''' recolours the line, skips the completion lookup and goes straight to the note. Callers that
    ''' set -1 save and restore the previous value or reset it to 0.
    ''' </summary>
    Public IsPop As Integer = 0 '-1窗口文字改变时，系统不进行弹窗。0:系统默认 1:窗口显示状下
    ''' <summary>
    ''' Replaced by each mode handler; GetTip supplies completion items, isFunKey and mapNote_
    ''' supply help lookups.
    ''' </summary>
    Private FunctionPop As ClassKeyTip '自动获取提示
    ''' <summary>
    ''' Each match is classified by its text: a leading "'" means a comment, a trailing "(" means a
    ''' function name, and anything else is coloured blue. In command mode it only matches "//"
    ''' comments.
    ''' </summary>
    Private RegGreen As Regex '颜色正则
    Public FilePath As String '打开文件路径
    Private IsVbNET As Boolean = False '是否处于VBNET模式
    ''' <summary>
    ''' Folder prefix; a function name is appended to it directly to form the path of a note file.
    ''' </summary>
    Private DirectoryNoteMatrix As String '命令文档路径
    Private IsOpenHelp As Boolean '是否开启帮助
    ''' <summary>
    ''' True while a mode handler sets ToolStripComboBox_Type itself, so the combo's change handler
    ''' does not call back into the mode handlers.
    ''' </summary>
    Private state_ As Boolean = False '缓存ToolStripComboBox_Type的改变
    ''' <summary>
    ''' A name of two or more characters followed by optional spaces and "(", e.g. "sin" in "sin
    ''' (x)"; a one-letter name such as "f(" is not matched.
    ''' </summary>
    Private RegRed As New Regex("(?i)[a-z][a-z\d_]+(?= *\()")
    ''' <summary>
    ''' A double quote and everything after it up to a semicolon or the end of the line; used to
    ''' colour strings in command mode.
    ''' </summary>
    Private RegI As New Regex("""[^;]*")
    ''' <summary>
    ''' One word character (letter, digit, dot or underscore); used to walk left and right from the
    ''' caret to find the word being completed.
    ''' </summary>
    Private regUp_ As New Regex("[A-Za-z0-9\._]")
    ''' <summary>
    ''' A parenthesised group with no inner parentheses that holds only letters, digits, spaces and
    ''' . + - * / \ ^ % :. Removing its matches repeatedly strips balanced pairs from the innermost
    ''' outward.
    ''' </summary>
    Private regUp2_ As New Regex("\([a-zA-Z\d\.\+\-\*\/\\\^\%: ]*\)")
    Private reg_Code_Note As New Regex("//.*")
    ''' <summary>
    ''' Uses a balancing group to match a brace block, with any nested braces balanced, that ends
    ''' the string; the spaces directly before its opening brace are taken as the indentation for
    ''' the closing brace.
    ''' </summary>
    Private reg_Code_St As New Regex(" *\{(?>[^\{\}]+|\{(?<Open>)|\}(?<-Open>))*(?(Open)(?!))\} *$")
    ''' <summary>
    ''' Leading spaces of a line. It always matches, possibly with an empty string, so its Value is
    ''' the line's indentation.
    ''' </summary>
    Private reg_Code_Start As New Regex("^ *")
    ''' <summary>
    ''' Matches Sub/Function/Class after Public, Private or Shared, or a statement keyword at the
    ''' line start; Enter uses the match to decide what closing line to add.
    ''' </summary>
    Private reg_VB_AddSpace As New Regex("(?i)(?<=(Public|Private|Shared) +)(Sub|Function|Class)\b|(?<=^ *)(If|Else|While|For|Case|Select|Do)\b")

    ''' <summary>
    ''' Focus that lands in a gutter box or the note box is handed straight back to the code editor.
    ''' </summary>
    Private Sub RichTextBox_Enter(sender As Object, e As EventArgs) Handles RichTextBox_Code.Enter
        RichTextBox_Code.Focus()
    End Sub
    ''' <summary>
    ''' Finds the innermost call that is still open at the end of a line: a name followed by "("
    ''' with no further parentheses up to the end, closed or not. In "a(b(c" it matches "b"; in "x =
    ''' sqrt(2" it matches "sqrt".
    ''' </summary>
    Private vRegNote_ As New Regex("(?i)\b[a-z][a-z\d_]*(?=\([^)\(]*(\)$|$))")
    ''' <summary>
    ''' Builds the gutter boxes, copies fonts and colours from FormNumber, and calls the
    ''' command-line mode handler so that RegGreen and FunctionPop are set before any text can
    ''' change.
    ''' </summary>
    Private Sub FormProgram_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Two 25-pixel boxes sit at the left edge of each split panel, anchored top and bottom so
        ' they stretch with the panels.
        Dim richTextBox_Number1 As New RichTextBox
        Dim richTextBox_Number2 As New RichTextBox

        richTextBox_Number1.Width = 25
        richTextBox_Number1.Height = RichTextBox_Code.Height
        richTextBox_Number1.Left = 0
        richTextBox_Number1.Top = RichTextBox_Code.Top
        richTextBox_Number1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom
        richTextBox_Number1.BackColor = FormNumber.RichTextBox3.BackColor
        richTextBox_Number1.BorderStyle = BorderStyle.None
        AddHandler richTextBox_Number1.Enter, AddressOf RichTextBox_Enter
        SplitContainer_VBNET.Panel1.Controls.Add(richTextBox_Number1)

        richTextBox_Number2.Width = 25
        richTextBox_Number2.Height = RichTextBox_Result.Height
        richTextBox_Number2.Left = 0
        richTextBox_Number2.Top = RichTextBox_Result.Top
        richTextBox_Number2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom
        richTextBox_Number2.BackColor = FormNumber.RichTextBox3.BackColor
        richTextBox_Number2.BorderStyle = BorderStyle.None
        AddHandler richTextBox_Number2.Enter, AddressOf RichTextBox_Enter
        SplitContainer_VBNET.Panel2.Controls.Add(richTextBox_Number2)

        ' The note box copies the main form's note box and stays hidden until ShowNote positions
        ' it over a function name.
        RichTextBox_Note.Width = FormNumber.RichTextBox_Note.Width
        RichTextBox_Note.Height = FormNumber.RichTextBox_Note.Height
        RichTextBox_Note.BackColor = FormNumber.RichTextBox_Note.BackColor
        RichTextBox_Note.ForeColor = FormNumber.RichTextBox_Note.ForeColor
        RichTextBox_Note.Font = FormNumber.RichTextBox_Note.Font
        RichTextBox_Note.Hide()

        ' Help starts in the main form's state; only one of the two help menu items is enabled at
        ' a time.
        IsOpenHelp = FormNumber.IsShowNote
        DirectoryNoteMatrix = FormNumber.DirectoryNoteMatrix

        If IsOpenHelp Then
            开启ToolStripMenuItem.Enabled = False
            关闭ToolStripMenuItem.Enabled = True
        Else
            开启ToolStripMenuItem.Enabled = True
            关闭ToolStripMenuItem.Enabled = False
        End If

        Label2.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Label2.Font.Size)
        ListBox_Code.Font = FormNumber.ListBox1.Font
        ContextMenuStrip_RightKey.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, ContextMenuStrip_RightKey.Font.Size)
        RichTextBox_Code.ImeMode = FormNumber.RichTextBox_math1.ImeMode

        命令行ToolStripMenuItem_Click(Nothing, Nothing)

        Me.TopMost = FormNumber.TopMost
        RichTextBox_Code.BackColor = FormNumber.RichTextBox_express.BackColor
        RichTextBox_Code.Font = FormNumber.RichTextBox_express.Font
        RichTextBox_Code.ForeColor = FormNumber.RichTextBox_express.ForeColor

        ' From here on RichTextBox_Code_TextChanged is active, because it no longer sees Nothing.
        RichTextBox_HighlightFunction = FormNumber.RichTextBox_HighlightFunction '用于高亮

        RichTextBox_Result.BackColor = FormNumber.RichTextBox_express.BackColor
        RichTextBox_Result.Font = FormNumber.RichTextBox_express.Font
        RichTextBox_Result.ForeColor = FormNumber.RichTextBox_express.ForeColor

        ' IsPop is 0 unless something has already changed it before Load.
        If Me.IsPop = 0 Then
            Me.TopMost = FormNumber.TopMost
        End If
        Me.TopLevel = True

        RichTextBox_Result.Font = RichTextBox_Code.Font
        RichTextBox_Code.Focus()
    End Sub

    ''' <summary>
    ''' The paste goes through ColorText so that in VB.NET mode the pasted lines are coloured as
    ''' they are inserted.
    ''' </summary>
    Private Sub 粘贴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem.Click
        If Clipboard.ContainsText() Then
            Dim s As String = Clipboard.GetText()
            Call ColorText(s)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the current selection with s. In VB.NET mode, for up to 10000 characters, the
    ''' insert is done in the hidden box and only the affected lines are recoloured before the Rtf
    ''' is copied back. Otherwise, or if the line numbers fall out of range, the text is inserted
    ''' plainly. Both paths hold IsPop at -1 so TextChanged does no work, and both leave IsPop at 0.
    ''' </summary>
    Private Sub ColorText(ByRef s As String)
        Dim start, l As Integer
        If s.Length <= 10000 Then
            If IsVbNET Then
                RichTextBox_HighlightFunction.Rtf = RichTextBox_Code.Rtf  '用于着色，这样避免IsPop判定短路
                RichTextBox_HighlightFunction.SelectionStart = RichTextBox_Code.SelectionStart
                RichTextBox_HighlightFunction.SelectionLength = RichTextBox_Code.SelectionLength
                RichTextBox_HighlightFunction.SelectedText = s
                start = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_Code.SelectionStart)
                l = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_HighlightFunction.SelectionStart)
                Dim indexStart As Integer = RichTextBox_HighlightFunction.SelectionStart
                Dim ct As Integer = RichTextBox_HighlightFunction.Lines.Count
                ' Out-of-range line numbers fall back to the plain insert below.
                If start < 0 Or l < 0 Or l >= ct Or start > l Then
                    GoTo NowIs2
                End If
                Call ColorFunction(start, l)
                ' IsPop is -1 during the copy-back so the Rtf replacement is not treated as
                ' typing.
                IsPop = -1
                RichTextBox_Code.Rtf = RichTextBox_HighlightFunction.Rtf '显示颜色
                IsPop = 0
                Exit Sub
            End If
        End If
NowIs2:
        IsPop = -1
        RichTextBox_Code.SelectedText = s
        IsPop = 0
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
        RichTextBox_Code.Copy()
    End Sub

    Private Sub 剪切ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem.Click
        RichTextBox_Code.Cut()
    End Sub

    Private Sub 全选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem.Click
        RichTextBox_Code.SelectAll()
    End Sub

    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        RichTextBox_Code.Clear()
    End Sub

    ''' <summary>
    ''' The file filter depends on the mode, and the dialog starts in the application folder when
    ''' that folder exists.
    ''' </summary>
    Private Sub 打开ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开ToolStripMenuItem.Click, ToolStripButton_Open.Click
        Dim openF As New OpenFileDialog
        If IsVbNET Then
            openF.Filter = "*.data;*.html;*.htm;*.rtf;*.txt;*.vb|*.data;*.html;*.htm;*.rtf;*.txt;*.vb|*.*|*.*"
        Else
            openF.Filter = "*.txt|*.txt|*.*|*.*"
        End If
        If openF.InitialDirectory = "" Then
            If My.Computer.FileSystem.DirectoryExists(FormNumber.ApplicationDirectoryName) Then
                openF.InitialDirectory = FormNumber.ApplicationDirectoryName
            End If
        End If

        If openF.ShowDialog() = DialogResult.OK Then
            OpenFile(openF.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Recolours lines n1 to n2, inclusive, of the hidden box with RegGreen: comments green,
    ''' function names dark red without their "(", and other matches blue. In VB.NET mode a name is
    ''' left plain when the line's first "=" comes after it, or when ByRef/ByVal precedes it. The
    ''' caller copies the Rtf back; nothing here touches RichTextBox_Code except reading its fore
    ''' colour.
    ''' </summary>
    Public Sub ColorFunction(n1 As Integer, n2 As Integer)
        Dim s, h As String
        Dim i, indexD, v As Integer
        If RichTextBox_HighlightFunction.Lines.Count > 0 And n1 >= 0 And n1 <= n2 Then
            ' Only lines n1 to n2 are reset to the plain colour first, before they are
            ' recoloured. Colours outside that range are therefore kept.
            RichTextBox_HighlightFunction.SelectionStart = RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(n1)
            ' The length runs from the start of line n1 to the end of line n2, so the line breaks
            ' in between are included.
            RichTextBox_HighlightFunction.SelectionLength = RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(n2) + RichTextBox_HighlightFunction.Lines(n2).Length - RichTextBox_HighlightFunction.SelectionStart
            RichTextBox_HighlightFunction.SelectionColor = RichTextBox_Code.ForeColor

            For i = n1 To n2
                s = RichTextBox_HighlightFunction.Lines(i)
                indexD = RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(i)
                For Each temp In RegGreen.Matches(s)
                    ' Match indexes are relative to the line, so the line's first character index
                    ' is added.
                    RichTextBox_HighlightFunction.SelectionStart = temp.Index + indexD
                    RichTextBox_HighlightFunction.SelectionLength = temp.Length

                    If temp.Value.StartsWith("'") Then
                        RichTextBox_HighlightFunction.SelectionColor = Color.Green
                    ElseIf temp.Value.EndsWith("(") Then
                        If IsVbNET Then
                            ' When the line has no "=", v is -1 and the ByRef/ByVal check still
                            ' runs.
                            v = s.IndexOf("=")
                            If v <= temp.Index Then
                                ' v is the match's 0-based index, but Mid is 1-based, so Mid(s, v,
                                ' 1) is the character just before the match; the loop then steps
                                ' left over spaces.
                                v = temp.Index
                                Do While v > 6
                                    If Mid(s, v, 1) <> " " Then
                                        Exit Do
                                    End If
                                    v -= 1
                                Loop
                                If v > 4 Then
                                    ' Takes the five characters ending at the last non-space
                                    ' before the name. In "Sub F(ByVal a()" a match at index 12
                                    ' steps back to v = 11, and Mid(s, 7, 5) is "ByVal", so the
                                    ' match stays plain.
                                    h = Mid(s, v - 4, 5).ToLower
                                    If h = "byref" Or h = "byval" Then
                                        Continue For
                                    End If
                                End If
                                ' Dropping the last character keeps the "(" in the plain colour.
                                RichTextBox_HighlightFunction.SelectionLength -= 1
                                RichTextBox_HighlightFunction.SelectionColor = Color.DarkRed
                            End If
                        Else
                            RichTextBox_HighlightFunction.SelectionLength -= 1
                            RichTextBox_HighlightFunction.SelectionColor = Color.DarkRed
                        End If
                    Else
                        RichTextBox_HighlightFunction.SelectionColor = Color.Blue
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Saves the editor text in the format given by the chosen file name's ending, and refuses to
    ''' save when the editor is empty. For a new file the default name comes from the code or a time
    ''' stamp. For a file saved before, its folder and base name are reused and its extension is
    ''' moved to the front of the filter list. The chosen path becomes FilePath for the next save.
    ''' </summary>
    Private Sub 另存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 存到文件ToolStripMenuItem.Click, ToolStripButton_Save.Click
        If RichTextBox_Code.Text.Length < 1 Then
            MessageBox.Show("代码为空")
            Exit Sub
        End If
        Dim saveF As New SaveFileDialog
        Dim extension, s As String
        ' VB.NET mode offers all formats; command mode offers only text, HTML, .fun and .exe.
        extension = "*.vb|*.vb|*.fun|*.fun|*.data|*.data|*.rtf|*.rtf|*.html|*.html|*.txt|*.txt|*.exe|*.exe"

        If IsVbNET = False Then
            extension = "*.txt|*.txt|*.html|*.html|*.fun|*.fun|*.exe|*.exe"
        End If

        If FilePath = "" Then
            saveF.Filter = extension

            If My.Computer.FileSystem.DirectoryExists(FormNumber.ApplicationDirectoryName) Then
                saveF.InitialDirectory = FormNumber.ApplicationDirectoryName
            End If
            If IsVbNET Then
                ' The first name after "Function " or "Sub " that is directly followed by "("
                ' becomes the suggested file name.
                Dim v As New Regex("(?i)(?<=\bFunction +)[a-z\d_]+(?=\()|(?<=\bSub +)[a-z\d_]+(?=\()")
                extension = v.Match(RichTextBox_Code.Text).Value
                If extension = "" Then
                    extension = "VB.NET_Code_"
                Else
                    saveF.FileName = extension
                    ' A name found in the code is used as it is, without the time stamp.
                    GoTo Endddd
                End If
            Else
                extension = "Code_"
            End If
            saveF.FileName = extension & ModuleFun.GetTimeString
        Else
            ' Extension includes its dot, e.g. ".vb"; the base name is the file name minus that
            ' many characters.
            s = My.Computer.FileSystem.GetFileInfo(FilePath).Extension
            saveF.InitialDirectory = My.Computer.FileSystem.GetFileInfo(FilePath).DirectoryName
            saveF.FileName = Mid(My.Computer.FileSystem.GetFileInfo(FilePath).Name, 1, My.Computer.FileSystem.GetFileInfo(FilePath).Name.Length - s.Length)
            If s = "" Then
                saveF.Filter = extension
            Else
                ' Moves this extension's pair to the front. Example for ".vb" in VB.NET mode:
                ' "*.vb|*.vb|" is removed from the list with a "|" appended, the trailing "|" is
                ' cut, and the pair is put back at the start. An extension not in the list is just
                ' prepended.
                extension += "|"
                s = "*" & s & "|*" & s & "|"
                extension = extension.Replace(s, "")
                extension = Mid(extension, 1, extension.Length - 1)
                saveF.Filter = s & extension
            End If
        End If
Endddd:
        If saveF.ShowDialog = DialogResult.OK Then
            extension = saveF.FileName.ToString
            ' The checks are on the chosen name and are case-sensitive, so a name that matches
            ' none of them is written as plain UTF-8 text.
            If extension.EndsWith(".rtf") Then
                RichTextBox_Code.SaveFile(saveF.FileName)
            ElseIf extension.EndsWith(".html") Then
                If IsVbNET Then
                    ' VB.NET mode writes its own coloured HTML; command mode uses the main form's
                    ' converter.
                    Call SaveHtml(saveF.FileName)
                Else
                    FormNumber.SaveAsHtml(RichTextBox_Code.Text, saveF.FileName)
                End If
            ElseIf extension.EndsWith(".data") Then
                ' The Rtf goes to a temporary file, which is GZip-compressed into the target and
                ' then deleted; OpenFile reverses these steps for ".data".
                s = System.IO.Path.GetTempFileName() '获取临时文件
                My.Computer.FileSystem.WriteAllText(s, RichTextBox_Code.Rtf, False)
                FormNumber.Run_Function.GZipCompress(s, saveF.FileName)
                My.Computer.FileSystem.DeleteFile(s)
            ElseIf extension.EndsWith(".fun") Then
                If IsVbNET Then
                    ' Suggests the first Sub or Function name, letters and digits only, followed
                    ' by "()", as the entry call.
                    Dim v As New Regex("(?i)(?<=function|sub) +[a-z\d]+(?=\()")
                    s = v.Match(RichTextBox_Code.Text).Value
                    s = s.Replace(" ", "")
                    If s <> "" Then
                        s &= "()"
                    End If

                    extension = ModuleFun.InputBoxStr("请输入入口函数与参数", "", s, Label2.Font)
                    ' The entered call becomes the body of an appended Public Sub sk_Main, and the
                    ' code plus this wrapper is passed to SaveRunEncryptionCode with its flag set.
                    extension = vbNewLine & "Public Sub sk_Main()" & vbNewLine & extension & vbNewLine & "End Sub"
                    s = RichTextBox_Code.Text & extension
                    ModuleFun.SaveRunEncryptionCode(s, saveF.FileName, True)
                Else
                    ModuleFun.SaveRunEncryptionCode(RichTextBox_Code.Text, saveF.FileName)
                End If
            ElseIf extension.EndsWith(".exe") Then
                ' An executable is compiled from generated launcher code rather than from the
                ' editor text itself.
                CreateExe(saveF.FileName)
            Else
                My.Computer.FileSystem.WriteAllText(saveF.FileName, RichTextBox_Code.Text, False, System.Text.Encoding.UTF8)
            End If

            FilePath = saveF.FileName
            ' Remembering the path makes the next save default to the same folder and name.
            ModuleFun.GotoFileAndSelectFile(saveF.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Match evaluator for SaveHtml. It wraps each RegGreen match in a font tag whose opening is
    ''' written as the placeholder "&lt;F=" and expanded later. Comments get green, function names
    ''' get dark red with the "(" left outside the tag, and everything else gets blue. Example:
    ''' "'note" becomes &lt;F=#008000"&gt;'note&lt;/FONT&gt;.
    ''' </summary>
    Private Function SaveHtml_Call(temp As Match) As String
        Dim color As String = ""
        If temp.Value.StartsWith("'") Then
            color = "#008000"
        ElseIf temp.Value.EndsWith("(") Then
            Return "<F=#8B0000"">" & Mid(temp.Value, 1, temp.Length - 1) & "</FONT>("
        Else
            color = "#0000FF"
        End If
        Return "<F=" & color & """>" & temp.Value & "</FONT>"
    End Function

    ''' <summary>
    ''' Writes the editor text as HTML with the same three colours as ColorFunction. "&amp;", "&lt;"
    ''' and "&gt;" are swapped for placeholders before the tags are inserted, so the tags themselves
    ''' stay unescaped. The placeholders become entities afterwards, with "&amp;amp;" last so the
    ''' new entities are not escaped again.
    ''' </summary>
    Private Sub SaveHtml(FileName As String)
        Dim str As String = RichTextBox_Code.Text
        str = str.Replace("&", "￥^")
        str = str.Replace("<", "$^")
        str = str.Replace(">", "-^")

        str = RegGreen.Replace(str, AddressOf SaveHtml_Call)
        str = str.Replace("$^", "&lt;")
        str = str.Replace("-^", "&gt;")
        str = str.Replace("￥^", "&amp;")
        str = str.Replace(vbTab, "&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp")
        ' Spaces become "&nbsp" before "<F=" is expanded on the next line. The expanded "<FONT
        ' color=" holds a space that has to stay a real space.
        str = str.Replace(" ", "&nbsp")
        str = str.Replace("<F=", "<FONT color=""")
        ' Each line feed starts a new zero-margin paragraph, so line breaks survive in the
        ' browser.
        Dim space As String = "<P style=""MARGIN:0cm 0cm 0pt"">"
        str = space & str.Replace(vbLf, space)
        space = "<div style=""MARGIN:0cm 0cm 0pt;FONT-FAMILY:" & RichTextBox_Code.Font.FontFamily.Name & ";FONT-SIZE:" & RichTextBox_Code.Font.Size.ToString() & "pt;"">"
        ' The whole body is wrapped in a div carrying the editor's font and an outer font tag with
        ' its fore colour; the file is written in the system default encoding.
        str = space & "<meta http-equiv=""content-type"" content=""text/html;charset=gbk""/><FONT color=""" & FormNumber.GetHtmlColor(RichTextBox_Code.ForeColor.ToArgb) & """>" & str & "</FONT></div>"
        My.Computer.FileSystem.WriteAllText(FileName, str, False, System.Text.Encoding.Default)
    End Sub

    ''' <summary>
    ''' On each text change, recolours only the caret's line via the hidden box, then either shows
    ''' the note (IsPop was 1) or looks up completions for the word at the caret. IsPop = -1 skips
    ''' everything. Over 40000 characters the colouring is skipped and only completion runs. In
    ''' VB.NET mode, if the word has no completions and holds an inner dot, the part after the last
    ''' dot is looked up instead.
    ''' </summary>
    Private Sub RichTextBox_Code_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox_Code.TextChanged
        Dim index, indexOf, ln, indexD As Integer '获取符号位宜，输入空格符号
        Dim temp As String
        Dim v As Integer '定位代码高亮
        Dim m As Match
        If Not RichTextBox_HighlightFunction Is Nothing Then
            If IsPop = -1 Then '-1窗变改变时，系统不进行弹窗。0:系统默认 1:窗口显示状下
            Else
                If RichTextBox_Code.TextLength > 40000 Then
                    ListBox_Code.Hide()
                    GoTo NoHighlight
                End If
                ListBox_Code.Hide()
                RichTextBox_HighlightFunction.Rtf = RichTextBox_Code.Rtf

                v = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_Code.SelectionStart)
                ln = RichTextBox_HighlightFunction.Lines.Count
                ' The caret's line is first reset to the plain colour, so colours removed by an
                ' edit do not linger.
                If v >= 0 And v < ln Then
                    Dim startIndex2, indexD2, count2 As Integer
                    Dim current_code, word As String
                    startIndex2 = RichTextBox_Code.SelectionStart
                    indexD2 = RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(v)
                    current_code = RichTextBox_HighlightFunction.Lines(v)
                    RichTextBox_HighlightFunction.SelectionStart = indexD2
                    RichTextBox_HighlightFunction.SelectionLength = current_code.Length
                    RichTextBox_HighlightFunction.SelectionColor = RichTextBox_Code.ForeColor

                    If IsVbNET Then
                        ' Same classification and ByRef/ByVal skip as ColorFunction, but with the
                        ' main form's highlight colours, and the look-back only runs when the
                        ' match starts after index 6.
                        For Each m In RegGreen.Matches(current_code)
                            RichTextBox_HighlightFunction.SelectionStart = m.Index + indexD2
                            RichTextBox_HighlightFunction.SelectionLength = m.Length

                            If m.Value.StartsWith("'") Then
                                RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightN
                            ElseIf m.Value.EndsWith("(") Then
                                count2 = current_code.IndexOf("=")
                                If count2 <= m.Index Then
                                    If m.Index > 6 Then
                                        count2 = m.Index
                                        Do While count2 > 6
                                            If Mid(current_code, count2, 1) <> " " Then
                                                Exit Do
                                            End If
                                            count2 -= 1
                                        Loop
                                        word = Mid(current_code, count2 - 4, 5).ToLower
                                        If word = "byref" Or word = "byval" Then
                                            Continue For
                                        End If
                                    End If
                                    RichTextBox_HighlightFunction.SelectionLength -= 1
                                    RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightF
                                End If
                            Else
                                RichTextBox_HighlightFunction.SelectionColor = Color.Blue
                            End If
                        Next
                    Else
                        ' Command mode colours in three passes: function names, then strings, then
                        ' the first "//" comment. The comment pass comes last so it overrides
                        ' anything coloured inside the comment.
                        RichTextBox_HighlightFunction.SelectionStart = indexD2
                        RichTextBox_HighlightFunction.SelectionLength = current_code.Length
                        RichTextBox_HighlightFunction.SelectionColor = FormNumber.RichTextBox_express.ForeColor
                        For Each m In RegRed.Matches(current_code) '改变关键字颜色用于学习MathSword
                            RichTextBox_HighlightFunction.SelectionStart = m.Index + indexD2
                            RichTextBox_HighlightFunction.SelectionLength = m.Length
                            RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightF
                        Next
                        For Each m In RegI.Matches(current_code) '注释颜色
                            RichTextBox_HighlightFunction.SelectionStart = m.Index + indexD2
                            RichTextBox_HighlightFunction.SelectionLength = m.Length
                            RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightC
                        Next
                        If RegGreen.IsMatch(current_code) Then
                            m = RegGreen.Match(current_code)
                            RichTextBox_HighlightFunction.SelectionStart = m.Index + indexD2
                            RichTextBox_HighlightFunction.SelectionLength = m.Length
                            RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightN
                            current_code = Mid(current_code, 1, m.Index)
                        End If
                    End If
                    Application.DoEvents()
                    ' The previous IsPop is restored rather than set to 0, so a 1 set by an
                    ' accepted list item survives the copy-back.
                    Dim popState As Integer = IsPop
                    IsPop = -1
                    RichTextBox_Code.Rtf = RichTextBox_HighlightFunction.Rtf
                    IsPop = popState

                    '取消选择
                    RichTextBox_Code.SelectionStart = startIndex2
                    Application.DoEvents()
                End If
                ' Only the state set by accepting a list item skips the completion lookup.
                If IsPop <> 1 Then
                    GoTo NoHighlight
                End If
                IsPop = 0
ShowNoteNow:
                ShowNote(RichTextBox_Code)
                Exit Sub
' Walks left from the caret over word characters, stopping at the line start, and right from the
' caret to find the word around it. index ends as the word's 0-based start; indexD ends as the
' 1-based position just after the word.
NoHighlight:
                temp = ""
                index = RichTextBox_Code.SelectionStart '获取符号位宜
                ' At the very start of the text there is no word to complete.
                If index = 0 Then
                    GoTo ShowNoteNow
                End If
                indexD = RichTextBox_Code.GetFirstCharIndexOfCurrentLine

                If index = indexD Then '如果光标在行首
                    Exit Sub
                End If

                Do While index > indexD
                    ' Mid is 1-based, so position index is the character just before the 0-based
                    ' index.
                    temp = Mid(RichTextBox_Code.Text, index, 1)
                    If regUp_.IsMatch(temp) Then
                        index -= 1
                    Else
                        Exit Do
                    End If
                Loop

                indexD = RichTextBox_Code.SelectionStart + 1
                Do While indexD <= RichTextBox_Code.TextLength
                    temp = Mid(RichTextBox_Code.Text, indexD, 1)
                    If regUp_.IsMatch(temp) Then
                        indexD += 1
                    Else
                        Exit Do
                    End If
                Loop

                ' Word length is end minus start minus one. Example "x ab" with the caret at 4:
                ' index stops at 2, indexD stays 5, and the length is 5 - 2 - 1 = 2, giving "ab".
                indexD = indexD - index - 1
                If indexD <= 0 Then
                    If RichTextBox_Code.SelectionStart > 0 Then
                        temp = Mid(RichTextBox_Code.Text, RichTextBox_Code.SelectionStart, 1)
                        ' With no word but a "(" just typed, a ")" is added after the caret only
                        ' if the line would then have balanced simple groups. "sin(" becomes
                        ' "sin()", which reduces to "sin" with no parentheses left, so the ")" is
                        ' added. "f(g(" reduces to "f(g", so it is not.
                        If temp = "(" Then
                            RichTextBox_HighlightFunction.Rtf = RichTextBox_Code.Rtf
                            index = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_Code.SelectionStart)
                            v = RichTextBox_HighlightFunction.Lines.Count
                            If index < 0 Or index >= v Then
                                Exit Sub
                            End If
                            indexOf = RichTextBox_Code.SelectionStart - RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(index)
                            temp = RichTextBox_HighlightFunction.Lines(index)
                            If indexOf < temp.Length Then
                                ' The caret's line is rebuilt with ")" inserted at the caret's
                                ' offset in the line, or appended when the caret is at the end.
                                temp = Mid(temp, 1, indexOf) & ")" & Mid(temp, indexOf + 1, temp.Length - indexOf)
                            Else
                                temp = temp & ")"
                            End If
                            regUp2_ = New Regex("\([a-zA-Z\d\.\+\-\*\/\\\^\%: ]*\)")
                            Do While regUp2_.IsMatch(temp)
                                temp = regUp2_.Replace(temp, "")
                            Loop
                            If temp.IndexOf("(") = -1 And temp.IndexOf(")") = -1 Then
                                IsPop = -1
                                RichTextBox_Code.SelectionLength = 0
                                RichTextBox_Code.SelectedText = ")"
                                RichTextBox_Code.SelectionLength = 0
                                ' The caret is moved back between the new "(" and ")".
                                RichTextBox_Code.SelectionStart -= 1
                                IsPop = 0
                            End If
                        End If
                    End If
                    GoTo ShowNoteNow
                End If
                ' Records the range that an accepted item will replace.
                PopStart = index
                PopLength = indexD

                temp = Mid(RichTextBox_Code.Text, index + 1, indexD).Replace(" ", "")

                Dim abc(0) As String
NowIs:
                ' GetTip decides whether there are candidates; whatever abc holds after a True
                ' result becomes the list's items.
                If FunctionPop.GetTip(temp, abc) Then
                    ListBox_Code.Items.Clear()
                    ListBox_Code.Items.AddRange(abc)

                    ' The list is placed just after the character before the caret, shifted right
                    ' by the font size.
                    Dim Point_ As Point = RichTextBox_Code.GetPositionFromCharIndex(RichTextBox_Code.SelectionStart - 1)
                    Point_.X += RichTextBox_Code.Font.Size

                    ListBox_Code.Left = Point_.X

                    ' Preferred height is one item height per item plus 16.
                    indexD = ListBox_Code.Items.Count * ListBox_Code.ItemHeight + 16


                    ' In the upper three quarters of the box the list opens below the caret line,
                    ' clipped to the box height and never more than 40 pixels past it. Lower down
                    ' it opens above, with its top kept at least 40. Example: five items of height
                    ' 15 give 91; with the caret at Y 400 in a 450-high box, 400 - 91 = 309, so
                    ' the top is 324.
                    If Point_.Y < RichTextBox_Code.Height * 0.75 Then
                        Point_.Y += ListBox_Code.ItemHeight

                        If Point_.Y + indexD > RichTextBox_Code.Height Then
                            indexD = RichTextBox_Code.Height - Point_.Y
                        End If
                        ListBox_Code.Top = Point_.Y
                        ListBox_Code.Height = indexD
                        If ListBox_Code.Height + ListBox_Code.Top > RichTextBox_Code.Height + 40 Then
                            ListBox_Code.Height = RichTextBox_Code.Height + 40 - ListBox_Code.Top
                        End If
                    Else
                        If Point_.Y - indexD < 40 Then
                            indexD = Point_.Y - 40
                        End If
                        Point_.Y -= indexD
                        ListBox_Code.Top = Point_.Y + ListBox_Code.ItemHeight
                        ListBox_Code.Height = indexD
                    End If

                    ListBox_Code.Show()
                    RichTextBox_Note.Hide()
                    Exit Sub
                Else
                    If IsVbNET Then
                        indexD = InStrRev(temp, ".")
                        ' The dot must be neither first nor last. Example "Math.Ab" starting at
                        ' 10: the last dot is at 5, so PopStart becomes 15, PopLength 2, and "Ab"
                        ' is looked up next. Each retry has fewer dots, so the loop ends.
                        If indexD > 1 And indexD < temp.Length Then
                            PopStart = index + indexD
                            PopLength = temp.Length - indexD
                            temp = Mid(temp, indexD + 1, PopLength)
                            GoTo NowIs
                        End If
                    End If
                End If
                GoTo ShowNoteNow
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the recorded word with the chosen item. IsPop = 1 makes the resulting TextChanged
    ''' skip the completion lookup. Help is switched off for that moment, so the note shown comes
    ''' from mapNote_ rather than from a note file, and the setting is restored afterwards.
    ''' </summary>
    Private Sub ListBox_Code_DoubleClick(sender As Object, e As EventArgs) Handles ListBox_Code.DoubleClick
        Dim history As Boolean = IsOpenHelp
        IsOpenHelp = False
        RichTextBox_Code.SelectionStart = PopStart
        RichTextBox_Code.SelectionLength = PopLength
        IsPop = 1
        RichTextBox_Code.SelectedText = ListBox_Code.SelectedItem
        ListBox_Code.Hide()
        RichTextBox_Code.Focus() '解决bug
        IsOpenHelp = history
    End Sub

    Private Sub ListBox_Code_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBox_Code.KeyDown
        ' Enter, Right and Space accept the item. Down on the last item and Up on the first wrap
        ' around. Any other key closes the list.
        If e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Right Or e.KeyValue = Keys.Space Then

            ' Enter, Right and Space all accept the selected item by running the double-click
            ' handler.
            ListBox_Code_DoubleClick(Nothing, Nothing)
        ElseIf e.KeyValue = Keys.Down Then
            '向下键
            If sender.SelectedIndex = sender.Items.Count - 1 Then
                ' The selection is set directly and the key is suppressed, so the list box does
                ' not move the selection again.
                sender.SelectedIndex = 0
                e.SuppressKeyPress = True
            End If
        ElseIf e.KeyValue = Keys.Up Then
            '向上键
            If sender.SelectedIndex = 0 Then
                sender.SelectedIndex = sender.Items.Count - 1
                e.SuppressKeyPress = True
            End If
        Else
            ListBox_Code.Hide()
            RichTextBox_Code.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Handles Enter in the code box and always suppresses the key, inserting its own line feed
    ''' plus indentation. In VB.NET mode a block keyword also inserts its closing line, such as "End
    ''' If", "Next" or "Loop", below the caret, and the new line is indented four more spaces. In
    ''' command mode a line that is just "{" indents, and a line that is just "}" is realigned to
    ''' the spaces before its opening brace. Every other line keeps its indentation.
    ''' </summary>
    Private Sub CodeIsDown(ByRef e As KeyEventArgs)
        RichTextBox_Note.Visible = False
        ListBox_Code.Visible = False

        Dim index As Integer = RichTextBox_Code.SelectionStart
        ' InStrRev and InStr need a 1-based start of at least 1.
        If index = 0 Then index = 1
        ' The last line feed at or before the caret; one past it is the 1-based start of the
        ' current line, or 1 when there is none.
        Dim start As Integer = InStrRev(RichTextBox_Code.Text, vbLf, index, CompareMethod.Binary)
        Dim lineText, tab, ff As String
        Dim v1 As Integer

        start += 1
        v1 = InStr(index, RichTextBox_Code.Text, vbLf)

        If v1 = 0 Then
            lineText = Mid(RichTextBox_Code.Text, start, RichTextBox_Code.TextLength + 1 - start)
        Else
            ' The line text runs from the line start to the caret, or to the end of the whole text
            ' when no line feed follows the caret.
            lineText = Mid(RichTextBox_Code.Text, start, RichTextBox_Code.SelectionStart + 1 - start)
        End If

        If IsVbNET Then
            ff = reg_VB_AddSpace.Match(lineText).Value
            If ff = "" Then
                GoTo Ends22331
            End If
            ' Only Sub, Function, If, While, Select and Class get "End X". For gets "Next", and
            ' any Do keyword gets "Loop". Other matches such as Else or Case only indent.
            Select Case ff.ToLower
                Case "sub"
                    ff = "Sub"
                Case "function"
                    ff = "Function"
                Case "if"
                    ff = "If"
                Case "for"
                    ff = "Next"
                    GoTo isEnd
                Case "while"
                    ff = "While"
                Case "select"
                    ff = "Select"
                Case "class"
                    ff = "Class"
                Case Else
                    If ff.ToLower.StartsWith("do") Then
                        ff = "Loop"
                        GoTo isEnd
                    End If
                    GoTo NoSub
            End Select
            ff = "End " & ff
isEnd:
            ' The closing line has the same indentation as the opening line. Example: Enter at the
            ' end of "    If x Then" gives the blank line "        " with the caret on it, then "
            ' End If" below.
            tab = vbCrLf & reg_Code_Start.Match(lineText).Value
            v1 = IsPop
            IsPop = -1
            start = RichTextBox_Code.SelectionStart
            RichTextBox_Code.SelectedText = tab & ff
            ' The RichTextBox stores the inserted CrLf as a single character, so the keyword
            ' starts at tab.Length - 1 past the insertion point.
            RichTextBox_Code.SelectionStart = start + tab.Length - 1
            RichTextBox_Code.SelectionLength = ff.Length
            RichTextBox_Code.SelectionColor = Color.Blue
            RichTextBox_Code.SelectionLength = 0
            ' The caret goes back before the inserted closing line, so the line feed added at
            ' isEnd2 lands between the two.
            RichTextBox_Code.SelectionStart = start
            IsPop = v1

            GoTo NoSub
        Else
            ' Trailing "//" comments are removed before the line is compared with "{" or "}".
            lineText = reg_Code_Note.Replace(lineText, "")
            ff = lineText.Replace(" ", "")
            If ff = "{" Then

            Else
                GoTo CheckBrace
            End If
        End If
NoSub:
        tab = reg_Code_Start.Match(lineText).Value & "    "
        GoTo isEnd2
CheckBrace:
        If ff = "}" Then
            ' Matching runs on all text up to the caret, without comments. Example: with "  {" on
            ' an earlier line and "    }" as the current line, the block match starts at "  {", so
            ' the current line becomes "  }" and the new line gets "  ".
            ff = Mid(RichTextBox_Code.Text, 1, RichTextBox_Code.SelectionStart)
            ff = reg_Code_Note.Replace(ff, "")
            ff = reg_Code_St.Match(ff).Value
            If ff <> "" Then
                start = ff.IndexOf("{")
                If start = -1 Then
                    ff = ""
                Else
                    ff = Mid(ff, 1, start)
                End If
                ff = ff & "}"
                v1 = IsPop
                IsPop = -1
                start = RichTextBox_Code.SelectionStart
                RichTextBox_Code.SelectionStart = RichTextBox_Code.GetFirstCharIndexOfCurrentLine
                RichTextBox_Code.SelectionLength = lineText.Length
                RichTextBox_Code.SelectedText = ff
                RichTextBox_Code.SelectionLength = 0
                ' The caret is shifted by the change in line length so it stays at the end of the
                ' rewritten line.
                RichTextBox_Code.SelectionStart = start + ff.Length - lineText.Length
                IsPop = v1

                tab = Mid(ff, 1, ff.Length - 1)
                GoTo isEnd2
            End If
        End If
Ends22331:
        tab = reg_Code_Start.Match(lineText).Value
isEnd2:
        v1 = IsPop
        IsPop = -1
        ' The line break is inserted here because the key itself is suppressed below.
        RichTextBox_Code.SelectedText = vbLf & tab
        RichTextBox_Code.SelectionLength = 0
        IsPop = v1
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Down and Up move focus into a visible completion list at its first or last item. Ctrl starts
    ''' a possible window drag, F9 runs or tests by mode, Enter goes to CodeIsDown and the =/+ key
    ''' inserts a spaced "=".
    ''' </summary>
    Private Sub RichTextBox_Code_KeyDown(sender As Object, e As KeyEventArgs) Handles RichTextBox_Code.KeyDown
        Select Case e.KeyValue
            Case Keys.Down
                '向下键
                If ListBox_Code.Visible Then
                    ListBox_Code.SelectedIndex = 0 '选中第一项
                    ListBox_Code.Focus()
                End If
            Case Keys.Up
                '向上键
                If ListBox_Code.Visible Then
                    ListBox_Code.SelectedIndex = ListBox_Code.Items.Count - 1
                    ListBox_Code.Focus()
                End If
            ' With the left button held, Ctrl plus dragging moves the window, measured from the
            ' positions saved here.
            Case Keys.ControlKey
                '控制
                CtrlDown = True
                ' The drag origin is recorded on key-down, so a drag started after Ctrl measures
                ' from here.
                MouseLocation = Cursor.Position
                MeLocation.X = Me.Left
                MeLocation.Y = Me.Top
                If MouseLeftDown Then
                    MouseCursor = Me.Cursor
                    Me.Cursor = Cursors.SizeAll
                End If
                Exit Sub
            Case Keys.F9
                If IsVbNET Then
                    测试ToolStripMenuItem_Click(Nothing, Nothing)
                Else
                    ToolStripMenuItem_Run_Click(Nothing, Nothing)
                End If
            Case Keys.Enter
                CodeIsDown(e)
                Exit Sub
            ' The =/+ key. " = " is inserted unless the character before the caret is a space.
            Case Keys.Oemplus
                '输入=
                Dim index As Integer = RichTextBox_Code.SelectionStart
                ' At the very start of the text, or after a space, the key types normally.
                If index > 0 Then
                    If Mid(RichTextBox_Code.Text, index, 1) <> " " Then
                        IsPop = -1
                        RichTextBox_Code.SelectedText = " = "
                        IsPop = 0
                        RichTextBox_Code.SelectionLength = 0
                        ' The caret moves past the three inserted characters.
                        RichTextBox_Code.SelectionStart = index + 3
                        e.SuppressKeyPress = True
                    End If
                End If
        End Select

        ' Every key except Ctrl and Enter, which leave early, ends the Ctrl state and restores the
        ' cursor of a drag in progress.
        If CtrlDown And MouseLeftDown Then
            Me.Cursor = MouseCursor
        End If
        CtrlDown = False
    End Sub

    Private Sub RichTextBox_Code_MouseLeave(sender As Object, e As EventArgs) Handles RichTextBox_Code.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' With Ctrl and the left button held, the window follows the cursor. While the cursor is
    ''' SizeWE from a mouse-down, the width changes by the cursor's movement, but only to values
    ''' above 384. Otherwise the cursor becomes SizeAll within 9 pixels of the right edge and IBeam
    ''' elsewhere. Example: xy 500, cursor at 520 and width 600 give 620.
    ''' </summary>
    Private Sub RichTextBox_Code_MouseMove(sender As Object, e As MouseEventArgs) Handles RichTextBox_Code.MouseMove
        '由于richtextboxcode过大
        If MouseLeftDown And CtrlDown Then
            Me.Left = MeLocation.X + Cursor.Position.X - MouseLocation.X '将窗体的Top的值设置为当前Y轴（相对于屏幕）的坐标和窗体在屏幕上的Y轴坐标的只差（这样测得的值不会发生变化）
            Me.Top = MeLocation.Y + Cursor.Position.Y - MouseLocation.Y
        Else
            If Me.Cursor = Cursors.SizeWE Then
                Dim width_ As Integer = Cursor.Position.X - xy + Me.Width
                If width_ > 384 Then
                    Me.Width = width_
                    ' xy only advances when a resize is applied, so movement below the minimum
                    ' keeps building up.
                    xy = Cursor.Position.X
                End If
            Else
                Dim x_ As Integer = RichTextBox_Code.PointToClient(Cursor.Position).X '获取鼠标坐标
                If x_ + 9 > RichTextBox_Code.Width Then
                    Me.Cursor = Cursors.SizeAll '移动窗口
                Else
                    Me.Cursor = Cursors.IBeam '文本选择
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works like the code box's MouseMove for RichTextBox_Result. It adds a vertical resize under
    ''' SizeNS, also with a minimum of 384, and shows SizeAll near the result box's right or bottom
    ''' edge.
    ''' </summary>
    Private Sub RichTextBox_Code_MouseMove2(sender As Object, e As MouseEventArgs)
        Dim width_ As Integer
        If MouseLeftDown And CtrlDown Then
            Me.Left = MeLocation.X + Cursor.Position.X - MouseLocation.X '将窗体的Top的值设置为当前Y轴（相对于屏幕）的坐标和窗体在屏幕上的Y轴坐标的只差（这样测得的值不会发生变化）
            Me.Top = MeLocation.Y + Cursor.Position.Y - MouseLocation.Y
        Else
            If Me.Cursor = Cursors.SizeWE Then
                width_ = Cursor.Position.X - xy + Me.Width
                If width_ > 384 Then
                    Me.Width = width_
                    xy = Cursor.Position.X
                End If
            ElseIf Me.Cursor = Cursors.SizeNS Then
                width_ = Me.Height + Cursor.Position.Y - xy
                If width_ > 384 Then
                    Me.Height = width_
                    xy = Cursor.Position.Y
                End If
            Else
                Dim Point_ As Point = RichTextBox_Result.PointToClient(Cursor.Position) '获取鼠标坐标
                If Point_.X + 9 > RichTextBox_Result.Width Or Point_.Y + 10 > RichTextBox_Result.Height Then
                    Me.Cursor = Cursors.SizeAll '移动窗口
                Else
                    Me.Cursor = Cursors.IBeam '文本选择
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Screen X for a width resize or screen Y for a height resize, as of the last applied step.
    ''' </summary>
    Private xy As Integer

    ''' <summary>
    ''' A press while the cursor shows SizeAll starts a resize: at the right edge it is horizontal,
    ''' elsewhere vertical. A left press also records the drag origin.
    ''' </summary>
    Private Sub RichTextBox_Code_MouseDown(sender As Object, e As MouseEventArgs) Handles RichTextBox_Code.MouseDown
        If Me.Cursor = Cursors.SizeAll Then
            Dim x_ As Integer = RichTextBox_Code.PointToClient(Cursor.Position).X '获取鼠标坐标
            If x_ + 9 > RichTextBox_Code.Width Then
                Me.Cursor = Cursors.SizeWE
                xy = Cursor.Position.X
            Else
                Me.Cursor = Cursors.SizeNS
                xy = Cursor.Position.Y
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MouseLeftDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If CtrlDown Then
                MouseCursor = Me.Cursor
                Me.Cursor = Cursors.SizeAll
            End If
        End If
    End Sub

    ''' <summary>
    ''' A Ctrl+drag gets its saved cursor back; a resize returns to SizeAll so the next press can
    ''' start another resize.
    ''' </summary>
    Private Sub RichTextBox_Code_MouseUp(sender As Object, e As MouseEventArgs) Handles RichTextBox_Code.MouseUp
        If CtrlDown And MouseLeftDown Then
            Me.Cursor = MouseCursor
        ElseIf Me.Cursor = Cursors.SizeWE Or Me.Cursor = Cursors.SizeNS Then
            Me.Cursor = Cursors.SizeAll
        End If
        MouseLeftDown = False
    End Sub

    ''' <summary>
    ''' Asks for a test call, pre-filled with the first Sub or Function name plus "()", removes
    ''' spaces from the reply and runs the code through RunVBNetCode with output in
    ''' RichTextBox_Result. The window stops being topmost so other windows can come in front.
    ''' </summary>
    Private Sub 测试ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 测试ToolStripMenuItem.Click
        If Me.TopMost Then
            Me.TopMost = False
        End If

        Dim v2 As New Regex("(?i)(?<=function|sub) +[a-z\d]+(?=\()")
        Dim m As String = v2.Match(RichTextBox_Code.Text).Value
        m = m.Replace(" ", "")
        If m <> "" Then
            m = m & "()"
        End If
        Dim SomStr As String = ModuleFun.InputBoxStr("请输入测试函数与参数", "测试", m, Me.Font).Replace(" ", "")

        ' What the tested code writes into the command box (RunCommand, API_SetMatrix) ends its line.
        Dim box As RichTextBox = FormNumber.RichTextBox_math1
        ' Taking the length first means a line break is added only when the run actually wrote to
        ' the box.
        Dim before As Integer = box.TextLength
        With RichTextBox_Code
            ModuleExportFun.RunVBNetCode(.Text, SomStr, RichTextBox_Result)
        End With
        If box.TextLength > before AndAlso Not box.Text.EndsWith(vbLf) Then
            box.AppendText(vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Only file drops are accepted, as a copy.
    ''' </summary>
    Private Sub FormProgram_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub FormProgram_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        Dim path As String
        Try
            ' Data that is not a file list ends in the Catch and is ignored.
            path = e.Data.GetData(DataFormats.FileDrop)(0)
            If My.Computer.FileSystem.FileExists(path) = False Then
                Exit Sub
            End If

        Catch ex As Exception
            Exit Sub
        End Try
        OpenFile(path)
    End Sub

    ''' <summary>
    ''' Loads a file by its lower-cased extension. RTF and ".data" files replace the Rtf with IsPop
    ''' at -1. HTML and text files go through the hidden box: in VB.NET mode, up to 40000
    ''' characters, every line is coloured and copied back. Otherwise the text is assigned plainly,
    ''' so TextChanged handles it like typing. The parameter shadows the FilePath field, which stays
    ''' unchanged here.
    ''' </summary>
    Private Sub OpenFile(FilePath As String)
        Dim s As String
        FilePath = FilePath.ToLower
        If FilePath.EndsWith(".rtf") Then
            IsPop = -1
            RichTextBox_Code.LoadFile(FilePath)
            IsPop = 0
        ElseIf FilePath.EndsWith(".data") Then
            ' The ".data" file is decompressed to a temporary file, read as Rtf with its detected
            ' encoding, and the temporary file is deleted.
            s = System.IO.Path.GetTempFileName() '获取临时文件
            FormNumber.Run_Function.GZipDeCompress(FilePath, s)
            IsPop = -1
            RichTextBox_Code.Rtf = My.Computer.FileSystem.ReadAllText(s, FormNumber.Run_Function.GetFileEncoding(s))
            IsPop = 0
            My.Computer.FileSystem.DeleteFile(s)
        Else
            If FilePath.EndsWith(".html") Or FilePath.EndsWith(".htm") Then
                RichTextBox_HighlightFunction.Text = FormNumber.Run_Function.OpenHtml(FilePath)
            Else
                RichTextBox_HighlightFunction.Text = My.Computer.FileSystem.ReadAllText(FilePath, FormNumber.Run_Function.GetFileEncoding(FilePath))
            End If
            If RichTextBox_HighlightFunction.TextLength > 40000 Or Not IsVbNET Then
                RichTextBox_Code.Text = RichTextBox_HighlightFunction.Text
            Else
                ColorFunction(0, RichTextBox_HighlightFunction.Lines.Count - 1)
                IsPop = -1
                RichTextBox_Code.Rtf = RichTextBox_HighlightFunction.Rtf
                IsPop = 0
                ' After the whole text is replaced, the caret is put at the end.
                RichTextBox_Code.SelectionStart = RichTextBox_Code.TextLength
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches to VB.NET mode. The combo box is synced under state_, the test command replaces the
    ''' run command, and FunctionPop and RegGreen are taken from the main form. Text already in the
    ''' editor is not recoloured.
    ''' </summary>
    Public Sub VBNETToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VBNETToolStripMenuItem.Click
        If state_ = False Then
            state_ = True
            Me.ToolStripComboBox_Type.SelectedIndex = 1
            state_ = False
        End If
        ToolStripMenuItem8.Visible = False
        ToolStripMenuItem_Run.Visible = False
        测试ToolStripMenuItem.Visible = True
        命令行ToolStripMenuItem.Enabled = True
        VBNETToolStripMenuItem.Enabled = False
        FunctionPop = FormNumber.keyTipVB_
        RegGreen = FormNumber.vbReg_
        IsVbNET = True
        Me.Text = "代码编辑【VB.NET模式】"
    End Sub

    ''' <summary>
    ''' Switches to command mode. RegGreen becomes a "//" comment pattern, and TextChanged colours
    ''' only its first match on a line.
    ''' </summary>
    Private Sub 命令行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 命令行ToolStripMenuItem.Click
        If state_ = False Then
            state_ = True
            Me.ToolStripComboBox_Type.SelectedIndex = 0
            state_ = False
        End If
        IsVbNET = False
        ToolStripMenuItem8.Visible = True
        Me.Text = "代码编辑【命令行模式】"
        ToolStripMenuItem_Run.Visible = True
        测试ToolStripMenuItem.Visible = False
        命令行ToolStripMenuItem.Enabled = False
        VBNETToolStripMenuItem.Enabled = True
        FunctionPop = FormNumber.keyTipMatrix_
        RegGreen = New Regex("//.*")
    End Sub

    Private Sub ToolStripMenuItem_Run_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_Run.Click
        Me.WindowState = FormWindowState.Minimized

        ' The main form's combo box is forced to its first entry before the code is run there.
        If FormNumber.ToolStripComboBox_Type.SelectedIndex = 1 Then
            FormNumber.ToolStripComboBox_Type.SelectedIndex = 0
        End If

        FormNumber.RunProgromCode(RichTextBox_Code.Text, Nothing)
        ' A line break is added after the run output in the main command box.
        FormNumber.RichTextBox_math1.AppendText(vbCrLf)
    End Sub


    ''' <summary>
    ''' Comments out the selection by putting "' " or "// " at the start of every line. Example: "a"
    ''' and "b" on two lines become "// a" and "// b". ColorText then replaces the selection.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        Dim s As String = RichTextBox_Code.SelectedText
        If IsVbNET Then
            s = "' " & s.Replace(vbLf, vbLf & "' ")
        Else
            s = "// " & s.Replace(vbLf, vbLf & "// ")
        End If
        Call ColorText(s)
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        Dim s As String = RichTextBox_Code.SelectedText, comment As String
        If IsVbNET Then
            comment = "'"
        Else
            comment = "//"
        End If
        ' The multiline pass removes one marker and the spaces around it from every line. The
        ' second pass acts only on the first line, so "// // x" there becomes "x".
        s = FormNumber.RegReplace(s, "(?m)^ *" & comment & " *", "")
        s = FormNumber.RegReplace(s, "^ *" & comment & " *", "") '第一行在移除注释时不再消除
        Call ColorText(s)
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        Dim s As String = RichTextBox_Code.SelectedText
        ' Indents every line of the selection by two spaces.
        s = "  " & s.Replace(vbLf, vbLf & "  ")
        Call ColorText(s)
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        Dim s As String = RichTextBox_Code.SelectedText
        ' Removes all leading spaces from every line, not just two. Example: "    a" and "  b"
        ' become "a" and "b".
        s = FormNumber.RegReplace(s, "(?m)^ +", "")
        s = FormNumber.RegReplace(s, "^ +", "")
        Call ColorText(s)
    End Sub

    ''' <summary>
    ''' Releasing any key ends the Ctrl state, and a drag in progress gets its cursor back.
    ''' </summary>
    Private Sub RichTextBox_Code_KeyUp(sender As Object, e As KeyEventArgs) Handles RichTextBox_Code.KeyUp
        If CtrlDown And MouseLeftDown Then
            Me.Cursor = MouseCursor
        End If
        CtrlDown = False
    End Sub

    ''' <summary>
    ''' Ctrl in the result box starts the same window-drag state as in the code box; any other key
    ''' ends it.
    ''' </summary>
    Private Sub RichTextBox_Result_KeyDown(sender As Object, e As KeyEventArgs) Handles RichTextBox_Result.KeyDown
        If e.KeyValue = Keys.ControlKey Then
            CtrlDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If MouseLeftDown Then
                MouseCursor = Me.Cursor
                Me.Cursor = Cursors.SizeAll
                Exit Sub
            End If
        Else
            CtrlDown = False
            If MouseLeftDown Then
                Me.Cursor = MouseCursor
            End If
        End If
    End Sub

    Private Sub RichTextBox_Result_KeyUp(sender As Object, e As KeyEventArgs) Handles RichTextBox_Result.KeyUp
        If MouseLeftDown And CtrlDown Then
            Me.Cursor = MouseCursor
        End If
        CtrlDown = False
    End Sub

    ''' <summary>
    ''' Opens help for the selection. If the lower-cased selection, without spaces and after
    ''' StrConvSK, is a known function, the page is named after the selection with its original
    ''' case. Otherwise a fixed page is shown.
    ''' </summary>
    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        Dim helphelp As New FormHelp
        Dim s As String = FormNumber.StrConvSK(RichTextBox_Code.SelectedText.ToLower.Replace(" ", ""))
        If s <> "" And FunctionPop.isFunKey(s) Then
            s = "矩阵运算\" & RichTextBox_Code.SelectedText.Replace(" ", "")
        Else
            s = "备用文件\更新历史"
        End If
        helphelp.BackColor = Me.BackColor
        helphelp.TopMost = Me.TopMost
        helphelp.SetText = s
        helphelp.Show()
    End Sub

    ''' <summary>
    ''' Shows the mapNote_ entry for the innermost open call on the caret's line, positioned at the
    ''' call's name. It does nothing when the caret is at the line start, the name is unknown or the
    ''' note is empty. Any exception hides the note.
    ''' </summary>
    Private Sub ShowNoteByNewMapNote(ByRef obj As RichTextBox)
        Try
            If obj.GetFirstCharIndexOfCurrentLine() = obj.SelectionStart Then
                Exit Sub
            End If
            Dim selectStart As Integer = obj.GetLineFromCharIndex(obj.SelectionStart)
            Dim fun As Match = vRegNote_.Match(obj.Lines(selectStart))
            Dim strNote As String = ""
            If Not FunctionPop.mapNote_.TryGetValue(fun.Value.ToLower, strNote) Then
                Exit Sub
            End If
            If strNote.Length = 0 Then
                Exit Sub
            End If
            selectStart = obj.GetFirstCharIndexFromLine(selectStart) + fun.Index

            Dim p As Point = obj.GetPositionFromCharIndex(selectStart)
            p.X += (obj.Left + 2)
            ' The note goes above the name only when it would run past the bottom and the name is
            ' in the lowest quarter; otherwise it goes 1.7 font sizes below.
            If (p.Y + RichTextBox_Note.Height > obj.Height) AndAlso p.Y > (obj.Height * 3) / 4 Then
                RichTextBox_Note.Top = p.Y + obj.Top - RichTextBox_Note.Height - 2
            Else
                RichTextBox_Note.Top = p.Y + obj.Top + (obj.Font.Size * 1.7)
            End If
            RichTextBox_Note.Text = strNote
            RichTextBox_Note.Left = p.X
            RichTextBox_Note.Visible = True
        Catch ex As Exception
            RichTextBox_Note.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Note files are used only when help is on, the mode is command mode and no completion list is
    ''' open; every other case falls back to ShowNoteByNewMapNote. The note file is found by
    ''' appending the RegNote match on the caret's line to the note folder. Its text is filtered
    ''' through RegNoteClc and NoteRep and placed like the map note, 8 pixels lower.
    ''' </summary>
    Private Sub ShowNote(ByRef obj As RichTextBox)
        If IsOpenHelp And Not IsVbNET And Not ListBox_Code.Visible Then
            Try
                Dim selectStart As Integer = obj.GetLineFromCharIndex(obj.SelectionStart)
                Dim fun As Match = FormNumber.RegNote.Match(obj.Lines(selectStart))
                Dim path As String = DirectoryNoteMatrix & fun.Value
                If My.Computer.FileSystem.FileExists(path) Then
                    selectStart = obj.GetFirstCharIndexFromLine(selectStart) + fun.Index

                    Dim p As Point = obj.GetPositionFromCharIndex(selectStart)
                    p.X += (obj.Left + 2)
                    If (p.Y + RichTextBox_Note.Height > RichTextBox_Code.Height) AndAlso p.Y > (RichTextBox_Code.Height * 3) / 4 Then
                        RichTextBox_Note.Top = p.Y + RichTextBox_Code.Top - RichTextBox_Note.Height - 2
                    Else
                        RichTextBox_Note.Top = p.Y + RichTextBox_Code.Top + (RichTextBox_Code.Font.Size * 1.7)
                    End If
                    RichTextBox_Note.Text = FormNumber.RegNoteClc.Replace( _
                        My.Computer.FileSystem.ReadAllText(path, FormNumber.Run_Function.GetFileEncoding(path)),
                        AddressOf FormNumber.NoteRep)
                    RichTextBox_Note.Left = p.X
                    RichTextBox_Note.Top += 8
                    RichTextBox_Note.Visible = True
                Else
                    RichTextBox_Note.Visible = False
                End If
            Catch ex As Exception
                RichTextBox_Note.Visible = False
            End Try
        Else
            ShowNoteByNewMapNote(obj)
        End If
    End Sub

    ''' <summary>
    ''' The two help menu items are kept in opposite enabled states.
    ''' </summary>
    Private Sub 开启ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem.Click
        IsOpenHelp = True
        开启ToolStripMenuItem.Enabled = False
        关闭ToolStripMenuItem.Enabled = True
    End Sub

    Private Sub 关闭ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 关闭ToolStripMenuItem.Click
        IsOpenHelp = False
        开启ToolStripMenuItem.Enabled = True
        关闭ToolStripMenuItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Appends the selected text to the named symbol variable, default name "f", when NameIsApply
    ''' accepts the name, then shows the variable. The main command box is made to end with a line
    ''' break.
    ''' </summary>
    Private Sub 存为变量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 存为变量ToolStripMenuItem.Click, ToolStripButton_SaveVar.Click
        If RichTextBox_Code.SelectionLength = 0 Then
            MessageBox.Show("没有选择任何存储内容")
            Exit Sub
        End If
        Dim messageString As String
        Dim index As Integer
        Dim MessageBoxText As String = "保存所选到符号变量,请输入符号变量名称"

        messageString = ModuleFun.InputBoxStr(MessageBoxText, "另存", "f", Me.Font)
        If FormNumber.NameIsApply(messageString) Then
            index = FormNumber.SymIndex(messageString)
            FormNumber.SymValue_(index).ArryValue.Add(RichTextBox_Code.SelectedText)
            FormNumber.DispSyms(index)
            If Not FormNumber.RichTextBox_math1.Text.EndsWith(vbLf) Then FormNumber.RichTextBox_math1.AppendText(vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' The toolbar button runs command code or tests VB.NET code, by mode.
    ''' </summary>
    Private Sub ToolStripButton_run_Click(sender As Object, e As EventArgs) Handles ToolStripButton_run.Click
        If IsVbNET = False Then
            ToolStripMenuItem_Run_Click(Nothing, Nothing)
        Else
            测试ToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Reacts only to user changes, since state_ is true when a mode handler sets the index. The
    ''' mode handler is called only if the mode actually differs.
    ''' </summary>
    Private Sub ToolStripComboBox_Type_Click(sender As Object, e As EventArgs) Handles ToolStripComboBox_Type.SelectedIndexChanged
        If state_ = False Then
            If ToolStripComboBox_Type.SelectedIndex = 0 Then
                If IsVbNET Then
                    命令行ToolStripMenuItem_Click(Nothing, Nothing)
                End If
            ElseIf ToolStripComboBox_Type.SelectedIndex = 1 Then
                If IsVbNET = False Then
                    VBNETToolStripMenuItem_Click(Nothing, Nothing)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opening the context menu closes the completion list and the note. The save item has a
    ''' tooltip only in command mode.
    ''' </summary>
    Private Sub ContextMenuStrip_RightKey_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip_RightKey.Opening
        ListBox_Code.Hide()
        RichTextBox_Note.Hide()
        If Not IsVbNET Then
            另存ToolStripMenuItem.ToolTipText = "*.Fun文件为加密文件,保存后不可再被编辑" & vbCrLf & "可以使用RunCode(或者【矩阵运算】窗口右键执行代码)执行此加密代码"
        Else
            另存ToolStripMenuItem.ToolTipText = ""
        End If
    End Sub

    Private Sub RichTextBox_Note_Enter(sender As Object, e As EventArgs) Handles RichTextBox_Note.Enter
        RichTextBox_Code.Focus()
    End Sub

#Region "生成Exe文件"

    ''' <summary>
    ''' In VB.NET mode, asks for the entry call and gives up if it has fewer than two characters;
    ''' command mode uses no entry call.
    ''' </summary>
    Private Sub CreateExe(ByRef exePath As String)
        Dim inFun As String = "", m, s As String
        If IsVbNET Then
            Dim v As New Regex("(?i)(?<=function|sub) +[a-z\d]+(?=\()")
            m = v.Match(RichTextBox_Code.Text).Value
            m = m.Replace(" ", "")
            If m <> "" Then
                m = m & "()"
            End If

            s = ModuleFun.InputBoxStr("请输入入口函数与参数", "生成", m, Me.Font).Replace(" ", "")
            If s.Replace(" ", "").Length < 2 Then
                Exit Sub
            End If
            inFun = s
        End If

        ' The parentheses pass a copy of the text. Without them, the overload's appending of
        ' sk_fun to its ByRef argument would be written back into RichTextBox_Code.Text.
        CreateExe(exePath, (RichTextBox_Code.Text), inFun, IsVbNET) '生成可执行文件
    End Sub

    ''' <summary>
    ''' Generates VB source for a launcher. Its Main holds the code as an array of character codes,
    ''' the current executable's path and the mode flag. At run time it asks for the program if that
    ''' path is missing, rebuilds the text behind a "_vbCode:" or "_cmdCode:" prefix and starts the
    ''' program with it as the argument. In VB.NET mode the entry call is first wrapped in a Private
    ''' Sub sk_fun.
    ''' </summary>
    Private Sub CreateExe(ByRef exePath As String, ByRef code As String, ByRef inFun As String, ByRef isVbNet As Boolean)
        Dim vbCode As New Text.StringBuilder '写入的函数代码
        vbCode.Append("Imports System.Windows.Forms" & vbCrLf & "Imports System" & vbCrLf & "Imports Microsoft.VisualBasic" & vbCrLf & "Module MathSwordExe" & vbCrLf & "Public Sub Main()")
        vbCode.Append(vbCrLf)

        If isVbNet Then
            code &= vbCrLf & "Private Sub sk_fun()" & vbCrLf & inFun & vbCrLf & "End Sub"
        End If


        Dim b(0) As Integer '存储数组构建
        ' Saving refuses empty text, so code holds at least one character and b(0) exists.
        ReDim b(code.Length - 1)
        Dim j, i As Integer
        For i = 0 To b.Length - 1
            ' Each UTF-16 code unit becomes one integer; the launcher turns them back with ChrW.
            b(i) = AscW(Mid(code, i + 1, 1))
        Next

        vbCode.Append("Dim bt() As Integer = {" & b(0).ToString())
        j = 0
        ' A line break follows every 16th value. Example: code "ab" gives "Dim bt() As Integer =
        ' {97,98}".
        For i = 1 To b.Length - 1 '每行生成16个字符
            j += 1
            vbCode.Append(",")
            If j = 16 Then
                j = 0
                vbCode.Append(vbCrLf)
            End If
            vbCode.Append(b(i).ToString())
        Next
        vbCode.Append("}")
        vbCode.Append(vbCrLf)

        vbCode.Append("Dim f As String = """ & Application.ExecutablePath & """")
        vbCode.Append(vbCrLf)

        vbCode.Append("Dim isVbNet As Boolean = " & isVbNet.ToString())
        vbCode.Append(vbCrLf)

        Dim runStr As String = "If Not My.Computer.FileSystem.FileExists(f) Then" & vbCrLf & "Dim fo As New OpenFileDialog" & vbCrLf & "fo.Filter = ""*.exe|*.exe""" & vbCrLf & "fo.Title = ""请指定MathSword路径""" & vbCrLf
        runStr &= "If fo.ShowDialog = vbOK Then" & vbCrLf & "f = fo.FileName" & vbCrLf & "Else" & vbCrLf & "Return" & vbCrLf & "End If" & vbCrLf & "End If" & vbCrLf & vbCrLf
        runStr &= "Dim br As New System.Text.StringBuilder" & vbCrLf & "If isVbNet Then" & vbCrLf & "br.Append(""_vbCode:"")" & vbCrLf & "Else" & vbCrLf & "br.Append(""_cmdCode:"")" & vbCrLf & "End If" & vbCrLf & vbCrLf
        runStr &= "For Each v As Integer In bt" & vbCrLf & "br.Append(ChrW(v))" & vbCrLf & "Next" & vbCrLf & vbCrLf
        runStr &= "System.Diagnostics.Process.Start(f, br.ToString)" & vbCrLf & "End Sub" & vbCrLf

        vbCode.Append(runStr)

        vbCode.Append(vbCrLf)

        vbCode.Append("End Module")

        ' The generated source goes to the compiling overload, and its result only picks which
        ' message box appears.
        If Not CreateExe(exePath, vbCode.ToString) Then
            MessageBox.Show("生成可执行文件出错")
        Else
            MessageBox.Show("生成成功")
        End If

    End Sub

    ''' <summary>
    ''' Compiles the source to an executable at exePath, referencing System and
    ''' System.Windows.Forms. It returns True only when there are no compile errors; warnings do not
    ''' count, and any exception returns False.
    ''' </summary>
    Private Function CreateExe(exePath As String, ByRef code As String) As Boolean
        Try
            Dim VB As New Microsoft.VisualBasic.VBCodeProvider
            Dim CO As New CodeDom.Compiler.CompilerParameters
            CO.GenerateExecutable = True
            CO.OutputAssembly = exePath
            CO.TreatWarningsAsErrors = False
            CO.ReferencedAssemblies.Add("System.Windows.Forms.dll")
            CO.ReferencedAssemblies.Add("System.dll")

            Dim CR As CodeDom.Compiler.CompilerResults = VB.CompileAssemblyFromSource(CO, {code})
            If CR.Errors.HasErrors Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class
