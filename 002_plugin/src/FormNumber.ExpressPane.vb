' Runs a command-line pane for complex-number expressions and holds several matrix helper
' routines. Pressing Enter runs the pane's last line: spaces, tabs and `//` comments are removed,
' the line is split on semicolons, and each statement goes to RunPluralCode. RunPluralCode
' rewrites constants, copies the stored variables into Run_Function.PluralData, evaluates, and
' writes the result back into PluralRunData. Pasting goes through Paste_Rich, which builds the new
' text in RichTextBox_HighlightFunction, recolours the affected lines with HighlitRichTextBox and
' copies the RTF back, with PopIsTrue and IsHighlightF switched around those writes. The other
' routines read matrices and report through ShowMatrix or DispContant: random matrices, spline
' interpolation, Jordan form, element-wise two-argument functions and distribution functions.
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "语法高亮"

#End Region

    ''' <summary>生成随机矩阵</summary>
    Private Function RandMatrix(ByVal Type1 As Double, ByVal m As Integer, ByVal n As Integer, ByRef Ret As Double(,)) As Integer
        ''Type1如果大于0就生成每个元均小于Type1一个,若小于0则生成实对称矩阵,阶数=m,每个元均小于Type10的绝对值
        If m < 0 Or n < 0 Or Type1 = 0 Then
            '''生成0阶矩阵,或者对称矩阵的阶数为0或
            Return 0
        Else
            ' A zero or negative order, or a zero Type1, has already returned 0, so 0 is the
            ' failure result and any other return is the row count.
            Dim Ran As Random
            '''定义随机数
            Static IsAddSecond As Integer = 0
            '''产生随机数                
            Dim i, t As Integer
            ' The static counter goes up on every call and is added to the tick count, so two
            ' calls in the same tick still get different seeds.
            IsAddSecond += 1
            Ran = New Random(Environment.TickCount + IsAddSecond)
            ' With a positive Type1 the result is a general m×n matrix, and each element is
            ' NextDouble scaled by Type1, so it lies in [0, Type1).
            If Type1 > 0 Then
                ' The counts are turned into upper bounds for ReDim: m=2, n=3 gives Ret(1,2),
                ' which is a 2×3 matrix.
                m -= 1 : n -= 1
                ReDim Ret(m, n)
                For i = 0 To m
                    For t = 0 To n
                        Ret(i, t) = Ran.NextDouble * Type1
                    Next
                Next
                ' m is restored to a count so that the return value is the number of rows.
                m += 1
            Else
                ''''生成实对称矩阵 
                If m <> n Then
                    ' A symmetric matrix needs a square shape, so unequal sizes fail with 0.
                    Return 0
                End If
                n = m - 1
                ' The sign is flipped so that the scale is positive, and the elements again fall
                ' in [0, |Type1|).
                Type1 = -Type1
                ReDim Ret(n, n)
                For i = 0 To m
                    For t = i + 1 To m - 1
                        ' Only cells above the diagonal are drawn, and each one is mirrored below
                        ' it, so Ret(i,t) always equals Ret(t,i).
                        Ret(i, t) = Ran.NextDouble * Type1
                        Ret(t, i) = Ret(i, t)
                        '''对称性质
                    Next
                Next
                ' The diagonal is filled in its own pass because the inner loop above starts at
                ' i+1 and never reaches it.
                For i = 0 To n
                    Ret(i, i) = Ran.NextDouble * Type1
                Next

            End If
            Return m
        End If
    End Function
    ''' <summary>当单击回车时,处理文本</summary>
    Public Sub RichTextBox_express_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RichTextBox_express.KeyDown
        ' IsNoteOK is raised on every key; Paste_Rich lowers it only while it inserts text.
        IsNoteOK = True
        If e.KeyValue = Keys.Enter Then
            RichTextBox_Note.Hide()
            If RichTextBox_express.Lines.Count <> 0 Then
                ' Only the last line of the pane is run. Spaces and tabs are removed and the text
                ' is lowercased, so "A = 1" becomes "a=1".
                Dim str As String = RichTextBox_express.Lines(RichTextBox_express.Lines.Count - 1).Replace(" ", "").ToLower.Replace(ChrW(9), "")
                str = RegReplace(str, "//.*", "")
                If str <> "" Then
                    If str = "clc" Then
                        RichTextBox_express.Clear()
                        e.SuppressKeyPress = True
                        Return
                    End If
                    ' Every piece except the last gets its ";" back. "a=1;b=2" becomes "a=1;" and
                    ' "b=2", and "a=1;" becomes "a=1;" plus an empty piece that is skipped.
                    ' RunPluralCode uses the trailing ";" to hide the result.
                    Dim bs As String() = str.Split(";"c)
                    Dim n As Integer = bs.Length - 1
                    While n > 0
                        n -= 1
                        bs(n) &= ";"
                    End While
                    For Each str In bs
                        ' Inside a multi-statement line, "clc;" clears the pane and the statements
                        ' after it still run.
                        If str = "clc;" Then
                            RichTextBox_express.Clear()
                        ElseIf str <> "" Then
                            RunPluralCode(str)
                        End If
                    Next
                End If
            End If
        ElseIf e.KeyCode = Keys.V And e.Modifiers = Keys.Control Then
            ' Ctrl+V goes through Paste_Rich so that pasted text is highlighted; suppressing the
            ' key stops the control's own paste.
            Paste_Rich(RichTextBox_express, Clipboard.GetText, True)
            e.SuppressKeyPress = True
        ElseIf e.KeyValue = Keys.Down Or e.KeyValue = Keys.Up Then
            ''Up=38,Down=40
            If ListBox2.Visible Then
                ' While the completion list is open, the arrow keys move focus into it: Down
                ' selects the first item and Up the last.
                e.SuppressKeyPress = True
                If e.KeyValue = Keys.Down Then
                    ListBox2.SelectedIndex = 0
                Else
                    ListBox2.SelectedIndex = ListBox2.Items.Count - 1
                End If
                ListBox2.Focus()
                Return
            Else
                '''隐藏列表,保留原始键
                e.SuppressKeyPress = False
            End If
        ElseIf e.KeyCode = Keys.F1 Then
            ' F1 switches the type combo between indices 0 and 1; any other index goes to 1.
            If ToolStripComboBox_Type.SelectedIndex = 1 Then
                ToolStripComboBox_Type.SelectedIndex = 0
            Else
                ToolStripComboBox_Type.SelectedIndex = 1
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            FormNumber_FormClosing(Nothing, Nothing)
            ''关闭窗口
        ElseIf e.KeyValue = Keys.Oemplus Then
            '''把等号改为=
            Dim index As Integer = RichTextBox_express.SelectionStart
            ' Mid is 1-based, so Mid(Text, index, 1) is the character just before the caret. If it
            ' is not a space, the key is replaced by " = " and the caret moves past those three
            ' characters.
            If index > 0 AndAlso Mid(RichTextBox_express.Text, index, 1) <> " " Then
                RichTextBox_express.SelectedText = " = "
                RichTextBox_express.SelectionLength = 0
                RichTextBox_express.SelectionStart = index + 3
                e.SuppressKeyPress = True
            End If
        End If
    End Sub
    ''' <summary>运算括号内的命令,确定执行代码同时支持连写形式,复数命令专用</summary>
    Private Sub RunPluralCode(ByRef str As String)
        ' "die(a,b)" deletes the named variables and does not evaluate anything.
        If str.StartsWith("die(") Then
            If str.EndsWith(");") Then
                ' Start 5 skips "die(" and length-6 drops ");". "die(x,y);" has length 9, so
                ' Mid(...,5,3) gives "x,y".
                str = Mid(str, 5, str.Length - 6)
            ElseIf str.EndsWith(")") Then
                str = Mid(str, 5, str.Length - 5)
            Else
                RichTextBox_express.AppendText(vbCrLf & "命令有误")
                RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
                Exit Sub
            End If

            Dim names As String() = str.Split(","c)
            ' LengthOld is the count of live entries. Deletions shift entries left inside the
            ' array, and the array is shrunk once at the end.
            Dim LengthOld As Integer = PluralRunData.Length
            For Each str In names
                ' The search runs backward over the live entries only, and i ends at -1 when the
                ' name is not found.
                Dim i As Integer = LengthOld - 1
                While i >= 0
                    If PluralRunData(i).Name = str Then
                        keyTipPlural_.DeleteKey(str)
                        Exit While
                    End If
                    i -= 1
                End While
                ' An entry at index 0 is zeroed in place instead of being removed, so the array
                ' keeps its first slot.
                If i = 0 Then
                    PluralRunData(0).Real = 0
                    PluralRunData(0).Imag = 0
                ElseIf i > 0 Then
                    ' Every later live entry moves left by one over the removed slot, and the live
                    ' count drops by one.
                    LengthOld -= 1
                    While i < LengthOld

                        PluralRunData(i).Real = PluralRunData(i + 1).Real
                        PluralRunData(i).Imag = PluralRunData(i + 1).Imag
                        PluralRunData(i).Name = PluralRunData(i + 1).Name
                        i += 1
                    End While

                End If
            Next
            ' The array shrinks only if something was removed. For example, 5 entries with 2
            ' removed gives LengthOld 3 and ReDim Preserve(2).
            If LengthOld < PluralRunData.Length Then
                LengthOld -= 1
                ReDim Preserve PluralRunData(LengthOld)
            End If
            Exit Sub
        End If
        If History <> "" Then
            ' The statement is appended to the HistoryPlural file whenever History is non-empty.
            My.Computer.FileSystem.WriteAllText(HistoryPlural, vbCrLf & str, True)
        End If

        ' The first "=" separates the target name from the expression. With no "=", the result
        ' goes to "ans".
        Dim i2 As Integer = str.IndexOf("=")
        Dim Name As String
        Dim ExpressData As String
        Dim StrTemp As String
        ' Results are shown by default; a trailing ";" found below turns this off.
        IsDispConstant = True ''''在默认情况下需要显示

        If i2 = -1 Then
            Name = "ans"
            ' A statement that is only a function name opens that function's help instead of being
            ' evaluated.
            If keyTipPlural_.isFunKey(str) Then ''''如果是函数名称,则直接打开相关函数帮助
                OpenHelp(str)
                Exit Sub
            End If
            StrTemp = str

        ElseIf i2 = str.Length - 1 Then
            ' "x=" with nothing after the sign is ignored silently.
            Exit Sub
        Else '''有等于号的情况下
            Name = Mid(str, 1, i2)
            ' i, e, pi and inf are refused as names because the expression rewriting below treats
            ' them as constants.
            If Name = "i" Or Name = "e" Or Name = "pi" Or Name = "inf" Then
                '''禁止特殊的符号
                RichTextBox_express.AppendText(vbCrLf & "禁用的变量名称:" & Name & ",因为此名称是特殊的常量.")
                RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
                Exit Sub
            End If
            If keyTipPlural_.isFunKey(Name) Then '''禁止变量名称为运算符的情况
                RichTextBox_express.AppendText(vbCrLf & "禁用的变量名称:" & Name & ",因为此名称是程序内置的函数名.")
                RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
                Exit Sub
            End If
            '''使用正则表达式比较名称是否正确
            Dim Regs As New Regex("[a-z][a-z0-9_]*")
            ' IsMatch alone would accept "2x", because it finds "x" inside it. Comparing the match
            ' with the whole name makes the name follow [a-z][a-z0-9_]* from start to end.
            If Regs.IsMatch(Name) Then
                If Regs.Match(Name).Value = Name Then
                    ' Names made only of "sk" and digits, such as "sk01", are refused, again by
                    ' comparing the full match.
                    Regs = New Regex("sk[0-9]+")
                    If Regs.IsMatch(Name) Then
                        If Regs.Match(Name).Value = Name Then
                            '''禁用sk01这种key
                            RichTextBox_express.AppendText(vbCrLf & "禁用的变量名称!")
                            RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
                            Exit Sub
                        End If
                    End If
                    ' This takes everything after "=": for "a=3+4i", i2 is 1, so Mid(str, 3, 4)
                    ' gives "3+4i".
                    StrTemp = Mid(str, i2 + 2, str.Length - i2 - 1)
                Else
                    RichTextBox_express.AppendText(vbCrLf & "错误的变量名称!")
                    RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
                    Exit Sub
                End If
            Else
                RichTextBox_express.AppendText(vbCrLf & "错误的变量名称!")
                RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
                Exit Sub
            End If
        End If
        ' Trailing semicolons and spaces are stripped in any order, and any semicolon among them
        ' hides the result. "a;; " ends as "a" with display off.
        i2 = StrTemp.Length
        '''查找分号
        While i2 > 0
            If StrTemp.EndsWith(";") Then
                i2 -= 1
                IsDispConstant = False
                StrTemp = Mid(StrTemp, 1, i2)
            ElseIf StrTemp.EndsWith(" ") Then
                i2 -= 1
                StrTemp = Mid(StrTemp, 1, i2)
            Else
                Exit While
            End If
        End While
        If StrTemp = "" Then
            Exit Sub
        End If
        ' The × and ÷ signs become * and /, and π becomes "pi" so that the pi replacement below
        ' also catches it.
        ExpressData = StrTemp.Replace("×", "*").Replace("÷", "/")
        ExpressData = RegReplace(ExpressData, "\bπ\b", "pi")
        ' A number directly followed by "(" is handed to ReplaceData for rewriting.
        Dim regN As New Regex("\b[\d\.]+(?=\()") ''匹配数字后面接左括号或者i+左括号
        If regN.IsMatch(ExpressData) Then
            ExpressData = regN.Replace(ExpressData, AddressOf ReplaceData)
        End If
        ' A number or "(" directly after ")" is handed to ReplaceData2.
        regN = New Regex("(?<=\))([\d\.]+|\()") '匹配右括号后面接数字的情况
        If regN.IsMatch(ExpressData) Then
            ExpressData = regN.Replace(ExpressData, AddressOf ReplaceData2)
        End If
        ' A whole-word e, and pi just below, become fixed decimal literals before evaluation.
        regN = New Regex("\be\b")
        If regN.IsMatch(ExpressData) Then
            ExpressData = regN.Replace(ExpressData, AddressOf replaceE)
        End If
        regN = New Regex("\bpi\b")
        If regN.IsMatch(ExpressData) Then
            ExpressData = regN.Replace(ExpressData, AddressOf replacePi)
        End If
        '''预制复数表达式
        i2 = PluralRunData.Length
        ' PluralData is one slot longer than PluralRunData, and stored variable k is copied into
        ' slot k+1; slot 0 is left as the evaluator holds it.
        ReDim Run_Function.PluralData(i2)
        While i2 > 0
            Run_Function.PluralData(i2) = PluralRunData(i2 - 1)
            i2 -= 1
        End While
        ' The text "inf*i" is replaced by a variable "smsg" with an imaginary part of +infinity,
        ' placed in a new last slot after the copied variables.
        regN = New Regex("\binf\*i\b")
        If regN.IsMatch(ExpressData) Then
            i2 = PluralRunData.Length + 1
            ReDim Preserve Run_Function.PluralData(i2)
            Run_Function.PluralData(i2) = New Plural
            Run_Function.PluralData(i2).Name = "smsg"
            Run_Function.PluralData(i2).Imag = Double.PositiveInfinity
            ExpressData = regN.Replace(ExpressData, "smsg")
        End If

        Dim tempx, tempy As Double
        ' The evaluator returns the real and imaginary parts through tempx and tempy; a False
        ' result means the expression could not be parsed.
        If Not Run_Function.PluralRunMain(ExpressData, tempx, tempy) Then
            RichTextBox_express.AppendText(vbCrLf & "表达式有误!")
            RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
            Exit Sub
        End If


        ' A NaN in either part stops the statement before anything is stored, so no variable is
        ' ever assigned NaN.
        If Double.IsNaN(tempx) Or Double.IsNaN(tempy) Then
            RichTextBox_express.AppendText(vbCrLf & "计算出现非数字的情况,请注意检查表达式是否出现除0的情形")
            RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
            Exit Sub
        End If
        ' This searches for the target name so that an existing variable is overwritten, not
        ' duplicated.
        i2 = PluralRunData.Length - 1
        While i2 >= 0
            If Name = PluralRunData(i2).Name Then
                Exit While
            End If
            i2 -= 1
        End While
        ' A new name is appended and registered with keyTipPlural_ so that it can be offered as a
        ' completion.
        If i2 = -1 Then
            i2 = PluralRunData.Length
            ReDim Preserve PluralRunData(i2)
            PluralRunData(i2) = New Plural
            PluralRunData(i2).Name = Name
            keyTipPlural_.AddKey(Name, False)
        End If
        PluralRunData(i2).Real = tempx
        PluralRunData(i2).Imag = tempy
        '''存储结果
        If tempy = 0 Then
            If tempx = Double.PositiveInfinity Then
                Name &= " = inf"
            ElseIf tempx = Double.NegativeInfinity Then
                Name &= " = -inf"
            Else
                Name &= " = " & tempx.ToString
            End If
        ElseIf tempx = 0 Then
            If tempy = Double.PositiveInfinity Then
                Name &= " = inf*i"
            ElseIf tempy = Double.NegativeInfinity Then
                Name &= " = -inf*i"
            Else
                Name &= " = " & tempy.ToString & "i"
            End If
        Else
            ' A mixed result prints the real part, then the sign and the imaginary part. tempx=1,
            ' tempy=-2 gives "a = 1 - 2i", and infinities are written as inf.
            If tempx = Double.PositiveInfinity Then
                Name &= " = inf"
            ElseIf tempx = Double.NegativeInfinity Then
                Name &= " = -inf"
            Else
                Name &= " = " & tempx.ToString
            End If
            If tempy = Double.PositiveInfinity Then
                Name &= " + inf*i"
            ElseIf tempy = Double.NegativeInfinity Then
                Name &= " - inf*i"
            ElseIf tempy > 0 Then
                Name &= " + " & tempy.ToString & "i"
            Else
                Name &= " - " & (-tempy).ToString & "i"
            End If
        End If
        ' Only statements without a trailing ";" echo their result, but the caret always moves to
        ' the end.
        If IsDispConstant Then
            '''保持原始代码的显示
            RichTextBox_express.AppendText(vbCrLf & Name)
        End If
        RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
    End Sub
    ''' <summary>打开函数帮助</summary>
    Private Sub OpenHelp(ByVal f As String)
        ' Input aliases are mapped to help topic names. Any other name ending in "2" loses that
        ' last character before the lookup.
        If f = "lg" Then
            f = "log10"
        ElseIf f = "ln" Then
            f = "log"
        ElseIf f = "ei" Then
            f = "ExpIntegral"
        ElseIf f = "logintegral" Then
            f = "li"
        ElseIf f.EndsWith("2") Then
            f = Mid(f, 1, f.Length - 1)
        End If
        ' The help window copies this form's back colour and TopMost setting and opens the topic
        ' under the "算式解析" folder.
        Dim fh As New FormHelp
        fh.BackColor = Me.BackColor
        fh.TopMost = Me.TopMost
        fh.SetText = "算式解析\" & f
        fh.Show()

    End Sub
    ''' <summary>将e替换为2.718...</summary>
    Private Function replaceE(ByVal temp As Match) As String
        ' Used as a MatchEvaluator, so every match becomes the same literal whatever was matched.
        Return "2.71828182845905"
    End Function
    ''' <summary>将pi替换为圆周率3.14...</summary>
    Private Function replacePi(ByVal temp As Match) As String
        Return "3.14159265358979"
    End Function
    Private Sub 粘贴ToolStripMenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 粘贴ToolStripMenuItem12.Click
        ' The menu paste takes the same highlighted path as Ctrl+V.
        Paste_Rich(RichTextBox_express, Clipboard.GetText, True)
    End Sub
    Private Sub Paste_Rich(ByRef RichObj As RichTextBox, ByVal s As String, ByRef IsUp As Boolean)
        ' IsNoteOK stays false while text is being inserted and is raised again at the end.
        IsNoteOK = False
        ' Highlighting runs only when it is enabled and the pasted text is at most 10000
        ' characters; otherwise the text is inserted plainly.
        If IsHighlightF AndAlso s.Length <= 10000 Then

            ' The paste is first made in the helper box, using a copy of the RTF and selection, so
            ' the visible box changes only when the finished RTF is copied back.
            RichTextBox_HighlightFunction.Rtf = RichObj.Rtf
            RichTextBox_HighlightFunction.SelectionStart = RichObj.SelectionStart
            RichTextBox_HighlightFunction.SelectionLength = RichObj.SelectionLength
            RichTextBox_HighlightFunction.SelectedText = s

            Dim a, b, caretPos As Integer
            ' a is the line where the paste starts. b is the line holding the caret after
            ' insertion, which is the end of the pasted text.
            a = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichObj.SelectionStart)
            b = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_HighlightFunction.SelectionStart)
            ' The caret position is saved because replacing the RTF moves the caret.
            caretPos = RichTextBox_HighlightFunction.SelectionStart
            '''RichTextBox_HighlightFunction.SelectionStart 当然为最后一个位置
            If a >= 0 And b >= 0 And b < RichTextBox_HighlightFunction.Lines.Count And a <= b Then
                HighlitRichTextBox(RichTextBox_HighlightFunction, RichObj, a, b)
                ' The caret is put back at the end of the pasted text after the RTF copy.
                RichObj.SelectionStart = caretPos
            Else
                PopIsTrue = True
                '2012年2月18日里面进行值改动时,将触发事件应该禁止
                RichObj.SelectedText = s
                PopIsTrue = False
            End If
        Else
            PopIsTrue = True
            '2012年2月18日里面进行值改动时,将触发事件应该禁止
            RichObj.SelectedText = s
            PopIsTrue = False
        End If
        IsNoteOK = True
    End Sub
    ''' <summary>高亮文本</summary>
    Public Sub HighlitRichTextBox(ByRef obj As RichTextBox, ByRef objTo As RichTextBox, ByVal StartLine As Integer, ByVal EndLine As Integer)
        ' The alternatives match, in order: a "//" comment to the end of the line, a quoted string
        ' with no ";" or quote inside, an unclosed quote, and, case-insensitively, an identifier
        ' directly followed by "(".
        Dim regx As New Regex("//.*|""[^;""]*""|""[^;""]*|(?i)\b[a-z][a-z\d]*(?=\()")
        Dim str As String
        Dim i5 As Integer
        ' EndLine is clamped to the last existing line so that Lines() stays in range.
        If obj.Lines.Count <= EndLine Then
            EndLine = obj.Lines.Count - 1
        End If
        Try
            Dim m As Match
            While StartLine <= EndLine
                ' Each line is first reset to the base colour, so colours left from earlier text
                ' are cleared before the matches are painted.
                i5 = obj.GetFirstCharIndexFromLine(StartLine)
                str = obj.Lines(StartLine)
                obj.SelectionStart = i5 '起始位置
                obj.SelectionLength = str.Length '文本长度
                obj.SelectionColor = RichTextBox_math1.ForeColor '设置字体颜色
                For Each m In regx.Matches(str)
                    ' Match offsets are relative to the line, so the line's first character index
                    ' is added. The selection is made in RichTextBox_HighlightFunction, which is
                    ' the obj that Paste_Rich passes.
                    RichTextBox_HighlightFunction.SelectionStart = m.Index + i5
                    RichTextBox_HighlightFunction.SelectionLength = m.Length
                    ' Strings use HighlightC, comments use HighlightN, and function names use
                    ' HighlightF.
                    If m.Value.StartsWith(ChrW(34)) Then
                        RichTextBox_HighlightFunction.SelectionColor = HighlightC
                    ElseIf m.Value.StartsWith("//") Then
                        RichTextBox_HighlightFunction.SelectionColor = HighlightN
                    Else
                        RichTextBox_HighlightFunction.SelectionColor = HighlightF
                    End If                                  '设置文本的高亮颜色
                Next
                StartLine += 1
            End While
            ListBox1.Focus()
            PopIsTrue = True
            ' IsHighlightF is off while the RTF is copied back. A Paste_Rich run during DoEvents
            ' then inserts plain text instead of starting another highlight pass.
            IsHighlightF = False

            ' DoEvents runs on both sides of the RTF copy while PopIsTrue is raised.
            Application.DoEvents()
            objTo.Rtf = obj.Rtf
            Application.DoEvents()
            IsHighlightF = True
            PopIsTrue = False
        Catch ex As Exception
            ' If anything throws, only the plain text is copied, so the target keeps its content
            ' without the new colours.
            objTo.Text = obj.Text
            '''直接复制文本
        End Try
        objTo.Focus()
    End Sub
    Private Sub 复制ToolStripMenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem12.Click
        RichTextBox_express.Copy()
    End Sub

    Private Sub 剪切ToolStripMenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 剪切ToolStripMenuItem12.Click
        RichTextBox_express.Cut()
    End Sub

    Private Sub 全选ToolStripMenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 全选ToolStripMenuItem12.Click
        RichTextBox_express.SelectAll()
    End Sub

    Private Sub 清空ToolStripMenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 清空ToolStripMenuItem12.Click
        RichTextBox_express.Clear()
    End Sub

    Private Sub RichTextBox_express_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox_express.TextChanged
        ' The arrow label follows the y position of the end of the text plus ArrowTop, and it is
        ' kept from rising above RichTextBox3.
        Label_Jiantou.Top = RichTextBox_express.GetPositionFromCharIndex(RichTextBox_express.TextLength).Y + ArrowTop
        '高亮函数名
        If Label_Jiantou.Top < RichTextBox3.Top Then
            Label_Jiantou.Top = RichTextBox3.Top
        End If
        ListBox2.Hide()
        ' The completion list is hidden before HighlightFunction runs. The note is shown only if
        ' the list is still hidden afterwards.
        HighlightFunction(RichTextBox_express)
        PopIsTrue = False
        If Not ListBox2.Visible Then
            ShowNote(RichTextBox_express, False)
        Else
            RichTextBox_Note.Visible = False
        End If
    End Sub

    Private Sub RichTextBox_math1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox_math1.TextChanged
        ' This handler acts only when CommandLine_Row is -1.
        If CommandLine_Row = -1 Then
            Label_Jiantou.Top = RichTextBox_math1.GetPositionFromCharIndex(RichTextBox_math1.TextLength).Y + ArrowTop
            '将△标志移到表达式的后面,当前位置的Y坐标加上ArrowTop
            '高亮函数名
            If Label_Jiantou.Top < RichTextBox3.Top Then
                Label_Jiantou.Top = RichTextBox3.Top
            End If
            ' Pending messages are processed before the lists are hidden and highlighting is run.
            Application.DoEvents()
            ListBox1.Hide()
            ListBox_Command.Hide() '2011年7月28日 add
            HighlightFunction(RichTextBox_math1)
            PopIsTrue = False
            If Not ListBox1.Visible Then
                '''判断提示窗口是否显示
                ShowNote(RichTextBox_math1, True)
            Else
                '提示窗口已显示
                RichTextBox_Note.Visible = False
                ''隐藏提示窗口
            End If
        End If
    End Sub

    Private Sub Spline3(ByVal x As String, ByVal y As String, ByVal values As String)
        ' Each argument starts as a 1×1 matrix, so a plain number can be passed where a matrix
        ' variable is expected.
        Dim tx(,) As Double = {{0}}, ty(,) As Double = {{0}}, n(,) As Double = {{0}}, re As Double(,) = {{0}}
        Dim index As Integer
        ' A name that GetMathIndex does not know is parsed as a number with CDbl, and a parse
        ' failure reports which argument was wrong.
        index = GetMathIndex(x)
        If index = -1 Then
            Try
                tx(0, 0) = CDbl(x)
            Catch ex As Exception
                DispContant("第1个参数无法识别", False)
                Exit Sub
            End Try
        Else
            tx = Math1(index).K1
        End If
        index = GetMathIndex(y)
        If index = -1 Then
            ' A numeric y is accepted only when x is also a single value.
            If tx.Length <> 1 Then
                DispContant("第2个参数有误", False)
                Exit Sub
            End If
            Try
                ty(0, 0) = CDbl(y)
            Catch ex As Exception
                DispContant("第2个参数无法识别", False)
                Exit Sub
            End Try
        Else
            ' A matrix y must have the same element count and row count as x.
            If Not (tx.Length = Math1(index).K1.Length) Or Not (tx.GetLength(0) = Math1(index).m) Then
                DispContant("第1、2个参数不对应", False)
                Exit Sub
            End If
            ty = Math1(index).K1
        End If
        index = GetMathIndex(values)
        If index = -1 Then
            Try
                n(0, 0) = CDbl(values)
            Catch ex As Exception
                DispContant("第3个参数有误", False)
                Exit Sub
            End Try
        Else
            n = Math1(index).K1
        End If
        ' The third argument holds the points to evaluate; the interpolated values are shown as a
        ' matrix.
        re = Run_Function.InterpolationSpline(tx, ty, n)
        ShowMatrix(re, 0)
    End Sub
    Public Function Jordan(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        ' k must be square with order m, so a 3×3 matrix needs m=3.
        If m * m <> k.Length Then
            '矩阵必须为n阶方阵.
            Return 0
        End If
        Dim tp(,) As Double = {{0}}, a, b, i5 As Integer
        If Not Run_Function.Math_Matrix_EigenValue(k, m, 1000, 10, tp, False) Then
            '计算失败
            Return 0
        End If
        ' Int2 writes the eigenvalues back into k, with column 0 used as the real part and column
        ' 1 as the imaginary part.
        Int2(tp, m, k)
        '将数列规范化,形成标准的Jordan型矩阵.
        m -= 1
        ' Any non-zero imaginary part sets a to -1 and leaves the loop. Otherwise the loop ends
        ' with a at m+1, so a=-1 marks the complex case.
        For a = 0 To m
            If k(a, 1) <> 0 Then
                '''复数,直接打开矩阵
                a = -1
                Exit For
            End If
        Next
        ' In the complex case a diagonal matrix is built as text, with a zeros before row a's
        ' eigenvalue and m-a zeros after it. The function returns -1 and ret is not touched.
        If a = -1 Then
            Dim tempx As String = ""
            For a = 0 To m
                For b = a To 1 Step -1
                    tempx &= "0  "
                Next
                tempx &= k(a, 0).ToString
                If k(a, 1) > 0 Then
                    tempx &= "+" & k(a, 1).ToString & "i"
                ElseIf k(a, 1) < 0 Then
                    tempx &= k(a, 1).ToString & "i"
                End If
                For b = m - a To 1 Step -1
                    tempx &= "  0"
                Next
                If a < m Then
                    tempx &= vbCrLf
                End If
            Next
            tempx = "[" & tempx & "]"
            DispContant("原矩阵在复数域内的约当标准型 =" & vbCrLf & tempx, False)
            Return -1
        End If
        ' Each pass swaps k(a,0) with any smaller later value, using tp(0,0) as the temporary. The
        ' diagonal of ret is therefore filled in ascending order.
        ReDim ret(m, m)
        For a = 0 To m
            For b = a To m - 1
                If k(a, 0) > k(b + 1, 0) Then
                    tp(0, 0) = k(a, 0)
                    k(a, 0) = k(b + 1, 0)
                    k(b + 1, 0) = tp(0, 0)
                End If
            Next
            '从小到大排列
            ret(a, a) = k(a, 0)
        Next
        ' i5 is the start of the current run of equal diagonal values, and k(0,0) holds that
        ' value. When the value changes at a, ones are placed above the diagonal between the
        ' members of the run.
        i5 = -1
        For a = 0 To m
            If i5 = -1 Then
                k(0, 0) = ret(a, a)
                i5 = a
            ElseIf ret(a, a) <> k(0, 0) Then
                ' For the diagonal 2,2,3: at a=2 the value changes, and the loop from 0 to 0 sets
                ' ret(0,1)=1. The final loop then covers 2 to 1, which is empty, giving
                ' [[2,1,0],[0,2,0],[0,0,3]]. Values are compared for exact equality.
                For i5 = i5 To a - 2
                    ret(i5, i5 + 1) = 1
                Next
                i5 = a
                k(0, 0) = ret(a, a)
                '重新记住i5与k(0,0)
            End If
        Next
        ' This closes the last run, which the loop above never ends.
        For i5 = i5 To m - 1
            ret(i5, i5 + 1) = 1
        Next
        Return 1
        '转换成功
    End Function

    Private Sub TwoParamFun(ByVal a As String, ByVal x As String, ByVal tp As APIFunType_E) '''运行二比思函数
        Dim ma As Matrix = Nothing, mx As Matrix = Nothing
        ' Each argument is resolved with its position, 1 or 2, and the routine stops if either
        ' cannot be read.
        If Not GetMatrixFromVar(a, 1, ma) Or Not GetMatrixFromVar(x, 2, mx) Then
            Exit Sub
        End If
        Dim ret(,) As Double = {{0}}
        ' A single value on either side is broadcast, and the result takes the shape of the other
        ' operand.
        If ma.K1.Length = 1 Then
            ReDim ret(mx.K1.GetLength(0) - 1, mx.K1.Length \ mx.K1.GetLength(0) - 1)
        ElseIf mx.K1.Length = 1 Then
            ReDim ret(ma.K1.GetLength(0) - 1, ma.K1.Length \ ma.K1.GetLength(0) - 1)
        Else
            ' Two matrices must match in element count and row count.
            If Not (mx.K1.Length = ma.K1.Length) Or Not (mx.K1.GetLength(0) = ma.K1.GetLength(0)) Then
                DispContant("两个参数维度不一致", False)
                Exit Sub
            End If
            ReDim ret(mx.K1.GetLength(0) - 1, mx.K1.Length \ mx.K1.GetLength(0) - 1)
        End If

        ' The first element and element count of each operand, and the first element of ret, are
        ' passed along with the operation type tp.
        apiFun_calcFun2(ma.K1(0, 0), ma.K1.Length, mx.K1(0, 0), mx.K1.Length, ret(0, 0), tp)
        ShowMatrix(ret, 0)
    End Sub

    Private Sub distributionFun(ByVal x As String, num As String, ByVal tp As CalFunType_E)
        Dim ma As Matrix = Nothing, mb As Matrix = Nothing
        If Not GetMatrixFromVar(x, 1, ma) OrElse Not GetMatrixFromVar(num, 2, mb) Then
            Exit Sub
        End If
        If mb.K1.Length <> 1 Then
            DispContant("第2个参数必须为一个值", False)
            Exit Sub
        End If
        ' The count must be within 1e-16 of an integer and at least 0.98, which in practice means
        ' an integer of 1 or more.
        If Math.Abs(Math.Round(mb.K1(0, 0)) - mb.K1(0, 0)) > 1.0E-16 Or mb.K1(0, 0) < 0.98 Then
            DispContant("第2个参数必须为正整数", False)
            Exit Sub
        End If
        Dim ret(,) As Double = {{0}}
        Dim num2 As Integer = CInt(mb.K1(0, 0))
        ' The column count is element count divided by row count, and both values are then used as
        ' upper bounds for ReDim.
        Dim rowOrg = ma.K1.GetLength(0), colOrg = (ma.K1.Length \ ma.K1.GetLength(0)) - 1
        rowOrg -= 1
        ReDim ret(rowOrg, colOrg)
        If tp = ModuleFun.CalFunType_E.Studis_E Then
            For r = 0 To rowOrg
                For c = 0 To colOrg
                    ' The Student case applies Tdis to each element with the given count.
                    ret(r, c) = Run_Function.Tdis(ma.K1(r, c), num2)
                Next
            Next
        ElseIf tp = ModuleFun.CalFunType_E.X2Dis_E Then
            ' The chi-square case evaluates math_igamma(k/2, x/2) for each element and gives 0 for
            ' any x of 0 or less.
            Dim num3 As Double = num2 * 0.5
            For r = 0 To rowOrg
                For c = 0 To colOrg
                    If ma.K1(r, c) <= 0 Then
                        ' not support x <= 0
                        ret(r, c) = 0
                    Else
                        ret(r, c) = math_igamma(num3, ma.K1(r, c) / 2)
                    End If
                Next
            Next
        ElseIf tp = ModuleFun.CalFunType_E.PoissonDistribution_E Then
            ' The Poisson case uses 1 - math_igamma(num+1, x) for each element, so the count is
            ' raised by one first.
            num2 += 1 '''泊松函数与伽玛函数之间的套接
            For r = 0 To rowOrg
                For c = 0 To colOrg
                    ret(r, c) = 1 - math_igamma(num2, ma.K1(r, c))
                Next
            Next
        End If
        ShowMatrix(ret, 0) ''显示矩阵
    End Sub
End Class
