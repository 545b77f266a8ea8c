Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The command line of the main window: Enter in RichTextBox_math1 runs the line under the caret.
''' A line is an assignment "name = rhs" / "[n1,n2] = rhs" or a bare rhs (result in ans). The rhs
''' is a matrix literal [1,2;3,4] (获得矩阵), a quoted text (a symbol variable), a command
''' name(args) (命令2补充 routes it by its first letter to Case_a..Case_z), a variable name (shown),
''' or an expression of matrices and numbers (+ - * / \ ^ .* ./ .^ ' and functions).
''' </summary>
Partial Public Class FormNumber

    Private Class CmdError
        Inherits Exception
        Public Sub New(msg As String)
            MyBase.New(msg)
        End Sub
    End Class

    Private tmpCount_ As Integer = 0

#Region "按键"
    Private Sub RichTextBox_math1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles RichTextBox_math1.KeyDown
        IsNoteOK = True
        If e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.None Then
            e.SuppressKeyPress = True
            e.Handled = True
            swallowEnter_ = True
            RunCaretLine(e)
        ElseIf e.KeyCode = Keys.Up AndAlso e.Modifiers = Keys.Control Then
            e.SuppressKeyPress = True
            PopCommandLine()
        ElseIf e.KeyCode = Keys.V AndAlso e.Modifiers = Keys.Control Then
            Paste_Rich(RichTextBox_math1, Clipboard.GetText, False)
            e.SuppressKeyPress = True
        ElseIf (e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up) AndAlso ListBox1.Visible Then
            e.SuppressKeyPress = True
            ListBox1.SelectedIndex = If(e.KeyCode = Keys.Down, 0, ListBox1.Items.Count - 1)
            ListBox1.Focus()
        ElseIf e.KeyCode = Keys.F1 Then
            ToolStripComboBox_Type.SelectedIndex = If(ToolStripComboBox_Type.SelectedIndex = 1, 0, 1)
        ElseIf e.KeyCode = Keys.Escape Then
            RichTextBox_Note.Hide()
            ListBox1.Hide()
        End If
    End Sub

    ''' <summary>Set by Enter: the key's own line break is not typed (Mono passes it on despite SuppressKeyPress).</summary>
    Private swallowEnter_ As Boolean = False

    Private Sub RichTextBox_math1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles RichTextBox_math1.KeyPress
        If swallowEnter_ AndAlso (e.KeyChar = ChrW(13) OrElse e.KeyChar = ChrW(10)) Then e.Handled = True
        swallowEnter_ = False
    End Sub

    ''' <summary>Runs the text of the caret's line (what Enter does) and leaves the caret on a new last line.</summary>
    Public Sub RunCaretLine(Optional ByVal e As KeyEventArgs = Nothing)
        RichTextBox_Note.Hide()
        ListBox1.Hide()
        ' The text's own line that holds the caret: GetLineFromCharIndex counts wrapped lines.
        Dim lines() As String = RichTextBox_math1.Text.Replace(vbCr, "").Split(ChrW(10))
        Dim row As Integer = RichTextBox_math1.Text.Substring(0, Math.Min(RichTextBox_math1.SelectionStart, RichTextBox_math1.TextLength)).Split(ChrW(10)).Length - 1
        Dim line As String = ""
        If lines.Length > 0 AndAlso row >= 0 AndAlso row < lines.Length Then line = lines(row)
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        RichTextBox_math1.SelectionLength = 0
        ' a line run again from above is copied down to the end first
        If row < lines.Length - 1 AndAlso line.Trim <> "" Then
            DispContant(line, True)
        End If
        If e Is Nothing Then e = New KeyEventArgs(Keys.Enter)
        Try
            RunCommandLine(line, e)
        Catch ex As Exception
            DispContant("运行出错:" & ex.Message, True)
        End Try
        If Not RichTextBox_math1.IsDisposed Then
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            RichTextBox_math1.ScrollToCaret()
        End If
    End Sub
#End Region

#Region "命令行"
    ''' <summary>Runs one command line (see the class summary). e is passed on to the command handlers.</summary>
    Public Sub RunCommandLine(ByVal line As String, ByRef e As KeyEventArgs)
        If line Is Nothing Then Exit Sub
        line = StrConvSK(line).Replace(vbTab, " ").Trim
        line = StripComment(line)
        If line = "" Then Exit Sub
        ' Several statements on one line: "a=1; b=a+1" runs both, the first without showing its result.
        Dim parts As List(Of String) = SplitStatements(line)
        If parts.Count > 1 Then
            For k As Integer = 0 To parts.Count - 1
                Dim st As String = parts(k).Trim
                If st = "" Then Continue For
                RunCommandLine(If(k < parts.Count - 1, st & ";", st), e)
            Next
            Exit Sub
        End If
        IsDispConstant = True
        While line.EndsWith(";")
            IsDispConstant = False
            line = line.Substring(0, line.Length - 1).TrimEnd
        End While
        If line = "" Then IsDispConstant = True : Exit Sub
        AddCommandLine(line)
        If History <> "" Then
            Try
                My.Computer.FileSystem.WriteAllText(History, vbCrLf & line, True, Encoding.UTF8)
            Catch ex As Exception
            End Try
        End If
        line = LowerOutsideQuotes(line)
        Try
            RunCommandLine_Call(line, e)
        Catch ex As CmdError
            DispContant(ex.Message, True)
        Finally
            IsDispConstant = True
        End Try
    End Sub

    Private Sub RunCommandLine_Call(ByVal line As String, ByRef e As KeyEventArgs)
        If line = "clc" Then
            RichTextBox_math1.Clear()
            Exit Sub
        End If
        Dim eq As Integer = FindAssign(line)
        Dim lhs As String = "", rhs As String = line
        If eq >= 0 Then
            lhs = line.Substring(0, eq).Replace(" ", "")
            rhs = line.Substring(eq + 1).Trim
            If lhs = "" Then Throw New CmdError("=前面没有给变量赋值")
            If rhs = "" Then Throw New CmdError("=后面没有内容")
        End If

        ' element assignment a(i,j) = v
        Dim mEl As Match = Regex.Match(lhs, "^([a-z][a-z0-9_]*)\((.+)\)$")
        If mEl.Success Then
            AssignElement(mEl.Groups(1).Value, mEl.Groups(2).Value, rhs)
            Exit Sub
        End If

        If lhs <> "" Then
            If lhs.StartsWith("[") AndAlso lhs.EndsWith("]") Then
                Names = lhs.Substring(1, lhs.Length - 2).Split(","c)
            Else
                Names = New String() {lhs}
            End If
            For Each nm As String In Names
                If Not NameIsApply(nm) Then Exit Sub
            Next
        Else
            Names = New String() {"ans"}
        End If

        ' matrix literal: [1,2;3,4] or [1 2
        ' 3 4] (numbers and variables)
        If rhs.StartsWith("[") AndAlso rhs.EndsWith("]") AndAlso rhs.IndexOf("["c, 1) = -1 AndAlso Regex.IsMatch(rhs, "^\[[\s\d\.eE,;+\-a-z_]*\]$") AndAlso Not Regex.IsMatch(rhs, "[a-z_]\w*\s*\(") AndAlso IsPlainMatrixLiteral(rhs) Then
            获得矩阵(If(lhs = "", "", lhs & "=") & rhs, e)
            Exit Sub
        End If

        ' quoted text → symbol variable
        If rhs.Length >= 2 AndAlso rhs.StartsWith("""") AndAlso rhs.EndsWith("""") AndAlso rhs.IndexOf(""""c, 1) = rhs.Length - 1 Then
            Dim si As Integer = SymIndex(Names(0))
            SymValue_(si).ArryValue.Add(rhs.Substring(1, rhs.Length - 2))
            If IsDispConstant Then DispSyms(si)
            Exit Sub
        End If

        ' bare variable name
        If Regex.IsMatch(rhs, "^[a-z_][a-z0-9_]*$") Then
            If ShowOrCopyVariable(rhs, lhs) Then Exit Sub
            If rhs = "pi" OrElse rhs = "e" OrElse rhs = "inf" OrElse rhs = "nan" Then
                ShowMatrix(EvalMatrix(rhs), 0)
                Exit Sub
            End If
            If lhs = "" Then
                ' a command without arguments (clc, clear, who, ...)
                Dim nm As String = "ans"
                命令2补充(rhs, "", nm, e)
                Exit Sub
            End If
            Throw New CmdError(If(keyTipMatrix_.isFunKey(rhs), "变量无法识别", "变量无法识别:" & rhs))
        End If

        ' one command call name(args) whose arguments are plain names, numbers or quoted text
        Dim mc As Match = Regex.Match(rhs, "^([a-z_][a-z0-9_]*)\((.*)\)$", RegexOptions.Singleline)
        If mc.Success AndAlso Balanced(mc.Groups(2).Value) Then
            Dim fname As String = mc.Groups(1).Value
            Dim args As String = mc.Groups(2).Value
            If GetMathIndex(fname) = -1 AndAlso Not IsBuiltinFunction(fname) Then
                Dim plain As String = PlainArguments(args)
                If plain IsNot Nothing Then
                    ' one matrix argument: the decompositions and matrix commands of Run_Call_OneVar
                    If plain <> "" AndAlso plain.IndexOf(","c) = -1 AndAlso RunOneMatrixCommand(fname, plain) Then Exit Sub
                    ' user functions (DefineFunction folder), then the command router
                    If plain <> "" AndAlso RunDefineFunctions(Names(0), fname, SplitArgs(plain).ToArray, e) Then Exit Sub
                    Dim nm As String = Names(0)
                    命令2补充(fname, plain, nm, e)
                    Exit Sub
                End If
            End If
        End If

        ' expression
        ShowMatrix(EvalMatrix(rhs), 0)
    End Sub

    ''' <summary>
    ''' Runs a one-matrix command of Run_Call_OneVar (lu, qr, inv, transpose, trace, rank, ...) on the
    ''' matrix variable v; False when the command is not one of them (or v is no matrix).
    ''' </summary>
    Private Function RunOneMatrixCommand(ByVal fname As String, ByVal v As String) As Boolean
        Dim vi As Integer = GetMathIndex(v)
        If vi = -1 Then Return False
        Dim arry1(,) As Double = CType(Math1(vi).K1.Clone, Double(,))
        Dim arry2(,) As Double = New Double(0, 0) {}
        Dim ret(,) As Double = New Double(0, 0) {}
        Dim n As Integer = 0, j As Integer = 0, i As Integer = 0
        Dim ok As Boolean
        Try
            ok = Run_Call_OneVar(arry1, arry2, n, j, i, vi, fname, vi, ret)
        Catch ex As Exception
            DispContant(fname & ":" & ex.Message, False)
            Return True
        End Try
        If j = -10 Then Return False
        If ok AndAlso ret IsNot Nothing Then ShowMatrix(ret, 0)
        Return True
    End Function

    ''' <summary>Shows a variable (no lhs) or copies it to lhs. False when name is no variable.</summary>
    Private Function ShowOrCopyVariable(ByVal name As String, ByVal lhs As String) As Boolean
        Dim i As Integer = GetMathIndex(name)
        If i <> -1 Then
            If lhs = "" Then
                If IsDispConstant Then 显示矩阵(Math1(i).K1, Math1(i).K1.GetLength(0), i)
            Else
                ShowMatrix(CType(Math1(i).K1.Clone, Double(,)), 0)
            End If
            Return True
        End If
        i = GetSymIndex(name)
        If i <> -1 Then
            If lhs = "" OrElse lhs = name Then
                DispSyms(i)
            Else
                Dim vals As New ArrayList(CType(SymValue_(i), ClassSym).ArryValue)
                Dim j As Integer = SymIndex(Names(0))
                SymValue_(j).ArryValue = vals
                If IsDispConstant Then DispSyms(j)
            End If
            Return True
        End If
        i = GetObjIndex(name)
        If i <> -1 Then
            If lhs = "" OrElse lhs = name Then
                DispObj(i, True)
            Else
                Dim v As Object = ObjVar_(i).Value
                Dim j As Integer = ObjIndex(Names(0))
                ObjVar_(j).Value = v
                If IsDispConstant Then DispObj(j, True)
            End If
            Return True
        End If
        Return False
    End Function

    Private Sub AssignElement(ByVal name As String, ByVal idx As String, ByVal rhs As String)
        Dim i As Integer = GetMathIndex(name)
        If i = -1 Then Throw New CmdError("矩阵变量不存在:" & name)
        Dim v(,) As Double = EvalMatrix(rhs)
        If v.Length <> 1 Then Throw New CmdError("只能给矩阵元素赋一个数值")
        Dim parts As List(Of String) = SplitArgs(idx)
        Dim k(,) As Double = Math1(i).K1
        Dim r As Integer = k.GetLength(0), c As Integer = k.GetLength(1)
        Dim ri, ci As Integer
        If parts.Count = 1 Then
            Dim li As Integer = ScalarIndex(parts(0))
            If li < 1 Then Throw New CmdError("索引有误")
            If li > k.Length Then
                If r = 1 OrElse k.Length = 1 Then
                    ri = 1 : ci = li
                ElseIf c = 1 Then
                    ri = li : ci = 1
                Else
                    Throw New CmdError("索引有误")
                End If
            Else
                ri = (li - 1) \ c + 1 : ci = (li - 1) Mod c + 1
            End If
        ElseIf parts.Count = 2 Then
            ri = ScalarIndex(parts(0)) : ci = ScalarIndex(parts(1))
            If ri < 1 OrElse ci < 1 Then Throw New CmdError("索引有误")
        Else
            Throw New CmdError("矩阵变量:" & name & "是二维变量.")
        End If
        If ri > r OrElse ci > c Then
            ' grow the matrix, filling with zeros
            Dim nk(Math.Max(r, ri) - 1, Math.Max(c, ci) - 1) As Double
            For a As Integer = 0 To r - 1
                For b As Integer = 0 To c - 1
                    nk(a, b) = k(a, b)
                Next
            Next
            k = nk
        Else
            k = CType(k.Clone, Double(,))
        End If
        k(ri - 1, ci - 1) = v(0, 0)
        Names = New String() {name}
        ShowMatrix(k, 0)
    End Sub

    Private Function ScalarIndex(ByVal s As String) As Integer
        Dim v(,) As Double = EvalMatrix(s)
        If v.Length <> 1 OrElse v(0, 0) <> Math.Floor(v(0, 0)) Then Throw New CmdError("错误的数字索引:" & s)
        Return CInt(v(0, 0))
    End Function
#End Region

#Region "文本处理"
    Private Shared Function StripComment(ByVal s As String) As String
        Dim q As Boolean = False
        For i As Integer = 0 To s.Length - 2
            If s(i) = """"c Then q = Not q
            If Not q AndAlso s(i) = "/"c AndAlso s(i + 1) = "/"c Then Return s.Substring(0, i).Trim
        Next
        Return s.Trim
    End Function

    Private Shared Function LowerOutsideQuotes(ByVal s As String) As String
        Dim sb As New StringBuilder(s.Length)
        Dim q As Boolean = False
        For Each ch As Char In s
            If ch = """"c Then q = Not q
            sb.Append(If(q, ch, Char.ToLowerInvariant(ch)))
        Next
        Return sb.ToString
    End Function

    ''' <summary>Position of the assignment "=" (not ==, &lt;=, &gt;=, ~=, != and not inside brackets or quotes), or -1.</summary>
    Private Shared Function FindAssign(ByVal s As String) As Integer
        Dim depth As Integer = 0
        Dim q As Boolean = False
        For i As Integer = 0 To s.Length - 1
            Dim ch As Char = s(i)
            If ch = """"c Then q = Not q
            If q Then Continue For
            Select Case ch
                Case "("c, "["c, "{"c : depth += 1
                Case ")"c, "]"c, "}"c : depth -= 1
                Case "="c
                    If depth <> 0 Then Continue For
                    If i + 1 < s.Length AndAlso s(i + 1) = "="c Then Return -1
                    If i > 0 AndAlso "<>=~!".IndexOf(s(i - 1)) >= 0 Then Return -1
                    Return i
            End Select
        Next
        Return -1
    End Function

    Private Shared Function Balanced(ByVal s As String) As Boolean
        Dim d As Integer = 0
        Dim q As Boolean = False
        For Each ch As Char In s
            If ch = """"c Then q = Not q
            If q Then Continue For
            If ch = "("c OrElse ch = "["c Then d += 1
            If ch = ")"c OrElse ch = "]"c Then d -= 1
            If d < 0 Then Return False
        Next
        Return d = 0 AndAlso Not q
    End Function

    ''' <summary>Splits a line at the ";" that stand outside brackets and quotes (a trailing ";" stays with its statement).</summary>
    Private Shared Function SplitStatements(ByVal s As String) As List(Of String)
        Dim l As New List(Of String)
        Dim d As Integer = 0, st As Integer = 0
        Dim q As Boolean = False
        For i As Integer = 0 To s.Length - 1
            Dim ch As Char = s(i)
            If ch = """"c Then q = Not q
            If q Then Continue For
            If ch = "("c OrElse ch = "["c OrElse ch = "{"c Then d += 1
            If ch = ")"c OrElse ch = "]"c OrElse ch = "}"c Then d -= 1
            If ch = ";"c AndAlso d = 0 AndAlso s.Substring(i + 1).Trim <> "" Then
                l.Add(s.Substring(st, i - st))
                st = i + 1
            End If
        Next
        l.Add(s.Substring(st))
        Return l
    End Function

    ''' <summary>Splits at top-level commas.</summary>
    Private Shared Function SplitArgs(ByVal s As String) As List(Of String)
        Dim l As New List(Of String)
        Dim d As Integer = 0, st As Integer = 0
        Dim q As Boolean = False
        For i As Integer = 0 To s.Length - 1
            Dim ch As Char = s(i)
            If ch = """"c Then q = Not q
            If q Then Continue For
            If ch = "("c OrElse ch = "["c Then d += 1
            If ch = ")"c OrElse ch = "]"c Then d -= 1
            If ch = ","c AndAlso d = 0 Then
                l.Add(s.Substring(st, i - st).Trim)
                st = i + 1
            End If
        Next
        l.Add(s.Substring(st).Trim)
        Return l
    End Function

    ''' <summary>
    ''' The argument text for 命令2补充 when every argument is a name, a number, a comparison
    ''' operator or quoted text; an argument that is an expression is evaluated first into a
    ''' temporary matrix variable. Nothing when an argument cannot be evaluated.
    ''' </summary>
    Private Function PlainArguments(ByVal args As String) As String
        If args.Trim = "" Then Return ""
        Dim parts As List(Of String) = SplitArgs(args)
        Dim outp As New List(Of String)
        ' every value first: EvalMatrix deletes the temporaries when it ends
        Dim vals As New Dictionary(Of Integer, Double(,))
        For Each p As String In parts
            If p = "" OrElse Regex.IsMatch(p, "^(""[^""]*""|[<>=]+|-?[a-z\d\._]*)$") Then
                outp.Add(p)
            Else
                Try
                    vals(outp.Count) = EvalMatrix(p)
                Catch ex As CmdError
                    Return Nothing
                End Try
                outp.Add("")
            End If
        Next
        For Each kv As KeyValuePair(Of Integer, Double(,)) In vals
            outp(kv.Key) = NewTempMatrix(kv.Value)
        Next
        Return String.Join(",", outp)
    End Function

    Private Function NewTempMatrix(ByRef v(,) As Double) As String
        tmpCount_ += 1
        Dim nm As String = "sk_t" & tmpCount_.ToString
        Dim i As Integer = MathIndex(nm)
        Math1(i).m = v.GetLength(0)
        Math1(i).K1 = v
        keyTipMatrix_.DeleteKey(nm)
        Return nm
    End Function

    Private Sub DeleteTemps()
        For i As Integer = Math1.Length - 1 To 1 Step -1
            If Math1(i) IsNot Nothing AndAlso Math1(i).Name IsNot Nothing AndAlso Math1(i).Name.StartsWith("sk_t") Then DeleteMath(i)
        Next
    End Sub

    ''' <summary>True when [..] holds only numbers, inf and variable names separated by , ; space or line breaks.</summary>
    Private Function IsPlainMatrixLiteral(ByVal s As String) As Boolean
        Dim body As String = s.Substring(1, s.Length - 2)
        For Each tok As String In Regex.Split(body, "[\s,;]+")
            If tok = "" Then Continue For
            Dim d As Double
            If Double.TryParse(tok, d) Then Continue For
            If tok = "inf" OrElse tok = "-inf" Then Continue For
            If GetMathIndex(tok) <> -1 Then Continue For
            Return False
        Next
        Return True
    End Function
#End Region

#Region "矩阵表达式"
    Private Shared ReadOnly BuiltinFunctions As New HashSet(Of String) From {
        "sin", "cos", "tan", "cot", "sec", "csc", "asin", "acos", "atan", "sinh", "cosh", "tanh",
        "exp", "log", "ln", "lg", "log10", "log2", "sqrt", "abs", "sign", "floor", "ceil", "ceiling",
        "round", "fix", "inv", "det", "trace", "trans", "transpose", "sum", "mean", "max", "min",
        "size", "numel", "length", "mod", "pow", "atan2", "factorial", "real", "eye", "zeros", "ones"}

    Private Shared Function IsBuiltinFunction(ByVal n As String) As Boolean
        Return BuiltinFunctions.Contains(n) AndAlso n <> "eye" AndAlso n <> "zeros" AndAlso n <> "ones"
    End Function

    ''' <summary>Evaluates an expression of matrices and numbers.</summary>
    Public Function EvalMatrix(ByVal expr As String) As Double(,)
        Dim t As ClassMatrix.ExprNode
        Try
            t = ClassMatrix.ExprNode.Parse(BracketSpacesToCommas(expr), True)
        Catch ex As Exception
            Throw New CmdError("表达式有误:" & expr)
        End Try
        Try
            Return EvalNode(t)
        Finally
            DeleteTemps()
        End Try
    End Function

    Private Shared Function BracketSpacesToCommas(ByVal s As String) As String
        ' inside [...] a run of spaces (or a line break) separates elements / rows
        Dim sb As New StringBuilder
        Dim d As Integer = 0
        For i As Integer = 0 To s.Length - 1
            Dim ch As Char = s(i)
            If ch = "["c Then d += 1
            If ch = "]"c Then d -= 1
            If d > 0 AndAlso (ch = vbLf OrElse ch = vbCr) Then
                sb.Append(";"c) : Continue For
            End If
            If d > 0 AndAlso ch = " "c Then
                ' a space between two operands becomes a comma
                Dim prev As Char = If(sb.Length > 0, sb(sb.Length - 1), " "c)
                Dim j As Integer = i
                While j < s.Length AndAlso s(j) = " "c
                    j += 1
                End While
                Dim nxt As Char = If(j < s.Length, s(j), " "c)
                If (Char.IsLetterOrDigit(prev) OrElse prev = ")"c OrElse prev = "]"c OrElse prev = "'"c OrElse prev = "."c) AndAlso
                   (Char.IsLetterOrDigit(nxt) OrElse nxt = "("c OrElse nxt = "["c OrElse nxt = "."c OrElse (nxt = "-"c AndAlso j + 1 < s.Length AndAlso s(j + 1) <> " "c)) Then
                    sb.Append(","c)
                End If
                Continue For
            End If
            sb.Append(ch)
        Next
        Return sb.ToString
    End Function

    Private Function EvalNode(ByVal n As ClassMatrix.ExprNode) As Double(,)
        Select Case n.Kind
            Case "n"c
                Return New Double(0, 0) {{n.Value}}
            Case "v"c
                Return VarValue(n.Name)
            Case "m"c
                Return EvalLiteral(n)
            Case "o"c
                Dim a(,) As Double = EvalNode(n.Args(0))
                If n.Name = "neg" Then Return Elementwise(a, Function(x) -x)
                If n.Name = "'" Then
                    Dim t(,) As Double = Nothing
                    Run_Function.Math_Matrix_T(a, t)
                    Return t
                End If
                Dim b(,) As Double = EvalNode(n.Args(1))
                Select Case n.Name
                    Case "+" : Return Broadcast(a, b, Function(x, y) x + y)
                    Case "-" : Return Broadcast(a, b, Function(x, y) x - y)
                    Case ".*" : Return Broadcast(a, b, Function(x, y) x * y)
                    Case "./" : Return Broadcast(a, b, Function(x, y) x / y)
                    Case ".^" : Return Broadcast(a, b, Function(x, y) MyPow(x, y))
                    Case "%" : Return Broadcast(a, b, Function(x, y) x - y * Math.Floor(x / y))
                    Case "*"
                        If a.Length = 1 OrElse b.Length = 1 Then Return Broadcast(a, b, Function(x, y) x * y)
                        Dim r(,) As Double = Nothing
                        If Not Run_Function.Math_Matrix_Mul(a, b, a.GetLength(1), r) Then
                            Throw New CmdError("矩阵维数不匹配:" & a.GetLength(0) & "×" & a.GetLength(1) & " * " & b.GetLength(0) & "×" & b.GetLength(1))
                        End If
                        Return r
                    Case "/"
                        If b.Length = 1 Then Return Broadcast(a, b, Function(x, y) x / y)
                        ' a / b = a·inv(b) = (bᵀ \ aᵀ)ᵀ
                        Dim at(,) As Double = Nothing, bt(,) As Double = Nothing, xt(,) As Double = Nothing
                        Run_Function.Math_Matrix_T(a, at) : Run_Function.Math_Matrix_T(b, bt)
                        Run_Function.Math_Matrix_T(LeftDivide(bt, at), xt)
                        Return xt
                    Case "\"
                        If a.Length = 1 Then Return Broadcast(b, a, Function(x, y) x / y)
                        Return LeftDivide(a, b)
                    Case "^"
                        If a.Length = 1 AndAlso b.Length = 1 Then Return New Double(0, 0) {{MyPow(a(0, 0), b(0, 0))}}
                        If b.Length = 1 Then Return MatrixPower(a, b(0, 0))
                        Throw New CmdError("矩阵的幂只接受数值指数")
                End Select
                Throw New CmdError("不支持的运算:" & n.Name)
            Case "f"c
                Return EvalFunction(n)
        End Select
        Throw New CmdError("表达式有误")
    End Function

    Private Function VarValue(ByVal name As String) As Double(,)
        Select Case name
            Case "pi" : If GetMathIndex("pi") = -1 Then Return New Double(0, 0) {{Math.PI}}
            Case "e" : If GetMathIndex("e") = -1 Then Return New Double(0, 0) {{Math.E}}
            Case "inf" : Return New Double(0, 0) {{Double.PositiveInfinity}}
            Case "nan" : Return New Double(0, 0) {{Double.NaN}}
        End Select
        Dim i As Integer = GetMathIndex(name)
        If i <> -1 Then Return CType(Math1(i).K1.Clone, Double(,))
        i = GetSymIndex(name)
        Dim d As Double
        If i <> -1 AndAlso SymValue_(i).ArryValue.Count > 0 AndAlso Double.TryParse(CStr(SymValue_(i).ArryValue(0)), d) Then Return New Double(0, 0) {{d}}
        i = GetObjIndex(name)
        If i <> -1 AndAlso ObjVar_(i).Value IsNot Nothing AndAlso ObjVar_(i).Value.GetType.IsValueType Then
            Try
                Return New Double(0, 0) {{CDbl(ObjVar_(i).Value)}}
            Catch ex As Exception
            End Try
        End If
        Throw New CmdError(If(keyTipMatrix_.isFunKey(name), "变量无法识别:" & name & "是函数名", "变量无法识别:" & name))
    End Function

    Private Function EvalLiteral(ByVal n As ClassMatrix.ExprNode) As Double(,)
        Dim rows As New List(Of Double(,))
        For Each rowNode As ClassMatrix.ExprNode In n.Args
            Dim row(,) As Double = Nothing
            For Each el As ClassMatrix.ExprNode In rowNode.Args
                Dim v(,) As Double = EvalNode(el)
                If row Is Nothing Then
                    row = v
                Else
                    If v.GetLength(0) <> row.GetLength(0) Then Throw New CmdError("矩阵变量维数有误")
                    Dim nr(row.GetLength(0) - 1, row.GetLength(1) + v.GetLength(1) - 1) As Double
                    For i As Integer = 0 To row.GetLength(0) - 1
                        For j As Integer = 0 To row.GetLength(1) - 1
                            nr(i, j) = row(i, j)
                        Next
                        For j As Integer = 0 To v.GetLength(1) - 1
                            nr(i, row.GetLength(1) + j) = v(i, j)
                        Next
                    Next
                    row = nr
                End If
            Next
            If row IsNot Nothing Then rows.Add(row)
        Next
        If rows.Count = 0 Then Return New Double(0, 0) {}
        Dim cols As Integer = rows(0).GetLength(1)
        Dim total As Integer = 0
        For Each r As Double(,) In rows
            If r.GetLength(1) <> cols Then Throw New CmdError("矩阵各行的列数不一致")
            total += r.GetLength(0)
        Next
        Dim res(total - 1, cols - 1) As Double
        Dim off As Integer = 0
        For Each r As Double(,) In rows
            For i As Integer = 0 To r.GetLength(0) - 1
                For j As Integer = 0 To cols - 1
                    res(off + i, j) = r(i, j)
                Next
            Next
            off += r.GetLength(0)
        Next
        Return res
    End Function

    Private Shared Function Elementwise(ByVal a(,) As Double, ByVal f As Func(Of Double, Double)) As Double(,)
        Dim r(a.GetLength(0) - 1, a.GetLength(1) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1
                r(i, j) = f(a(i, j))
            Next
        Next
        Return r
    End Function

    Private Shared Function Broadcast(ByVal a(,) As Double, ByVal b(,) As Double, ByVal f As Func(Of Double, Double, Double)) As Double(,)
        If a.Length = 1 AndAlso b.Length <> 1 Then
            Dim x As Double = a(0, 0)
            Return Elementwise(b, Function(y) f(x, y))
        End If
        If b.Length = 1 Then
            Dim y As Double = b(0, 0)
            Return Elementwise(a, Function(x) f(x, y))
        End If
        If a.GetLength(0) <> b.GetLength(0) OrElse a.GetLength(1) <> b.GetLength(1) Then
            Throw New CmdError("矩阵维数不一致:" & a.GetLength(0) & "×" & a.GetLength(1) & " 与 " & b.GetLength(0) & "×" & b.GetLength(1))
        End If
        Dim r(a.GetLength(0) - 1, a.GetLength(1) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1
                r(i, j) = f(a(i, j), b(i, j))
            Next
        Next
        Return r
    End Function

    ''' <summary>a \ b: solves a·x = b (square a), or the least-squares solution through the pseudo-inverse.</summary>
    Private Function LeftDivide(ByVal a(,) As Double, ByVal b(,) As Double) As Double(,)
        If a.GetLength(0) <> b.GetLength(0) Then Throw New CmdError("矩阵维数不匹配")
        If a.GetLength(0) = a.GetLength(1) Then
            Dim ok As Boolean
            Dim x(,) As Double = Run_Function.Math_Matrix_Div_Gauss(a, b, ok)
            If ok Then Return x
        End If
        Dim p(,) As Double = Nothing, r(,) As Double = Nothing
        If Not Run_Function.Math_Matrix_Pinv(a, p) Then Throw New CmdError("矩阵奇异,无法求解")
        Run_Function.Math_Matrix_Mul(p, b, p.GetLength(1), r)
        Return r
    End Function

    Private Function Inverse(ByVal a(,) As Double) As Double(,)
        Dim n As Integer = a.GetLength(0)
        If n <> a.GetLength(1) Then Throw New CmdError("只有方阵才能求逆")
        Dim I(n - 1, n - 1) As Double
        For k As Integer = 0 To n - 1
            I(k, k) = 1
        Next
        Dim ok As Boolean
        Dim x(,) As Double = Run_Function.Math_Matrix_Div_Gauss(a, I, ok)
        If Not ok Then Throw New CmdError("矩阵奇异,不可逆")
        Return x
    End Function

    Private Function MatrixPower(ByVal a(,) As Double, ByVal p As Double) As Double(,)
        Dim n As Integer = a.GetLength(0)
        If n <> a.GetLength(1) Then Throw New CmdError("只有方阵才能求幂")
        If p <> Math.Floor(p) Then Throw New CmdError("矩阵的幂只接受整数指数")
        If p < 0 Then a = Inverse(a) : p = -p
        Dim r(n - 1, n - 1) As Double
        For k As Integer = 0 To n - 1
            r(k, k) = 1
        Next
        Dim b(,) As Double = a
        Dim e As Long = CLng(p)
        While e > 0
            If (e And 1) = 1 Then Run_Function.Math_Matrix_Mul(r, b, n, r)
            e >>= 1
            If e > 0 Then Run_Function.Math_Matrix_Mul(b, b, n, b)
        End While
        Return r
    End Function

    Private Shared Function Determinant(ByVal a(,) As Double) As Double
        Dim n As Integer = a.GetLength(0)
        Dim m(,) As Double = CType(a.Clone, Double(,))
        Dim det As Double = 1
        For k As Integer = 0 To n - 1
            Dim p As Integer = k
            For i As Integer = k + 1 To n - 1
                If Math.Abs(m(i, k)) > Math.Abs(m(p, k)) Then p = i
            Next
            If m(p, k) = 0 Then Return 0
            If p <> k Then
                For j As Integer = 0 To n - 1
                    Dim t As Double = m(k, j) : m(k, j) = m(p, j) : m(p, j) = t
                Next
                det = -det
            End If
            det *= m(k, k)
            For i As Integer = k + 1 To n - 1
                Dim f As Double = m(i, k) / m(k, k)
                For j As Integer = k To n - 1
                    m(i, j) -= f * m(k, j)
                Next
            Next
        Next
        Return det
    End Function

    Private Function EvalFunction(ByVal n As ClassMatrix.ExprNode) As Double(,)
        Dim name As String = n.Name
        ' indexing a matrix variable: a(i), a(i,j)
        Dim vi As Integer = GetMathIndex(name)
        If vi <> -1 Then Return IndexMatrix(Math1(vi).K1, n)
        Dim args As New List(Of Double(,))
        For Each a As ClassMatrix.ExprNode In n.Args
            args.Add(EvalNode(a))
        Next
        Dim x(,) As Double = If(args.Count > 0, args(0), Nothing)
        If args.Count = 1 Then
            Select Case name
                Case "sin" : Return Elementwise(x, AddressOf Math.Sin)
                Case "cos" : Return Elementwise(x, AddressOf Math.Cos)
                Case "tan" : Return Elementwise(x, AddressOf Math.Tan)
                Case "cot" : Return Elementwise(x, Function(v) 1 / Math.Tan(v))
                Case "sec" : Return Elementwise(x, Function(v) 1 / Math.Cos(v))
                Case "csc" : Return Elementwise(x, Function(v) 1 / Math.Sin(v))
                Case "asin" : Return Elementwise(x, AddressOf Math.Asin)
                Case "acos" : Return Elementwise(x, AddressOf Math.Acos)
                Case "atan" : Return Elementwise(x, AddressOf Math.Atan)
                Case "sinh" : Return Elementwise(x, AddressOf Math.Sinh)
                Case "cosh" : Return Elementwise(x, AddressOf Math.Cosh)
                Case "tanh" : Return Elementwise(x, AddressOf Math.Tanh)
                Case "exp" : Return Elementwise(x, AddressOf Math.Exp)
                Case "log", "ln" : Return Elementwise(x, Function(v) Math.Log(v))
                Case "lg", "log10" : Return Elementwise(x, AddressOf Math.Log10)
                Case "log2" : Return Elementwise(x, Function(v) Math.Log(v, 2))
                Case "sqrt" : Return Elementwise(x, AddressOf Math.Sqrt)
                Case "abs" : Return Elementwise(x, Function(v) Math.Abs(v))
                Case "sign" : Return Elementwise(x, Function(v) CDbl(Math.Sign(v)))
                Case "floor" : Return Elementwise(x, AddressOf Math.Floor)
                Case "ceil", "ceiling" : Return Elementwise(x, AddressOf Math.Ceiling)
                Case "round" : Return Elementwise(x, Function(v) Math.Round(v, MidpointRounding.AwayFromZero))
                Case "fix" : Return Elementwise(x, AddressOf Math.Truncate)
                Case "real" : Return x
                Case "factorial" : Return Elementwise(x, Function(v) If(v < 0 OrElse v <> Math.Floor(v), Double.NaN, ClassMatrix.GammaReal(v + 1)))
                Case "inv" : Return Inverse(x)
                Case "det"
                    If x.GetLength(0) <> x.GetLength(1) Then Throw New CmdError("只有方阵才能求行列式")
                    Return New Double(0, 0) {{Determinant(x)}}
                Case "trace"
                    Dim s As Double = 0
                    For k As Integer = 0 To Math.Min(x.GetLength(0), x.GetLength(1)) - 1
                        s += x(k, k)
                    Next
                    Return New Double(0, 0) {{s}}
                Case "trans", "transpose"
                    Dim t(,) As Double = Nothing
                    Run_Function.Math_Matrix_T(x, t)
                    Return t
                Case "sum", "mean", "max", "min"
                    Dim l As New List(Of Double)
                    For Each v As Double In x
                        l.Add(v)
                    Next
                    Dim r As Double
                    Select Case name
                        Case "sum" : r = l.Sum
                        Case "mean" : r = l.Average
                        Case "max" : r = l.Max
                        Case Else : r = l.Min
                    End Select
                    Return New Double(0, 0) {{r}}
                Case "size" : Return New Double(0, 1) {{x.GetLength(0), x.GetLength(1)}}
                Case "numel", "length" : Return New Double(0, 0) {{If(name = "numel", x.Length, Math.Max(x.GetLength(0), x.GetLength(1)))}}
            End Select
        ElseIf args.Count = 2 Then
            Select Case name
                Case "mod" : Return Broadcast(args(0), args(1), Function(a, b) a - b * Math.Floor(a / b))
                Case "pow" : Return Broadcast(args(0), args(1), Function(a, b) MyPow(a, b))
                Case "atan2" : Return Broadcast(args(0), args(1), AddressOf Math.Atan2)
                Case "max" : Return Broadcast(args(0), args(1), AddressOf Math.Max)
                Case "min" : Return Broadcast(args(0), args(1), AddressOf Math.Min)
            End Select
        End If
        ' any other command: run it on temporary variables and take its first result
        Dim targs As New List(Of String)
        For Each a As Double(,) In args
            targs.Add(NewTempMatrix(a))
        Next
        Dim savedNames() As String = Names
        Dim savedDisp As Boolean = IsDispConstant
        Dim outName As String = NewTempMatrix(New Double(0, 0) {{Double.NaN}})
        Names = New String() {outName}
        IsDispConstant = False
        Dim before As Integer = RichTextBox_math1.TextLength
        Try
            Dim ctx As String = String.Join(",", targs)
            Dim e As New KeyEventArgs(Keys.Enter)
            命令2补充(name, ctx, outName, e)
        Finally
            Names = savedNames
            IsDispConstant = savedDisp
        End Try
        Dim oi As Integer = GetMathIndex(outName)
        If oi = -1 OrElse (Math1(oi).K1.Length = 1 AndAlso Double.IsNaN(Math1(oi).K1(0, 0))) Then
            Throw New CmdError(If(keyTipMatrix_.isFunKey(name), name & ":命令参数有误.", "错误的命令:" & name))
        End If
        Return CType(Math1(oi).K1.Clone, Double(,))
    End Function

    Private Function IndexMatrix(ByVal k(,) As Double, ByVal n As ClassMatrix.ExprNode) As Double(,)
        Dim r As Integer = k.GetLength(0), c As Integer = k.GetLength(1)
        If n.Args.Count = 1 Then
            Dim idx(,) As Double = EvalNode(n.Args(0))
            Dim res(idx.GetLength(0) - 1, idx.GetLength(1) - 1) As Double
            For i As Integer = 0 To idx.GetLength(0) - 1
                For j As Integer = 0 To idx.GetLength(1) - 1
                    Dim li As Double = idx(i, j)
                    If li < 1 OrElse li > k.Length OrElse li <> Math.Floor(li) Then Throw New CmdError("索引有误")
                    Dim q As Integer = CInt(li) - 1
                    res(i, j) = k(q \ c, q Mod c)
                Next
            Next
            Return res
        ElseIf n.Args.Count = 2 Then
            Dim ri(,) As Double = IndexOrAll(n.Args(0), r), ci(,) As Double = IndexOrAll(n.Args(1), c)
            Dim res(ri.Length - 1, ci.Length - 1) As Double
            Dim a As Integer = 0
            For Each rv As Double In ri
                Dim b As Integer = 0
                For Each cv As Double In ci
                    If rv < 1 OrElse rv > r OrElse cv < 1 OrElse cv > c Then Throw New CmdError("索引有误")
                    res(a, b) = k(CInt(rv) - 1, CInt(cv) - 1)
                    b += 1
                Next
                a += 1
            Next
            Return res
        End If
        Throw New CmdError("矩阵变量:" & n.Name & "是二维变量.")
    End Function

    ''' <summary>The values of one index; an empty one (a(1,), a(,2)) stands for all of 1..cnt.</summary>
    Private Function IndexOrAll(ByVal a As ClassMatrix.ExprNode, ByVal cnt As Integer) As Double(,)
        If a.Kind <> "e"c Then Return EvalNode(a)
        Dim all(0, cnt - 1) As Double
        For i As Integer = 0 To cnt - 1
            all(0, i) = i + 1
        Next
        Return all
    End Function
#End Region

End Class
