<Serializable()> _
Public Class ClassSymInit
    ''' <summary>
    ''' Table of parsed sub-expressions. Slot 0 is never filled, so entries run from 1 to xCount and
    ''' find can use 0 to mean not found.
    ''' </summary>
    Public x(0) As ClassSymValue
    ''' <summary>
    ''' Number of entries in x, and also the index of the newest one, which getValue and getValue4
    ''' compare with the final string.
    ''' </summary>
    Public xCount As Integer = 0

    ''' <summary>
    ''' One "^" between two tokens made only of letters, digits, dots, underscores or "#", so a base
    ''' or exponent qualifies only as a plain name, number or placeholder.
    ''' </summary>
    Private regPower As New System.Text.RegularExpressions.Regex("[a-z\d\._#]+\^[a-z\d\._#]+")
    ''' <summary>
    ''' Anchored at the start: the dividend is all text before the first "%", and the divisor runs
    ''' up to the next "*" or "%".
    ''' </summary>
    Private regMod As New System.Text.RegularExpressions.Regex("^[^%]+%[^\*%]+")
    ''' <summary>
    ''' Checks syntax only, by reducing the text to an abstract shape in which every number and name
    ''' becomes "0" and every binary operator becomes "+". The text is valid only if that shape
    ''' collapses to a single "0".
    ''' </summary>
    Public Function expressIsOK(ByVal s As String) As Boolean
        s = s.ToLower().Replace(" ", "")

        ' Rejects two operators in a row, so a minus may only open the text or follow "(". Also
        ' rejects an operator before ")", "(" followed by ")" or by any operator except "-", a dot
        ' after ")" or after a name, and a number with two dots.
        Dim reg As New System.Text.RegularExpressions.Regex("[\+\-\*\/\%\^\.][\+\-\*\/\%\^\)\.]|\([\+\*\/\%\^\.\)]|\)\.|[a-z][a-z\d_]*\.|\.\d*\.")
        If reg.IsMatch(s) Then
            Return False
        End If

        ' The word boundaries leave digits inside names such as x1 untouched.
        reg = New System.Text.RegularExpressions.Regex("\b[\d\.]+\b") 'na number instead
        s = reg.Replace(s, "0")
        ' A known function name is deleted and its bracketed argument stays. Any other name before
        ' "(" becomes "#", which fails the next check, as does a "#" typed in the input.
        reg = New System.Text.RegularExpressions.Regex("[a-z][a-z\d_]*(?=\()") ' do fun check
        s = reg.Replace(s, AddressOf funIsOK)
        If s.IndexOf("#") <> -1 Then
            Return False
        End If

        ' The names still left are variables, and they also become "0".
        reg = New System.Text.RegularExpressions.Regex("\b[a-z][a-z\d_]*\b")
        s = reg.Replace(s, "0")
        ' Unary minus is dropped after "(", and a leading minus gets a "0" in front so that it
        ' reads as a binary operator.
        s = s.Replace("(-", "(")
        If s.StartsWith("-") Then s = "0" + s
        s = s.Replace("%", "+")
        s = s.Replace("*", "+")
        s = s.Replace("/", "+")
        s = s.Replace("-", "+")
        s = s.Replace("^", "+")

        ' Each pass folds "0+0" and "(0)" into "0". Example: "-sin(x^2)+3" has by now become
        ' "0+(0+0)+0", which reduces to "0+(0)+0", then "0+0+0", "0+0" and finally "0", so the
        ' check passes.
        reg = New System.Text.RegularExpressions.Regex("0\+0|\(0\)")

        ' The loop stops when a pass shortens nothing, so "(a)b", which becomes "(0)0" and then
        ' "00", fails. Input that is already a single "0", such as "5", passes on the first pass,
        ' and empty text fails.
        Dim len1 As Integer = s.Length, len2 As Integer = len1 + 1
        Do While (len1 < len2)
            len2 = len1
            s = reg.Replace(s, "0")
            len1 = s.Length
            If len1 = 1 Then Return "0" = s
        Loop
        Return False

    End Function

    ''' <summary>
    ''' Same parse as getValue, but without expressIsOK and without clearing x. Entries from earlier
    ''' calls therefore stay, a "#n" in s resolves to them through getV, and xStart tells whether
    ''' this call added anything.
    ''' </summary>
    Public Function getValue4(ByVal s As String) As ClassSymVar

        Dim xStart As Integer = xCount
        s = s.ToLower().Replace(" ", "")

        s = s.Replace("/", "*/")
        s = s.Replace("-", "+-")

        Dim reg As New System.Text.RegularExpressions.Regex("[a-z\d_]*\([^)\(]+\)")

        Do While (s.IndexOf("(") >= 0)
            s = reg.Replace(s, AddressOf rep1) 'caculate head fun
        Loop

        Dim reg2 As New System.Text.RegularExpressions.Regex("[\+\-\*\/\%\^]")
        ' Text with no operator left is already one token. Otherwise the top level is parsed like
        ' a bracket group with no function name.
        If reg2.IsMatch(s) = True Then
            s = rep1_Call("", s)
        End If

        ' No new entry means the whole input was one token, read here as e or pi, a name, or a
        ' number in the invariant culture. Anything else gives Nothing.
        If xCount = xStart Then
            If s = "e" OrElse s = "pi" Then Return getV(s)

            reg2 = New System.Text.RegularExpressions.Regex("[a-z][a-z\d_]*")
            If reg2.IsMatch(s) Then
                Dim v As New ClassSymVar
                v.d = 1
                v.type = 1
                v.v = s
                v.ToExpress()
                Return v
            End If

            Dim d As Double
            If Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, d) Then
                Dim v As New ClassSymVar
                v.d = d
                v.type = 0
                v.ToExpress()
                Return v
            End If

            Return Nothing

        ElseIf x(xCount).name <> s Then
            Return Nothing


        End If
        Return x(xCount).x
    End Function

    ''' <summary>
    ''' Validates the text first and then empties the table, so placeholder numbers restart at #1 on
    ''' every call.
    ''' </summary>
    Public Function getValue(ByVal s As String) As ClassSymVar

        If expressIsOK(s) = False Then Return Nothing '某不确定函数

        x = New ClassSymValue(0) {}
        xCount = 0

        s = s.ToLower().Replace(" ", "")

        ' A leading minus, as in "-a", becomes "+-a". rep1_Call strips the leading "+" again
        ' later.
        s = s.Replace("/", "*/")
        s = s.Replace("-", "+-")

        Dim reg As New System.Text.RegularExpressions.Regex("[a-z\d_]*\([^)\(]+\)")

        ' Each pass replaces only groups with no bracket inside, which exposes the next outer
        ' level: "sin(2*(a+b))" becomes "sin(2*#1)" and then "#2".
        Do While (s.IndexOf("(") >= 0)
            s = reg.Replace(s, AddressOf rep1) 'caculate head fun
        Loop

        Dim reg2 As New System.Text.RegularExpressions.Regex("[\+\-\*\/\%\^]")
        If reg2.IsMatch(s) = True Then
            s = rep1_Call("", s)
        End If

        ' Zero here means no entry was added, because the table was cleared above.
        If xCount = 0 Then
            If s = "e" OrElse s = "pi" Then Return getV(s)

            reg2 = New System.Text.RegularExpressions.Regex("[a-z][a-z\d_]*")
            If reg2.IsMatch(s) Then
                Dim v As New ClassSymVar
                v.type = 1
                v.d = 1
                v.v = s
                v.ToExpress()
                Return v
            End If

            Dim d As Double
            If Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, d) Then
                Dim v As New ClassSymVar
                v.type = 0
                v.d = d
                v.ToExpress()
                Return v
            End If

            Return Nothing

        ElseIf x(xCount).name <> s Then
            Return Nothing
        End If
        Return x(xCount).x
    End Function

    ''' <summary>
    ''' Linear search over entries 1 to xCount. It returns 0 when the name is absent, which is free
    ''' to mean not found because slot 0 is never filled.
    ''' </summary>
    Public Function find(ByRef v As String) As Integer
        For j As Integer = 1 To xCount
            If x(j).name = v Then
                Return j
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' MatchEvaluator for expressIsOK. A listed function name maps to "" and anything else maps to
    ''' "#", which makes the check fail.
    ''' </summary>
    Public Function funIsOK(ByVal m As System.Text.RegularExpressions.Match) As String
        Select Case m.Value
            Case "abs", "acos", "asin", "atan", "cos", "cosh", "exp", "log", "log10", "round", _
                "sign", "sin", "sinh", "sqrt", "tan", "tanh", _
                "cot", "acot", "acoth", "csc", "sec", "asinh", "acosh", "atanh", "asec", "acsc", _
                "asech", "acsch", "sech", "csch", "coth", "erf", "gamma", "digamma"

                Return ""
            Case Else
                Return "#"
        End Select
    End Function

    ''' <summary>
    ''' MatchEvaluator for the bracket pattern. It splits a match into its function name and inner
    ''' text, parses the inner text and returns the new placeholder; for a bare "(a+b)" the name
    ''' stays empty.
    ''' </summary>
    Public Function rep1(ByVal m As System.Text.RegularExpressions.Match) As String

        Dim s As String = m.Value
        Dim f As String = ""

        Dim pos As Integer = s.IndexOf("(")
        If pos > 0 Then f = Mid(s, 1, pos)
        ' Worked with "sin(a+b)", which has length 8: "(" is at index 3, so the 1-based start is
        ' 5, and a length of 8-5 = 3 gives "a+b" without the closing bracket.
        pos = pos + 2
        s = Mid(s, pos, m.Length - pos)


        Return rep1_Call(f, s)
    End Function

    ''' <summary>
    ''' Parses text with no brackets in it. Each "+"-separated term goes through getValue2 and has
    ''' its sign flipped if it began with "-". Several terms are joined into one node, the function
    ''' f is wrapped around the result when given, and the result is registered with AddVar.
    ''' </summary>
    Private Function rep1_Call(ByVal f As String, ByRef s As String) As String

        ' Without removing this "+", left over from "(-a)" becoming "(+-a)", the split would
        ' produce an empty first term.
        If s.StartsWith("+") Then s = Mid(s, 2, s.Length - 1)
        Dim k As Integer

        Dim p() As String = s.Split("+"c)
        Dim l As Integer = p.Length - 1

        Dim sv(l) As ClassSymVar
        Dim ib As Boolean
        For k = 0 To l
            ib = True
            If p(k).StartsWith("-") Then
                ib = False
                p(k) = Mid(p(k), 2, p(k).Length - 1)
            End If
            sv(k) = getValue2(p(k))
            If ib = False Then
                ' d is the value of a type 0 number and is set to 1 on names and built nodes, so
                ' negating it flips the sign of the term. ToExpress runs again after each change
                ' to d.
                sv(k).d = -sv(k).d
                sv(k).ToExpress()
            End If
        Next

        Dim sv1 As ClassSymVar
        ' A single term is used as it is. Several terms become a type 2 node holding all of them,
        ' normalised by Norm.
        If l = 0 Then
            sv1 = sv(0)
        Else
            sv1 = New ClassSymVar
            sv1.type = 2
            sv1.d = 1
            sv1.x = sv

            sv1.Norm()


        End If

        If f <> "" Then
            ' The argument becomes child x(0) of a new node. The slot is written without ReDim, so
            ' this relies on a new ClassSymVar already having an x array with index 0.
            Dim sv2 As ClassSymVar = sv1
            sv1 = New ClassSymVar
            sv1.d = 1
            sv1.x(0) = sv2

            Select Case f
                Case "abs"
                    sv1.type = ClassSymVar.Types.tAbs
                Case "acos"
                    sv1.type = ClassSymVar.Types.tArcCos
                Case "asin"
                    sv1.type = ClassSymVar.Types.tArcSin
                Case "atan"
                    sv1.type = ClassSymVar.Types.tArcTan
                Case "cos"
                    sv1.type = ClassSymVar.Types.tCos
                Case "cosh"
                    sv1.type = ClassSymVar.Types.tCosh
                Case "exp"
                    sv1.type = ClassSymVar.Types.tExp
                ' "log" maps to tLn and "log10" maps to tLog10.
                Case "log"
                    sv1.type = ClassSymVar.Types.tLn
                Case "log10"
                    sv1.type = ClassSymVar.Types.tLog10
                Case "round"
                    sv1.type = ClassSymVar.Types.tRound
                Case "sign"
                    sv1.type = ClassSymVar.Types.tSign
                Case "sin"
                    sv1.type = ClassSymVar.Types.tSin
                Case "sinh"
                    sv1.type = ClassSymVar.Types.tSinh
                Case "sqrt"
                    ' sqrt has no node type of its own. It becomes a tPower node whose exponent is
                    ' taken from sv3.One with d set to 0.5.
                    Dim sv3 As ClassSymVar = sv1.x(0)
                    sv1.type = ClassSymVar.Types.tPower
                    sv1.d = 1
                    ReDim sv1.x(1)
                    sv1.x(0) = sv3
                    sv1.x(1) = sv3.One
                    sv1.x(1).d = 0.5
                    sv1.x(1).ToExpress()
                Case "tan"
                    sv1.type = ClassSymVar.Types.tTan
                Case "tanh"
                    sv1.type = ClassSymVar.Types.tTanh
                Case "cot"
                    sv1.type = ClassSymVar.Types.tcot
                Case "acot"
                    sv1.type = ClassSymVar.Types.tacot
                Case "acoth"
                    sv1.type = ClassSymVar.Types.tacoth
                ' csc and sec are built as One divided by a normalised sin or cos node of the
                ' argument.
                Case "csc"
                    sv1.type = ClassSymVar.Types.tSin
                    sv1.Norm()
                    Dim sv0 As ClassSymVar = sv1
                    sv1 = New ClassSymVar
                    sv1.type = ClassSymVar.Types.tdiv
                    sv1.d = 1
                    ReDim sv1.x(1)
                    sv1.x(0) = sv1.One
                    sv1.x(1) = sv0
                Case "sec"
                    sv1.type = ClassSymVar.Types.tCos
                    sv1.Norm()
                    Dim sv0 As ClassSymVar = sv1
                    sv1 = New ClassSymVar
                    sv1.type = ClassSymVar.Types.tdiv
                    sv1.d = 1
                    ReDim sv1.x(1)
                    sv1.x(0) = sv1.One
                    sv1.x(1) = sv0
                Case "asinh"
                    sv1.type = ClassSymVar.Types.tArcSinh
                Case "acosh"
                    sv1.type = ClassSymVar.Types.tArcCosh
                Case "atanh"
                    sv1.type = ClassSymVar.Types.tArctanh
                ' asec, acsc, asech and acsch first take the reciprocal of the argument, then
                ' apply tArcCos, tArcSin, tArcCosh or tArcSinh to it.
                Case "asec"
                    Dim sv0 As ClassSymVar = sv1.x(0)
                    sv1.type = ClassSymVar.Types.tdiv
                    sv1.d = 1
                    ReDim sv1.x(1)
                    sv1.x(0) = sv0.One
                    sv1.x(1) = sv0
                    sv1.Norm()
                    sv0 = sv1
                    sv1 = New ClassSymVar
                    sv1.type = ClassSymVar.Types.tArcCos
                    sv1.d = 1
                    sv1.x(0) = sv0
                Case "acsc"
                    Dim sv0 As ClassSymVar = sv1.x(0)
                    sv1.type = ClassSymVar.Types.tdiv
                    sv1.d = 1
                    ReDim sv1.x(1)
                    sv1.x(0) = sv0.One
                    sv1.x(1) = sv0
                    sv1.Norm()
                    sv0 = sv1
                    sv1 = New ClassSymVar
                    sv1.type = ClassSymVar.Types.tArcSin
                    sv1.d = 1
                    sv1.x(0) = sv0
                Case "asech"
                    Dim sv0 As ClassSymVar = sv1.x(0)
                    sv1.type = ClassSymVar.Types.tdiv
                    sv1.d = 1
                    ReDim sv1.x(1)
                    sv1.x(0) = sv0.One
                    sv1.x(1) = sv0
                    sv1.Norm()
                    sv0 = sv1
                    sv1 = New ClassSymVar
                    sv1.type = ClassSymVar.Types.tArcCosh
                    sv1.d = 1
                    sv1.x(0) = sv0
                Case "acsch"
                    Dim sv0 As ClassSymVar = sv1.x(0)
                    sv1.type = ClassSymVar.Types.tdiv
                    sv1.d = 1
                    ReDim sv1.x(1)
                    sv1.x(0) = sv0.One
                    sv1.x(1) = sv0
                    sv1.Norm()

                    sv0 = sv1
                    sv1 = New ClassSymVar
                    sv1.type = ClassSymVar.Types.tArcSinh
                    sv1.d = 1
                    sv1.x(0) = sv0
                ' sech and csch follow the pattern of sec and csc, dividing One by a normalised
                ' cosh or sinh node.
                Case "sech"
                    sv1.type = ClassSymVar.Types.tCosh
                    sv1.Norm()
                    Dim sv0 As New ClassSymVar
                    sv0.type = ClassSymVar.Types.tdiv
                    sv0.d = 1
                    ReDim sv0.x(1)
                    sv0.x(0) = sv0.One
                    sv0.x(1) = sv1
                    sv1 = sv0
                Case "csch"
                    sv1.type = ClassSymVar.Types.tSinh
                    sv1.Norm()
                    Dim sv0 As New ClassSymVar
                    sv0.type = ClassSymVar.Types.tdiv
                    sv0.d = 1
                    ReDim sv0.x(1)
                    sv0.x(0) = sv0.One
                    sv0.x(1) = sv1
                    sv1 = sv0
                Case "coth"
                    sv1.type = ClassSymVar.Types.tcoth
                Case "erf"
                    sv1.type = ClassSymVar.Types.tErf
                Case "gamma"
                    sv1.type = ClassSymVar.Types.tGamma
                Case "digamma"
                    sv1.type = ClassSymVar.Types.tdGamma
            End Select

            ' Every function node, including the rebuilt trees above, is normalised once more
            ' before it is stored.
            sv1.Norm()

        End If

        ' The caller puts the returned "#n" into the text in place of the piece just parsed.
        Return AddVar(sv1)

    End Function

    ''' <summary>
    ''' Appends z as entry xCount+1 and names it "#" followed by its index. Names are therefore
    ''' unique within one table, and getV finds them again through find.
    ''' </summary>
    Public Function AddVar(ByRef z As ClassSymVar) As String
        xCount += 1
        ' Growth happens in steps of 33 slots. The first call on a fresh table sees xCount 1 equal
        ' to Length 1 and resizes to indices 0 to 33.
        If xCount = x.Length Then
            ReDim Preserve x(x.Length + 32)
        End If
        x(xCount) = New ClassSymValue
        x(xCount).name = "#" + xCount.ToString()
        x(xCount).x = z
        Return x(xCount).name
    End Function

    ''' <summary>
    ''' Builds one term without "+": powers first, then remainders, then the "*"-separated
    ''' factors, with the "/"-marked ones as divisors.
    ''' </summary>
    Public Function getValue2(ByRef s As String) As ClassSymVar '不带额外函数的分析

        Do While regPower.IsMatch(s)
            s = regPower.Replace(s, AddressOf rep2)
        Loop
        ' The anchored pattern replaces at most one remainder per pass, and the next pass uses its
        ' placeholder as the new dividend: "a%b%c" gives "#1%c" and then "#2".
        Do While regMod.IsMatch(s)
            s = regMod.Replace(s, AddressOf rep3)
        Loop

        Dim m(0) As Boolean
        ' Pieces that start with "/" are divisors. m marks them, and the "/" is removed.
        Dim p() As String = s.Split("*"c)
        Dim i, k As Integer
        Dim l As Integer = p.Length - 1
        ReDim m(l)
        Dim count As Integer = 0
        For i = 0 To l
            If p(i).StartsWith("/") Then
                m(i) = True
                count += 1
                p(i) = Mid(p(i), 2, p(i).Length - 1)
            End If
        Next
        ' count1 keeps p2 at least one slot long when there are no divisors. With count divisors,
        ' p2 has exactly count slots and p1 has l+1-count.
        Dim count1 As Integer
        If count > 1 Then
            count1 = count - 1
        Else
            count1 = 0
        End If

        Dim p1(l - count) As ClassSymVar
        Dim p2(count1) As ClassSymVar
        Dim i2 As Integer = 0

        For i = 0 To l
            If m(i) = True Then
                p2(i2) = getV(p(i))
                i2 += 1
            Else
                p1(i - i2) = getV(p(i))
            End If
        Next

        ' Without divisors, a single factor is returned as it is and several factors become a type
        ' 3 node.
        If count = 0 Then
            If l = 0 Then
                Return p1(0)
            End If
            Dim v As New ClassSymVar
            v.type = 3
            v.d = 1
            v.x = p1
            v.Norm()
            Return v
        End If
        Dim v0, v1 As ClassSymVar
        If l = count Then
            v0 = p1(0)
        Else
            v0 = New ClassSymVar
            v0.type = 3
            v0.d = 1
            v0.x = p1
            v0.Norm()
        End If

        ' One divisor is used directly, and several are multiplied in a type 3 node.
        If count = 1 Then
            v1 = p2(0)
        Else

            v1 = New ClassSymVar

            v1.type = 3
            v1.d = 1
            v1.x = p2

            v1.Norm()
        End If

        Dim v2 As New ClassSymVar
        v2.type = 4
        v2.d = 1
        ReDim v2.x(1)
        v2.x(0) = v0
        v2.x(1) = v1
        v2.Norm()
        Return v2
    End Function

    ''' <summary>
    ''' Handles one "base^exponent" match. Both sides are single tokens read by getV, forming a type
    ''' 5 node with the base in x(0) and the exponent in x(1), registered under a new placeholder.
    ''' </summary>
    Public Function rep2(ByVal m As System.Text.RegularExpressions.Match) As String
        Dim s As String = m.Value
        Dim pos As Integer = s.IndexOf("^")
        Dim k As String = Mid(s, 1, pos)
        ' For "x^2", which has length 3, "^" is at index 1: the base is 1 character from position
        ' 1, and the exponent is 3-2 = 1 character from position 3.
        Dim k2 As String = Mid(s, pos + 2, m.Length - (pos + 1))

        Dim v4 As New ClassSymVar
        v4.d = 1
        v4.type = 5
        ReDim v4.x(1)
        v4.x(0) = getV(k)
        v4.x(1) = getV(k2)
        v4.Norm()
        Return AddVar(v4)
    End Function

    ''' <summary>
    ''' Splits at the first "%" into dividend and divisor. "%" binds as "*" and "/" do, from the
    ''' left, so the dividend is all the text before it: "a*b%c" gives (a*b)%c.
    ''' </summary>
    Public Function rep3(ByVal m As System.Text.RegularExpressions.Match) As String
        Dim s As String = m.Value
        Dim pos As Integer = s.IndexOf("%")
        Dim k As String = Mid(s, 1, pos)
        Dim k2 As String = Mid(s, pos + 2, m.Length - (pos + 1))

        Dim v6 As New ClassSymVar
        v6.d = 1
        v6.type = 6
        ReDim v6.x(1)
        ' The dividend may still contain "*" and "/", so it goes through getValue2. The divisor is
        ' a single token for getV, because powers are already replaced and every "/" follows a
        ' "*", where the match stops.
        v6.x(0) = getValue2(k)
        v6.x(1) = getV(k2)
        v6.Norm()
        Return AddVar(v6)
    End Function
    ''' <summary>
    ''' Resolves one token in this order: e and pi as numbers, then a placeholder from the table,
    ''' then a number parsed with the invariant culture so that "." is the decimal point. Anything
    ''' else becomes a type 1 name with d = 1.
    ''' </summary>
    Public Function getV(ByRef s As String) As ClassSymVar

        If s = "e" Then
            Dim v As New ClassSymVar
            v.type = 0
            v.d = Math.E
            v.ToExpress()
            Return v
        ElseIf s = "pi" Then
            Dim v As New ClassSymVar
            v.type = 0
            v.d = Math.PI
            v.ToExpress()
            Return v
        End If

        Dim index As Integer = find(s)
        If index = 0 Then
            Dim v As New ClassSymVar
            Dim d As Double
            If Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, d) = True Then
                v.type = 0
                v.d = d
            Else
                v.type = 1
                v.d = 1
                v.v = s
            End If
            v.ToExpress()
            Return v
        Else
            Return x(index).x
        End If
    End Function

End Class
