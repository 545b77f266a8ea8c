' Parses, evaluates and displays what the user types into the calculator form. Global hotkeys run
' stored code. Names, 1-based array elements and literals are turned into doubles by looking them
' up in the matrix, symbol and object tables (Math1, SymValue_, ObjVar_). Powers of negative bases
' are computed for odd-denominator exponents, and each integral expression is rewritten into a
' call to a generated SKIntegral function whose source piles up in IntegralCodeReturn. Command
' history feeds a popup list, and DispContant appends output and colours it. Matrix, symbol and
' plural declaration blocks and matrix literals are parsed into those tables, reporting bad input
' through DispContant.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Runs the code bound to a registered hotkey, then always passes the message on to the base
    ''' handler.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Const WM_HOTKEY As Integer = &H312
        ' hostKeyIsRun_ stays True while bound code runs, so a hotkey arriving during that run is
        ' ignored rather than nested.
        If m.Msg = WM_HOTKEY And Not hostKeyIsRun_ Then
            ' hostKey_ is keyed by LParam, which for WM_HOTKEY packs the modifier flags in the low
            ' word and the virtual-key code in the high word.
            Dim id As Integer = m.LParam.ToInt32
            If hostKey_.ContainsKey(id) Then
                hostKeyIsRun_ = True
                RunProgromCode(hostKey_(id).Value.Value, Nothing)
                RichTextBox_math1.AppendText(vbCrLf)
                hostKeyIsRun_ = False
            End If
        End If
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Shows obj under the given name as entry 0 of Names, then puts the caret at the end of the
    ''' output box and brings the form forward.
    ''' </summary>
    Public Sub SaveObject(name As String, ByRef obj As Object)
        Names(0) = name
        ShowObject(obj, 0)
        RichTextBox_math1.AppendText(vbCrLf)
        RichTextBox_math1.SelectionLength = 0
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        Me.Show()
        RichTextBox_math1.Focus()
    End Sub
    ''' <summary>
    ''' Same lookup as the two-argument overload, but on failure it reports an error. The message
    ''' names the argument position k when k is nonzero, otherwise the text itself.
    ''' </summary>
    Private Function GetValueFromStr(ByVal a As String, ByVal k As Integer, ByRef ret As Double) As Boolean
        If GetValueFromStr(a, ret) = False Then
            If k <> 0 Then
                DispContant(("第" + k.ToString) & "个参数有误", False)
            Else
                DispContant(("参数" + a) & "有误", False)
            End If
            GetValueFromStr = False
        Else
            GetValueFromStr = True
        End If
    End Function
    ''' <summary>
    ''' Resolves a in this order: an element name(index), a matrix name (its first element), a
    ''' symbol (its first stored value parsed as a double), a value-type object variable, then a
    ''' numeric literal.
    ''' </summary>
    Private Function GetValueFromStr(ByVal a As String, ByRef ret As Double) As Boolean
        Dim s As String
        Dim ss As String
        Dim vr As Integer
        vr = a.IndexOf("(")
        If vr <> -1 Then
            '数组
            s = Mid(a, 1, vr)
            ' vr is the 0-based position of "(", so Mid starting at vr + 2 begins just after it.
            ' The last ")" found next ends the index, so nested forms such as a(b(2)) are
            ' evaluated recursively.
            ss = Mid(a, vr + 2, a.Length - vr - 1)
            vr = InStrRev(ss, ")")
            If vr < 1 Then
                Return False
            End If
            ss = Mid(ss, 1, vr - 1)
            vr = GetMathIndex(s)
            If vr = -1 Then
                Return False
            End If
            If GetValueFromStr(ss, ret) = False Then
                Return False
            End If
            Dim elementNo As Integer
            ' The index is 1-based over all K1.Length elements in row-major order, with cc columns
            ' per row. Assigning the Double to an Integer rounds it.
            elementNo = ret
            If elementNo < 1 Or elementNo > Math1(vr).K1.Length Then
                Return False
            End If

            Dim cc As Integer
            cc = Math1(vr).K1.Length \ Math1(vr).m
            Dim k1 As Integer
            Dim k2 As Integer
            ' Integer assignment rounds the quotient, and the branches below correct for rounding
            ' up or down. With cc = 3 and element 5, 5/3 rounds to 2 and temp = 6 > 5, giving row
            ' 1, column 5 + 3 - 6 - 1 = 1. Element 4 rounds to 1, temp = 3, giving row 1, column
            ' 0.
            k1 = elementNo / cc
            Dim temp As Integer
            Dim dd As Integer
            temp = k1 * cc
            If temp = elementNo Then
                k1 -= 1
                dd = cc - 1
            ElseIf temp < elementNo Then
                dd = elementNo - temp - 1
            Else
                k1 -= 1
                dd = elementNo + cc - temp - 1
            End If
            ret = Math1(vr).K1(k1, dd)
            Return True
        Else
            vr = GetMathIndex(a)
            If vr <> -1 Then
                ret = Math1(vr).K1(0, 0)
            Else
                vr = GetSymIndex(a)
                If vr <> -1 Then
                    Return Double.TryParse(SymValue_(vr).ArryValue(0), ret)
                Else
                    vr = GetObjIndex(a)
                    If vr <> -1 Then
                        If ObjVar_(vr).Value.GetType.IsValueType Then
                            ret = ObjVar_(vr).Value
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return Double.TryParse(a, ret)
                    End If
                End If

            End If

        End If
        Return True
    End Function
    ''' <summary>
    ''' Real power that also gives real results for a negative base when y is (nearly) a fraction
    ''' with an odd denominator. Otherwise it returns NaN. A zero base gives 1, 0 or +Infinity for
    ''' zero, positive and negative y.
    ''' </summary>
    Public Function MyPow(ByVal x As Double, ByVal y As Double) As Double
        Const EPS As Double = 1.0E-14
        '  不用再去调用算阶乘等计算值，误差大
        If (x > 0) Then
            MyPow = Math.Pow(x, y)
        Else
            If (x < 0) Then
                If (Math.Abs(y) < EPS) Then
                    MyPow = 1.0#
                ElseIf (y < 0) Then
                    ' A negative exponent is turned into the reciprocal of the positive power, so
                    ' the rational test below only ever sees y > 0.
                    MyPow = 1 / MyPow(x, -y)
                ElseIf (y > 1.0E+16) Then
                    MyPow = Math.Pow(x, y)
                Else
                    Dim t As Short
                    Dim fac As Double
                    Dim tem As Double
                    Dim ktem As Long
                    Dim k As Long
                    '  ---------初步判断负数乘方的精确答案是否存在段----------------
                    If (y >= 1.0#) Then
                        k = CLng(Fix(y))
                        ' An exponent within EPS above an integer k is treated as exactly k, so
                        ' Math.Pow handles the sign itself.
                        If (y - k < EPS) Then
                            MyPow = Math.Pow(x, k)
                            Exit Function
                        End If
                    End If
                    ' PowCall returns -1 for an odd numerator (negative result), 1 for an even
                    ' numerator (positive result), and 0 when y is not such a fraction.
                    t = PowCall(y)
                    If (t = 0) Then
                        MyPow = Double.NaN
                    Else
                        ' y is halved until its reciprocal has an odd denominator, and that value and
                        ' its reciprocal must classify the same way. For y = 1/3, both
                        ' PowCall(1/3) and PowCall(3) return -1, so MyPow(-8, 1/3) = -(8^(1/3)) =
                        ' -2.
                        tem = y
                        While PowCall(1 / tem) = 0
                            tem /= 2
                        End While
                        ' Any halving forces a positive sign. For MyPow(-8, 2/3), PowCall(1.5) is
                        ' 0, so tem halves to 1/3; t becomes 1, and the result is 8^(2/3) = 4.
                        If tem <> y Then t = 1
                        If PowCall(1 / tem) <> PowCall(tem) Then
                            MyPow = Double.NaN
                        Else
                            fac = Math.Pow(-x, y)
                            If t = 1 Then
                                MyPow = fac
                            Else
                                MyPow = -fac
                            End If
                        End If
                    End If

                End If
            Else
                If (y = 0) Then
                    MyPow = 1
                Else
                    If (y > 0) Then
                        MyPow = 0
                    Else
                        MyPow = Double.PositiveInfinity
                    End If

                End If

            End If
        End If
    End Function
    ''' <summary>
    ''' Writes y as p/k over 10^12 and reduces it by the gcd from Euclid's loop. It then checks
    ''' whether y is within 1e-11 of p over an odd number: first 2*(k\2)+1, then that minus 2. For y
    ''' = 3 the reduced fraction is 3/1, k\2 = 0, and 3/1 matches, with p odd giving -1. For y =
    ''' 0.5, 1/2 fails against both 1/3 and 1/1, giving 0.
    ''' </summary>
    Private Function PowCall(ByVal y As Double) As Short
        Dim p As Long
        Dim k As Long
        Dim n As Long
        Dim m As Long
        Dim tem As Long
        k = 1000000000000
        p = y * k
        Dim i As Long, j As Long
        i = k
        j = p
        tem = i Mod j
        While (tem <> 0)
            i = j
            j = tem
            tem = i Mod j
        End While
        If (j <> 1) Then
            k \= j
            p \= j
        End If
        k \= 2

        ' k can only be -1 after the decrement below when k\2 was 0; that denominator is skipped.
        If (k <> -1) Then
            If (Math.Abs(p * 1.0# / (k + k + 1) - y) < 0.00000000001) Then
                If (p Mod 2 = 1) Then
                    PowCall = -1
                Else
                    PowCall = 1
                End If

                Exit Function
            End If

        End If
        k -= 1
        If (k <> -1) Then
            If (Math.Abs(p * 1.0# / (k + k + 1) - y) < 0.00000000001) Then
                If (p Mod 2 = 1) Then
                    PowCall = -1
                Else
                    PowCall = 1
                End If

                Exit Function
            End If

        End If
        PowCall = 0
    End Function
    ''' <summary>
    ''' MatchEvaluator for one integral expression; the text it returns replaces the match. It drops
    ''' the first nine characters and the last one, rewrites any inner integrals first, and gives
    ''' this one a fresh SKIntegral&lt;n&gt; name. Its generated source is appended to
    ''' IntegralCodeReturn, so callers read that field only after the Replace finishes.
    ''' </summary>
    Public Function IntegralFunctionReplace(ByVal temp As System.Text.RegularExpressions.Match) As String
        Dim fun As String
        fun = temp.Value
        fun = Mid(fun, 10, fun.Length - 10)
        ' Recursion numbers inner integrals before the outer one, so their generated functions
        ' appear earlier in IntegralCodeReturn.
        fun = Reg_Integral_0.Replace(fun, AddressOf IntegralFunctionReplace)
        Dim Var0() As String
        Var0 = IntegralFunctionReplace_Var(fun)
        Dim ma As Object
        Dim a As String, b As String, fun_ As String
        Dim f As String, s1 As String, s2 As String
        Dim k As Integer

        Dim ret(2) As String
        k = 0
        ' Matches fill ret in order: the first becomes @fs, the second @a and the third @b in the
        ' template.
        For Each i As System.Text.RegularExpressions.Match In Reg_Integral_2.Matches(fun)
            ret(k) = i.Value
            k += 1
        Next
        IntergalIndex += 1
        a = "SKIntegral" + IntergalIndex.ToString
        fun_ = ""
        b = ""
        s1 = ""
        s2 = ""
        ' With no free variables Split yields one empty entry, and the function takes no
        ' parameters.
        If Var0(0) = "" Then
            a = a + "()"
            fun = a
        Else
            ' Variables are emitted in reverse order. For {x, y} the call is SKIntegral3(y,x) and
            ' the declaration SKIntegral3(ByVal y As Double,ByVal x As Double). Both lists then
            ' get a trailing comma for the template's @s1 and @s2 slots.
            k = Var0.Length - 1
            While k > 0
                fun_ = fun_ + Var0(k) + ","
                s1 = s1 + "ByVal " + Var0(k) + " As Double,"
                k = k - 1
            End While
            fun_ = fun_ + Var0(0)
            s1 = s1 + "ByVal " + Var0(0) + " As Double"
            fun = a + "(" + fun_ + ")"
            a = a + "(" + s1 + ")"
            fun_ = fun_ + ","
            s1 = s1 + ","
        End If

        f = IntegralCode.Replace("@fun", a).Replace("@a", ret(1)).Replace("@b", ret(2)).Replace("@fs", ret(0))
        f = f.Replace("@s2", s1).Replace("@s1", fun_)
        IntegralCodeReturn += f + vbCrLf
        Return fun


    End Function
    ''' <summary>
    ''' Returns the distinct variable names in f. After the two regex rewrites, names are separated
    ''' by commas, and one leading and one trailing comma are trimmed.
    ''' </summary>
    Public Function IntegralFunctionReplace_Var(ByVal f As String) As String()
        Dim a As String
        Dim b() As String
        Dim n As Integer, k As Integer, i As Integer
        a = Reg_Integral_4.Replace(f, ",")
        a = Reg_Integral_8.Replace(a, ",")
        If a.EndsWith(",") Then
            a = Mid(a, 1, a.Length - 1)
        End If
        If a.StartsWith(",") Then
            a = Mid(a, 2, a.Length - 1)
        End If
        b = a.Split(",")
        n = b.Length

        k = 0
        ' In-place duplicate removal: a duplicate at i is overwritten by the last live entry, and
        ' i is checked again without advancing. {x, y, x, z} becomes {x, y, z}. Order is not kept.
        While k < n
            i = k + 1
            While i < n
                If b(k) = b(i) Then
                    n -= 1
                    b(i) = b(n)
                Else
                    i += 1
                End If
            End While
            k += 1
        End While
        ' n counts live entries, so the array is cut to indices 0..n-1 only when something was
        ' removed.
        If n <> b.Length Then
            n -= 1
            ReDim Preserve b(n)
        End If
        Return b
    End Function
    ''' <summary>
    ''' Collapses runs of commas, trims one comma at each end, and returns every Reg_Integral_2
    ''' match in order. With no match the array is empty.
    ''' </summary>
    Public Function IntergalArry(ByVal f As String) As String()
        Dim a() As String
        Dim b As String
        Dim i As Integer
        Dim ma As System.Text.RegularExpressions.Match
        b = RegReplace(f, ",{2,}", ",")
        If b.EndsWith(",") Then
            b = Mid(b, 1, b.Length - 1)
        End If
        If b.StartsWith(",") Then
            b = Mid(b, 2, b.Length - 1)
        End If
        ReDim a(Reg_Integral_2.Matches(b).Count - 1)
        i = 0
        For Each ma In Reg_Integral_2.Matches(b)
            a(i) = ma.Value
            i += 1
        Next
        Return a
    End Function
    ''' <summary>
    ''' Locates the source of a user-defined function and rewrites f into a call expression. If f
    ''' names a symbol, the symbol's first value is used as the name or path. The return value is
    ''' the function's code, or "" when nothing is found or when f becomes the file's text itself.
    ''' </summary>
    Public Function SymFunction(ByRef f As String, ByRef var As String(), ByRef var0 As String) As String
        Dim vr As Integer
        Dim fun As String
        vr = GetSymIndex(f)
        If vr <> -1 Then
            f = SymValue_(vr).ArryValue(0)
        End If
        '小写
        f = f.ToLower
        fun = ""
        ' An existing file that contains a Public/Private ... As declaration supplies code. The
        ' call name is then the file name without extension, with var joined by commas, or var0
        ' when var is Nothing.
        If My.Computer.FileSystem.FileExists(f) Then
            '直接读取
            fun = My.Computer.FileSystem.ReadAllText(f)
            Dim rep As Regex
            rep = New Regex("(?i)(Public|Private) .+As")
            '不带定函数名
            If rep.IsMatch(fun) Then
                Dim temp As IO.FileInfo
                temp = My.Computer.FileSystem.GetFileInfo(f)
                f = Mid(temp.Name, 1, temp.Name.Length - temp.Extension.Length)
                If var Is Nothing Then
                    f = f + "(" + var0 + ")"
                    Return fun
                Else
                    f = f + "("
                    For vr = 0 To var.Length - 2
                        f = f + var(vr) + ","
                    Next
                    f = f + var(var.Length - 1) + ")"
                End If
                Return fun
            Else
                ' A file without such a declaration is taken as an expression: its text replaces f
                ' and no code is returned.
                f = fun
                Return ""

            End If
        Else
            ' Otherwise f is looked up under DefineFunction\VBNET in the application folder,
            ' trying .vb before .txt. When neither exists, f is left lowercased and "" is
            ' returned.
            fun = ApplicationDirectoryName + "DefineFunction\VBNET\" + f
            '找到函数代码
            If My.Computer.FileSystem.FileExists(fun + ".vb") Then
                fun = fun + ".vb"
            ElseIf My.Computer.FileSystem.FileExists(fun + ".txt") Then
                fun = fun + ".txt"
            Else
                Return ""
            End If
            If var Is Nothing Then
                f = f + "(" + var0 + ")"
            Else
                f = f + "("
                For vr = 0 To var.Length - 2
                    f = f + var(vr) + ","
                Next
                f = f + var(var.Length - 1) + ")"
            End If
            fun = My.Computer.FileSystem.ReadAllText(fun, System.Text.Encoding.Default)
            Return fun
        End If
    End Function

    Private Sub LoadCommandLine()
        '载入文件
        Dim temp As String
        Dim rep As Regex
        Dim k As Integer
        Dim CommandLine1() As String
        ' Loads history from the History file into CommandLine: text after // is dropped, runs of
        ' line feeds become one separator, and a CR left by CRLF endings is trimmed.
        If My.Computer.FileSystem.FileExists(History) Then
            temp = My.Computer.FileSystem.ReadAllText(History, System.Text.Encoding.UTF8)
            rep = New Regex("//.*")
            temp = rep.Replace(temp, "")
            rep = New Regex("\n+")
            temp = rep.Replace(temp, "$")
            CommandLine1 = temp.Split("$")
            ' Starting at Length - 99 and stopping before the last piece keeps at most the 98
            ' newest lines. The last piece is the text after the final line break.
            k = CommandLine1.Length - 99
            If k < 0 Then k = 0
            While k < CommandLine1.Length - 1
                If CommandLine1(k).EndsWith(vbCr) Then
                    CommandLine1(k) = Mid(CommandLine1(k), 1, CommandLine1(k).Length - 1)
                End If
                If CommandLine1(k) <> "" Then CommandLine.Add(CommandLine1(k))
                k += 1
            End While

        End If
    End Sub
    ''' <summary>
    ''' Only single-line entries up to 200 characters go into the history.
    ''' </summary>
    Private Sub AddCommandLine(ByRef s As String)
        If s.Length > 200 Then Exit Sub
        If s.IndexOf(vbLf) <> -1 Then Exit Sub
        CommandLine.Add(s)
    End Sub
    Private Sub PopCommandLine()
        ' CommandLine_Row other than -1 means the history popup is already open for a line.
        If CommandLine.Count = 0 Or RichTextBox_Note.Visible = True Or ListBox1.Visible Or CommandLine_Row <> -1 Then
            Exit Sub
        End If
        Const maxK As Integer = 66
        ' An empty box has no Lines entry, so a space is inserted before Lines(CommandLine_Row) is
        ' read.
        If RichTextBox_math1.Text = "" Then
            RichTextBox_math1.Text = " "
        End If
        Dim k As Integer
        CommandLine_Row = RichTextBox_math1.GetLineFromCharIndex(RichTextBox_math1.SelectionStart)
        ListBox_Command.Items.Clear()
        ' The first item is the current line. Up to 66 history entries follow, newest first.
        ListBox_Command.Items.Add(RichTextBox_math1.Lines(CommandLine_Row))
        k = 0
        Dim p As Integer
        p = CommandLine.Count
        While p >= 1 And k < maxK
            p -= 1
            k += 1
            ListBox_Command.Items.Add(CommandLine(p))

        End While
        ListBox_Command.Visible = True

        Dim x As Point
        Dim y As Integer
        x = RichTextBox_math1.GetPositionFromCharIndex(RichTextBox_math1.GetFirstCharIndexFromLine(CommandLine_Row))
        x.X += 30
        ListBox_Command.Left = x.X
        ' The wanted height fits every item plus 16 pixels, and is clamped to the room left above
        ' or below the line, but never below one item.
        y = ListBox_Command.Items.Count * ListBox_Command.ItemHeight + 16

        ' A line in the lower half opens the list above it, otherwise below it. For example, with
        ' 67 items of height 12 and the line at Y = 300 in a 500-high box, the height is clamped
        ' to 292 and the top becomes 300 - 294 + 40 = 46.
        If x.Y >= RichTextBox_math1.Height / 2 Then

            k = x.Y - 8
            If y > k Then
                y = k
                If y < ListBox_Command.ItemHeight + 2 Then y = ListBox_Command.ItemHeight + 2
            End If
            x.Y -= (y + 2)
        Else
            k = RichTextBox_math1.Height - x.Y - 8
            If y > k Then
                y = k
                If y < ListBox_Command.ItemHeight + 2 Then y = ListBox_Command.ItemHeight + 2
            End If
            x.Y = x.Y + RichTextBox_math1.Font.Height + 2
        End If


        ListBox_Command.Top = x.Y + 40

        ListBox_Command.Height = y
        ListBox_Command.Show()
        ListBox_Command.BringToFront()
        ListBox_Command.Focus()

    End Sub

    ''' <summary>
    ''' Builds a background for obj. Each row is filled with the colour of column 1 in bit, sampled
    ''' from 4 pixels below the button's Top downward. Once past bit's last row, that last row is
    ''' reused.
    ''' </summary>
    Public Sub SetButtonBack(ByRef bit As Bitmap, ByRef obj As Button)
        Dim srcY As Integer, k As Integer
        Dim a1 As Integer = obj.Width
        Dim b1 As Integer = obj.Height
        Dim bitmap1 As Bitmap
        bitmap1 = New Bitmap(a1, b1)
        Dim c As Color
        a1 = a1 - 1
        b1 = b1 - 1

        srcY = obj.Top + 4
        For s = 0 To b1
            If srcY >= bit.Height Then srcY -= 1
            c = bit.GetPixel(1, srcY)
            srcY += 1
            For k = 0 To a1
                bitmap1.SetPixel(k, s, c)
            Next

        Next
        obj.BackgroundImage = bitmap1
    End Sub

    ''' <summary>
    ''' When IsUseCov is set, full-width characters are turned into half-width ones, so later
    ''' regexes and parsing see plain ASCII forms.
    ''' </summary>
    Public Function StrConvSK(ByVal s As String) As String
        If IsUseCov Then
            StrConvSK = StrConv(s, VbStrConv.Narrow)
        Else
            StrConvSK = s
        End If
    End Function
    ''' <summary>
    ''' Records Contant in LastContant every time, but appends it to the output box only when
    ''' IsDispConstant or ignoreFlag is set. PopIsTrue is True only while this runs.
    ''' </summary>
    Public Sub DispContant(ByVal Contant As String, Optional ByVal ignoreFlag As Boolean = False)

        PopIsTrue = True
        IsNoteOK = False
        LastContant = Contant
        If IsDispConstant Or ignoreFlag Then

            ' The text is appended and then coloured in place (function names, quoted text and //
            ' comments); output over 10000 characters is left plain. Colouring in place keeps the
            ' box's text intact where an RTF round trip would not (Mono).
            ' One append for the line break and the text (see 显示矩阵).
            Dim st As Integer = RichTextBox_math1.TextLength + vbCrLf.Length
            RichTextBox_math1.AppendText(vbCrLf & Contant)
            ' The appended text takes the box's colour, not that of the run it follows.
            RichTextBox_math1.SelectionStart = st
            RichTextBox_math1.SelectionLength = RichTextBox_math1.TextLength - st
            RichTextBox_math1.SelectionColor = RichTextBox_math1.ForeColor
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            RichTextBox_math1.SelectionLength = 0
            If IsHighlightF = True AndAlso Contant.Length <= 10000 Then
                ' Regex alternation takes the leftmost match, so a // comment swallows names after
                ' it, and quoted text wins over names inside it. In sin(x) // note, "sin" gets
                ' HighlightF and "// note" gets HighlightN. An unclosed quote colours up to the
                ' next ; or quote.
                Dim regx As New Regex("//.*|""[^;""]*""|""[^;""]*|(?i)\b[a-z][a-z\d]*(?=\()")
                For Each m As Match In regx.Matches(Contant)
                    RichTextBox_math1.SelectionStart = st + m.Index
                    RichTextBox_math1.SelectionLength = m.Length
                    If m.Value.StartsWith(ChrW(34)) Then
                        RichTextBox_math1.SelectionColor = HighlightC
                    ElseIf m.Value.StartsWith("//") Then
                        RichTextBox_math1.SelectionColor = HighlightN
                    Else
                        RichTextBox_math1.SelectionColor = HighlightF
                    End If
                Next
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                RichTextBox_math1.SelectionLength = 0
            End If
        End If
        PopIsTrue = False
    End Sub

    '读取矩阵变量
    Public Sub ReadMatrixVariable(ByVal str As String)
        ' Input is narrowed, lowercased and stripped of comments. π becomes pi before pi and e are
        ' replaced by their numeric text, so all three end up as numbers.
        str = StrConvSK(str)
        str = str.ToLower

        str = RegReplace(str, "//.*", "")
        str = RegReplace(str, "\bπ\b", "pi")
        str = RegReplace(str, "\be\b", Math.E.ToString)
        str = RegReplace(str, "\bpi\b", Math.PI.ToString)

        Dim Reg_Matrix As Regex = New Regex("(?<=matrix{)[^}]+(?=})")
        Dim Reg_Arry As Regex = New Regex(" *\n *")
        str = Reg_Arry.Replace(str, vbCrLf)
        Reg_Arry = New Regex(" +")
        str = Reg_Arry.Replace(str, " ")
        ' Only the first matrix{...} block is read. Each name = [ ... ] inside becomes text with
        ' commas between values and semicolons between rows, passed to SymToMatrix_.
        If Reg_Matrix.IsMatch(str) Then
            Dim m As System.Text.RegularExpressions.Match
            Dim s As String
            Dim a As String
            Dim b As String
            Dim k As Integer
            s = Reg_Matrix.Match(str).Value
            Reg_Arry = New Regex("[a-z][\da-z_]* *\= *\[[^\]]+\]")
            For Each m In Reg_Arry.Matches(s)
                a = m.Value
                k = a.IndexOf("=")
                b = Mid(a, 1, k).Replace(" ", "")
                ' k is the 1-based position just after "[", and the length stops before the
                ' closing "]". So [1 2 / 3 4] on two lines becomes 1,2;3,4.
                k = a.IndexOf("[") + 2
                a = Mid(a, k, a.Length - k)

                While a.IndexOf("  ") > -1
                    a = a.Replace("  ", " ")
                End While
                a = a.Replace(" ", ",").Replace(vbCrLf, ";")
                a = a.Replace(vbCr, "")
                a = a.Replace(",;", ";")
                a = Run_Function.Trim_(a)
                SymToMatrix_(a, b)
            Next

        End If
        Dim Reg_symbol As Regex = New Regex("(?<=symbol{)[^}]+(?=})")

        ' Each name = value line in the first symbol{...} block adds the trimmed value to that
        ' symbol's list. Repeated names accumulate values, and lookups such as GetValueFromStr use
        ' the first.
        If Reg_symbol.IsMatch(str) Then
            Dim m As System.Text.RegularExpressions.Match
            Dim s As String
            Dim a As String
            Dim b As String
            Dim k As Integer
            s = Reg_symbol.Match(str).Value
            Reg_Arry = New Regex("[a-z][\da-z_]* *\=.+")
            For Each m In Reg_Arry.Matches(s)
                a = m.Value
                k = a.IndexOf("=")
                b = Mid(a, 1, k).Replace(" ", "")
                a = Mid(a, k + 2, a.Length - k - 1)

                a = Run_Function.Trim_(a)

                k = SymIndex(b)
                SymValue_(k).ArryValue.Add(a)

            Next
        End If

        Dim Reg_plural As Regex = New Regex("(?<=plural{)[^}]+(?=})")
        If Reg_plural.IsMatch(str) Then
            Dim m As System.Text.RegularExpressions.Match
            Dim s As String
            Dim a As String
            Dim b As String
            Dim k As Integer
            s = Reg_plural.Match(str).Value
            Reg_Arry = New Regex("[a-z][\da-z_]* *\=.+")
            For Each m In Reg_Arry.Matches(s)
                a = m.Value
                k = a.IndexOf("=")
                b = Mid(a, 1, k).Replace(" ", "")
                ' i, pi and e are never assigned here. Each other name = value is passed to
                ' RunPluralCode as name=value; with spaces removed.
                If b <> "i" And b <> "pi" And b <> "e" Then
                    a = ((Mid(a, k + 2, a.Length - k - 1).Replace(" ", "")) & ";")
                    RunPluralCode(b & "=" & a)
                End If

            Next
        End If

    End Sub


    ''' <summary>
    ''' Builds one matrix from a literal whose items are numbers, inf, -inf or existing matrix
    ''' names, placed side by side within a row and stacked across rows. The result is passed to
    ''' ShowMatrix once for each entry in Names. Any conversion failure ends in the Catch with an
    ''' error message.
    ''' </summary>
    Private Sub GetMatrix(ByVal comment As String, ByVal name_ As String)
        Dim i As Integer, j As Integer, k As Integer
        Dim kk As Integer, kn As Integer
        Dim g As Integer, h As Integer
        Dim ksig As Integer, m As Integer
        Dim hh() As String
        Dim gg() As String
        Dim m1(,) As Double, m2(,) As Double
        comment = StrConvSK(comment)
        While comment.IndexOf("  ") <> -1
            comment = comment.Replace("  ", " ")
        End While

        While comment.IndexOf(";;") <> -1
            comment = comment.Replace(";;", ";")
        End While
        comment = comment.Replace(" ,", ",")
        comment = comment.Replace(", ", ",")
        ' After normalising, rows are split on ";" (line breaks included) and items on ","
        ' (remaining single spaces become commas).
        comment = comment.Replace(vbLf, ";")
        comment = comment.Replace("; ", ";")
        comment = comment.Replace(" ;", ";")
        Try
            If comment.EndsWith(" ") Then
                comment = Mid(comment, 1, comment.Length - 1)
            End If
            If comment.EndsWith(";") Then
                comment = Mid(comment, 1, comment.Length - 1)
            End If
            If comment.StartsWith(";") Then
                comment = Mid(comment, 2, comment.Length - 1)
            End If
            If comment.StartsWith(" ") Then
                comment = Mid(comment, 2, comment.Length - 1)
            End If
            comment = comment.Replace(" ", ",")
            kk = 0
            kn = 0
            h = 0
            g = 0
            hh = comment.Split(";")
            ReDim m1(0, 0)
            gg = hh(0).Split(",")
            i = GetMathIndex(gg(0))
            '判断
            If i = -1 Then
                If gg(0) = "inf" Then
                    m1(0, 0) = Double.PositiveInfinity
                ElseIf gg(0) = "-inf" Then
                    m1(0, 0) = Double.NegativeInfinity
                Else
                    m1(0, 0) = CDbl(gg(0))
                End If

                kn = 1
            Else
                kn = Math1(i).m
            End If
            kk = 0
            ' m1(0, 0) is only scratch here. Each conversion checks that a token is numeric before
            ' m2 is sized. kk becomes the column count of row 0, where a matrix contributes
            ' K1.Length \ kn columns.
            For j = 0 To gg.Length - 1
                i = GetMathIndex(gg(j))
                If i = -1 Then
                    If kn > 1 Then
                        m1(0, 0) = CDbl("")
                    End If

                    If gg(j) = "inf" Then
                        m1(0, 0) = Double.PositiveInfinity
                    ElseIf gg(j) = "-inf" Then
                        m1(0, 0) = Double.NegativeInfinity
                    Else
                        m1(0, 0) = CDbl(gg(j))
                    End If
                    kk += 1
                Else
                    If kn <> Math1(i).m Then
                        DispContant("矩阵变量维数有误")
                        Exit Sub
                    End If
                    kk += Math1(i).K1.Length \ kn
                End If
            Next
            ' Every row must have the same column count as row 0, and g sums the row heights. For
            ' a 2x2 matrix A, A,A;1,2,3,4 gives heights 2 + 1 and 4 columns, so m2 is 3x4.
            For n = 0 To hh.Length - 1
                gg = hh(n).Split(",")
                h = 0
                k = GetMathIndex(gg(0))
                If k = -1 Then
                    kn = 1
                    If gg(0) = "inf" Then
                        m1(0, 0) = Double.PositiveInfinity
                    ElseIf gg(0) = "-inf" Then
                        m1(0, 0) = Double.NegativeInfinity
                    Else
                        m1(0, 0) = CDbl(gg(0))
                    End If

                Else
                    kn = Math1(k).m
                End If

                For i = 0 To gg.Length - 1
                    k = GetMathIndex(gg(i))
                    If k = -1 Then
                        If kn > 1 Then
                            m1(0, 0) = CDbl("")
                        End If
                        If gg(i) = "inf" Then
                            m1(0, 0) = Double.PositiveInfinity
                        ElseIf gg(i) = "-inf" Then
                            m1(0, 0) = Double.NegativeInfinity
                        Else
                            m1(0, 0) = CDbl(gg(i))
                        End If
                        h += 1
                    Else
                        If kn <> Math1(k).m Then
                            'error
                            m1(0, 0) = CDbl("")
                        End If
                        h += Math1(k).K1.Length \ kn
                    End If
                Next

                If kk <> h Then
                    DispContant("矩阵变量维数有误")
                    Exit Sub
                End If
                g += kn

            Next
            g -= 1
            kk -= 1
            ReDim m2(g, kk)
            g = 0
            ' Numbers are written at (g, kk); a matrix is copied through m1 as a block at row
            ' offset g and column offset kk. g then advances by the height of the row's last item,
            ' which the checks above make equal for all items in a row.
            For n = 0 To hh.Length - 1
                gg = hh(n).Split(",")
                kk = 0
                For i = 0 To gg.Length - 1
                    k = GetMathIndex(gg(i))
                    If k = -1 Then

                        If gg(i) = "inf" Then
                            m2(g, kk) = Double.PositiveInfinity
                        ElseIf gg(i) = "-inf" Then
                            m2(g, kk) = Double.NegativeInfinity
                        Else
                            m2(g, kk) = CDbl(gg(i))
                        End If


                        ksig = 1
                        kk += 1
                    Else
                        '检测object是否相同
                        kn = Math1(k).m
                        ksig = kn
                        Math1(k).GetK(m1)
                        h = m1.Length \ kn
                        '赋值
                        For j = 0 To kn - 1
                            For r = 0 To h - 1
                                m2(g + j, r + kk) = m1(j, r)
                            Next
                        Next
                        kk += h
                    End If
                Next
                g += ksig
            Next


            For k = 0 To Names.Length - 1
                ShowMatrix(m2, k)
            Next
        Catch ex As Exception
            DispContant(("错误的数据:" + ex.Message))
        End Try
    End Sub
End Class
