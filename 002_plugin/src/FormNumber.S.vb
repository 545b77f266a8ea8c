Imports System.IO
Partial Public Class FormNumber
    Inherits Form

    ' Commands of Case_s (FormNumber.CaseS.vb): equations, strings, sorting, data by index or range,
    ' point clouds, e-mail and the support vector machine.

    ''' <summary>solveequation(A,b): x with A x = b (least squares when A is not square).</summary>
    Private Sub SolveEquation(ByVal a As String, ByVal b As String)
        Dim A_ As Matrix = Nothing, B_ As Matrix = Nothing
        If GetMatrixFromVar(a, 1, A_) = False OrElse GetMatrixFromVar(b, 2, B_) = False Then Return
        Dim am As Integer = A_.K1.GetLength(0), an As Integer = A_.K1.GetLength(1)
        If B_.K1.GetLength(0) <> am Then DispContant("第1、2个参数的行数不一致", False) : Return
        Dim bn As Integer = B_.K1.GetLength(1)
        Dim x(an - 1, bn - 1) As Double
        api_solveLineEquation(A_.K1(0, 0), B_.K1(0, 0), am, an, bn, x(0, 0))
        ShowMatrix(x, 0)
    End Sub

    ''' <summary>symappend(a,b,...): the texts joined into one string.</summary>
    Private Sub SymAppend(ByRef arry() As String, ByVal name As String)
        If arry.Length < 2 Then DispContant("SymAppend至少接收2个参数", False) : Return
        ShowSym(String.Join("", arry.Select(Function(s) ArgText(s))), 0)
    End Sub

    ''' <summary>symisequ(a,b[,ignoreCase]): 1 when the texts are equal, else 0.</summary>
    Private Sub SymIsEqu(ByRef arry() As String)
        If arry.Length < 2 OrElse arry.Length > 3 Then DispContant("SymIsEqu只接收2-3个参数", False) : Return
        Dim ic As Boolean = arry.Length = 3 AndAlso ArgText(arry(2)) <> "0"
        ShowMatrix(String.Compare(ArgText(arry(0)), ArgText(arry(1)), ic) = 0, 0)
    End Sub

    ''' <summary>symmid(s,start[,len]): the part of s from the 1-based start, len characters (to the end by default).</summary>
    Private Sub SymMid(ByVal s As String, ByVal st As String, ByVal ln As String)
        Dim a, l As Double
        If ArgDouble(st, 2, a) = False Then Return
        If a < 1 Then DispContant("第2个参数不能小于1", False) : Return
        s = ArgText(s)
        If ln = "" Then ShowSym(Mid(s, CInt(a)), 0) : Return
        If ArgDouble(ln, 3, l) = False Then Return
        If l < 0 Then DispContant("第3个参数不能小于0", False) : Return
        ShowSym(Mid(s, CInt(a), CInt(l)), 0)
    End Sub

    ''' <summary>symvectorsplit(s[,sep]): the text split at sep (a comma by default) into a symbol vector.</summary>
    Private Sub SymSpilt(ByVal s As String, ByVal sep As String)
        sep = If(sep = "", ",", ArgText(sep).Replace("\n", vbLf))
        ShowSym(ArgText(s).Replace(vbCr, "").Split(New String() {sep}, StringSplitOptions.None).ToList, 0)
    End Sub

    ''' <summary>symremove(s[,where[,chars]]): chars (a space by default) removed everywhere (where 0 or empty), at the start (1), the end (2) or both ends (3).</summary>
    Private Sub SymRemove(ByVal s As String, ByVal chars As String, ByVal where0 As String)
        Dim w As Double = 0
        If where0 <> "" AndAlso ArgDouble(where0, 2, w) = False Then Return
        Dim c As String = ArgText(chars)
        If c = "" Then DispContant("要删除的字符不能为空", False) : Return
        Dim t As String = ArgText(s)
        Select Case CInt(w)
            Case 0 : t = t.Replace(c, "")
            Case 1 : While t.StartsWith(c) : t = t.Substring(c.Length) : End While
            Case 2 : While t.EndsWith(c) : t = t.Substring(0, t.Length - c.Length) : End While
            Case 3
                While t.StartsWith(c) : t = t.Substring(c.Length) : End While
                While t.EndsWith(c) : t = t.Substring(0, t.Length - c.Length) : End While
            Case Else : DispContant("第2个参数只能是0-3", False) : Return
        End Select
        ShowSym(t, 0)
    End Sub

    ''' <summary>symfind(s,sub[,start[,ignoreCase]]): the 1-based position of sub in s from start, 0 when absent.</summary>
    Private Sub SymFind(ByVal s As String, ByVal sb As String, ByVal st As String, ByVal ic As String)
        Dim a As Double = 1
        If st <> "" AndAlso ArgDouble(st, 3, a) = False Then Return
        Dim t As String = ArgText(s)
        If a < 1 OrElse a > t.Length + 1 Then DispContant("第3个参数超出范围", False) : Return
        Dim cmp As StringComparison = If(ic <> "" AndAlso ArgText(ic) <> "0", StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
        ShowMatrix(CDbl(t.IndexOf(ArgText(sb), CInt(a) - 1, cmp) + 1), 0)
    End Sub

    ''' <summary>symvectorfromfile(path): the lines of a text file as a symbol vector.</summary>
    Private Sub SymVectorFromFile(ByVal f As String)
        f = ArgText(f)
        If File.Exists(f) = False Then DispContant("文件不存在:" & f, False) : Return
        ShowSym(File.ReadAllText(f).Replace(vbCr, "").Split(vbLf(0)).ToList, 0)
    End Sub

    ''' <summary>setdatatoclipboard(a,b,...): the texts, or matrices as tab-separated rows, put on the clipboard, one per line.</summary>
    Private Sub SymToClipboard(ByRef arry() As String)
        Dim sb As New Text.StringBuilder
        For Each s As String In arry
            Dim i As Integer = GetMathIndex(s)
            If i <> -1 Then
                Dim k(,) As Double = Math1(i).K1
                For r As Integer = 0 To k.GetLength(0) - 1
                    sb.AppendLine(String.Join(vbTab, Enumerable.Range(0, k.GetLength(1)).Select(Function(c) k(r, c).ToString)))
                Next
            Else
                sb.AppendLine(String.Join(vbCrLf, SymItems(s)))
            End If
        Next
        If sb.Length = 0 Then DispContant("没有要复制的数据", False) : Return
        Clipboard.SetText(sb.ToString)
        ShowMatrix(True, 0)
    End Sub

    ''' <summary>sumbyrange(x[,low[,up[,dim]]]): the sum of the elements in [low, up] (all by default); dim 1 per column, 2 per row.</summary>
    Private Sub SumByRange(ByVal x As String, ByVal lo As String, ByVal up As String, ByVal dm As String)
        Dim m As Matrix = Nothing, a As Double = Double.NegativeInfinity, b As Double = Double.PositiveInfinity, d As Double = 0
        If GetMatrixFromVar(x, 1, m) = False Then Return
        If lo <> "" AndAlso ArgDouble(lo, 2, a) = False Then Return
        If up <> "" AndAlso ArgDouble(up, 3, b) = False Then Return
        If dm <> "" AndAlso ArgDouble(dm, 4, d) = False Then Return
        Dim r As Integer = m.K1.GetLength(0), c As Integer = m.K1.GetLength(1)
        Dim s(If(d = 2, r - 1, 0), If(d = 1, c - 1, 0)) As Double
        For i As Integer = 0 To r - 1
            For j As Integer = 0 To c - 1
                If m.K1(i, j) >= a AndAlso m.K1(i, j) <= b Then s(If(d = 2, i, 0), If(d = 1, j, 0)) += m.K1(i, j)
            Next
        Next
        ShowMatrix(s, 0)
    End Sub

    ''' <summary>setdatabyindex(x,index,value[,col]): a copy of x with x(index) = value (1-based, row by row), or x(index, col) = value.</summary>
    Private Sub SetValueByIndex(ByVal x As String, ByVal idx As String, ByVal v As String, ByVal col As String, ByVal name As String)
        Dim m As Matrix = Nothing, ix As Matrix = Nothing, vm As Matrix = Nothing, cm As Matrix = Nothing
        If GetMatrixFromVar(x, 1, m) = False OrElse GetMatrixFromVar(idx, 2, ix) = False OrElse GetMatrixFromVar(v, 3, vm) = False Then Return
        If col <> "" AndAlso GetMatrixFromVar(col, 4, cm) = False Then Return
        Dim k(,) As Double = CType(m.K1.Clone, Double(,))
        Dim r As Integer = k.GetLength(0), c As Integer = k.GetLength(1)
        Dim id() As Double = CopyArry2DTo1D(ix.K1), vs() As Double = CopyArry2DTo1D(vm.K1)
        Dim cs() As Double = If(cm Is Nothing, Nothing, CopyArry2DTo1D(cm.K1))
        If vs.Length <> 1 AndAlso vs.Length <> id.Length Then DispContant("第3个参数的个数与索引个数不一致", False) : Return
        If cs IsNot Nothing AndAlso cs.Length <> 1 AndAlso cs.Length <> id.Length Then DispContant("第4个参数的个数与索引个数不一致", False) : Return
        For t As Integer = 0 To id.Length - 1
            Dim val As Double = vs(If(vs.Length = 1, 0, t))
            If cs Is Nothing Then
                If id(t) < 1 OrElse id(t) > r * c Then DispContant("第2个参数超出范围", False) : Return
                k((CInt(id(t)) - 1) \ c, (CInt(id(t)) - 1) Mod c) = val
            Else
                Dim cj As Double = cs(If(cs.Length = 1, 0, t))
                If id(t) < 1 OrElse id(t) > r OrElse cj < 1 OrElse cj > c Then DispContant("索引超出范围", False) : Return
                k(CInt(id(t)) - 1, CInt(cj) - 1) = val
            End If
        Next
        ShowMatrix(k, name)
    End Sub

    ''' <summary>sort(x[,descending]): the elements of x sorted (ascending unless the second argument is non-zero), and as the second result their 1-based original positions.</summary>
    Private Sub SortNumber(ByRef arry() As String)
        If arry.Length < 1 OrElse arry.Length > 2 Then DispContant("Sort只接受1-2个参数", False) : Return
        Dim m As Matrix = Nothing, d As Double = 0
        If GetMatrixFromVar(arry(0), 1, m) = False Then Return
        If arry.Length = 2 AndAlso ArgDouble(arry(1), 2, d) = False Then Return
        Dim v() As Double = CopyArry2DTo1D(m.K1)
        Dim idx(v.Length - 1) As Integer
        data_sort(v(0), v.Length, idx(0), If(d = 0, CByte(1), CByte(0)))
        ShowMatrix(v, 0)
        If Names.Length > 1 Then ShowMatrix(idx.Select(Function(i) CDbl(i + 1)).ToArray, 1)
    End Sub

    ''' <summary>savepointtoply(path,points[,colors]): an ASCII PLY file of the n×3 points, with n×3 RGB colours (0-255) when given.</summary>
    Private Sub SavePointToPly(ByRef arry() As String)
        Dim p As Matrix = Nothing, c As Matrix = Nothing
        If GetMatrixFromVar(arry(1), 2, p) = False Then Return
        If p.K1.GetLength(1) <> 3 Then DispContant("第2个参数必须是n*3的矩阵", False) : Return
        Dim n As Integer = p.K1.GetLength(0)
        If arry.Length > 2 Then
            If GetMatrixFromVar(arry(2), 3, c) = False Then Return
            If c.K1.GetLength(0) <> n OrElse c.K1.GetLength(1) <> 3 Then DispContant("第3个参数必须是与点数相同的n*3矩阵", False) : Return
        End If
        Dim sb As New Text.StringBuilder
        sb.Append("ply" & vbLf & "format ascii 1.0" & vbLf & "element vertex " & n & vbLf & "property float x" & vbLf & "property float y" & vbLf & "property float z" & vbLf)
        If c IsNot Nothing Then sb.Append("property uchar red" & vbLf & "property uchar green" & vbLf & "property uchar blue" & vbLf)
        sb.Append("end_header" & vbLf)
        Dim inv = Globalization.CultureInfo.InvariantCulture
        For i As Integer = 0 To n - 1
            sb.Append(p.K1(i, 0).ToString(inv) & " " & p.K1(i, 1).ToString(inv) & " " & p.K1(i, 2).ToString(inv))
            If c IsNot Nothing Then
                For j As Integer = 0 To 2
                    sb.Append(" " & CInt(Math.Max(0, Math.Min(255, c.K1(i, j)))).ToString)
                Next
            End If
            sb.Append(vbLf)
        Next
        Try
            File.WriteAllText(ArgText(arry(0)), sb.ToString)
        Catch ex As Exception
            DispContant("保存失败:" & ex.Message, False)
            Return
        End Try
        ShowMatrix(True, 0)
    End Sub

    ''' <summary>
    ''' sendemail(host,from,password,to,subject[,body[,attachments[,port[,cc[,ssl[,displayName]]]]]]):
    ''' sends through the SMTP server the user names. Receivers, cc and attachments are separated
    ''' by ";"; port defaults to 25, ssl to 1 (on). Shows 1 when sent, 0 with the reason otherwise.
    ''' </summary>
    Private Sub SendEmail(ByVal host As String, ByVal from As String, ByVal pwd As String, ByVal toAddr As String, ByVal subject As String,
                          ByVal body As String, ByVal files As String, ByVal port As String, ByVal cc As String, ByVal ssl As String, ByVal display As String)
        Dim pt As Double = 25, sl As Double = 1
        If port <> "" AndAlso ArgDouble(port, 8, pt) = False Then Return
        If ssl <> "" AndAlso ArgDouble(ssl, 10, sl) = False Then Return
        Try
            Using msg As New Net.Mail.MailMessage()
                msg.From = If(display = "", New Net.Mail.MailAddress(ArgText(from)), New Net.Mail.MailAddress(ArgText(from), ArgText(display)))
                For Each a As String In ArgText(toAddr).Split(";"c).Where(Function(s) s.Trim <> "")
                    msg.To.Add(a.Trim)
                Next
                For Each a As String In ArgText(cc).Split(";"c).Where(Function(s) s.Trim <> "")
                    msg.CC.Add(a.Trim)
                Next
                msg.Subject = ArgText(subject)
                msg.Body = ArgText(body)
                For Each a As String In ArgText(files).Split(";"c).Where(Function(s) s.Trim <> "")
                    msg.Attachments.Add(New Net.Mail.Attachment(a.Trim))
                Next
                Using smtp As New Net.Mail.SmtpClient(ArgText(host), CInt(pt))
                    smtp.EnableSsl = sl <> 0
                    smtp.Credentials = New Net.NetworkCredential(ArgText(from), ArgText(pwd))
                    smtp.Send(msg)
                End Using
            End Using
        Catch ex As Exception
            DispContant("发送失败:" & ex.Message, False)
            ShowMatrix(False, 0)
            Return
        End Try
        ShowMatrix(True, 0)
    End Sub

    ''' <summary>
    ''' The svm* commands on an SVMModule.ClassSVM_c object. code: 0 svmcreate(type), 1
    ''' svmsolve(obj[,ms]), 2 svmgetparam(obj), 3 svmsettype(obj,type[,p1[,p2[,p3]]]), 4
    ''' svmsetpenalty(obj,c), 5 svmsetdata(obj,y,x), 6 svmpredict(obj,x[,flag]), 7 svmgetscore(obj),
    ''' 8 svmstop(obj), 9 svmsetkerneldata(obj,y,xixj), 10 svmsetlimit(obj,num[,lp[,score]]).
    ''' </summary>
    Private Sub SVMFun(ByRef arry() As String, ByVal code As Integer)
        If code = 0 Then
            Dim o As New SVMModule.ClassSVM_c
            o.SetType(ArgText(arry(0)), New List(Of Double))
            ShowObject(o, 0)
            Return
        End If
        If arry.Length = 0 OrElse arry(0) = "" Then DispContant("缺少SVM对象参数", False) : Return
        Dim obj As Object = Nothing
        If GetObjArg(arry(0), 1, obj) = False Then Return
        Dim svm As SVMModule.ClassSVM_c = TryCast(obj, SVMModule.ClassSVM_c)
        If svm Is Nothing Then DispContant("第1个参数不是SVM对象", False) : Return
        Dim a As Matrix = Nothing, b As Matrix = Nothing, d As Double
        Select Case code
            Case 1
                If svm.IsSetData = False Then DispContant("请先设置训练数据", False) : Return
                d = 0
                If arry.Length > 1 AndAlso ArgDouble(arry(1), 2, d) = False Then Return
                svm.Solve(RichTextBox_math1, CInt(d))
                If d <= 0 Then
                    While svm.IsRun : Threading.Thread.Sleep(10) : End While
                    ShowMatrix(svm.GetScore, 0)
                End If
            Case 2
                If svm.IsAllowPredict = False Then DispContant("SVM尚未训练", False) : Return
                Dim w(0, 0) As Double, b0 As Double
                svm.GetParam(w, b0)
                ShowMatrix(w, 0)
                If Names.Length > 1 Then ShowMatrix(b0, 1)
            Case 3
                Dim ps As New List(Of Double)
                For i As Integer = 2 To arry.Length - 1
                    If ArgDouble(arry(i), i + 1, d) = False Then Return
                    ps.Add(d)
                Next
                svm.SetType(ArgText(arry(1)), ps)
                ShowMatrix(True, 0)
            Case 4
                If ArgDouble(arry(1), 2, d) = False Then Return
                If d <= 0 Then DispContant("第2个参数必须大于0", False) : Return
                svm.SetPenalty(d)
                ShowMatrix(True, 0)
            Case 5, 9
                If GetMatrixFromVar(arry(1), 2, a) = False OrElse GetMatrixFromVar(arry(2), 3, b) = False Then Return
                If b.K1.GetLength(0) <> a.K1.Length Then DispContant("第2、3个参数的行数不一致", False) : Return
                If code = 5 Then svm.SetTrainData(a.K1, b.K1) : ShowMatrix(True, 0) Else ShowMatrix(svm.SetKernelData(a.K1, b.K1), 0)
            Case 6
                If svm.IsAllowPredict = False Then DispContant("SVM尚未训练", False) : Return
                If GetMatrixFromVar(arry(1), 2, a) = False Then Return
                If a.K1.GetLength(1) <> svm.GetInputDim Then DispContant("第2个参数的列数应为" & svm.GetInputDim, False) : Return
                d = 0
                If arry.Length > 2 AndAlso ArgDouble(arry(2), 3, d) = False Then Return
                Dim y(0, 0) As Double
                svm.Predict(a.K1, y, d <> 0)
                ShowMatrix(y, 0)
            Case 7
                ShowMatrix(svm.GetScore, 0)
            Case 8
                svm.StopRun()
                ShowMatrix(True, 0)
            Case 10
                Dim v() As Double = {0, 0, 0}
                For i As Integer = 1 To arry.Length - 1
                    If ArgDouble(arry(i), i + 1, v(i - 1)) = False Then Return
                Next
                svm.SetLimit(CInt(v(0)), CInt(v(1)), v(2))
                ShowMatrix(True, 0)
        End Select
    End Sub
End Class
