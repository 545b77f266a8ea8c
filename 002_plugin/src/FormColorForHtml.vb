' Turns C++ source text into HTML paragraphs with styled spans for string literals and //
' comments. colorForCPP writes a style block, splits the text into lines, and sends the code part
' of each line through colorCPPLine, which escapes all other text with replaceStr.
Imports System.Text

Public Class FormColorForHtml

    Private Sub FormColorForHtml_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Private Function replaceStr(ByVal src As String) As String
        ' "&" must be replaced first, or the "&" in "&lt;" from a later step would become
        ' "&amp;lt;".
        src = src.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        ' Spaces become &nbsp; so the browser keeps runs of indentation.
        src = src.Replace(" ", "&nbsp;").Replace("""", "&quot;")
        Return src
    End Function

    ''' <summary>
    ''' Walks the line quote by quote, escaping the text before each quote and putting the text
    ''' between a matched pair in a cTxt span; a"b"c yields a, &amp;quot;&lt;a
    ''' Class="cTxt"&gt;b&lt;/a&gt;&amp;quot;, then c.
    ''' </summary>
    Private Function colorCPPLine(ByVal s As String) As String
        Dim bRs As New StringBuilder()

        Dim index As Integer = s.IndexOf("""")
        While index >= 0
            If index > 0 Then
                bRs.Append(colorCPPLine(Mid(s, 1, index)))
            End If

            ' IndexOf is 0-based but Mid is 1-based, so index + 2 is the first character after the
            ' quote.
            s = Mid(s, index + 2)
            index = s.IndexOf("""")
            If index >= 0 Then
                bRs.Append("&quot;<a Class=""cTxt"">" & replaceStr(Mid(s, 1, index)) & "</a>&quot;")
                s = Mid(s, index + 2)
                index = s.IndexOf("""")
            Else
                ' An unmatched quote is kept with the rest of the line as plain escaped text.
                bRs.Append(replaceStr("""" & s))
                Return bRs.ToString()
            End If
        End While
        bRs.Append(replaceStr(s))
        Return bRs.ToString()
    End Function

    Private Function colorForCPP(ByVal s As String) As String
        Dim bRs As New StringBuilder()
        bRs.Append("<style>" & vbCrLf)
        bRs.Append(".cFun{ color: red; }" & vbCrLf)
        bRs.Append(".cKey{ color: #0000FF; }" & vbCrLf)
        bRs.Append(".cTxt{ color: #0000FF; }" & vbCrLf)
        bRs.Append(".cNote{ color: #0000FF; }" & vbCrLf)
        bRs.Append("</style>" & vbCrLf)

        ' Removing CR before splitting on LF handles both CRLF and LF endings.
        Dim arr As String() = s.Trim().Replace(vbCr, "").Split(vbLf)
        Dim ss As String = ""
        Dim sCode As String = ""
        For Each line As String In arr
            If line = "" Then
                bRs.Append("<p></p>")
                Continue For
            End If

            ' Everything from the first // onward, slashes included, becomes the comment.
            Dim ind As Integer = line.IndexOf("//")
            If ind >= 0 Then
                ss = Mid(line, ind + 1)
                line = Mid(line, 1, ind)
            Else
                ss = ""
            End If
            If line <> "" Then
                sCode = colorCPPLine(line)
            Else
                sCode = ""
            End If

            If Not ss = "" Then
                sCode = "<p>" & sCode & "<a Class=""cNote"">" & replaceStr(ss) & "</a></p>"
            Else
                sCode = "<p>" & sCode & "</p>"
            End If
            bRs.AppendLine(sCode)
        Next
        Return bRs.ToString()

    End Function

End Class
