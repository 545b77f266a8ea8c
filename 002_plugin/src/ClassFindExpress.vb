' Loads fitting formulas from text files in the Calculator\Formula folder beside the executable.
' Each brace block yields a ClassDefExpress with Argument, Fit_var and Expression lines, and Init
' sorts the list by fit variable count and then by argument count. getExpress turns one formula
' into script source: RunStart loads the x and y matrices, and TargetFun sums squared residuals,
' with fit variables rewritten as a(k) and arguments as x(i,k).
Imports System.Text
Imports System.Text.RegularExpressions

Public Class ClassDefExpress
    '定义了拟合
    Public vecArgs(0) As String
    Public vecVars(0) As String
    ''' <summary>
    ''' Init fills this with 0, 1, 2 and so on, so argument k maps to position k.
    ''' </summary>
    Public vecIndex(0) As Integer
    Public express As String
    Function GetInfo() As String
        Dim s As String
        Dim sb As New StringBuilder
        s = "因变量: " + vecArgs(0)
        For i As Integer = 1 To vecArgs.Length - 1
            s &= ", " & vecArgs(i)
        Next
        sb.AppendLine(s & " ")
        s = "拟合量: " & vecVars(0)
        For i As Integer = 1 To vecVars.Length - 1
            s &= ", " & vecVars(i)
        Next
        sb.AppendLine(s & " ")
        sb.AppendLine("表达式: y = " + express)
        Return sb.ToString
    End Function
    Public Function getF() As String
        Dim s As String = express
        For i As Integer = 0 To vecIndex.Length - 1
            Dim rg As New Regex("\b" & vecArgs(vecIndex(i)).ToLower & "\b", RegexOptions.IgnoreCase)
            ' The "#" placeholder keeps later names from matching inserted text; for example, with
            ' arguments {t, x1}, a direct "x1" would be rewritten again. With {t, u}, "a*t+u"
            ' becomes "a*x1+x2".
            s = rg.Replace(s, "#" & (i + 1).ToString)
        Next
        Return s.Replace("#", "x")
    End Function
    Public Function getExpress(ByVal x As String, ByVal y As String) As String
        Dim s As String = express.ToLower
        For i As Integer = 0 To vecVars.Length - 1
            Dim rg As New Regex("\b" & vecVars(i).ToLower & "\b")
            ' Both passes use placeholders so an argument named "a" cannot match an inserted
            ' "a(0)"; with variables {k} and arguments {t}, "k*t" becomes "a(0)*x(i,0)".
            s = rg.Replace(s, "&(" + i.ToString + ")")
        Next
        For i As Integer = 0 To vecIndex.Length - 1
            Dim rg As New Regex("\b" & vecArgs(vecIndex(i)).ToLower & "\b")
            s = rg.Replace(s, "#(i," + i.ToString + ")")
        Next
        s = s.Replace("&", "a")
        s = s.Replace("#", "x")
        Dim sb As New StringBuilder
        sb.AppendLine("Public Sub RunStart(ByRef obj As List(Of Object))")
        sb.AppendLine("  obj.Add(API_GetMatrix(""" + x + """))")
        sb.AppendLine("  obj.Add(API_GetMatrix(""" + y + """))")
        sb.AppendLine("End Sub")
        sb.AppendLine("Public Function TargetFun(ByRef a() As Double, ByRef obj As List(Of Object)) As Double")
        sb.AppendLine("  Dim x As Double(,) = obj.Item(0)")
        sb.AppendLine("  Dim y As Double(,) = obj.Item(1)")
        sb.AppendLine("  Dim m As Integer = y.Length - 1")
        sb.AppendLine("  Dim s As Double = 0")
        ' The generated loop runs over every element of y and compares each formula value with
        ' column 0 of that row.
        sb.AppendLine("  For i As Integer = 0 To m")
        sb.AppendLine("  s += (" + s + " - y(i,0))^2")
        sb.AppendLine("  Next")
        sb.AppendLine("  Return s")
        sb.AppendLine("End Function")
        Return sb.ToString
    End Function
End Class
Public Class ClassFindExpress
    Public vStop As Boolean = False
    Public vecResult As New List(Of ExpressResult)
    Public vecExpress As New List(Of ClassDefExpress)
    Public vShowError As Double
    Public vStopError As Double
    Public Function Init() As Boolean
        '在Calculator\formula中添加的

        vecResult.Clear()
        vecExpress.Clear()
        Dim s As String = My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath).DirectoryName & "\Calculator\Formula\"
        If My.Computer.FileSystem.DirectoryExists(s) = False Then
            MessageBox.Show("不存在公式目录:" & s)
            Return False
        End If
        ' Each match is the text after a "{" up to the next "{".
        Dim rg As New Regex("(?<=\{)[^{]+")
        Dim rg1 As New Regex("(?i)(?<=Argument *=).+")
        Dim rg2 As New Regex("(?i)(?<=Fit_var *=).+")
        Dim rg3 As New Regex("(?i)(?<=Expression *=).+")
        For Each ss As String In My.Computer.FileSystem.GetFiles(s)
            If My.Computer.FileSystem.GetFileInfo(ss).Name = "说明.txt" Then Continue For
            Dim ss1 As String = My.Computer.FileSystem.ReadAllText(ss, System.Text.Encoding.UTF8)
            Dim it As MatchCollection = rg.Matches(ss1)
            For Each mch As Match In it
                ss1 = mch.Value
                Dim ce As New ClassDefExpress
                ' Removes spaces and splits on ASCII commas, full-width commas and "、"; TrimEnd
                ' drops the carriage return that ".+" keeps from CRLF line endings.
                ce.vecArgs = rg1.Match(ss1).Value.TrimEnd(ControlChars.Cr).Replace(" ", "").Replace("，", ",").Replace("、", ",").Split(",")
                ce.vecVars = rg2.Match(ss1).Value.TrimEnd(ControlChars.Cr).Replace(" ", "").Replace("，", ",").Replace("、", ",").Split(",")
                ce.express = rg3.Match(ss1).Value.TrimEnd(ControlChars.Cr)

                Dim l = ce.vecArgs.Length - 1
                ReDim ce.vecIndex(l)
                For j As Integer = 0 To l
                    ce.vecIndex(j) = j
                Next
                vecExpress.Add(ce)
            Next
        Next
        ' Orders formulas by fewer fit variables first, then by fewer arguments.
        vecExpress.Sort(Function(x As ClassDefExpress, y As ClassDefExpress) As Integer
                            If x.vecVars.Length < y.vecVars.Length Then Return -1
                            If x.vecVars.Length > y.vecVars.Length Then Return 1
                            Return x.vecArgs.Length.CompareTo(y.vecArgs.Length)
                        End Function)
        Return True
    End Function
End Class
