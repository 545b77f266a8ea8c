''' <summary>
''' The members behind the t, v, w and x commands (timers, text files, variables, XML, web
''' requests, wavelets, windows) and the small variable helpers that the command files call.
''' </summary>
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' mode: 255 create, 0 run, 4 set code, 3 set fixed, 2 set time, 1 stop. The timer is a
    ''' ClassTime held in an object variable.
    ''' </summary>
    Private Sub timerFun(ByVal obj As String, ByVal v As String, ByVal mode As Integer)
        If mode = 255 Then
            Dim t As New ClassTime
            t.objFun = Me
            ShowObject(t, 0)
            Exit Sub
        End If
        Dim flag As Integer = 0
        Dim ix As Integer = GetObjIndex(obj)
        If ix <> -1 AndAlso TypeOf ObjVar_(ix).Value Is ClassTime Then
            Dim t As ClassTime = ObjVar_(ix).Value
            Dim d As Double
            Select Case mode
                Case 0
                    If t.timeInterval > 0 Then t.RunTime() : flag = 1
                Case 1
                    t.StopTime() : flag = 1
                Case 2
                    If GetDoubleFromVar(v, d) AndAlso d >= 1 Then t.SetTime(CInt(d)) : flag = 1
                Case 3
                    ' Without a value the timer keeps a fixed rate.
                    If v = "" Then
                        t.isFixedTime = True : flag = 1
                    ElseIf GetDoubleFromVar(v, d) Then
                        t.isFixedTime = (d <> 0) : flag = 1
                    End If
                Case 4
                    t.code = getSymMatrix(v) : flag = 1
            End Select
        End If
        ObjSetFlag(flag, 0)
    End Sub

    ''' <summary>
    ''' Reads (isWrite False) or writes a text file. file empty asks for a path; enc is an optional
    ''' encoding name. Reading shows the text in output 0; when s is given the text is split on it.
    ''' </summary>
    Private Sub TextFun(ByVal file As String, ByVal s As String, ByVal enc As String, ByVal isWrite As Boolean)
        file = getSymMatrix(file)
        enc = getSymMatrix(enc)
        If file = "" Then
            Dim dlg As FileDialog
            If isWrite Then dlg = New SaveFileDialog Else dlg = New OpenFileDialog
            dlg.Filter = "*.txt|*.txt|*.*|*.*"
            If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            file = dlg.FileName
        End If
        Dim encoding As System.Text.Encoding = Nothing
        If enc <> "" Then
            Try
                encoding = System.Text.Encoding.GetEncoding(enc)
            Catch ex As Exception
                DispContant("编码名称有误:" & enc, False) : Exit Sub
            End Try
        End If
        Try
            If isWrite Then
                Dim text As String
                Dim ix As Integer = GetSymIndex(s)
                If ix <> -1 Then
                    text = String.Join(vbCrLf, CType(SymValue_(ix).ArryValue.ToArray(GetType(String)), String()))
                Else
                    ix = GetMathIndex(s)
                    If ix <> -1 Then
                        Dim sb As New System.Text.StringBuilder
                        Dim k(,) As Double = Math1(ix).K1
                        For i As Integer = 0 To k.GetLength(0) - 1
                            For j As Integer = 0 To k.GetLength(1) - 1
                                If j > 0 Then sb.Append(vbTab)
                                sb.Append(k(i, j).ToString)
                            Next
                            If i < k.GetLength(0) - 1 Then sb.Append(vbCrLf)
                        Next
                        text = sb.ToString
                    Else
                        text = s
                    End If
                End If
                If encoding Is Nothing Then encoding = System.Text.Encoding.UTF8
                IO.File.WriteAllText(file, text, encoding)
                DispContant("已写入:" & file, False)
            Else
                If Not IO.File.Exists(file) Then DispContant("文件不存在:" & file, False) : Exit Sub
                If encoding Is Nothing Then encoding = Run_Function.GetFileEncoding(file)
                Dim text As String = IO.File.ReadAllText(file, encoding)
                s = getSymMatrix(s)
                If s = "" Then
                    ShowSym(text, 0)
                Else
                    Dim list As New List(Of String)(text.Split(New String() {s.Replace("\n", vbLf).Replace("\t", vbTab)}, StringSplitOptions.None))
                    ShowSym(list, 0)
                End If
            End If
        Catch ex As Exception
            DispContant(ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Evaluates each text item of arry(0) (a symbol variable or one text) as an expression of the
    ''' command line and keeps the numbers in a column matrix; an item whose result is no number
    ''' takes arry(1).
    ''' </summary>
    Private Sub ToNumberRun(ByRef arry() As String, ByVal name As String)
        Dim def As Double
        If GetDoubleFromVar(arry(1), def) = False Then DispContant("第2个参数有误", False) : Exit Sub
        Dim items As New List(Of String)
        Dim ix As Integer = GetSymIndex(arry(0))
        If ix <> -1 Then
            For Each o In SymValue_(ix).ArryValue
                items.Add(o.ToString)
            Next
        Else
            items.Add(arry(0))
        End If
        Dim y(items.Count - 1) As Double
        For i As Integer = 0 To items.Count - 1
            Dim k(,) As Double = Nothing
            Try
                k = EvalMatrix(LowerOutsideQuotes(items(i)))
            Catch ex As Exception
            End Try
            If k IsNot Nothing AndAlso k.Length = 1 Then y(i) = k(0, 0) Else y(i) = def
        Next
        ShowMatrix(y, 0)
    End Sub

    Private Function VariableExists(ByVal v As String) As Boolean
        Return GetMathIndex(v) <> -1 OrElse GetSymIndex(v) <> -1 OrElse GetObjIndex(v) <> -1
    End Function

    ''' <summary>
    ''' 1 for each named variable that exists (matrix, symbol or object), else 0, in the order given.
    ''' </summary>
    Private Sub VariableIsExist(ByRef arry() As String, ByVal name As String)
        Dim y(arry.Length - 1) As Double
        For i As Integer = 0 To arry.Length - 1
            If VariableExists(arry(i).Trim) Then y(i) = 1
        Next
        If y.Length = 1 Then ShowMatrix(y(0), 0) Else ShowMatrix(y, 0)
    End Sub

    ''' <summary>
    ''' 1 when both names hold the same matrix values or the same symbol items, else 0.
    ''' </summary>
    Private Sub VariableIsEqu(ByVal a As String, ByVal b As String)
        If Not VariableExists(a) Then DispContant("变量" & a & "不存在", False) : Exit Sub
        If Not VariableExists(b) Then DispContant("变量" & b & "不存在", False) : Exit Sub
        Dim equ As Boolean = False
        Dim i1 As Integer = GetMathIndex(a), i2 As Integer = GetMathIndex(b)
        If i1 <> -1 And i2 <> -1 Then
            Dim k1(,) As Double = Math1(i1).K1, k2(,) As Double = Math1(i2).K1
            equ = k1.GetLength(0) = k2.GetLength(0) AndAlso k1.Length = k2.Length
            If equ Then
                For i As Integer = 0 To k1.GetLength(0) - 1
                    For j As Integer = 0 To k1.GetLength(1) - 1
                        If k1(i, j) <> k2(i, j) Then equ = False
                    Next
                Next
            End If
        Else
            i1 = GetSymIndex(a) : i2 = GetSymIndex(b)
            If i1 <> -1 And i2 <> -1 Then
                Dim s1 As ArrayList = SymValue_(i1).ArryValue, s2 As ArrayList = SymValue_(i2).ArryValue
                equ = s1.Count = s2.Count
                For i As Integer = 0 To s1.Count - 1
                    If equ AndAlso s1(i).ToString <> s2(i).ToString Then equ = False
                Next
            Else
                i1 = GetObjIndex(a) : i2 = GetObjIndex(b)
                If i1 <> -1 And i2 <> -1 Then equ = Object.Equals(ObjVar_(i1).Value, ObjVar_(i2).Value)
            End If
        End If
        ShowMatrix(equ, 0)
    End Sub

    ''' <summary>
    ''' mode: 0 create (from a file or from XML text), 1 select a node by XPath, 2 inner text,
    ''' 3 attribute value.
    ''' </summary>
    Private Sub XmlFun(ByVal a As String, ByVal b As String, ByVal mode As Integer)
        Try
            If mode = 0 Then
                a = getSymMatrix(a)
                Dim doc As New Xml.XmlDocument
                If IO.File.Exists(a) Then doc.Load(a) Else doc.LoadXml(a)
                ShowObject(doc, 0)
                Exit Sub
            End If
            Dim ix As Integer = GetObjIndex(a)
            If ix = -1 OrElse Not TypeOf ObjVar_(ix).Value Is Xml.XmlNode Then DispContant("第1个参数必须为Xml对象", False) : Exit Sub
            Dim node As Xml.XmlNode = ObjVar_(ix).Value
            b = getSymMatrix(b)
            Select Case mode
                Case 1
                    Dim n As Xml.XmlNode = node.SelectSingleNode(b)
                    If n Is Nothing Then DispContant("未找到节点:" & b, False) Else ShowObject(n, 0)
                Case 2
                    ShowSym((node.InnerText), 0)
                Case 3
                    If node.Attributes Is Nothing OrElse node.Attributes(b) Is Nothing Then
                        DispContant("未找到属性:" & b, False)
                    Else
                        ShowSym(node.Attributes(b).Value, 0)
                    End If
            End Select
        Catch ex As Exception
            DispContant(ex.Message, False)
        End Try
    End Sub

#Region "web"
    ''' <summary>mode 0 a ClassWeb request object, 1 a cookie container.</summary>
    Private Sub WebCreate(ByVal mode As Integer)
        If mode = 0 Then ShowObject(New ClassWeb, 0) Else ShowObject(New Net.CookieContainer, 0)
    End Sub

    Private Function GetWebObj(ByVal name As String) As ClassWeb
        Dim ix As Integer = GetObjIndex(name)
        If ix <> -1 AndAlso TypeOf ObjVar_(ix).Value Is ClassWeb Then Return ObjVar_(ix).Value
        DispContant("第1个参数必须为Web对象", False)
        Return Nothing
    End Function

    ''' <summary>
    ''' code: 0 accept, 1 connection, 2 content type, 3 host, 4 media type, 5 referer, 6 uri,
    ''' 7 user agent, 16 allow auto redirect, 17 keep alive, 18 timeout, 32 cookie container,
    ''' 33 proxy ("ip:port").
    ''' </summary>
    Private Sub WebSet(ByVal obj As String, ByVal v As String, ByVal code As Integer)
        Dim w As ClassWeb = GetWebObj(obj)
        If w Is Nothing Then Exit Sub
        Dim flag As Integer = 1
        Dim s As String = getSymMatrix(v)
        Dim d As Double
        Select Case code
            Case 0 : w.SetAccept(s)
            Case 1 : w.SetConnection(s)
            Case 2 : w.SetContentType(s)
            Case 3 : w.SetHost(s)
            Case 4 : w.SetMediaType(s)
            Case 5 : w.SetReferer(s)
            Case 6 : w.SetUri(s)
            Case 7 : w.SetUserAgent(s)
            Case 16, 17, 18
                If GetDoubleFromVar(v, d) = False Then
                    flag = 0
                ElseIf code = 16 Then
                    w.SetAllowAutoRedirect(d <> 0)
                ElseIf code = 17 Then
                    w.SetKeepAlive(d <> 0)
                Else
                    w.SetTimeout(CInt(d))
                End If
            Case 32
                Dim ix As Integer = GetObjIndex(v)
                If ix <> -1 AndAlso TypeOf ObjVar_(ix).Value Is Net.CookieContainer Then w.SetCookieContainer(ObjVar_(ix).Value) Else flag = 0
            Case 33
                Dim p As Integer = s.LastIndexOf(":")
                Dim port As Integer
                If p > 0 AndAlso Integer.TryParse(s.Substring(p + 1), port) Then w.SetProxy(s.Substring(0, p), port) Else flag = 0
        End Select
        ObjSetFlag(flag, 0)
    End Sub

    ''' <summary>mode 0: proxy from an address and a port.</summary>
    Private Sub WebRun2Var(ByVal obj As String, ByVal a As String, ByVal b As String, ByVal mode As Integer)
        Dim w As ClassWeb = GetWebObj(obj)
        If w Is Nothing Then Exit Sub
        Dim port As Double, flag As Integer = 0
        If GetDoubleFromVar(b, port) Then w.SetProxy(getSymMatrix(a), CInt(port)) : flag = 1
        ObjSetFlag(flag, 0)
    End Sub

    ''' <summary>With a name and a value adds a header; with neither clears the headers.</summary>
    Private Sub WebAddHeader(ByVal obj As String, ByVal name As String, ByVal value As String)
        Dim w As ClassWeb = GetWebObj(obj)
        If w Is Nothing Then Exit Sub
        If name = "" Then w.ClearHeader() Else w.AddHeader(getSymMatrix(name), getSymMatrix(value))
        Dim flag As Integer = 1
        ObjSetFlag(flag, 0)
    End Sub

    ''' <summary>Adds the cookies of the last response to the cookie container c.</summary>
    Private Sub WebAddCookie(ByVal obj As String, ByVal c As String)
        Dim w As ClassWeb = GetWebObj(obj)
        If w Is Nothing Then Exit Sub
        Dim flag As Integer = 0
        Dim ix As Integer = GetObjIndex(c)
        If ix <> -1 AndAlso TypeOf ObjVar_(ix).Value Is Net.CookieContainer Then
            Dim cc As Net.CookieContainer = ObjVar_(ix).Value
            If w.AddCookieFromResponse(cc) Then flag = 1
        Else
            DispContant("第2个参数必须为Cookie容器对象", False)
        End If
        ObjSetFlag(flag, 0)
    End Sub

    ''' <summary>mode 0 GET, 1 POST, with data as the query or the body. Output: 1 or 0.</summary>
    Private Sub WebRun(ByVal obj As String, ByVal data As String, ByVal mode As Integer)
        Dim w As ClassWeb = GetWebObj(obj)
        If w Is Nothing Then Exit Sub
        Dim flag As Integer = 0
        data = getSymMatrix(data)
        Try
            If mode = 0 Then
                If w.RunGET(data) Then flag = 1
            Else
                If w.RunPOST(data) Then flag = 1
            End If
        Catch ex As Exception
            DispContant(ex.Message, False)
        End Try
        ObjSetFlag(flag, 0)
    End Sub

    ''' <summary>
    ''' code as in WebSet, plus 10 response text, 26 response bytes, 34 request cookies,
    ''' 35 response cookies, 46 response image.
    ''' </summary>
    Private Sub WebGet(ByVal obj As String, ByVal code As Integer)
        Dim w As ClassWeb = GetWebObj(obj)
        If w Is Nothing Then Exit Sub
        Select Case code
            Case 0 : ShowSym(w.accept_, 0)
            Case 1 : ShowSym(w.connection_, 0)
            Case 2 : ShowSym(w.contentType_, 0)
            Case 3 : ShowSym(w.host_, 0)
            Case 4 : ShowSym(w.mediaType_, 0)
            Case 5 : ShowSym(w.referer_, 0)
            Case 6 : ShowSym(w.uri_, 0)
            Case 7 : ShowSym(w.userAgent_, 0)
            Case 10 : ShowSym(w.GetResponseContentAsText(), 0)
            Case 16 : ShowMatrix(w.allowAutoRedirect_, 0)
            Case 17 : ShowMatrix(w.keepAlive_, 0)
            Case 18 : ShowMatrix(CDbl(w.timeout_), 0)
            Case 26
                Dim b() As Byte = w.GetResponseContentToByte()
                Dim y(b.Length - 1) As Double
                For i As Integer = 0 To b.Length - 1
                    y(i) = b(i)
                Next
                ShowMatrix(y, 0)
            Case 33
                If w.proxy_ Is Nothing Then ShowSym("", 0) Else ShowSym(w.proxy_.Address.ToString, 0)
            Case 34
                If w.cookieContainer_ Is Nothing OrElse w.uri_ = "" Then
                    ShowSym("", 0)
                Else
                    ShowSym(w.cookieContainer_.GetCookieHeader(New Uri(w.uri_)), 0)
                End If
            Case 35 : ShowSym(w.GetResponseCookies(), 0)
            Case 46
                Dim img As Bitmap = w.GetResponseContentAsImage()
                If img Is Nothing Then DispContant("响应内容不是图像", False) Else ShowObject(img, 0)
        End Select
    End Sub
#End Region

#Region "wavelet"
    Private Function GetWaveObj(ByVal name As String) As ClassWavelet1D
        Dim ix As Integer = GetObjIndex(name)
        If ix <> -1 AndAlso TypeOf ObjVar_(ix).Value Is ClassWavelet1D Then Return ObjVar_(ix).Value
        DispContant("第1个参数必须为一维小波对象", False)
        Return Nothing
    End Function

    ''' <summary>The layer of the chain whose deep is given; empty deep is the top layer.</summary>
    Private Function GetWaveLayer(ByVal ws As ClassWavelet1D, ByVal deep As String) As ClassWavelet1D
        deep = getSymMatrix(deep)
        If deep = "" Then Return ws
        Dim d As Integer
        If Integer.TryParse(deep, d) = False Then Return Nothing
        Do While ws IsNot Nothing AndAlso ws.deep <> d
            ws = ws.nextLayer
        Loop
        Return ws
    End Function

    ''' <summary>
    ''' A one-dimensional wavelet object on data with the filters named by filter (db1 ... or a
    ''' four-column matrix: low/high decomposition, low/high rebuild).
    ''' </summary>
    Private Sub Wavelet1DCreate(ByVal data As String, ByVal filter As String)
        Dim ix As Integer = GetMathIndex(data)
        If ix = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        Dim f(,) As Double
        Dim jF As Integer = GetMathIndex(filter)
        If jF <> -1 Then
            f = Math1(jF).K1
            If f.Length <> f.GetLength(0) * 4 Then DispContant("第2个参数有误", False) : Exit Sub
        Else
            f = Wavelet_FilterFun(getSymMatrix(filter))
            If f.Length = 1 Then DispContant("第2个参数有误", False) : Exit Sub
        End If
        Dim L As Integer = f.GetLength(0) - 1
        Dim w As New ClassWavelet1D
        ReDim w.decParameterLow(L), w.decParameterHigh(L), w.rebuildParameterLow(L), w.rebuildParameterHigh(L)
        For i As Integer = 0 To L
            w.decParameterLow(i) = f(i, 0)
            w.decParameterHigh(i) = f(i, 1)
            w.rebuildParameterLow(i) = f(i, 2)
            w.rebuildParameterHigh(i) = f(i, 3)
        Next
        w.lowData = CopyArry2DTo1D(Math1(ix).K1)
        ShowObject(w, 0)
    End Sub

    ''' <summary>
    ''' mode 0: decompose the chain down to layers levels (default 1) with the filters of the top
    ''' layer (or those of filter); mode 1: rebuild from the deepest layer back to the top, and show
    ''' the rebuilt data.
    ''' </summary>
    Private Sub Wavelet1D_Run(ByVal wave As String, ByVal layers As String, ByVal filter As String, ByVal mode As Integer)
        Dim w As ClassWavelet1D = GetWaveObj(wave)
        If w Is Nothing Then Exit Sub
        Dim flag As Integer = 0
        If mode = 0 Then
            Dim n As Integer = 1
            layers = getSymMatrix(layers)
            If layers <> "" AndAlso (Integer.TryParse(layers, n) = False OrElse n < 1) Then DispContant("第2个参数有误", False) : Exit Sub
            If filter <> "" Then
                Dim f(,) As Double = Wavelet_FilterFun(getSymMatrix(filter))
                If f.Length = 1 Then DispContant("第3个参数有误", False) : Exit Sub
                Dim L As Integer = f.GetLength(0) - 1
                ReDim w.decParameterLow(L), w.decParameterHigh(L), w.rebuildParameterLow(L), w.rebuildParameterHigh(L)
                For i As Integer = 0 To L
                    w.decParameterLow(i) = f(i, 0) : w.decParameterHigh(i) = f(i, 1)
                    w.rebuildParameterLow(i) = f(i, 2) : w.rebuildParameterHigh(i) = f(i, 3)
                Next
            End If
            Dim ws As ClassWavelet1D = w
            For k As Integer = 1 To n
                If ws.lowData.Length < 2 Then Exit For
                If k > 1 Then
                    ws.decParameterLow = w.decParameterLow : ws.decParameterHigh = w.decParameterHigh
                    ws.rebuildParameterLow = w.rebuildParameterLow : ws.rebuildParameterHigh = w.rebuildParameterHigh
                End If
                ws.nextLayer = New ClassWavelet1D
                ws.nextLayer.deep = ws.deep + 1
                ws.nextLayer.upLayer = ws
                If ws.Decomposition() = False Then Exit For
                ws = ws.nextLayer
                flag = 1
            Next
            ObjSetFlag(flag, 0)
        Else
            Dim ws As ClassWavelet1D = w
            Do While ws.nextLayer IsNot Nothing
                ws = ws.nextLayer
            Loop
            Do While ws.deep <> 0 AndAlso ws.upLayer IsNot Nothing
                ws.Rebuild()
                ws = ws.upLayer
            Loop
            Dim res(0, 0) As Double
            w.GetLowData(res)
            ShowMatrix(res, 0)
        End If
    End Sub

    ''' <summary>
    ''' code: 0-3 the low/high decomposition and low/high rebuild filters, 4 low noise threshold,
    ''' 5 high noise threshold, 8 low data, 16 high data, of the layer whose deep is given.
    ''' </summary>
    Private Sub Wavelet1DGetParameter(ByVal wave As String, ByVal deep As String, ByVal code As Integer)
        Dim w As ClassWavelet1D = GetWaveObj(wave)
        If w Is Nothing Then Exit Sub
        Dim ws As ClassWavelet1D = GetWaveLayer(w, deep)
        If ws Is Nothing Then DispContant("第2个参数有误", False) : Exit Sub
        Dim k(0, 0) As Double
        Select Case code
            Case 0 : ws.GetK(ws.decParameterLow, k)
            Case 1 : ws.GetK(ws.decParameterHigh, k)
            Case 2 : ws.GetK(ws.rebuildParameterLow, k)
            Case 3 : ws.GetK(ws.rebuildParameterHigh, k)
            Case 4 : k(0, 0) = ws.noiseLowThreshold
            Case 5 : k(0, 0) = ws.noiseHighThreshold
            Case 8 : ws.GetLowData(k)
            Case 16 : ws.GetHighData(k)
        End Select
        ShowMatrix(k, 0)
    End Sub

    ''' <summary>
    ''' mode: 0/1 set the low/high noise threshold to v, 4/5 multiply it by v, 9/8 set it to
    ''' v times the median absolute value / 0.6745 of that band, 2/3 hard-threshold the low/high
    ''' band with the replacement value v. deep picks one layer; empty deep means every layer.
    ''' </summary>
    Private Sub Wavelet1DNoise_Fun(ByVal wave As String, ByVal v As String, ByVal deep As String, ByVal mode As Integer)
        Dim w As ClassWavelet1D = GetWaveObj(wave)
        If w Is Nothing Then Exit Sub
        Dim value As Double = If(mode = 4 Or mode = 5 Or mode = 8 Or mode = 9, 1.0, 0.0)
        If v <> "" AndAlso GetDoubleFromVar(v, value) = False Then DispContant("第2个参数有误", False) : Exit Sub
        Dim layers As New List(Of ClassWavelet1D)
        If getSymMatrix(deep) = "" Then
            Dim ws As ClassWavelet1D = w
            Do While ws IsNot Nothing
                layers.Add(ws)
                ws = ws.nextLayer
            Loop
        Else
            Dim ws As ClassWavelet1D = GetWaveLayer(w, deep)
            If ws Is Nothing Then DispContant("第3个参数有误", False) : Exit Sub
            layers.Add(ws)
        End If
        For Each ws In layers
            Dim isHigh As Boolean = (mode = 1 Or mode = 3 Or mode = 5 Or mode = 8)
            Select Case mode
                Case 0 : ws.noiseLowThreshold = value
                Case 1 : ws.noiseHighThreshold = value
                Case 4 : ws.noiseLowThreshold *= value
                Case 5 : ws.noiseHighThreshold *= value
                Case 8, 9
                    Dim d() As Double = If(isHigh, ws.highData, ws.lowData)
                    Dim a(d.Length - 1) As Double
                    For i As Integer = 0 To d.Length - 1
                        a(i) = Math.Abs(d(i))
                    Next
                    Array.Sort(a)
                    Dim med As Double = If(a.Length Mod 2 = 1, a(a.Length \ 2), (a(a.Length \ 2 - 1) + a(a.Length \ 2)) / 2)
                    If isHigh Then ws.noiseHighThreshold = med / 0.6745 * value Else ws.noiseLowThreshold = med / 0.6745 * value
                Case 2, 3 : ws.NoiseReduction_Hard(value, isHigh)
            End Select
        Next
        Dim flag As Integer = 1
        ObjSetFlag(flag, 0)
    End Sub
#End Region

    ''' <summary>
    ''' Maximum-likelihood Weibull fit of the samples x (with counts f, or 1 each when f is not a
    ''' matrix). k0 is the starting shape (default 1). Output: shape k and scale λ.
    ''' </summary>
    Private Sub WeibullFit(ByVal x As String, ByVal f As String, ByVal k0 As String)
        Dim ix As Integer = GetMathIndex(x)
        If ix = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        Dim xs() As Double = CopyArry2DTo1D(Math1(ix).K1)
        Dim ws(xs.Length - 1) As Double
        Dim iw As Integer = GetMathIndex(f)
        If iw <> -1 Then
            If Math1(iw).K1.Length <> xs.Length Then DispContant("第1、2个参数元素个数必须相同", False) : Exit Sub
            ws = CopyArry2DTo1D(Math1(iw).K1)
        Else
            For i As Integer = 0 To ws.Length - 1
                ws(i) = 1
            Next
        End If
        For i As Integer = 0 To xs.Length - 1
            If xs(i) <= 0 Then DispContant("数据必须大于0", False) : Exit Sub
        Next
        Dim k As Double = 1
        If k0 <> "" AndAlso (GetDoubleFromVar(k0, k) = False OrElse k <= 0) Then DispContant("第3个参数有误", False) : Exit Sub
        Dim W As Double = 0, sLn As Double = 0
        For i As Integer = 0 To xs.Length - 1
            W += ws(i) : sLn += ws(i) * Math.Log(xs(i))
        Next
        ' Newton steps on g(k) = S1/S0 - 1/k - mean(ln x) = 0.
        For it As Integer = 1 To 200
            Dim s0 As Double = 0, s1 As Double = 0, s2 As Double = 0
            For i As Integer = 0 To xs.Length - 1
                Dim l As Double = Math.Log(xs(i)), p As Double = ws(i) * Math.Pow(xs(i), k)
                s0 += p : s1 += p * l : s2 += p * l * l
            Next
            Dim g As Double = s1 / s0 - 1 / k - sLn / W
            Dim dg As Double = (s2 * s0 - s1 * s1) / (s0 * s0) + 1 / (k * k)
            Dim kn As Double = k - g / dg
            If kn <= 0 Then kn = k / 2
            If Math.Abs(kn - k) < 0.000000000001 * k Then k = kn : Exit For
            k = kn
        Next
        Dim sk As Double = 0
        For i As Integer = 0 To xs.Length - 1
            sk += ws(i) * Math.Pow(xs(i), k)
        Next
        Dim res(0, 1) As Double
        res(0, 0) = k : res(0, 1) = Math.Pow(sk / W, 1 / k)
        ShowMatrix(res, 0)
    End Sub

    ''' <summary>mode 0 closes the window named by the object variable, 1 restarts it (hide and show), 3 refreshes this window.</summary>
    Private Sub WindowsFun(ByVal obj As String, ByVal mode As Integer)
        Dim flag As Integer = 0
        If mode = 3 Then
            Me.Refresh() : flag = 1
        Else
            Dim ix As Integer = GetObjIndex(obj)
            If ix <> -1 AndAlso TypeOf ObjVar_(ix).Value Is Form Then
                Dim f As Form = ObjVar_(ix).Value
                If mode = 0 Then
                    f.Close()
                Else
                    f.Hide() : f.Show()
                End If
                flag = 1
            Else
                DispContant("参数必须为窗体对象", False)
            End If
        End If
        ObjSetFlag(flag, 0)
    End Sub

    ''' <summary>
    ''' An empty s gives def. Otherwise s (a number, a 1×1 matrix or a symbol) must be a whole
    ''' number; k is the argument's position for the message.
    ''' </summary>
    Public Function GetIntegerFromStr(ByVal s As String, ByRef v As Integer, Optional ByVal def As Integer = 0, Optional ByVal k As Integer = 1) As Boolean
        If s Is Nothing OrElse s.Trim = "" Then v = def : Return True
        Dim d As Double
        If GetDoubleFromVar(s, d) = False AndAlso Double.TryParse(getSymMatrix(s), d) = False Then
            DispContant("第" & k.ToString & "个参数有误", False)
            Return False
        End If
        If d <> Math.Round(d) OrElse Math.Abs(d) > Integer.MaxValue Then
            DispContant("第" & k.ToString & "个参数必须为整数", False)
            Return False
        End If
        v = CInt(d)
        Return True
    End Function

    ''' <summary>The only item of a one-item symbol variable, else s itself.</summary>
    Public Function GetSymOnlyItem(ByVal s As String) As String
        Dim ix As Integer = GetSymIndex(s)
        If ix <> -1 AndAlso SymValue_(ix).ArryValue.Count = 1 Then Return SymValue_(ix).ArryValue(0).ToString
        Return s
    End Function

    ''' <summary>
    ''' A symbolic matrix held in an object variable, else one built from the expression text.
    ''' Nothing when the expression is wrong (shown when isShow).
    ''' </summary>
    Public Function GetSymMatrix2D(ByVal s As String, ByVal isShow As Boolean) As ClassSymMatrix
        Dim ix As Integer = GetObjIndex(s)
        If ix <> -1 AndAlso TypeOf ObjVar_(ix).Value Is ClassSymMatrix Then Return ObjVar_(ix).Value
        Dim sm As New ClassSymMatrix
        Dim t As String = GetSymOnlyItem(s)
        Dim er As String = sm.Init(t)
        If er <> "" Then
            If isShow Then DispContant(er, False)
            Return Nothing
        End If
        Return sm
    End Function

    ''' <summary>
    ''' A matrix variable (or number) into ma, or a ClassData2d object into raw; rows and cols give
    ''' its size. k is the argument's position for the message.
    ''' </summary>
    Public Function GetMaxtrOrData2dFromVar(ByVal s As String, ByVal k As Integer, ByRef ma As Matrix, ByRef raw As ClassData2d, ByRef rows As Integer, ByRef cols As Integer) As Boolean
        ma = Nothing : raw = Nothing
        Dim ix As Integer = GetObjIndex(s)
        If ix <> -1 AndAlso TypeOf ObjVar_(ix).Value Is ClassData2d Then
            raw = ObjVar_(ix).Value
            rows = raw.Height : cols = raw.Width
            Return True
        End If
        If GetMatrixFromVar(s, k, ma) = False Then Return False
        rows = ma.K1.GetLength(0) : cols = ma.K1.GetLength(1)
        Return True
    End Function

    ''' <summary>The last part of a file or directory path (a trailing separator is ignored).</summary>
    Public Function GetFileOrDirectoryName(ByVal path As String) As String
        Return IO.Path.GetFileName(path.TrimEnd("\"c, "/"c))
    End Function

    ''' <summary>Value of a variable name converted to the named .NET type (color, string, numbers, boolean, or an object variable).</summary>
    Private Function CopyObjVar(ByVal name As String, ByRef value As Object, ByVal typeName As String) As Boolean
        Try
            Dim ix As Integer = GetObjIndex(name)
            If ix <> -1 Then value = ObjVar_(ix).Value : Return True
            Dim s As String = getSymMatrix(name)
            Select Case typeName.ToLower
                Case "color"
                    Dim im As Integer = GetMathIndex(name)
                    If im <> -1 AndAlso Math1(im).K1.Length >= 3 Then
                        Dim c() As Double = CopyArry2DTo1D(Math1(im).K1)
                        value = Color.FromArgb(CInt(c(0)), CInt(c(1)), CInt(c(2)))
                    Else
                        value = Color.FromName(s)
                        If Not CType(value, Color).IsKnownColor Then value = ColorTranslator.FromHtml(s)
                    End If
                Case "string"
                    value = s
                Case "boolean"
                    Dim d As Double
                    If Double.TryParse(s, d) Then value = (d <> 0) Else value = Boolean.Parse(s)
                Case "integer", "int32", "int16", "short", "int64", "long", "byte"
                    value = CInt(Math.Round(CDbl(s)))
                Case Else
                    value = CDbl(s)
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Shows an object's property value in the variable named name, as a number, a string or an object.</summary>
    Private Sub CopyObjVar(ByVal value As Object, ByVal name As String)
        If value Is Nothing Then Exit Sub
        If TypeOf value Is Boolean Then
            ShowMatrix(CBool(value), 0)
        ElseIf TypeOf value Is String Then
            ShowSym(CStr(value), 0)
        ElseIf IsNumeric(value) AndAlso Not TypeOf value Is Char Then
            ShowMatrix(CDbl(value), 0)
        ElseIf TypeOf value Is Color Then
            Dim c As Color = value
            Dim k(0, 2) As Double
            k(0, 0) = c.R : k(0, 1) = c.G : k(0, 2) = c.B
            ShowMatrix(k, 0)
        Else
            ShowObject(value, 0)
        End If
    End Sub

    ''' <summary>Lists every complex variable in the complex-number box.</summary>
    Private Sub ShowAllPluralVar()
        Dim sb As New System.Text.StringBuilder(vbCrLf)
        For Each p As Plural In PluralRunData
            If p Is Nothing Then Continue For
            sb.Append(p.Name & " = " & p.Real.ToString)
            If p.Imag >= 0 Then sb.Append("+") 
            sb.Append(p.Imag.ToString & "i" & vbCrLf)
        Next
        PopIsTrue = True
        RichTextBox_express.AppendText(sb.ToString)
        RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
        PopIsTrue = False
    End Sub
End Class

''' <summary>Sizes of a convolution layer.</summary>
Public Class API_LAYER_CONV_INFO_c
    ''' <summary>Number of window positions along one axis: input n, window w, stride s.</summary>
    Public Shared Function GetN(ByVal n As Integer, ByVal w As Integer, ByVal s As Integer) As Integer
        Return (n - w) \ s + 1
    End Function
End Class
