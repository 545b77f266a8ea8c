' Wraps HttpWebRequest in a reusable client that keeps request settings as public fields, each
' paired with an isSet flag, and applies them to a fresh request on every RunGET or RunPOST.
' Callers set values through the Set methods or the name-based setProperty, run a request, then
' read the outcome with GetResponseStatusCode and the GetResponseContent methods. Those readers
' all use one byte buffer, which is filled only after a 200 response. Cookies travel through a
' CookieContainer that every request gets, and Set-Cookie headers can also be parsed by hand into
' Cookie objects. ClearAllProperty and ClearHeader switch settings off between unrelated requests.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' One instance carries state across calls: settings stay until cleared, and each run overwrites
''' response_ and possibly the body buffer, so results must be read before the next run.
''' </summary>
Public Class ClassWeb
    ''' <summary>
    ''' Setting values. Each is applied only while its matching isSet flag is True, and string
    ''' values are also skipped when empty.
    ''' </summary>
    Public uri_ As String = ""
    Public host_ As String = ""
    Public connection_ As String = ""
    Public referer_ As String = ""
    Public accept_ As String = ""
    Public contentType_ As String = ""
    Public mediaType_ As String = ""
    Public allowAutoRedirect_ As Boolean = False
    Public userAgent_ As String = ""
    Public timeout_ As Integer = 0
    Public keepAlive_ As Boolean = True
    Public proxy_ As WebProxy = Nothing
    Public cookieContainer_ As CookieContainer = Nothing

    ''' <summary>
    ''' Last response received, including the server response carried by a WebException for an error
    ''' status; it is replaced on every run.
    ''' </summary>
    Public response_ As HttpWebResponse = Nothing

    ''' <summary>
    ''' Parallel lists: the header name at index i goes with the value at index i, and SetHeader and
    ''' AddHeader add to both together.
    ''' </summary>
    Public headerName_ As New ArrayList
    Public headerValue_ As New ArrayList

    ''' <summary>
    ''' Body of the last 200 response. A one-element array marks "no body", and every content reader
    ''' treats Length = 1 as empty.
    ''' </summary>
    Private responseStream_(0) As Byte

    ''' <summary>
    ''' These flags decide which settings setProperty copies onto the request; lowering them does
    ''' not erase the values in the fields above.
    ''' </summary>
    Public isSetUri_ As Boolean = False
    Public isSetHost_ As Boolean = False
    Public isSetConnection_ As Boolean = False
    Public isSetReferer_ As Boolean = False
    Public isSetAccept_ As Boolean = False
    Public isSetContentType_ As Boolean = False
    Public isSetMediaType_ As Boolean = False
    Public isSetAllowAutoRedirect_ As Boolean = False
    Public isSetUserAgent_ As Boolean = False
    Public isSetTimeout_ As Boolean = False
    Public isSetKeepAlive_ As Boolean = False
    Public isSetProxy_ As Boolean = False
    Public isSetCookieContainer_ As Boolean = False
    Public isSetHeader_ As Boolean = False

    ''' <summary>
    ''' Decompresses a whole gzip stream into memory and rewinds the copy so the StreamReader in
    ''' GetResponseContentAsText starts at the first byte.
    ''' </summary>
    Private Function UGzip(ByRef [st] As Stream) As MemoryStream
        Dim s As New GZipStream([st], CompressionMode.Decompress)
        Dim msGzip As New MemoryStream()
        s.CopyTo(msGzip)
        msGzip.Seek(0, SeekOrigin.Begin)
        Return msGzip
    End Function

    Private Function Gzip(ByRef s() As Byte) As Byte()
        Dim ms As New MemoryStream()
        Dim zipStream As New GZipStream(ms, CompressionMode.Compress)
        zipStream.Write(s, 0, s.Length)
        Return ms.ToArray()
    End Function

    ''' <summary>
    ''' Copies the response body into responseStream_ and closes the network stream. The buffer is
    ''' reset to the one-byte marker first, so an unreadable stream leaves it "empty". Bytes are
    ''' kept as received: only the text reader undoes gzip, while the image, byte and file readers
    ''' get the raw bytes.
    ''' </summary>
    Private Sub CopyResponseStream()
        ReDim responseStream_(0)
        Dim st As Stream = response_.GetResponseStream()
        If Not st.CanRead Then Exit Sub
        Dim ms As New MemoryStream()
        st.CopyTo(ms)
        st.Close()
        responseStream_ = ms.ToArray()
    End Sub

    '初始化,设置方法之前需要调用↓
    Public Sub ClearHeader()
        ' Lowers the header flag along with emptying both lists, so setProperty adds no custom
        ' headers until SetHeader or AddHeader runs again.
        headerValue_.Clear()
        headerName_.Clear()
        isSetHeader_ = False
    End Sub

    Public Sub SetUri(ByVal uri As String)
        uri_ = uri
        isSetUri_ = True
        '检查网址格式是否正确
        If uri_.IndexOf("://") = -1 And uri_.IndexOf(":/") <> -1 Then uri_ = uri_.Replace(":/", "://")
    End Sub

    Public Sub SetHost(ByVal host As String)
        host_ = host
        isSetHost_ = True
    End Sub

    Public Sub SetConnection(ByVal connection As String)
        connection_ = connection
        isSetConnection_ = True
    End Sub

    Public Sub SetReferer(ByVal referer As String)
        referer_ = referer
        isSetReferer_ = True
        '检查网址格式是否正确
        If referer_.IndexOf("://") = -1 And referer_.IndexOf(":/") <> -1 Then referer_ = referer_.Replace(":/", "://")
    End Sub

    Public Sub SetAccept(ByVal accept As String)
        accept_ = accept
        isSetAccept_ = True
    End Sub

    Public Sub SetContentType(ByVal contentType As String)
        contentType_ = contentType
        isSetContentType_ = True
    End Sub

    Public Sub SetMediaType(ByVal mediaType As String)
        mediaType_ = mediaType
        isSetMediaType_ = True
    End Sub

    Public Sub SetAllowAutoRedirect(ByVal allowAutoRedirect As Boolean)
        allowAutoRedirect_ = allowAutoRedirect
        isSetAllowAutoRedirect_ = True
    End Sub

    Public Sub SetUserAgent(ByVal userAgent As String)
        userAgent_ = userAgent
        isSetUserAgent_ = True
    End Sub

    Public Sub SetTimeout(ByVal timeout As Integer)
        timeout_ = timeout
        isSetTimeout_ = True
    End Sub

    Public Sub SetKeepAlive(ByVal keepAlive As Boolean)
        keepAlive_ = keepAlive
        isSetKeepAlive_ = True
    End Sub

    Public Sub SetProxy(ByVal proxy As WebProxy)
        proxy_ = proxy
        isSetProxy_ = True
    End Sub

    Public Sub SetCookieContainer(ByVal cookieContainer As CookieContainer)
        cookieContainer_ = cookieContainer
        isSetCookieContainer_ = True
    End Sub

    ''' <summary>
    ''' Copies every flagged, non-empty setting onto a newly created request; RunGET and RunPOST
    ''' both call it right after WebRequest.Create. Two settings always get a value: the User-Agent
    ''' falls back to a fixed browser string, and a new CookieContainer is attached when none is
    ''' set. That container is what makes response_.Cookies hold the server's cookies for
    ''' AddCookieFromResponse.
    ''' </summary>
    Private Sub setProperty(ByRef request As HttpWebRequest)
        If isSetAccept_ And accept_ <> "" Then request.Accept = accept_
        If isSetContentType_ And contentType_ <> "" Then request.ContentType = contentType_
        If isSetUserAgent_ And userAgent_ <> "" Then request.UserAgent = userAgent_ Else request.UserAgent = "Mozilla/5.0 (Windows NT 10.0; WOW64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/58.0.3029.110 Safari/537.36 SE 2.X MetaSr 1.0"
        ' A timeout of 0 counts as unset, so the request keeps its default timeout.
        If isSetTimeout_ And timeout_ <> 0 Then request.Timeout = timeout_
        If isSetProxy_ And proxy_ IsNot Nothing Then request.Proxy = proxy_
        If isSetCookieContainer_ And cookieContainer_ IsNot Nothing Then request.CookieContainer = cookieContainer_ Else request.CookieContainer = New CookieContainer()
        If isSetHost_ And host_ <> "" Then request.Host = host_
        If isSetReferer_ And referer_ <> "" Then request.Referer = referer_
        If isSetMediaType_ And mediaType_ <> "" Then request.MediaType = mediaType_

        ' HttpWebRequest.Connection throws for the values keep-alive and close. Any failure is
        ' swallowed so the header is simply left off instead of aborting the run; KeepAlive is the
        ' separate switch for that behaviour.
        If isSetConnection_ And connection_ <> "" Then
            Try
                request.Connection = connection_
            Catch ex As Exception

            End Try
        End If

        ' Loops over the value count and skips pairs whose name is empty.
        If isSetHeader_ Then
            Dim i As Integer
            For i = 0 To headerValue_.Count - 1
                If headerName_(i) <> "" Then
                    request.Headers.Add(headerName_(i), headerValue_(i))
                End If
            Next
        End If

        ' Unlike the string settings, these two booleans are applied whenever flagged, including
        ' when the value is False.
        If isSetKeepAlive_ Then request.KeepAlive = keepAlive_
        If isSetAllowAutoRedirect_ Then request.AllowAutoRedirect = allowAutoRedirect_
    End Sub

    ''' <summary>
    ''' Only status 200 counts as success. Any other code, such as 201, 204 or an unfollowed 302, is
    ''' treated as a failure by the Run methods and the cookie readers.
    ''' </summary>
    Private Function responseIsSuccess() As Boolean
        If response_ Is Nothing Then Return False
        If response_.StatusCode <> HttpStatusCode.OK Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Lowers every flag so the next run falls back to request defaults. Field values, header lists
    ''' and the last response are kept.
    ''' </summary>
    Public Sub ClearAllProperty()
        isSetUri_ = False
        isSetHost_ = False
        isSetConnection_ = False
        isSetReferer_ = False
        isSetAccept_ = False
        isSetContentType_ = False
        isSetMediaType_ = False
        isSetAllowAutoRedirect_ = False
        isSetUserAgent_ = False
        isSetTimeout_ = False
        isSetKeepAlive_ = False
        isSetProxy_ = False
        isSetCookieContainer_ = False
        isSetHeader_ = False
    End Sub

    '如果是雨课堂的人机验证报错,则返回其状态码
    Public Function GetResponseStatusCode() As Integer
        ' Returns 0 before any response exists. For a 200 response whose body contains
        ' "window.code=" followed by digits, those digits are returned instead: a body with
        ' "window.code=403" yields 403 even though HTTP said 200. Otherwise the numeric HTTP
        ' status is returned, e.g. 404 from an error response.
        If response_ Is Nothing Then Return 0
        If response_.StatusCode = HttpStatusCode.OK Then
            Dim responseContent As String = GetResponseContentAsText()
            If responseContent <> "" Then
                Dim regexStatusCode As New Regex("(?<=window\.code=)\d+")
                responseContent = regexStatusCode.Match(responseContent).Value
                If responseContent <> "" Then
                    Return CInt(responseContent)
                End If
            End If
        End If
        Return response_.StatusCode
    End Function

    '如果意外,则返回false
    '如果成功,则返回true
    Public Function RunPOST(ByRef key() As String, ByRef value() As String) As Boolean
        ' Builds "k0=v0&k1=v1..." from two arrays of equal length and posts it. Keys and values
        ' are joined as given, with no URL encoding: keys {a,b} and values {1,2} give "a=1&b=2".
        ' Unequal lengths return False without sending anything, and empty arrays post an empty
        ' body.
        Dim n As Integer = key.Length
        If n <> value.Length Then Return False
        If n = 0 Then Return RunPOST("")
        n -= 1
        Dim data As String = key(0) & "=" & value(0)
        Dim i As Integer
        For i = 1 To n
            data &= "&" & key(i) & "=" & value(i)
        Next
        Return RunPOST(data)
    End Function

    ''' <summary>
    ''' Encodes the body with the charset named in the Content-Type setting, then sends it and
    ''' stores the outcome. The charset is lowercased and its hyphens removed, so "charset=UTF-8"
    ''' becomes "utf8" and selects UTF-8. A name GetEncoding rejects also ends in UTF-8, as do a
    ''' missing charset and an unflagged Content-Type.
    ''' </summary>
    Public Function RunPOST(ByVal data As String) As Boolean
        Dim b() As Byte
        ReDim b(0)
        If isSetContentType_ Then
            Dim regexCharset As New Regex("(?i)(?<=charset *\= *)[a-z\d\-]+")
            Dim charset As String = regexCharset.Match(contentType_).Value
            If charset <> "" Then
                charset = charset.ToLower()
                charset = charset.Replace("-", "")
                If charset = "utf8" Then
                    b = System.Text.Encoding.UTF8.GetBytes(data)
                ElseIf charset = "gbk" Then
                    b = System.Text.Encoding.GetEncoding("gbk").GetBytes(data)
                Else
                    Try
                        b = System.Text.Encoding.GetEncoding(charset).GetBytes(data)
                    Catch ex As Exception
                        b = System.Text.Encoding.UTF8.GetBytes(data)
                    End Try
                End If
            Else
                b = System.Text.Encoding.UTF8.GetBytes(data)
            End If
        Else
            b = System.Text.Encoding.UTF8.GetBytes(data)
        End If

        Dim request As HttpWebRequest = WebRequest.Create(uri_)
        setProperty(request)

        '提交
        request.Method = "POST"
        ' ContentLength is the byte count, not the string length; for example, two Chinese
        ' characters are 6 bytes in UTF-8. It has to be set before GetRequestStream opens the body
        ' stream.
        request.ContentLength = b.Length
        Dim stream As Stream = request.GetRequestStream()
        stream.Write(b, 0, b.Length)
        stream.Close()

        '读取结果
        Try
            ' Error statuses surface as a WebException; when the exception carries a server
            ' response, that response is kept so its status can be read. An exception without one,
            ' such as a failed connection, propagates to the caller.
            response_ = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response_ = ex.Response
        End Try
        ' On 200 the body is buffered. Otherwise the stream is closed to free the connection and
        ' responseStream_ is left untouched, so the content getters still return the previous
        ' successful body.
        If responseIsSuccess() Then
            CopyResponseStream()
            Return True
        Else
            response_.GetResponseStream().Close()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same query building as the POST overload: keys {q,p} and values {x,1} give "q=x&amp;p=1",
    ''' unencoded.
    ''' </summary>
    Public Function RunGET(ByRef key() As String, ByRef value() As String) As Boolean
        Dim n As Integer = key.Length
        If n <> value.Length Then Return False
        If n = 0 Then Return RunGET("")
        n -= 1
        Dim data As String = key(0) & "=" & value(0)
        Dim i As Integer
        For i = 1 To n
            data &= "&" & key(i) & "=" & value(i)
        Next
        Return RunGET(data)
    End Function

    Public Function RunGET() As Boolean
        Return RunGET("")
    End Function

    ''' <summary>
    ''' Appends data as a query string: a uri X becomes "X?a=1" for data "a=1", and a uri already
    ''' ending in "?" just gets the data added. Empty data sends uri_ unchanged. Response handling
    ''' matches RunPOST.
    ''' </summary>
    Public Function RunGET(ByVal data As String) As Boolean
        Dim uri As String = uri_
        If data <> "" Then
            If uri.EndsWith("?") Then uri &= data Else uri &= "?" & data
        End If
        Dim request As HttpWebRequest = WebRequest.Create(uri)
        setProperty(request)

        request.Method = "GET"

        Try
            response_ = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response_ = ex.Response
        End Try

        If responseIsSuccess() Then
            CopyResponseStream()
            Return True
        Else
            response_.GetResponseStream().Close()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the cookies HttpWebResponse parsed into the caller's container; they are present
    ''' because setProperty always attaches a CookieContainer. Returns False and adds nothing unless
    ''' the last response was 200.
    ''' </summary>
    Public Function AddCookieFromResponse(ByRef cookieContainer As CookieContainer) As Boolean
        If Not responseIsSuccess() Then Return False
        For Each cookie As Cookie In response_.Cookies
            cookieContainer.Add(cookie)
        Next
        Return True
    End Function

    '返回响应内容
    '多数用于text
    Public Function GetResponseContentAsText() As String
        ' Returns empty while the buffer holds only the one-byte marker. A Content-Encoding of
        ' gzip, compared lowercased with spaces removed, is decompressed first. The response
        ' Content-Type charset then chooses the decoder, with "gbk" and any other name GetEncoding
        ' accepts used as given.
        If responseStream_.Length = 1 Then Return ""
        Dim ms As New MemoryStream(responseStream_)
        If ms Is Nothing Then Return ""
        If Not ms.CanRead Then Return ""
        If ms.CanSeek Then ms.Seek(0, SeekOrigin.Begin)
        Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
        ' Without a charset in the Content-Type header the text is read as UTF-8. A name
        ' GetEncoding rejects also keeps UTF-8.
        If response_.ContentEncoding <> "" Then
            Dim contentEncoding As String = response_.ContentEncoding.ToLower()
            contentEncoding = contentEncoding.Replace(" ", "")
            If contentEncoding = "gzip" Then
                ms = UGzip(ms)
            End If
        End If
        Dim regexCharset As New Regex("(?i)(?<=charset *\= *)[a-z\d\-]+")
        Dim charset As String = regexCharset.Match(response_.ContentType).Value.ToLower()
        If charset = "gbk" Then
            encoding = System.Text.Encoding.GetEncoding("gbk")
        ElseIf charset = "utf-8" Or charset = "" Then
            ' Do nothing
        Else
            Try
                encoding = System.Text.Encoding.GetEncoding(charset)
            Catch ex As Exception

            End Try
        End If
        Dim reader As New StreamReader(ms, encoding)
        Dim ret As String = reader.ReadToEnd()
        reader.Close()
        Return ret
    End Function

    ''' <summary>
    ''' Builds a Bitmap from the raw buffered bytes. Data that cannot be decoded as an image,
    ''' including a gzip-encoded body, yields Nothing instead of an exception.
    ''' </summary>
    Public Function GetResponseContentAsImage() As Bitmap
        If responseStream_.Length = 1 Then Return Nothing
        Try
            Dim ms As New MemoryStream(responseStream_)
            If ms Is Nothing Then Return Nothing
            If Not ms.CanRead Then Return Nothing
            If ms.CanSeek Then ms.Seek(0, SeekOrigin.Begin)
            Dim bmp As New Bitmap(ms)
            Return bmp
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the buffer itself rather than a copy, so changes made by the caller show up in later
    ''' reads. With no body, the result is the one-element marker, not an empty array.
    ''' </summary>
    Public Function GetResponseContentToByte() As Byte()
        Return responseStream_
    End Function

    ''' <summary>
    ''' Writes the raw buffered bytes with FileMode.Append, so an existing file grows instead of
    ''' being replaced. Returns False when there is no body or when any file error occurs.
    ''' </summary>
    Public Function GetResponseContentToFile(ByRef f As String) As Boolean
        If responseStream_.Length = 1 Then Return False
        Try
            Dim ms As New MemoryStream(responseStream_)
            If ms Is Nothing Then Return False
            If Not ms.CanRead Then Return False
            If ms.CanSeek Then ms.Seek(0, SeekOrigin.Begin)
            Using fs As New FileStream(f, FileMode.Append)
                ms.CopyTo(fs)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '返回请求的响应cookies
    Public Function GetResponseCookies() As String
        ' Gives the raw Set-Cookie header, or Nothing when the 200 response had none.
        ' WebHeaderCollection.Get joins several Set-Cookie headers with commas, which is why the
        ' array parser splits names on commas.
        If Not responseIsSuccess() Then Return ""
        Return response_.Headers.Get("Set-Cookie")
    End Function

    ''' <summary>
    ''' Fills one Cookie from the positions collected by GetResponseCookiesArray, then resets every
    ''' index to -1 through ByRef so the caller starts collecting the next cookie. The name part is
    ''' split on commas because joined headers leave flags ahead of the next name: " HttpOnly,b"
    ''' sets HttpOnly and names the cookie "b". An expires value that does not parse under the
    ''' invariant culture is ignored.
    ''' </summary>
    Private Sub AddCookie(ByRef cookie As Cookie, ByRef data As ArrayList, ByRef keyIndex As Integer, ByRef domIndex As Integer, ByRef pathIndex As Integer, ByRef expiresIndex As Integer, ByRef portIndex As Integer, ByRef commentIndex As Integer)
        If keyIndex <> -1 Then
            Dim keys() As String = CStr(data(keyIndex)(0)).Split(","c)
            For Each k In keys
                k = Trim(k)
                k = k.ToLower()
                If k = "secure" Then
                    cookie.Secure = True
                ElseIf k = "httponly" Then
                    cookie.HttpOnly = True
                ElseIf k = "discard" Then
                    cookie.Discard = True
                ElseIf k = "expired" Then
                    cookie.Expired = True
                End If
            Next
            cookie.Name = Trim(keys(keys.Length - 1))
            cookie.Value = data(keyIndex)(1)
        End If
        If domIndex <> -1 Then cookie.Domain = data(domIndex)(1)
        If pathIndex <> -1 Then cookie.Path = data(pathIndex)(1)
        Dim exp As DateTime
        If expiresIndex <> -1 AndAlso DateTime.TryParse(Trim(CStr(data(expiresIndex)(1))), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, exp) Then cookie.Expires = exp
        If portIndex <> -1 Then cookie.Port = data(portIndex)(1)
        If commentIndex <> -1 Then cookie.Comment = data(commentIndex)(1)
        keyIndex = -1
        domIndex = -1
        pathIndex = -1
        expiresIndex = -1
        portIndex = -1
        commentIndex = -1
    End Sub

    ''' <summary>
    ''' Adds to the container used by later requests, creating it on first use, and raises the
    ''' container flag so setProperty sends it.
    ''' </summary>
    Public Sub AddCookie(ByRef cookie As Cookie)
        If cookieContainer_ Is Nothing Then cookieContainer_ = New CookieContainer
        cookieContainer_.Add(cookie)
        isSetCookieContainer_ = True
    End Sub

    Public Sub AddCookie(ByRef cookie() As Cookie)
        If cookieContainer_ Is Nothing Then cookieContainer_ = New CookieContainer
        For Each ck As Cookie In cookie
            cookieContainer_.Add(ck)
        Next
        isSetCookieContainer_ = True
    End Sub

    '返回请求的响应cookies 数组
    Public Function GetResponseCookiesArray() As ArrayList
        ' Parses Set-Cookie by hand into Cookie objects. The header is split on ";" and each piece
        ' on "=", and only pieces with exactly one "=" survive, so bare flags like Secure and
        ' values containing "=" are dropped. Known attribute names are lowercased; other pieces
        ' become name candidates with trimmed values.
        Dim ret As New ArrayList
        If Not responseIsSuccess() Then Return ret
        Dim coo As String = response_.Headers.Get("Set-Cookie")
        If coo Is Nothing Then Return ret
        Dim cooo() As String = coo.Split(";"c)
        Dim keyValue As New ArrayList
        For Each c In cooo
            Dim kv() As String = c.Split("="c)
            If kv.Length = 2 Then
                kv(0) = Trim(kv(0))
                coo = kv(0).ToLower()
                If coo = "domain" Or coo = "path" Or coo = "expires" Or coo = "port" Or coo = "comment" Then
                    kv(0) = coo
                Else
                    kv(1) = Trim(kv(1))
                End If
                keyValue.Add(kv)
            End If
        Next
        ' Walks the pairs, remembering the latest position of the name and of each attribute;
        ' meeting a kind that is already pending closes the current cookie. For "a=1; domain=.x;
        ' path=/; HttpOnly,b=2; domain=.x", the second name closes cookie a, and the final flush
        ' closes b with HttpOnly set.
        Dim keyIndex As Integer = -1
        Dim domIndex As Integer = -1
        Dim pathIndex As Integer = -1
        Dim expiresIndex As Integer = -1
        Dim portIndex As Integer = -1
        Dim commentIndex As Integer = -1
        For i As Integer = 0 To keyValue.Count - 1
            Select Case DirectCast(keyValue(i), String())(0)
                Case "domain"
                    If domIndex <> -1 Then
                        Dim tmpCo As New Cookie()
                        AddCookie(tmpCo, keyValue, keyIndex, domIndex, pathIndex, expiresIndex, portIndex, commentIndex)
                        If tmpCo.Name <> "" And tmpCo.Value <> "" And tmpCo.Domain <> "" Then ret.Add(tmpCo)
                    End If
                    domIndex = i
                Case "path"
                    If pathIndex <> -1 Then
                        Dim tmpCo As New Cookie()
                        AddCookie(tmpCo, keyValue, keyIndex, domIndex, pathIndex, expiresIndex, portIndex, commentIndex)
                        If tmpCo.Name <> "" And tmpCo.Value <> "" And tmpCo.Domain <> "" Then ret.Add(tmpCo)
                    End If
                    pathIndex = i
                Case "expires"
                    If expiresIndex <> -1 Then
                        Dim tmpCo As New Cookie()
                        AddCookie(tmpCo, keyValue, keyIndex, domIndex, pathIndex, expiresIndex, portIndex, commentIndex)
                        If tmpCo.Name <> "" And tmpCo.Value <> "" And tmpCo.Domain <> "" Then ret.Add(tmpCo)
                    End If
                    expiresIndex = i
                Case "port"
                    If portIndex <> -1 Then
                        Dim tmpCo As New Cookie()
                        AddCookie(tmpCo, keyValue, keyIndex, domIndex, pathIndex, expiresIndex, portIndex, commentIndex)
                        If tmpCo.Name <> "" And tmpCo.Value <> "" And tmpCo.Domain <> "" Then ret.Add(tmpCo)
                    End If
                    portIndex = i
                Case "comment"
                    If commentIndex <> -1 Then
                        Dim tmpCo As New Cookie()
                        AddCookie(tmpCo, keyValue, keyIndex, domIndex, pathIndex, expiresIndex, portIndex, commentIndex)
                        If tmpCo.Name <> "" And tmpCo.Value <> "" And tmpCo.Domain <> "" Then ret.Add(tmpCo)
                    End If
                    commentIndex = i
                Case Else
                    If keyIndex <> -1 Then
                        Dim tmpCo As New Cookie()
                        AddCookie(tmpCo, keyValue, keyIndex, domIndex, pathIndex, expiresIndex, portIndex, commentIndex)
                        If tmpCo.Name <> "" And tmpCo.Value <> "" And tmpCo.Domain <> "" Then ret.Add(tmpCo)
                    End If
                    keyIndex = i
            End Select
        Next
        ' Flushes whatever is still pending after the last pair. As with every flush, the cookie
        ' is kept only when name, value and domain are all non-empty, so a cookie without a domain
        ' attribute never appears in the result.
        If domIndex <> -1 Or pathIndex <> -1 Or expiresIndex <> -1 Or keyIndex <> -1 Or commentIndex <> -1 Or portIndex <> -1 Then
            Dim tmpCo As New Cookie()
            AddCookie(tmpCo, keyValue, keyIndex, domIndex, pathIndex, expiresIndex, portIndex, commentIndex)
            If tmpCo.Name <> "" And tmpCo.Value <> "" And tmpCo.Domain <> "" Then ret.Add(tmpCo)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Builds a WebProxy from a host and port and flags it for the next request.
    ''' </summary>
    Public Sub SetProxy(ByVal ip As String, ByVal port As Integer)
        proxy_ = New WebProxy(ip, port)
        isSetProxy_ = True
    End Sub

    ''' <summary>
    ''' Replaces all custom headers with the pairs given. Values are read by the same index as
    ''' names, so headerValue must be at least as long as headerName.
    ''' </summary>
    Public Sub SetHeader(ByRef headerName() As String, ByRef headerValue() As String)
        headerName_.Clear()
        headerValue_.Clear()
        For i As Integer = 0 To headerName.Length - 1
            headerName_.Add(headerName(i))
            headerValue_.Add(headerValue(i))
        Next
        isSetHeader_ = True
    End Sub

    ''' <summary>
    ''' Appends one pair and keeps the earlier ones.
    ''' </summary>
    Public Sub AddHeader(ByVal name As String, ByVal value As String)
        headerName_.Add(name)
        headerValue_.Add(value)
        isSetHeader_ = True
    End Sub

    ''' <summary>
    ''' Sets a field by its name given as a string. Names are compared lowercased and include the
    ''' trailing underscore, except the connection field, which answers to "connection"; proxy and
    ''' headers cannot be set here. The value is converted to the field's type at run time, and a
    ''' failed conversion returns False without raising the flag.
    ''' </summary>
    Public Function setProperty(ByRef value As Object, ByVal varName As String) As Boolean
        varName = varName.ToLower()
        Try
            Select Case varName
                Case "uri_"
                    uri_ = value
                    isSetUri_ = True
                Case "host_"
                    host_ = value
                    isSetHost_ = True
                Case "referer_"
                    referer_ = value
                    isSetReferer_ = True
                Case "accept_"
                    accept_ = value
                    isSetAccept_ = True
                Case "contenttype_"
                    contentType_ = value
                    isSetContentType_ = True
                Case "mediatype_"
                    mediaType_ = value
                    isSetMediaType_ = True
                Case "allowautoredirect_"
                    allowAutoRedirect_ = value
                    isSetAllowAutoRedirect_ = True
                Case "useragent_"
                    userAgent_ = value
                    isSetUserAgent_ = True
                Case "timeout_"
                    timeout_ = value
                    isSetTimeout_ = True
                Case "keepalive_"
                    keepAlive_ = value
                    isSetKeepAlive_ = True
                Case "cookiecontainer_"
                    cookieContainer_ = value
                    isSetCookieContainer_ = True
                Case "connection"
                    connection_ = value
                    isSetConnection_ = True
                Case Else
                    Return False
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the same set of names as setProperty into ret. An unknown name returns False and
    ''' leaves ret as it was.
    ''' </summary>
    Public Function GetProperty(ByVal varName As String, ByRef ret As Object) As Boolean
        varName = varName.ToLower()
        Try
            Select Case varName
                Case "uri_"
                    ret = uri_
                Case "host_"
                    ret = host_
                Case "referer_"
                    ret = referer_
                Case "accept_"
                    ret = accept_
                Case "contenttype_"
                    ret = contentType_
                Case "mediatype_"
                    ret = mediaType_
                Case "allowautoredirect_"
                    ret = allowAutoRedirect_
                Case "useragent_"
                    ret = userAgent_
                Case "timeout_"
                    ret = timeout_
                Case "keepalive_"
                    ret = keepAlive_
                Case "cookiecontainer_"
                    ret = cookieContainer_
                Case "connection"
                    ret = connection_
                Case Else
                    Return False
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a new empty container on each call; it is not stored in cookieContainer_.
    ''' </summary>
    Public Function CreateCookieContainer() As CookieContainer
        Return New CookieContainer
    End Function
End Class
