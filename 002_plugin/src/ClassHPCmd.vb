' Turns one line of text into a tree of native expression nodes and evaluates it through native
' math routines. ClassHPCmd.InitExpress cleans and checks the line and splits off an optional
' "name=" target. It then replaces numeric literals with constant nodes, collapses innermost
' function calls, and folds ^, then * and /, then + and -, each time writing the new node's sk_N
' name back into the text. Names resolve through GetExpress, global values first, then this line's
' nodes. Run returns a ClassHPPlural that reads the result as text and frees its native handle on
' Dispose.
Imports System.Runtime.InteropServices

Public Class ClassHPPlural
    ''' <summary>
    ''' Native result handle; Dispose sets it back to zero, so a second Dispose does nothing.
    ''' </summary>
    Public vHandle As IntPtr = IntPtr.Zero

    Public Sub New(h As IntPtr)
        vHandle = h
    End Sub

    Public Function getValue(Optional n As Integer = 200) As String
        ' The buffer size becomes 2n+30 bytes, so the default 200 gives 430.
        n += n + 30

        Dim s As String
        Dim hRef = Marshal.AllocCoTaskMem(n)
        ' The native call returns the size it needs; when that exceeds the buffer, the buffer is
        ' reallocated at that size and the call is repeated.
        Dim size As Integer = math_PluralGetStrValue(vHandle, hRef, n)
        If size > n Then
            Marshal.FreeCoTaskMem(hRef)
            hRef = Marshal.AllocCoTaskMem(size)
            math_PluralGetStrValue(vHandle, hRef, size)
        End If
        s = Marshal.PtrToStringAnsi(hRef)
        Marshal.FreeCoTaskMem(hRef)

        ' Only the text before the last comma is returned, so "a,b,c" yields "a,b"; text without a
        ' comma is returned whole.
        Dim idx As Integer = s.LastIndexOf(",")
        If idx <> -1 Then
            getValue = Mid(s, 1, idx)
        Else
            getValue = s
        End If
    End Function

    Public Sub Dispose()
        If vHandle <> IntPtr.Zero Then
            math_PluralFreeData(vHandle)
            vHandle = IntPtr.Zero
        End If
    End Sub
End Class

Public Class ClassPluralExpress
    Public name As String
    Public vHandle As IntPtr = IntPtr.Zero

    Public Sub New(v As IntPtr)
        vHandle = v
    End Sub

    Public Sub SetExpressValue(v As ClassHPPlural)
        math_PluralSetExpressValue2(vHandle, v.vHandle)
    End Sub

    Public Sub SetExpressValue(real As String, imag As String)
        If real = "" Then
            real = "0"
        End If
        If imag = "" Then
            imag = "0"
        End If
        ' The ANSI copies are freed right after the native call, so they are valid only during it.
        Dim pt1 = Marshal.StringToHGlobalAnsi(real)
        Dim pt2 = Marshal.StringToHGlobalAnsi(imag)
        math_PluralSetExpressValue(vHandle, pt1, pt2)
        Marshal.FreeHGlobal(pt1)
        Marshal.FreeHGlobal(pt2)
    End Sub

    Public Sub AddExpressParam(param As ClassPluralExpress)
        math_PluralAddExpressParam(vHandle, param.vHandle)
    End Sub

    Public Sub SetExpressFun(fun As APIFunType_E)
        math_PluralSetExpressFun(vHandle, fun)
    End Sub

End Class

''' <summary>
''' Holds one native command plus the per-line parsing state: id_ numbers the sk_N nodes, and
''' errorCode_ holds the first error message, empty when the line parsed.
''' </summary>
Public Class ClassHPCmd
    Public vHandle As IntPtr = IntPtr.Zero
    Public retName As String = "ans"
    Private id_ As Integer = 0
    Private errorCode_ As String

    ''' <summary>
    ''' Maps every node made for the current line by its sk_N name, so rewritten text can be
    ''' resolved back to nodes.
    ''' </summary>
    Private mapNewExpress_ As New Dictionary(Of String, ClassPluralExpress)
    ''' <summary>
    ''' Integer constants and global values each get one node per line. These maps are cleared
    ''' with the name map at the start of each line.
    ''' </summary>
    Private mapIntExpress_ As New Dictionary(Of Int64, ClassPluralExpress)
    ''' <summary>
    ''' Keyed by the global value's handle, so two global names sharing one handle reuse one node.
    ''' </summary>
    Private mapGExpress_ As New Dictionary(Of IntPtr, ClassPluralExpress)

    ''' <summary>
    ''' Used as a whole-name check: the first match must span the entire string.
    ''' </summary>
    Private regName_ As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("[a-z_\d]+", Text.RegularExpressions.RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Matches an innermost call or a bare parenthesised group, because the argument text may hold
    ''' no parentheses and the name part may be empty.
    ''' </summary>
    Private regFun_ As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("[a-z\d_]*\([^\(\)]+\)", Text.RegularExpressions.RegexOptions.IgnoreCase)
    Private regPow_ As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("[a-z_\d]+\^[a-z_\d]+", Text.RegularExpressions.RegexOptions.IgnoreCase)
    Private regOK_ As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("[a-zA-Z\d_\+\-\*\/\^]+")
    ''' <summary>
    ''' Two or more operators in a row, such as "*-", are rejected, so a sign can never follow
    ''' another operator.
    ''' </summary>
    Private regError_ As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("[\+\-\*\/]{2,}")


    Public Sub New()
        vHandle = math_PluralNewCmd
    End Sub

    Public Function AddExpress() As ClassPluralExpress
        ' InitExpress resets id_ and this map together, so names stay unique within a line and
        ' restart at sk_0 on the next.
        Dim v = New ClassPluralExpress(math_PluralNewExpress(vHandle))
        v.name = "sk_" + id_.ToString
        id_ += 1
        mapNewExpress_.Add(v.name, v)
        Return v
    End Function

    Public Sub AddSortExpress(express As ClassPluralExpress)
        math_PluralAddSortExpress(vHandle, express.vHandle)
    End Sub

    Public Sub Dispose()
        If vHandle <> IntPtr.Zero Then
            math_PluralFreeCmd(vHandle)
            vHandle = IntPtr.Zero
        End If
    End Sub

    Public Function Run(Optional freecmd As Byte = 1) As ClassHPPlural
        Run = New ClassHPPlural(math_PluralRun(vHandle, freecmd))
    End Function

    Public Function InitExpress(ByRef line As String) As Boolean
        ' ReplaceForNorm uses & as its operand marker, so input containing it is rejected before
        ' any rewriting.
        If line.IndexOf("&") <> -1 Then
            errorCode_ = "&符号无法识别"
            Return False
        End If
        retName = "ans"
        line = line.Replace(" ", "").Replace(vbCr, "").Replace(vbLf, "")

        If regError_.IsMatch(line) Then
            errorCode_ = regError_.Match(line).Value + "有误"
            Return False
        End If


        ' Only the first "=" splits the line: "y=2*x" sets retName to "y" and leaves "2*x", while
        ' any further "=" stays in the text and fails the character check later.
        Dim idx As Integer = line.IndexOf("=")
        If idx <> -1 Then
            If (idx = 0) Then
                errorCode_ = "等号左边缺少变量名称"
                Return False
            End If

            If (idx + 1 = line.Length) Then
                errorCode_ = "等号右边缺少有效表达式"
                Return False
            End If
            retName = Mid(line, 1, idx)
            If regName_.Match(retName).Length <> retName.Length Then
                errorCode_ = "变量名称[" + retName + "]不满足命名规则"
                Return False
            End If

            If retName.Length > 60 Then
                errorCode_ = "变量名称[" + retName + "]长度超过60字符"
                Return False
            End If

            retName = retName.ToLower
            line = Mid(line, idx + 2, line.Length - idx - 1)
        End If

        ' Numbering and the lookup maps are reset only after the assignment checks pass, so a line
        ' rejected there leaves the previous line's state in place.
        id_ = 0
        errorCode_ = ""
        mapNewExpress_.Clear()
        mapIntExpress_.Clear()
        mapGExpress_.Clear()

        NormConst(line)

        ' Each pass replaces every innermost call at once, so nesting resolves from the inside
        ' out: f(g(x)) becomes f(sk_a) and then a single name.
        While regFun_.IsMatch(line)
            ' A failing callback only records the error and returns "", so the error is checked on
            ' each pass and once more after the loop.
            If errorCode_.Length <> 0 Then
                Return False
            End If
            line = regFun_.Replace(line, AddressOf Me.ReplaceForFun)
        End While
        If errorCode_.Length <> 0 Then
            Return False
        End If

        ReplaceForNorm(line)

        Return errorCode_.Length = 0
    End Function

    Public Function GetError() As String
        Return errorCode_
    End Function

    ''' <summary>
    ''' Patterns run from the most specific form to the plainest, so "2.5e-3i" is taken whole before
    ''' the decimal or integer patterns can split it. The sk_ prefix puts a word character before
    ''' the digits of each new name, so \b keeps later patterns off them.
    ''' </summary>
    Private Sub NormConst(ByRef line As String)
        Dim re As New Text.RegularExpressions.Regex("\b\d+\.\d+(e|E)(|-)\d+(i|I)\b")
        line = re.Replace(line, AddressOf Me.ReplaceNormImag)

        re = New Text.RegularExpressions.Regex("\b\d+(e|E)(|-)\d+(i|I)\b")
        line = re.Replace(line, AddressOf Me.ReplaceNormImag)

        re = New Text.RegularExpressions.Regex("\b\d+\.\d+(e|E)(|-)\d+\b")
        line = re.Replace(line, AddressOf Me.ReplaceNormReal)

        re = New Text.RegularExpressions.Regex("\b\d+(e|E)(|-)\d+\b")
        line = re.Replace(line, AddressOf Me.ReplaceNormReal)

        re = New Text.RegularExpressions.Regex("\b\d+\.\d+\b")
        line = re.Replace(line, AddressOf Me.ReplaceNormReal)

        re = New Text.RegularExpressions.Regex("\b\d+\b")
        ' Plain integers go to ReplaceNormReal2 so that repeated values can share one node.
        line = re.Replace(line, AddressOf Me.ReplaceNormReal2)

    End Sub


    Private Function ReplaceNormReal(s As Text.RegularExpressions.Match) As String
        Dim v = AddExpress()
        v.SetExpressValue(s.Value.ToLower, "0")
        Return v.name
    End Function

    Private Function ReplaceNormReal2(s As Text.RegularExpressions.Match) As String
        ' More than 18 digits may not fit Int64, so such integers get their own node with the
        ' digits passed as text.
        If s.Length > 18 Then
            Dim v = AddExpress()
            v.SetExpressValue(s.Value.ToLower, "0")
            Return v.name
        End If

        Return GetIntExpress(CLng(s.Value)).name
    End Function

    Private Function GetIntExpress(v As Int64) As ClassPluralExpress
        Dim expTmp As ClassPluralExpress = Nothing
        ' The cache lives for one line, so "3+3" makes a single node for 3.
        If mapIntExpress_.TryGetValue(v, expTmp) Then
            Return expTmp
        End If

        expTmp = AddExpress()
        expTmp.SetExpressValue(v.ToString, "0")
        mapIntExpress_.Add(v, expTmp)
        Return expTmp
    End Function

    Private Function ReplaceNormImag(s As Text.RegularExpressions.Match) As String
        Dim v = AddExpress()

        ' The trailing i is dropped and the rest becomes the imaginary part, so "2e3i" gives real
        ' "0" and imaginary "2e3".
        v.SetExpressValue("0", Mid(s.Value, 1, s.Length - 1).ToLower)
        Return v.name
    End Function

    Private Function GetExpress(name As String) As ClassPluralExpress
        Dim cpv As ClassHPPlural = Nothing
        Dim cpe As ClassPluralExpress = Nothing
        ' Globals are checked first, so a global name hides a line node with the same name; each
        ' global gets its node on first use in a line.
        If GlobalPluralData.TryGetValue(name, cpv) Then
            If mapGExpress_.TryGetValue(cpv.vHandle, cpe) Then
                Return cpe
            End If
            cpe = AddExpress()
            cpe.SetExpressValue(cpv)
            mapGExpress_.Add(cpv.vHandle, cpe)
            Return cpe
        End If

        If mapNewExpress_.TryGetValue(name, cpe) Then
            Return cpe
        End If
        ' Nothing means the name is unknown; callers turn that into an error message.
        Return Nothing
    End Function

    ''' <summary>
    ''' Folds an operator expression with no parentheses into nodes and returns the root node's
    ''' name; on failure it sets errorCode_.
    ''' </summary>
    Private Function ReplaceForNorm(ByRef cmd As String) As String
        If cmd.Length = 0 Then
            errorCode_ = "表达式有误"
            Return ""
        End If
        ' The whole string must consist of regOK_ characters, which also rejects any leftover
        ' parentheses or commas.
        If regOK_.Match(cmd).Length <> cmd.Length Then
            errorCode_ = "表达式有误"
            Return ""
        End If

        If cmd.StartsWith("+") Or cmd.StartsWith("*") Or cmd.StartsWith("/") Then
            errorCode_ = Mid(cmd, 1, 1) + "出现在了表达式最前端"
            Return False
        End If

        If cmd.EndsWith("+") Or cmd.EndsWith("*") Or cmd.EndsWith("/") Or cmd.EndsWith("-") Then
            errorCode_ = Mid(cmd, cmd.Length, 1) + "出现在了表达式最后端"
            Return False
        End If

        ' Powers bind first and fold left to right: "a^b^c" becomes "sk_n^c" on the first pass and
        ' a single name on the second.
        While regPow_.IsMatch(cmd)
            cmd = regPow_.Replace(cmd, AddressOf Me.ReplacePow)
            If errorCode_.Length <> 0 Then
                Return ""
            End If
        End While

        Dim re As New Text.RegularExpressions.Regex("[\+\-\*\/]+")
        If re.IsMatch(cmd) = False Then
            Dim o = GetExpress(cmd.ToLower)
            If o Is Nothing Then
                errorCode_ = "无法识别" + cmd
                Return ""
            End If
            Return o.name
        End If
        ' A leading minus becomes subtraction from the shared 0 node, so "-a" is evaluated as 0-a.
        If cmd.StartsWith("-") Then
            cmd = GetIntExpress(0).name + cmd
        End If

        Dim objLeft As ClassPluralExpress, objRight As ClassPluralExpress
        ' Multiplicative operators are marked "&op$" and additive ones "&op&". "$" then locates
        ' the next * or /, while "&" bounds each operand, so "a+b*c" becomes "a&+&b&*$c".
        cmd = cmd.Replace("*", "&*$").Replace("/", "&/$").Replace("-", "&-&").Replace("+", "&+&")

        Dim idx As Integer = cmd.IndexOf("$")
        ' Products and quotients fold left to right: for "a&+&b&*$c", left is "b" with before
        ' "a&+&" and right is "c", so the text becomes "a&+&sk_n".
        While idx <> -1
            ' With 1-based Mid, position idx is the operator just before "$", and the first idx-2
            ' characters end before "&op".
            Dim fun As String = Mid(cmd, idx, 1)
            Dim left As String = Mid(cmd, 1, idx - 2)
            Dim right As String = Mid(cmd, idx + 2, cmd.Length - idx - 1)
            Dim before As String = ""
            Dim after As String = ""

            idx = left.LastIndexOf("&")
            If idx = -1 Then
                before = ""
            Else
                before = Mid(left, 1, idx + 1)
                left = Mid(left, idx + 2, left.Length - idx - 1)
            End If

            idx = right.IndexOf("&")
            If idx = -1 Then
                after = ""
            Else
                after = Mid(right, idx + 1, right.Length - idx)
                right = Mid(right, 1, idx)
            End If

            objLeft = GetExpress(left.ToLower)
            If objLeft Is Nothing Then
                errorCode_ = "无法识别变量" + left
                Return ""
            End If

            objRight = GetExpress(right.ToLower)
            If objRight Is Nothing Then
                errorCode_ = "无法识别变量" + right
                Return ""
            End If

            Dim v = AddExpress()
            v.AddExpressParam(objLeft)
            v.AddExpressParam(objRight)
            If fun = "*" Then
                v.SetExpressFun(APIFunType_E.Mul_E)
            Else
                v.SetExpressFun(APIFunType_E.Div_E)
            End If

            cmd = before + v.name + after
            idx = cmd.IndexOf("$")
        End While

        ' Additive operators are reduced to "&+" and "&-", so "a&+&sk_n" becomes "a&+sk_n".
        cmd = cmd.Replace("+&", "+").Replace("-&", "-")
        idx = cmd.IndexOf("&")
        ' Sums fold left to right: the left operand runs up to "&", the operator follows it, and
        ' the right operand runs to the next "&". The new node's name replaces all three at the
        ' front, so "a-b+c" is (a-b)+c.
        While idx <> -1
            Dim fun As String = Mid(cmd, idx + 2, 1)
            Dim left As String = Mid(cmd, 1, idx)
            objLeft = GetExpress(left.ToLower)
            If objLeft Is Nothing Then
                errorCode_ = "无法识别变量" + left
                Return ""
            End If

            cmd = Mid(cmd, idx + 3, cmd.Length - idx - 2)
            idx = cmd.IndexOf("&")

            If idx = -1 Then
                objRight = GetExpress(cmd.ToLower)
                If objRight Is Nothing Then
                    errorCode_ = "无法识别变量" + cmd
                    Return ""
                End If

                cmd = ""
            Else
                Dim right As String = Mid(cmd, 1, idx)
                cmd = Mid(cmd, idx + 1, cmd.Length - idx)
                objRight = GetExpress(right.ToLower)
                If objRight Is Nothing Then
                    errorCode_ = "无法识别变量" + right
                    Return ""
                End If
            End If

            Dim v = AddExpress()
            v.AddExpressParam(objLeft)
            v.AddExpressParam(objRight)
            If fun = "+" Then
                v.SetExpressFun(APIFunType_E.Add_E)
            Else
                v.SetExpressFun(APIFunType_E.Sub_E)
            End If

            cmd = v.name + cmd

            idx = cmd.IndexOf("&")
        End While

        objRight = GetExpress(cmd)
        If objRight Is Nothing Then
            errorCode_ = "无法识别变量" + cmd
            Return ""
        End If

        Return objRight.name

    End Function

    ''' <summary>
    ''' Callback for regPow_: splits the match at "^" and returns a new Pow node's name, or "" with
    ''' errorCode_ set.
    ''' </summary>
    Private Function ReplacePow(match As Text.RegularExpressions.Match) As String
        Dim str As String = match.Value
        Dim idx As Integer = str.IndexOf("^")

        Dim left As String = Mid(str, 1, idx)
        Dim right As String = Mid(str, idx + 2, str.Length - idx - 1)

        Dim objLeft = GetExpress(left.ToLower)
        If objLeft Is Nothing Then
            errorCode_ = "无法识别变量" + left
            Return ""
        End If

        Dim objRight = GetExpress(right.ToLower)
        If objRight Is Nothing Then
            errorCode_ = "无法识别变量" + right
            Return ""
        End If

        Dim v = AddExpress()
        v.AddExpressParam(objLeft)
        v.AddExpressParam(objRight)
        v.SetExpressFun(APIFunType_E.Pow_E)
        Return v.name
    End Function

    ''' <summary>
    ''' Callback for regFun_: looks up the lowercased name in GlobalMapAPIFun, whose entry gives the
    ''' function and its argument count. It then checks the count, folds each comma-separated
    ''' argument through ReplaceForNorm and returns the call node's name.
    ''' </summary>
    Private Function ReplaceForFun(s As Text.RegularExpressions.Match) As String
        Dim funStr As String = s.Value
        Dim idx As Integer = funStr.IndexOf("(")

        Dim funName As String = Mid(funStr, 1, idx)            'get fun Name
        Dim objFun As KeyValuePair(Of APIFunType_E, Integer) 'get fun
        If GlobalMapAPIFun.TryGetValue(funName.ToLower, objFun) = False Then
            errorCode_ = funName + "无法识别"
            Return ""
        End If

        ' The text between the parentheses is split on commas, so "f(a,b+1)" gives two arguments.
        Dim param() As String = Mid(funStr, idx + 2, funStr.Length - 2 - idx).Split(CChar(","))
        If objFun.Value <> param.Length Then
            If objFun.Value = 0 Then
                ' A zero-argument function is accepted only when the split yields one empty
                ' string.
                If Not (param.Length = 1 AndAlso param(0) = "") Then
                    errorCode_ = funName + "函数不接收任何参数"
                    Return ""
                End If
            Else
                errorCode_ = funName + "函数只接收" + objFun.Value.ToString + "个参数"
                Return ""
            End If
        End If

        ' The call node is created before its arguments are folded, so its sk_N number is lower
        ' than theirs.
        Dim v = AddExpress()
        If objFun.Value <> 0 Then
            For idx = 0 To objFun.Value - 1
                param(idx) = ReplaceForNorm(param(idx))
                If errorCode_.Length <> 0 Then
                    Return ""
                End If

                v.AddExpressParam(GetExpress(param(idx).ToLower))
            Next
        End If
        v.SetExpressFun(objFun.Key)

        Return v.name

    End Function
End Class
