' Parses a sectioned model text into lists of integer, binary and float variable names, objective
' expressions and constraints. Init reads the three variable sections first, filling one shared
' case-insensitive set of names, so the expression sections can then be checked against it. It
' returns an empty string on success or the first error message, and a call stopped by an error
' leaves later lists as they were.
Imports System.Text.RegularExpressions

Public Class ClassProgObj

    Private vecMaxExpressStr_ As New List(Of String)
    Private vecIntVar_ As New List(Of String)
    Private vecBinVar_ As New List(Of String)
    Private vecFloatVar_ As New List(Of String)
    Private vecConstraint_ As New List(Of String)

    Public Function Init(ByRef code As String) As String
        Dim setVar As New HashSet(Of String)
        Dim errStr As String
        errStr = GetVarStr(code, "IntegerVariable", setVar, vecIntVar_)
        ' A nonzero length converts to True, so any message ends parsing.
        If errStr.Length Then Return errStr
        errStr = GetVarStr(code, "BinaryVariable", setVar, vecBinVar_)
        If errStr.Length Then Return errStr
        errStr = GetVarStr(code, "FloatVariable", setVar, vecFloatVar_)
        If errStr.Length Then Return errStr
        errStr = GetExpressStr(code, "MaxExpress", setVar, vecMaxExpressStr_)
        If errStr.Length Then Return errStr
        errStr = GetExpressStr(code, "Constraint", setVar, vecConstraint_)
        If errStr.Length Then Return errStr
        Return ""
    End Function
    Private Function GetVarStr(ByRef code As String, ByRef key As String, ByRef setVar As HashSet(Of String), ByRef outVar As List(Of String)) As String
        ' Takes the text after the first "[key]:" up to the next "[", ignoring case; a missing
        ' section yields an empty string and no variables.
        Dim RE As New Regex("(?<=\[" & key & "\]:)[^\[]+", RegexOptions.IgnoreCase)
        outVar.Clear()
        Dim strTmp As String = RE.Match(code).Value
        ' Newlines, full-width commas and both kinds of semicolon become commas, and spaces or
        ' carriage returns around them go; "a, b；c" then CRLF and " d" becomes "a,b,c,d".
        strTmp = strTmp.Replace(vbLf, ",")
        RE = New Regex("[，;；]")
        strTmp = RE.Replace(strTmp, ",").Replace(vbCr & ",", ",").Replace("," & vbCr, ",")
        RE = New Regex("[ " & vbCr & "]*,[ " & vbCr & "]*")
        strTmp = RE.Replace(strTmp, ",")
        RE = New Regex(",{2,}")
        strTmp = RE.Replace(strTmp, ",")
        If strTmp.EndsWith(",") Then strTmp = Mid(strTmp, 1, strTmp.Length - 1)
        If strTmp.StartsWith(",") Then strTmp = Mid(strTmp, 2, strTmp.Length - 1)
        RE = New Regex("[a-z][a-z\d_]*", RegexOptions.IgnoreCase)
        For Each item In strTmp.Split(","c)
            strTmp = item
            If strTmp.Length = 0 Then Continue For
            ' The first identifier match must span the whole item, so "1x" (match "x") or "a b" is
            ' rejected.
            If RE.Match(strTmp).Length <> strTmp.Length Then
                Return "[" & key & "]变量中[" & strTmp & "]定义有误"
            End If
            outVar.Add(strTmp)
            ' Names compare lower-cased across all three sections, so "X" and "x" count as a
            ' duplicate.
            Dim key2 = strTmp.ToLower
            If setVar.Contains(key2) Then
                Return "[" & key & "]变量中[" & strTmp & "]重复定义"
            Else
                setVar.Add(key2)
            End If
        Next
        Return ""
    End Function
    Private Function GetExpressStr(ByRef code As String, ByRef key As String, ByRef setVar As HashSet(Of String), ByRef outVar As List(Of String)) As String
        Dim RE As New Regex("(?<=\[" & key & "\]:)[^\[]+", RegexOptions.IgnoreCase)
        outVar.Clear()
        Dim strTmp As String = RE.Match(code).Value
        ' Statements split only on newlines and ASCII or full-width semicolons, keeping commas
        ' inside function arguments.
        strTmp = strTmp.Replace(vbLf, ";").Replace("；", ";")
        RE = New Regex("[ " & vbCr & "]*;[ " & vbCr & "]*")
        strTmp = RE.Replace(strTmp, ";")
        RE = New Regex(";{2,}")
        strTmp = RE.Replace(strTmp, ";")
        If strTmp.EndsWith(";") Then strTmp = Mid(strTmp, 1, strTmp.Length - 1)
        If strTmp.StartsWith(";") Then strTmp = Mid(strTmp, 2, strTmp.Length - 1)
        ' RE finds a name followed by optional spaces and "(", which replaceFun deletes so
        ' function names go unchecked; "max (x) + y" becomes "(x) + y", needing x and y declared.
        RE = New Regex("\b[a-z][a-z\d_]* *(?=\()", RegexOptions.IgnoreCase)
        Dim RE1 As New Regex("\b[a-z][a-z\d_]*\b(?!\()", RegexOptions.IgnoreCase)
        ' An empty section still yields one empty statement, since splitting an empty string gives
        ' a single element.
        For Each item In strTmp.Split(";"c)
            strTmp = item
            Dim addVar As String = RE.Replace(strTmp, AddressOf replaceFun)
            For Each item2 As Match In RE1.Matches(addVar)
                If Not setVar.Contains(item2.Value.ToLower) Then
                    Return "[" & key & "]中的表达式[" & strTmp & "]里的变量[" & item2.Value & "]未定义"
                End If
            Next
            ' The statement is stored as written, with its function names intact.
            outVar.Add(strTmp)
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Match evaluator that turns every match into an empty string.
    ''' </summary>
    Private Function replaceFun(ByVal tmp As Match) As String
        Return ""
    End Function
End Class
