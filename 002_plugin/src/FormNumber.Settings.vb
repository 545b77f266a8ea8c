' Saves and restores the calculator window's settings in Calculator.ini, then builds the on-screen
' keypad, the online-calculator menu, the keyword tips and the VB highlighting regex.
' LoadInformation runs in one of two modes chosen by IsClose. True writes window size, fonts,
' colours and flags as Key:value lines. False reads them back with one regex per key, clamping
' sizes and keeping defaults for missing keys. Both modes then fall through into the shared setup
' code, so the keypad and menus are built on every call. The loader lowercases the text and
' removes its spaces first, so every load pattern uses lowercase keys.
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Text
Imports System.Math
Imports System.Windows.Forms
Imports System.IO

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '加载窗体时
    Private Sub LoadInformation(ByRef IsClose As Boolean)

        Dim reg As New Regex("(?<=fontsize:)\d+")
        ' Every path below appends a file name straight onto ApplicationDirectoryName, with no
        ' separator added here.
        Dim DirectoryC As String = ApplicationDirectoryName
        Dim str As String = DirectoryC + "Calculator.ini"
        '关闭软件时，保存软件信息
        Dim IniInformation As String = ""
        ' displayString and IniInformation are reused later for other text: the keypad layout,
        ' then the online menu names.
        Dim displayString As String
        Dim i As Integer
        Dim j As Integer
        If IsClose Then
            ' Each value is one Key:value line ending in CRLF. The loader finds each key by a
            ' lookbehind, so key spellings here must stay in step with the patterns in the Else
            ' branch.
            IniInformation += "Width:" + Me.Width.ToString + vbCrLf
            IniInformation += "Height:" + Me.Height.ToString + vbCrLf
            If My.Computer.FileSystem.DirectoryExists("Calculator") = False Then My.Computer.FileSystem.CreateDirectory("Calculator")
            IniInformation += "FontFamily:" + RichTextBox_math1.Font.FontFamily.Name + vbCrLf
            IniInformation += "FontSize:" + RichTextBox_math1.Font.Size.ToString + vbCrLf
            IniInformation += "Font:" + ContextMenuStrip11.Font.FontFamily.Name + vbCrLf

            ' Style flags are written only when set, and the loader treats a missing key as off.
            If RichTextBox_math1.Font.Bold Then
                IniInformation += "FontBold:1" + vbCrLf
            End If
            If RichTextBox_math1.Font.Italic Then
                IniInformation += "FontItalic:1" + vbCrLf
            End If
            If RichTextBox_math1.Font.Underline Then
                IniInformation += "FontUnderline:1" + vbCrLf
            End If
            If RichTextBox_math1.Font.Strikeout Then
                IniInformation += "FontStrikeout:1" + vbCrLf
            End If

            If imeModeC Then
                IniInformation += "ImeMode:1" + vbCrLf
            End If

            ' Colours are stored as signed ARGB integers from ToArgb, which Color.FromArgb takes
            ' back on load; opaque white, for example, is stored as -1.
            IniInformation += "FontColor:" + RichTextBox_math1.ForeColor.ToArgb.ToString + vbCrLf
            IniInformation += "HighlightColor:" + HighlightF.ToArgb.ToString + vbCrLf
            IniInformation += "HighlightNColor:" + HighlightN.ToArgb.ToString + vbCrLf
            IniInformation += "HighlightCColor:" + HighlightC.ToArgb.ToString + vbCrLf
            IniInformation += "BackGroundColor:" + RichTextBox_math1.BackColor.ToArgb.ToString + vbCrLf
            IniInformation += "TempFileNumber:" + TempFileNumber.ToString + vbCrLf
            IniInformation += "CloseTime:" + CloseTime + vbCrLf

            IniInformation += "IsNote:"
            ' IsNote is always written as 0 or 1, unlike the style flags above.
            If IsShowNote Then
                IniInformation += "1" + vbCrLf
            Else
                IniInformation += "0" + vbCrLf
            End If
            IniInformation += "NoteBack:" + RichTextBox_Note.BackColor.ToArgb.ToString + vbCrLf
            IniInformation += "NoteW:" + RichTextBox_Note.Width.ToString + vbCrLf
            IniInformation += "NoteH:" + RichTextBox_Note.Height.ToString + vbCrLf
            IniInformation += "NoteSize:" + RichTextBox_Note.Font.Size.ToString + vbCrLf
            IniInformation += "NoteFont:" + RichTextBox_Note.Font.FontFamily.Name + vbCrLf
            If RichTextBox_Note.Font.Bold Then
                IniInformation += "NoteFontBold:1" + vbCrLf
            End If
            If RichTextBox_Note.Font.Italic Then
                IniInformation += "NoteFontItalic:1" + vbCrLf
            End If
            If RichTextBox_Note.Font.Underline Then
                IniInformation += "NoteFontUnderline:1" + vbCrLf
            End If

            ' Only a flag is saved. An empty History means off and anything else writes 1. On load
            ' the history paths are rebuilt, not read.
            If History = "" Then
                IniInformation += "History:0" + vbCrLf
            Else
                IniInformation += "History:1" + vbCrLf
            End If
            If RichTextBox_express.WordWrap Then
                IniInformation += "WordWrap:1" + vbCrLf
            Else
                IniInformation += "WordWrap:0" + vbCrLf
            End If
            If Panel_Key.Visible Then
                IniInformation += "Panel_Key:1" + vbCrLf
            Else
                IniInformation += "Panel_Key:0" + vbCrLf
            End If
            If TopMost Then
                IniInformation += "TopMost:1" + vbCrLf
            Else
                IniInformation += "TopMost:0" + vbCrLf
            End If
            If IsHighlightF Then
                IniInformation += "IsHighlightF:1" + vbCrLf
            Else
                IniInformation += "IsHighlightF:0" + vbCrLf
            End If
            ' Overwrites the whole file (append False) using Encoding.Default, the same encoding
            ' the load branch reads with.
            My.Computer.FileSystem.WriteAllText(str, IniInformation, False, Encoding.Default)

        Else
            Dim fontName As String

            '默认值
            Dim style As GraphicsUnit = GraphicsUnit.World
            Dim fontsize As Single
            Dim font1 As Font

            ' These fallback sizes are replaced either by clamped saved values or by the current
            ' form size.
            Dim Left1 As Integer = 1200
            Dim top1 As Integer = 800
            '加载vb关键词
            ModuleFun3.InitVBFun(keyTipVB_)

            '文件已存在
            If My.Computer.FileSystem.FileExists(str) Then
                Dim fontStyle1 As FontStyle
                Try
                    ' After lowercasing and removing every space, the patterns can use bare
                    ' lowercase keys. Stored font names therefore reach FindFont lowercased and
                    ' without spaces.
                    IniInformation = My.Computer.FileSystem.ReadAllText(str, Encoding.Default)
                    IniInformation = IniInformation.Replace(" ", "").ToLower

                    ' Word wrap is only turned off here, and then on both boxes; any other value
                    ' leaves them unchanged.
                    reg = New Regex("\bwordwrap:0\b")
                    If reg.IsMatch(IniInformation) Then
                        RichTextBox_express.WordWrap = False
                        RichTextBox_math1.WordWrap = False
                    End If

                    '是否置顶
                    reg = New Regex("\btopmost:1\b")
                    If reg.IsMatch(IniInformation) Then
                        TopMost = True
                    End If

                    '关闭时间
                    reg = New Regex("(?<=closetime:)\d+:\d+:\d+")
                    If reg.IsMatch(IniInformation) Then
                        ' Only a value of three colon-separated digit groups reaches CloseTimeT;
                        ' otherwise CloseTime keeps its current value.
                        CloseTime = CloseTimeT(reg.Match(IniInformation).Value, 0, 0, 0, False)
                    End If

                    reg = New Regex("(?<=width:)\d+")
                    If reg.IsMatch(IniInformation) Then
                        ' Width is clamped between 800 and 80% of the working area. On a
                        ' 1920-pixel-wide area a saved 2000 becomes 1536 and a saved 600 becomes
                        ' 800. With no key, the current width is kept.
                        Left1 = reg.Match(IniInformation).Value
                        If Left1 < 800 Then
                            Left1 = 800
                        ElseIf Left1 > My.Computer.Screen.WorkingArea.Width * 0.8 Then
                            Left1 = My.Computer.Screen.WorkingArea.Width * 0.8
                        End If
                        Me.Width = Left1
                    Else
                        Left1 = Me.Width
                    End If
                    '字体
                    reg = New Regex("(?<=font:).{2,}")
                    ' Match returns the first occurrence, which in a file written by the close
                    ' branch is the Font line, since it comes before NoteFont. .{2,} needs at
                    ' least two characters, and the trailing CR is removed. The FindFont result is
                    ' not kept here.
                    If reg.IsMatch(IniInformation) Then
                        fontName = reg.Match(IniInformation).Value.Replace(vbCr, "")
                        FindFont(fontName, 12.25, FontStyle.Regular)
                    End If

                    reg = New Regex("(?<=height:)\d+")
                    If reg.IsMatch(IniInformation) Then
                        ' Height is clamped between 600 and 80% of the working area, so a
                        ' 1080-pixel-high area caps it at 864.
                        top1 = reg.Match(IniInformation).Value
                        If top1 < 600 Then
                            top1 = 600
                        ElseIf top1 > My.Computer.Screen.WorkingArea.Height * 0.8 Then
                            top1 = My.Computer.Screen.WorkingArea.Height * 0.8
                        End If

                        Me.Height = top1
                    Else
                        top1 = Me.Height
                    End If

                    reg = New Regex("(?<=fontcolor:).+")
                    If reg.IsMatch(IniInformation) Then
                        ' The expression box is given the same text colour as the main box.
                        RichTextBox_math1.ForeColor = Color.FromArgb(reg.Match(IniInformation).Value)
                        RichTextBox_express.ForeColor = RichTextBox_math1.ForeColor
                    End If

                    '是否有笔记界面
                    reg = New Regex("(?<=isnote:)[0-9]")
                    If reg.IsMatch(IniInformation) Then
                        IsShowNote = CInt(reg.Match(IniInformation).Value) = 1
                    End If

                    '注释背景色
                    reg = New Regex("(?<=noteback:).+")
                    If reg.IsMatch(IniInformation) Then
                        RichTextBox_Note.BackColor = Color.FromArgb(reg.Match(IniInformation).Value)
                    End If

                    '注释宽度
                    reg = New Regex("(?<=notew:).+")
                    If reg.IsMatch(IniInformation) Then
                        ' A note width below 100, or a note height below 40, is ignored and the
                        ' current size stays. A non-numeric value throws, and the Catch below then
                        ' skips every later setting.
                        j = reg.Match(IniInformation).Value
                        If j >= 100 Then
                            RichTextBox_Note.Width = j
                        End If
                    End If

                    '注释高度
                    reg = New Regex("(?<=noteh:).+")
                    If reg.IsMatch(IniInformation) Then
                        j = reg.Match(IniInformation).Value
                        If j >= 40 Then
                            RichTextBox_Note.Height = j
                        End If
                    End If

                    '注释大小
                    reg = New Regex("(?<=notesize:)\d[\.\d]*")
                    ' Note font size is clamped to 7.5–42, so a saved 50 becomes 42. It defaults
                    ' to 14.25 when missing.
                    If reg.IsMatch(IniInformation) Then
                        fontsize = CDbl(reg.Match(IniInformation).Value)
                        If fontsize < 7.5 Then
                            fontsize = 7.5
                        ElseIf fontsize > 42 Then
                            fontsize = 42
                        End If
                    Else
                        fontsize = 14.25
                    End If

                    'Fond类型
                    style = GraphicsUnit.World
                    reg = New Regex("\bnotefontbold:1\b")
                    If reg.IsMatch(IniInformation) Then
                        style += 1
                    End If

                    reg = New Regex("\bnotefontitalic:1\b")
                    If reg.IsMatch(IniInformation) Then
                        style += 2
                    End If

                    reg = New Regex("\bnotefontunderline:1\b")
                    If reg.IsMatch(IniInformation) Then
                        style += 4
                    End If

                    '删除线
                    reg = New Regex("\bfontstrikeout:1\b")
                    If reg.IsMatch(IniInformation) Then
                        style += 8
                    End If

                    '字体名
                    reg = New Regex("(?<=notefont:).+")
                    ' With a saved name, the note font is looked up by FindFont. Without one, a
                    ' non-regular style alone still rebuilds the note font in the main box's
                    ' family. In both cases style is copied back from fontStyle1 after the call.
                    If reg.IsMatch(IniInformation) Then
                        fontName = reg.Match(IniInformation).Value.Replace(vbCr, "")
                        fontStyle1 = style
                        font1 = FindFont(fontName, fontsize, fontStyle1)
                        style = fontStyle1
                        RichTextBox_Note.Font = font1
                    ElseIf style <> GraphicsUnit.World Then
                        fontName = RichTextBox_math1.Font.FontFamily.Name
                        fontStyle1 = style
                        font1 = FindFont(fontName, fontsize, fontStyle1)
                        style = fontStyle1
                        RichTextBox_Note.Font = font1
                    End If

                    reg = New Regex("(?<=highlightcolor:).+")
                    If reg.IsMatch(IniInformation) Then
                        HighlightF = Color.FromArgb(reg.Match(IniInformation).Value)
                    End If

                    reg = New Regex("(?<=highlightncolor:).+")
                    If reg.IsMatch(IniInformation) Then
                        HighlightN = Color.FromArgb(reg.Match(IniInformation).Value)
                    End If
                    reg = New Regex("(?<=highlightccolor:).+")
                    If reg.IsMatch(IniInformation) Then
                        HighlightC = Color.FromArgb(reg.Match(IniInformation).Value)
                    End If

                    ' Highlighting is only ever switched off here; a missing key leaves
                    ' IsHighlightF as it was.
                    reg = New Regex("\bishighlightf:0\b")
                    If reg.IsMatch(IniInformation) Then
                        IsHighlightF = False
                    End If

                    '背景色
                    reg = New Regex("(?<=backgroundcolor:).+")
                    ' One saved background colour is applied to the main box, the expression box
                    ' and both list boxes.
                    If reg.IsMatch(IniInformation) Then
                        RichTextBox_math1.BackColor = Color.FromArgb(reg.Match(IniInformation).Value)
                        RichTextBox_express.BackColor = RichTextBox_math1.BackColor
                        ListBox1.BackColor = RichTextBox_math1.BackColor
                        ListBox2.BackColor = RichTextBox_math1.BackColor
                    End If

                    '输入法
                    reg = New Regex("(?<=imemode:).+")
                    ' imeModeC is reset first, so a missing or non-1 value disables the input
                    ' method on both boxes.
                    imeModeC = False
                    If reg.IsMatch(IniInformation) AndAlso CInt(reg.Match(IniInformation).Value) = 1 Then
                        imeModeC = True
                    End If
                    If imeModeC Then
                        RichTextBox_math1.ImeMode = ImeMode.On
                        RichTextBox_express.ImeMode = ImeMode.On
                    Else
                        RichTextBox_math1.ImeMode = ImeMode.Disable
                        RichTextBox_express.ImeMode = ImeMode.Disable
                    End If

                    '主窗口字体大小
                    reg = New Regex("(?<=fontsize:)\d[\.\d]*")
                    ' The main font size uses the same clamp and default as the note size above.
                    If reg.IsMatch(IniInformation) Then
                        fontsize = CDbl(reg.Match(IniInformation).Value)
                        If fontsize < 7.5 Then
                            fontsize = 7.5
                        ElseIf fontsize > 42 Then
                            fontsize = 42
                        End If
                    Else
                        fontsize = 14.25
                    End If

                    'Fond类型
                    style = GraphicsUnit.World
                    reg = New Regex("\bfontbold:1\b")
                    If reg.IsMatch(IniInformation) Then
                        style += 1
                    End If

                    reg = New Regex("\bfontitalic:1\b")
                    If reg.IsMatch(IniInformation) Then
                        style += 2
                    End If

                    reg = New Regex("\bfontunderline:1\b")
                    If reg.IsMatch(IniInformation) Then
                        style += 4
                    End If

                    '删除线
                    reg = New Regex("\bfontstrikeout:1\b")
                    If reg.IsMatch(IniInformation) Then
                        style += 8
                    End If

                    '字体名
                    reg = New Regex("(?<=fontfamily:).+")
                    If reg.IsMatch(IniInformation) Then
                        fontName = reg.Match(IniInformation).Value.Replace(vbCr, "")
                        fontStyle1 = style
                        font1 = FindFont(fontName, fontsize, fontStyle1)
                        style = fontStyle1
                        ' If FindFont returns a font more than one point below the request, Arial
                        ' 12.5 is used instead. Asking for 20 and getting 18.5 gives 19.5 < 20, so
                        ' Arial is chosen.
                        If font1.Size + 1 < fontsize Then
                            font1 = New Font("Arial", 12.5)
                        End If
                        SetFont(font1)
                    ElseIf style <> GraphicsUnit.World Then
                        fontName = RichTextBox_math1.Font.FontFamily.Name
                        fontStyle1 = style
                        font1 = FindFont(fontName, fontsize, fontStyle1)
                        style = fontStyle1
                        SetFont(font1)
                    End If
                    '是否保存历史记录
                    reg = New Regex("(?<=history:)\d")
                    ' History files go in a Calculator folder beside the executable. History
                    ' becomes ...\HistoryMatrix.sk and HistoryPlural becomes ...\HistoryPlural.sk.
                    If reg.IsMatch(IniInformation) AndAlso CInt(reg.Match(IniInformation).Value) = 1 Then
                        History = Application.ExecutablePath
                        History = My.Computer.FileSystem.GetFileInfo(History).DirectoryName + "\Calculator\"
                        If My.Computer.FileSystem.DirectoryExists(History) = False Then
                            My.Computer.FileSystem.CreateDirectory(History)
                        End If
                        History += "History"
                        HistoryPlural = History + "Plural.sk"
                        History += "Matrix.sk"
                        ' str is reused as a session header for both files: CRLF, //, the unpadded
                        ' year/month/day hour:minute:second, then CRLF. It no longer holds the ini
                        ' path.
                        str = vbCrLf + "//" + Now.Year.ToString + "/" + Now.Month.ToString + "/" + Now.Day.ToString + " " + Now.Hour.ToString + ":" + Now.Minute.ToString + ":" + Now.Second.ToString + vbCrLf
                        '清除历史文件
                        If My.Computer.FileSystem.FileExists(History) AndAlso My.Computer.FileSystem.GetFileInfo(History).Length > 2097152 Then '2M
                            My.Computer.FileSystem.DeleteFile(History)
                        End If
                        If My.Computer.FileSystem.FileExists(HistoryPlural) AndAlso My.Computer.FileSystem.GetFileInfo(HistoryPlural).Length > 2097152 Then '2M
                            My.Computer.FileSystem.DeleteFile(HistoryPlural)
                        End If

                        My.Computer.FileSystem.WriteAllText(History, str, True)
                        My.Computer.FileSystem.WriteAllText(HistoryPlural, str, True)
                    End If

                    '计数器
                    reg = New Regex("(?<=tempfilenumber:)\d+")
                    ' This is the last step in the Try. A missing key gives an empty string, and
                    ' any failed conversion is swallowed by the empty Catch, as is any earlier
                    ' exception, which skips all settings after it.
                    TempFileNumber = reg.Match(IniInformation).Value
                Catch ex As Exception
                End Try
                ' Integer division centres the form. A 1920-wide area with a 1000-wide form gives
                ' Left = 460.
                Me.Left = (My.Computer.Screen.WorkingArea.Width - Me.Width) \ 2
                Me.Top = (My.Computer.Screen.WorkingArea.Height - Me.Height) \ 2
            End If
            ' Temporary files are cleared on every load, whether or not the settings file exists.
            DeleteTempFile()
        End If

        '小键盘
        displayString = "QWERTYUIOP.789=|ASDFGHJKL()456|ZXCVBNM;" + Chr(34) + "[]123|+-*/%^ ,_"
        Button3.Font = New Font(Me.Font.FontFamily, 14)
        Button2.Font = Button3.Font

        Dim keyRows() As String
        Dim keyButton As Button
        keyRows = displayString.Split("|")
        ' Keys are placed right to left. j is decremented before Left is set, so the character at
        ' 1-based position j lands at (j-1)*30; in row 0, '=' at position 15 sits at 420. Buttons
        ' are 31 wide on a 30-pixel grid, so neighbours overlap by one pixel.
        For i = 0 To 3
            j = keyRows(i).Length
            Do While j > 0
                displayString = Mid(keyRows(i), j, 1)
                j -= 1
                keyButton = New Button
                keyButton.Text = displayString
                Panel_Key.Controls.Add(keyButton)
                keyButton.Width = 31
                keyButton.Height = 33
                keyButton.Left = j * 30
                keyButton.Top = i * 30
                keyButton.Font = Button3.Font
                keyButton.FlatStyle = FlatStyle.Standard
                keyButton.UseVisualStyleBackColor = True
                keyButton.ForeColor = Color.Black
                AddHandler keyButton.Click, AddressOf ButtonClick
            Loop
        Next
        ' The 0 key sits at column 13 of row 3, clear of that row's nine keys in columns 0 to 8.
        keyButton = New Button
        keyButton.Text = "0"
        Panel_Key.Controls.Add(keyButton)
        keyButton.Width = 31
        keyButton.Height = 33
        keyButton.Left = 13 * 30
        keyButton.Top = 3 * 30
        keyButton.Font = Button3.Font
        keyButton.FlatStyle = FlatStyle.Standard
        keyButton.UseVisualStyleBackColor = True
        keyButton.ForeColor = Color.Black
        AddHandler keyButton.Click, AddressOf ButtonClick
        Panel_Key.BackColor = BackColor

        ' The keypad stays visible only if the settings text contains panel_key:1. If no settings
        ' file was read, the text is empty and the keypad starts hidden.
        reg = New Regex("\bpanel_key:1\b")
        If Not reg.IsMatch(IniInformation) Then
            Panel_Key.Hide()
        End If

        '积分代码
        str = DirectoryC + "IntergalRun.sym"
        If My.Computer.FileSystem.FileExists(str) Then
            ' The integral code is read as UTF-8, unlike the ini files, which use
            ' Encoding.Default.
            IntegralCode = My.Computer.FileSystem.ReadAllText(str, Encoding.UTF8)
        End If


        '初始化在线计算
        str = DirectoryC + "OnlineCalculator.ini"
        If My.Computer.FileSystem.FileExists(str) Then

            ' An entry is three consecutive lines: name=, tip= and link=. The tip may span several
            ' lines but cannot contain '=', and link= must directly follow it.
            Dim reg_Name As New Regex("(?i)name\=.+\ntip\=[^=]*\nlink\=.+")
            Dim reg_Name_ As New Regex("(?i)(?<=name\=).+")
            Dim reg_tip As New Regex("(?i)(?<=tip\=)[^=]*(?=\nlink\=)")
            Try

                ' Spaces are removed from the whole file, names and tips included. Runs of two or
                ' more newlines are passed to RegReplace with CRLF.
                str = My.Computer.FileSystem.ReadAllText(str, Encoding.Default).Replace(" ", "")
                str = RegReplace(str, "\n{2,}", vbCrLf)
                For Each m As Match In reg_Name.Matches(str)
                    displayString = m.Value
                    IniInformation = reg_Name_.Match(displayString).Value
                    ' In a CRLF file the .+ name match ends with the CR, and Mid drops that last
                    ' character.
                    IniInformation = Mid(IniInformation, 1, IniInformation.Length - 1)

                    ' Each entry becomes a drop-down item with its tip as tooltip and the shared
                    ' click handler. An exception stops adding further entries.
                    Dim tool As ToolStripItem = 在线计算ToolStripMenuItem.DropDownItems.Add(IniInformation)
                    tool.ToolTipText = reg_tip.Match(displayString).Value
                    AddHandler tool.Click, AddressOf ToolStripMenuItemAdd_Click
                Next
            Catch ex As Exception
            End Try
        End If

        Run_Function.InitMapKey()


        '启动智能提示
        str = DirectoryC + "KeyWord.sk"
        If My.Computer.FileSystem.FileExists(str) Then
            Dim threadKeyTip_ As New ThreadKeyTip
            Dim threadKeyTipPlural_ As New ThreadKeyTip
            Dim vbKeyTip As New ThreadKeyTip
            str = My.Computer.FileSystem.ReadAllText(str, Encoding.Default)
            ' Key lines are matched case-insensitively, with optional spaces around =. A missing
            ' line leaves tips_ empty.
            reg = New Regex("(?<=Plurl_Key_Pop *= *).+", RegexOptions.IgnoreCase)
            threadKeyTipPlural_.tips_ = reg.Match(str).Value.Replace(vbCrLf, "").Replace(vbCr, "")
            threadKeyTipPlural_.addAns_ = True
            threadKeyTipPlural_.obj_ = keyTipPlural_

            reg = New Regex("(?<=Matrix_Key_Pop *= *).+", RegexOptions.IgnoreCase)
            threadKeyTip_.tips_ = reg.Match(str).Value.Replace(vbCrLf, "").Replace(vbCr, "")
            threadKeyTip_.addAns_ = True
            threadKeyTip_.obj_ = keyTipMatrix_

            ' Matrix tips also take keys from both DefineFunction folders, while the VB tips use
            ' only VBNET.
            threadKeyTip_.AddKey(ApplicationDirectoryName + "DefineFunction\Matrix\")
            threadKeyTip_.AddKey(ApplicationDirectoryName + "DefineFunction\VBNET\")
            vbKeyTip.tips_ = ""
            vbKeyTip.addAns_ = False
            vbKeyTip.obj_ = keyTipVB_
            vbKeyTip.isVB_ = True
            vbKeyTip.AddKey(ApplicationDirectoryName + "DefineFunction\VBNET\")
            ' The VB tips are updated on the calling thread before its Run thread starts.
            vbKeyTip.UpdateTips()

            ' The three threads are started and never joined, so loading continues while they fill
            ' keyTipMatrix_, keyTipPlural_ and keyTipVB_.
            Dim thread0 As New Thread(AddressOf threadKeyTip_.Run)
            Dim thread1 As New Thread(AddressOf threadKeyTipPlural_.Run)
            Dim thread2 As New Thread(AddressOf vbKeyTip.Run)
            thread0.Start()
            thread1.Start()
            thread2.Start()
            '正则
            reg = New Regex("(?<=VB_Reg_Green *= *).+", RegexOptions.IgnoreCase)
            str = reg.Match(str).Value
            If str.EndsWith(vbCr) Then
                str = Mid(str, 1, str.Length - 1)
            End If

            str = Trim(str)
            If str <> "" Then
                ' An invalid pattern is swallowed, which leaves vbReg_ as Nothing so the default
                ' below is used.
                Try
                    vbReg_ = New Regex(str)
                Catch ex As Exception
                End Try
            End If
        End If

        ' The default pattern is case-insensitive. It matches ' comments to line end, identifiers
        ' directly followed by an opening parenthesis, and a fixed list of VB keywords.
        If vbReg_ Is Nothing Then
            vbReg_ = New Regex("(?i)'.+|\b[a-z][a-z\d_]* *\(|\b(dim|Is|Nothing|Private|Delegate|Sub|Function|Shared|Next|Step|ByVal|as +[a-z\d \._]*|as|GoTo|for|New|each|in|while|Preserve|end|if|else|ElseIf|then|Const|Select|Case|do|Byref|and|or|redim|return|false|True|to|Public|Class|Structure|AddressOf|Try|Catch|Finally|Handles|AddHandler|Erase|Imports|Of|Array|IsNot)\b")
        End If

    End Sub
End Class
