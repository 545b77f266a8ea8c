' Routes script commands whose names begin with w to their handlers on this form. The command name
' selects a branch, the argument count n is checked against what that command accepts, and the
' string arguments in arry are passed on with a numeric mode code or enum value fixed by the
' branch. Names starting with web are handled in a first Select, and the method returns right
' after it, so web commands never reach the second Select. That second Select covers the Wright,
' Whittaker, wavelet, Weibull, file-writing, WinRAR and Windows commands. A wrong count shows a
' message through DispContant and calls no handler, while a name no branch matches sets the ByRef
' flag IsRun to True for the caller.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' comment is compared with lowercase literals exactly, so only a name already in lowercase can
    ''' match a branch. arry(0) to arry(n-1) hold the arguments in call order. IsRun is the only
    ''' parameter assigned here, and only ever to True; it is never set back to False. A caller that
    ''' reads it as a "not handled" flag therefore sees any True it carried into the call.
    ''' </summary>
    Private Sub Case_w(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        ' Any name with the web prefix is settled inside this block, including unknown ones, which
        ' go to its own Case Else rather than the general one below.
        If comment.StartsWith("web") Then
            Select Case comment
                Case "webere"
                    If n = 2 Then
                        ' WeberE is a two-argument function and goes through the shared
                        ' two-parameter routine, with the enum value choosing the function.
                        TwoParamFun(arry(0), arry(1), APIFunType_E.WeberE_E)
                    Else
                        DispContant("WeberE只接受2个参数", False)
                    End If
                Case "webcreate"
                    ' No argument count is checked for either create command, and any arguments
                    ' are ignored. The 0 or 1 only tells WebCreate whether the cookie-container
                    ' form was asked for.
                    WebCreate(0)
                Case "webcreatecookiecontainer"
                    WebCreate(1)
                Case "websetaccept"
                    If n = 2 Then
                        ' The third argument of WebSet is a property code. Each WebSetX here and
                        ' the matching WebGetX below use the same number (Accept 0, Connection 1,
                        ' ContentType 2, Host 3, MediaType 4, Referer 5, Uri 6, UserAgent 7,
                        ' AllowAutoRedirect 16, KeepAlive 17, Timeout 18, Proxy 33). A property
                        ' added to one list needs the same number in the other.
                        WebSet(arry(0), arry(1), 0)
                    Else
                        DispContant("WebSetAccept只接受2个参数", False)
                    End If
                Case "websetconnection"
                    If n = 2 Then WebSet(arry(0), arry(1), 1) Else DispContant("WebSetConnection只接受2个参数", False)
                Case "websetcontenttype"
                    If n = 2 Then WebSet(arry(0), arry(1), 2) Else DispContant("WebSetContentType只接受2个参数", False)
                Case "websethost"
                    If n = 2 Then WebSet(arry(0), arry(1), 3) Else DispContant("WebSetHost只接受2个参数", False)
                Case "websetmediatype"
                    If n = 2 Then WebSet(arry(0), arry(1), 4) Else DispContant("WebSetMediaType只接受2个参数", False)
                Case "websetreferer"
                    If n = 2 Then WebSet(arry(0), arry(1), 5) Else DispContant("WebSetReferer只接受2个参数", False)
                Case "webseturi"
                    If n = 2 Then WebSet(arry(0), arry(1), 6) Else DispContant("WebSetUri只接受2个参数", False)
                Case "websetuseragent"
                    If n = 2 Then WebSet(arry(0), arry(1), 7) Else DispContant("WebSetUserAgent只接受2个参数", False)
                Case "webaddheader"
                    If n = 3 Then
                        ' With three arguments, the second and third reach WebAddHeader unchanged.
                        WebAddHeader(arry(0), arry(1), arry(2))
                    ElseIf n = 1 Then
                        ' The one-argument form fills the other two slots with empty strings, so
                        ' WebAddHeader receives exactly three strings in either case.
                        WebAddHeader(arry(0), "", "")
                    Else
                        DispContant("WebAddHeader只接受1或者3个参数", False)
                    End If
                Case "websetallowautoredirect"
                    If n = 2 Then WebSet(arry(0), arry(1), 16) Else DispContant("WebSetAllowAutoRedirect只接受2个参数", False)
                Case "websetkeepalive"
                    If n = 2 Then WebSet(arry(0), arry(1), 17) Else DispContant("WebSetKeepAlive只接受2个参数", False)
                Case "websettimeout"
                    If n = 2 Then WebSet(arry(0), arry(1), 18) Else DispContant("WebSetTimeout只接受2个参数", False)
                Case "websetcookiecontainer"
                    ' CookieContainer uses code 32 for setting only; no WebGet branch in this
                    ' block uses 32.
                    If n = 2 Then WebSet(arry(0), arry(1), 32) Else DispContant("WebSetCookieContainer只接受2个参数", False)
                Case "websetproxy"
                    If n = 2 Then
                        ' Two arguments set the proxy through the common WebSet path with code 33.
                        ' Three arguments take a different routine, WebRun2Var with mode 0, so the
                        ' count alone picks the handler.
                        WebSet(arry(0), arry(1), 33)
                    ElseIf n = 3 Then
                        WebRun2Var(arry(0), arry(1), arry(2), 0)
                    Else
                        DispContant("WebSetProxy只接受2-3个参数", False)
                    End If
                Case "webaddcookie"
                    If n = 2 Then WebAddCookie(arry(0), arry(1)) Else DispContant("WebAddCookie只接受2个参数", False)
                Case "webrunget"
                    If n = 1 Then
                        ' WebRun mode 0 serves WebRunGet and mode 1 serves WebRunPost. A missing
                        ' second argument becomes an empty string, so both one- and two-argument
                        ' calls reach WebRun with three parameters.
                        WebRun(arry(0), "", 0)
                    ElseIf n = 2 Then
                        WebRun(arry(0), arry(1), 0)
                    Else
                        DispContant("WebRunGet只接受1-2个参数", False)
                    End If
                Case "webrunpost"
                    If n = 1 Then
                        WebRun(arry(0), "", 1)
                    ElseIf n = 2 Then
                        WebRun(arry(0), arry(1), 1)
                    Else
                        DispContant("WebRunPost只接受1-2个参数", False)
                    End If
                Case "webgetaccept"
                    If n = 1 Then WebGet(arry(0), 0) Else DispContant("WebGetAccept只接受1个参数", False)
                Case "webgetconnection"
                    If n = 1 Then WebGet(arry(0), 1) Else DispContant("WebGetConnection只接受1个参数", False)
                Case "webgetcontenttype"
                    If n = 1 Then WebGet(arry(0), 2) Else DispContant("WebGetContentType只接受1个参数", False)
                Case "webgethost"
                    If n = 1 Then WebGet(arry(0), 3) Else DispContant("WebGetHost只接受1个参数", False)
                Case "webgetmediatype"
                    If n = 1 Then WebGet(arry(0), 4) Else DispContant("WebGetMediaType只接受1个参数", False)
                Case "webgetreferer"
                    If n = 1 Then WebGet(arry(0), 5) Else DispContant("WebGetReferer只接受1个参数", False)
                Case "webgeturi"
                    If n = 1 Then WebGet(arry(0), 6) Else DispContant("WebGetUri只接受1个参数", False)
                Case "webgetuseragent"
                    If n = 1 Then WebGet(arry(0), 7) Else DispContant("WebGetUserAgent只接受1个参数", False)
                Case "webgetresponsetext"
                    ' Codes 10, 26, 34, 35 and 46 (response text, response bytes, request cookie,
                    ' response cookie, response image) appear only in WebGet branches. These
                    ' values can be read but have no WebSet command in this block.
                    If n = 1 Then WebGet(arry(0), 10) Else DispContant("WebGetResponseText只接受1个参数", False)
                Case "webgetallowautoredirect"
                    If n = 1 Then WebGet(arry(0), 16) Else DispContant("WebGetAllowAutoRedirect只接受1个参数", False)
                Case "webgetkeepalive"
                    If n = 1 Then WebGet(arry(0), 17) Else DispContant("WebGetKeepAlive只接受1个参数", False)
                Case "webgettimeout"
                    If n = 1 Then WebGet(arry(0), 18) Else DispContant("WebGetTimeout只接受1个参数", False)
                Case "webgetresponsebyte"
                    If n = 1 Then WebGet(arry(0), 26) Else DispContant("WebGetResponseByte只接受1个参数", False)
                Case "webgetproxy"
                    If n = 1 Then WebGet(arry(0), 33) Else DispContant("WebGetProxy只接受1个参数", False)
                Case "webgetrequestcookie"
                    If n = 1 Then WebGet(arry(0), 34) Else DispContant("WebGetRequestCookie只接受1个参数", False)
                Case "webgetresponsecookie"
                    If n = 1 Then WebGet(arry(0), 35) Else DispContant("WebGetResponseCookie只接受1个参数", False)
                Case "webgetresponseimage"
                    If n = 1 Then WebGet(arry(0), 46) Else DispContant("WebGetResponseImage只接受1个参数", False)
                Case Else
                    ' An unrecognised web name only raises IsRun; no message is shown here, so
                    ' reporting is left to the caller.
                    IsRun = True
                    Exit Select
            End Select
            ' Returning here keeps a handled web command out of the second Select. That Select has
            ' no web cases, so its Case Else would otherwise set IsRun to True even after a
            ' successful dispatch.
            Exit Sub
        End If
        Select Case comment
            Case "wrightomega"
                ' WrightOmega takes one value and goes through MathCalculate, selected by the
                ' APIFunType_E enum.
                If n = 1 Then MathCalculate(arry(0), APIFunType_E.WrightOmega_E) Else DispContant("WrightOmega只接收1个参数", False)
            Case "wrightbessel"
                ' The three-argument special functions (WrightBessel, WhittakerM, WhittakerW) pass
                ' the whole arry with a CalFunType_E value, leaving HypergeometricFun to read the
                ' three entries.
                If n = 3 Then HypergeometricFun(arry, CalFunType_E.WrightBessel_E) Else DispContant("WrightBessel只接收3个参数", False)
            Case "whittakerm"
                If n = 3 Then HypergeometricFun(arry, CalFunType_E.WhittakerM_E) Else DispContant("WhittakerM只接收3个参数", False)
            Case "whittakerw"
                If n = 3 Then HypergeometricFun(arry, CalFunType_E.WhittakerW_E) Else DispContant("WhittakerW只接收3个参数", False)
            Case "wavelet1d_decomposition"
                Select Case n
                    Case 1
                        ' Wavelet1D_Run mode 0 serves Decomposition and mode 1 serves Rebuild.
                        ' Absent second and third arguments become empty strings, so for example a
                        ' one-argument call reaches Wavelet1D_Run(a, "", "", mode).
                        Wavelet1D_Run(arry(0), "", "", 0)
                    Case 2
                        Wavelet1D_Run(arry(0), arry(1), "", 0)
                    Case 3
                        Wavelet1D_Run(arry(0), arry(1), arry(2), 0)
                    Case Else
                        DispContant("Wavelet1D_Decomposition只接受1-3个参数", False)
                End Select
            Case "wavelet1d_rebuild"
                Select Case n
                    Case 1
                        Wavelet1D_Run(arry(0), "", "", 1)
                    Case 2
                        Wavelet1D_Run(arry(0), arry(1), "", 1)
                    Case 3
                        Wavelet1D_Run(arry(0), arry(1), arry(2), 1)
                    Case Else
                        DispContant("Wavelet1D_Rebuild只接受1-3个参数", False)
                End Select
            Case "wavelet1d_create"
                If n = 2 Then Wavelet1DCreate(arry(0), arry(1)) Else DispContant("Wavelet1D_Create只接受2个参数", False)
            Case "wavelet1d_getlowdata"
                ' Wavelet1DGetParameter codes are LowDec 0, HighDec 1, LowRe 2, HighRe 3,
                ' LowNoiseTh 4, HighNoiseTh 5, LowData 8 and HighData 16. The setters below reuse
                ' 0 to 3, 8 and 16 for the same items, while the noise-threshold setters go
                ' through Wavelet1DNoise_Fun instead.
                If n = 2 Then Wavelet1DGetParameter(arry(0), arry(1), 8) Else DispContant("Wavelet1D_GetLowData只接受2个参数", False)
            Case "wavelet1d_gethighdata"
                If n = 2 Then Wavelet1DGetParameter(arry(0), arry(1), 16) Else DispContant("Wavelet1D_GetHighData只接受2个参数", False)
            Case "wavelet1d_getlownoiseth"
                If n = 2 Then Wavelet1DGetParameter(arry(0), arry(1), 4) Else DispContant("Wavelet1D_GetLowNoiseTh只接受2个参数", False)
            Case "wavelet1d_gethighnoiseth"
                If n = 2 Then Wavelet1DGetParameter(arry(0), arry(1), 5) Else DispContant("Wavelet1D_GetHighNoiseTh只接受2个参数", False)
            Case "wavelet1d_getlowdec"
                If n = 2 Then Wavelet1DGetParameter(arry(0), arry(1), 0) Else DispContant("Wavelet1D_GetLowDec只接受2个参数", False)
            Case "wavelet1d_gethighdec"
                If n = 2 Then Wavelet1DGetParameter(arry(0), arry(1), 1) Else DispContant("Wavelet1D_GetHighDec只接受2个参数", False)
            Case "wavelet1d_getlowre"
                If n = 2 Then Wavelet1DGetParameter(arry(0), arry(1), 2) Else DispContant("Wavelet1D_GetLowRe只接受2个参数", False)
            Case "wavelet1d_gethighre"
                If n = 2 Then Wavelet1DGetParameter(arry(0), arry(1), 3) Else DispContant("Wavelet1D_GetHighRe只接受2个参数", False)
            Case "wavelet1d_setlownoiseth"
                Select Case n
                    Case 1
                        ' Wavelet1DNoise_Fun mode codes are SetLow 0, SetHigh 1, LowNoiseReduce 2,
                        ' HighNoiseReduce 3, MulLow 4, MulHigh 5, MulHigh2 8 and MulLow2 9. For
                        ' the set and multiply commands, arguments keep their order and missing
                        ' ones become empty strings.
                        Wavelet1DNoise_Fun(arry(0), "", "", 0)
                    Case 2
                        Wavelet1DNoise_Fun(arry(0), arry(1), "", 0)
                    Case 3
                        Wavelet1DNoise_Fun(arry(0), arry(1), arry(2), 0)
                    Case Else
                        DispContant("Wavelet1D_SetLowNoiseTh只接受1-3个参数", False)
                End Select
            Case "wavelet1d_sethighnoiseth"
                Select Case n
                    Case 1
                        Wavelet1DNoise_Fun(arry(0), "", "", 1)
                    Case 2
                        Wavelet1DNoise_Fun(arry(0), arry(1), "", 1)
                    Case 3
                        Wavelet1DNoise_Fun(arry(0), arry(1), arry(2), 1)
                    Case Else
                        DispContant("Wavelet1D_SetHighNoiseTh只接受1-3个参数", False)
                End Select
            Case "wavelet1d_mullownoiseth"
                Select Case n
                    Case 1
                        Wavelet1DNoise_Fun(arry(0), "", "", 4)
                    Case 2
                        Wavelet1DNoise_Fun(arry(0), arry(1), "", 4)
                    Case 3
                        Wavelet1DNoise_Fun(arry(0), arry(1), arry(2), 4)
                    Case Else
                        DispContant("Wavelet1D_MulLowNoiseTh只接受1-3个参数", False)
                End Select
            Case "wavelet1d_mulhighnoiseth"
                Select Case n
                    Case 1
                        Wavelet1DNoise_Fun(arry(0), "", "", 5)
                    Case 2
                        Wavelet1DNoise_Fun(arry(0), arry(1), "", 5)
                    Case 3
                        Wavelet1DNoise_Fun(arry(0), arry(1), arry(2), 5)
                    Case Else
                        DispContant("Wavelet1D_MulHighNoiseTh只接受1-3个参数", False)
                End Select
            Case "wavelet1d_mullownoiseth2"
                Select Case n
                    Case 1
                        Wavelet1DNoise_Fun(arry(0), "", "", 9)
                    Case 2
                        Wavelet1DNoise_Fun(arry(0), arry(1), "", 9)
                    Case 3
                        Wavelet1DNoise_Fun(arry(0), arry(1), arry(2), 9)
                    Case Else
                        DispContant("Wavelet1D_MulLowNoiseTh2只接受1-3个参数", False)
                End Select
            Case "wavelet1d_mulhighnoiseth2"
                Select Case n
                    Case 1
                        Wavelet1DNoise_Fun(arry(0), "", "", 8)
                    Case 2
                        Wavelet1DNoise_Fun(arry(0), arry(1), "", 8)
                    Case 3
                        Wavelet1DNoise_Fun(arry(0), arry(1), arry(2), 8)
                    Case Else
                        DispContant("Wavelet1D_MulHighNoiseTh2只接受1-3个参数", False)
                End Select
            Case "wavelet1d_highnoisereduce"
                Select Case n
                    Case 1
                        Wavelet1DNoise_Fun(arry(0), "", "", 3)
                    Case 2
                        ' The reduce commands move arguments around. The user's second argument
                        ' always lands in the third parameter: HighNoiseReduce(a, b) becomes
                        ' Wavelet1DNoise_Fun(a, "", b, 3). With three arguments,
                        ' HighNoiseReduce(a, b, c) becomes Wavelet1DNoise_Fun(a, c, b, 3).
                        Wavelet1DNoise_Fun(arry(0), "", arry(1), 3)
                    Case 3
                        Wavelet1DNoise_Fun(arry(0), arry(2), arry(1), 3)
                    Case Else
                        DispContant("Wavelet1D_HighNoiseReduce只接受1-3个参数", False)
                End Select
            Case "wavelet1d_lownoisereduce"
                Select Case n
                    Case 1
                        Wavelet1DNoise_Fun(arry(0), "", "", 2)
                    Case 2
                        ' Same placement as HighNoiseReduce, with mode 2: LowNoiseReduce(a, b)
                        ' reaches Wavelet1DNoise_Fun(a, "", b, 2).
                        Wavelet1DNoise_Fun(arry(0), "", arry(1), 2)
                    Case 3
                        Wavelet1DNoise_Fun(arry(0), arry(2), arry(1), 2)
                    Case Else
                        DispContant("Wavelet1D_LowNoiseReduce只接受1-3个参数", False)
                End Select
            Case "wavelet1d_setlowdata"
                ' Setting low or high data requires all three arguments; no empty-string default
                ' is supplied, unlike the dec and re setters.
                If n = 3 Then Wavelet1DSetParameter(arry(0), arry(1), arry(2), 8) Else DispContant("Wavelet1D_SetLowData只接受3个参数", False)
            Case "wavelet1d_sethighdata"
                If n = 3 Then Wavelet1DSetParameter(arry(0), arry(1), arry(2), 16) Else DispContant("Wavelet1D_SetHighData只接受3个参数", False)
            Case "wavelet1d_setlowdec"
                If n = 2 Then
                    ' With two arguments, the third slot is sent as an empty string. The mode
                    ' codes 0 to 3 here match the getters above.
                    Wavelet1DSetParameter(arry(0), arry(1), "", 0)
                ElseIf n = 3 Then
                    Wavelet1DSetParameter(arry(0), arry(1), arry(2), 0)
                Else
                    DispContant("Wavelet1D_SetLowDec只接受2-3个参数", False)
                End If
            Case "wavelet1d_sethighdec"
                If n = 2 Then
                    Wavelet1DSetParameter(arry(0), arry(1), "", 1)
                ElseIf n = 3 Then
                    Wavelet1DSetParameter(arry(0), arry(1), arry(2), 1)
                Else
                    DispContant("Wavelet1D_SetHighDec只接受2-3个参数", False)
                End If
            Case "wavelet1d_setlowre"
                If n = 2 Then
                    Wavelet1DSetParameter(arry(0), arry(1), "", 2)
                ElseIf n = 3 Then
                    Wavelet1DSetParameter(arry(0), arry(1), arry(2), 2)
                Else
                    DispContant("Wavelet1D_SetLowRe只接受2-3个参数", False)
                End If
            Case "wavelet1d_sethighre"
                If n = 2 Then
                    Wavelet1DSetParameter(arry(0), arry(1), "", 3)
                ElseIf n = 3 Then
                    Wavelet1DSetParameter(arry(0), arry(1), arry(2), 3)
                Else
                    DispContant("Wavelet1D_SetHighRe只接受2-3个参数", False)
                End If
            Case "waveletfilter"
                ' WaveletFilter needs exactly one argument and passes it straight to WaveFilter
                ' with no mode code.
                If n = 1 Then WaveFilter(arry(0)) Else DispContant("WaveletFilter只接受1个参数", False)
            Case "wavelet1d_datacleaning"
                Select Case n
                    Case 1
                        ' Data cleaning accepts one to four arguments in order, with every missing
                        ' trailing argument sent as an empty string. For example, DataCleaning(a,
                        ' b) reaches Wavelet1D_DataClean(a, b, "", "").
                        Wavelet1D_DataClean(arry(0), "", "", "")
                    Case 2
                        Wavelet1D_DataClean(arry(0), arry(1), "", "")
                    Case 3
                        Wavelet1D_DataClean(arry(0), arry(1), arry(2), "")
                    Case 4
                        Wavelet1D_DataClean(arry(0), arry(1), arry(2), arry(3))
                    Case Else
                        DispContant("Wavelet1D_DataCleaning只接受1-4个参数", False)
                End Select
            Case "wavelet1d_removetrend"
                ' RemoveTrend takes one argument, and AddTrend below takes two, each passed
                ' unchanged.
                If n = 1 Then Wavelet1D_RemoveTrend(arry(0)) Else DispContant("Wavelet1D_RemoveTrend只接受1个参数", False)
            Case "wavelet1d_addtrend"
                If n = 2 Then Wavelet1D_AddTrend(arry(0), arry(1)) Else DispContant("Wavelet1D_AddTrend只接受2个参数", False)
            Case "weibullfit"
                If n = 2 Then
                    ' A two-argument WeibullFit sends an empty third argument, so the handler
                    ' always gets three strings.
                    WeibullFit(arry(0), arry(1), "")
                ElseIf n = 3 Then
                    WeibullFit(arry(0), arry(1), arry(2))
                Else
                    DispContant("WeibullFit只接受2-3个参数", False)
                End If
            Case "writetext"
                ' Both write commands need at least two arguments and hand over the whole array.
                ' Unlike the other branches, they have no upper limit on the count.
                If n > 1 Then WriteText(arry) Else DispContant("WriteText接收的参数不能少于2个", False)
            Case "writebinary"
                If n > 1 Then WriteBinary(arry) Else DispContant("WriteBinary接收的参数不能少于2个", False)
            Case "winrarcompress"
                Select Case n
                    Case 1
                        ' Compress keeps argument order, and the True flag selects compression
                        ' inside WinRAR.
                        WinRAR(arry(0), "", "", True)
                    Case 2
                        WinRAR(arry(0), arry(1), "", True)
                    Case 3
                        WinRAR(arry(0), arry(1), arry(2), True)
                    Case Else
                        DispContant("WinRARCompress仅接收1-3个参数", False)
                End Select
            Case "winrardecompress"
                Select Case n
                    Case 1
                        ' Decompress swaps the first two arguments before the call. Decompress(a,
                        ' b) reaches WinRAR(b, a, "", False), and a one-argument call leaves the
                        ' first slot empty. The user's first argument therefore always occupies
                        ' WinRAR's second parameter in both directions.
                        WinRAR("", arry(0), "", False)
                    Case 2
                        WinRAR(arry(1), arry(0), "", False)
                    Case 3
                        WinRAR(arry(1), arry(0), arry(2), False)
                    Case Else
                        DispContant("WinRARDecompress仅接收1-3个参数", False)
                End Select
            Case "windowsclose"
                ' WindowsFun codes are Close 0, Restart 1 and Refresh 3. Close and Restart each
                ' require one argument, passed through.
                If n = 1 Then WindowsFun(arry(0), 0) Else DispContant("WindowsClose仅接收1个参数", False)
            Case "windowsrestart"
                If n = 1 Then WindowsFun(arry(0), 1) Else DispContant("WindowsRestart仅接收1个参数", False)
            Case "windowsrefresh"
                ' Refresh is accepted only when the single argument slot holds an empty string,
                ' which is how a call with no real argument is passed in. WindowsFun then receives
                ' an empty string with code 3.
                If n = 1 And arry(0) = "" Then WindowsFun("", 3) Else DispContant("WindowsRefresh不接收参数", False)
            Case Else
                ' Any other w name falls here and only raises IsRun, with no message, as in the
                ' web block.
                IsRun = True
        End Select
    End Sub
End Class
