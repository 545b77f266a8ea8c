' Wraps a native stock object, held as an IntPtr handle, so that each instance method passes
' handle_ to a stock_* function. Strings go to the native side as ANSI copies in unmanaged memory,
' which are freed right after the call. Date ranges become index ranges through GetTimeIndex, and
' GetParams and DeleteDataByDate then use those indices. Real-time download fetches a JSON page,
' cuts it into one record per "f2" key and parses each record into ClassStrData pairs. It then
' finds or creates the stock with TryToInit and stores the values under today's date with
' stock_setData.
Imports System.Runtime.InteropServices
Public Class ClassStock
    ''' <summary>
    ''' 底层对象
    ''' </summary>
    Private handle_ As IntPtr = IntPtr.Zero

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Adopts an existing native handle as is, without checking it.
    ''' </summary>
    Public Sub New(ByVal h As IntPtr)
        handle_ = h
    End Sub

    Public Sub New(ByVal type As ModuleFun4.StockType_E, ByVal code As Integer)
        handle_ = stock_getStock(type, CType(code, UInt32))
    End Sub

    ''' <summary>
    ''' handle_ is overwritten even when the lookup fails, so a failed call leaves this instance
    ''' empty, and IsNothing then returns True.
    ''' </summary>
    Public Function TryToInit(ByVal code As UInt32, ByVal name As String) As Boolean
        Dim pstr As IntPtr = Marshal.StringToHGlobalAnsi(name)
        handle_ = stock_tryToGetStock(code, pstr)
        Marshal.FreeHGlobal(pstr)
        Return handle_ <> IntPtr.Zero
    End Function

    ''' <summary>
    ''' 是否对象不存在
    ''' </summary>
    Public Function IsNothing() As Boolean
        Return IntPtr.Zero = handle_
    End Function

    ''' <summary>
    ''' The ANSI copy of the name lives only for the duration of the native call.
    ''' </summary>
    Public Sub SetName(ByVal name As String)
        Dim pstr As IntPtr = Marshal.StringToHGlobalAnsi(name)
        stock_setName(handle_, pstr)
        Marshal.FreeHGlobal(pstr)
    End Sub

    ''' <summary>
    ''' 股票名称
    ''' </summary>
    Public Function StockName() As String
        Return Marshal.PtrToStringAnsi(stock_getStockName(handle_))
    End Function

    Public Function StockCode() As UInt32
        Return stock_getStockCode(handle_)
    End Function

    Public Function DateIsExist(ByVal time As DateTime) As Boolean
        Return stock_dateIsExist(handle_, time.Year, time.Month, time.Day)
    End Function

    ''' <summary>
    ''' 添加属性
    ''' </summary>
    ''' <param name="tp">对应Stock.StockAttributeType_E参数</param>
    Public Sub AddAttribute(ByVal tp As Integer)
        stock_addAttributeType(handle_, tp)
    End Sub

    ''' <summary>
    ''' 删除属性
    ''' </summary>
    ''' <param name="tp">对应Stock.StockAttributeType_E参数</param>
    Public Sub DeletAttribute(ByVal tp As Integer)
        stock_deleteAttributeType(handle_, tp)
    End Sub

    ''' <summary>
    ''' 清除所有属性
    ''' </summary>
    Public Sub ClearAttribute()
        stock_clearAttributeType(handle_)
    End Sub
    ''' <summary>
    ''' Left-pads the numeric code with zeros to six characters, so 1234 becomes "1234", gets two
    ''' zeros and returns "001234". Codes of six or more digits come back unchanged.
    ''' </summary>
    Public Function StockCodeToString() As String
        Dim ss As String = CStr(stock_getStockCode(handle_))
        If ss.Length < 6 Then
            Return StrDup(6 - ss.Length, "0") + ss
        End If
        Return ss
    End Function
    ''' <summary>
    ''' 获取股票类型
    ''' </summary>
    Public Function StockType() As ModuleFun4.StockType_E
        Return stock_getStockType(handle_)
    End Function

    ''' <summary>
    ''' Treats a single day as a range whose start and end are both that day.
    ''' </summary>
    Public Function DeleteDataByDate(ByVal time As DateTime) As Boolean
        Return DeleteDataByDate(time, time)
    End Function

    ''' <summary>
    ''' Deletes nothing and returns False when the dates cannot be mapped to indices.
    ''' </summary>
    Public Function DeleteDataByDate(ByVal startTime As DateTime, ByVal endTime As DateTime) As Boolean
        Dim s As Integer
        Dim e As Integer
        If GetTimeIndex(startTime, endTime, s, e) Then
            Return stock_deleteData(handle_, s, e)
        End If
        Return False
    End Function

    ''' <summary>
    ''' 获取时间范围索引
    ''' </summary>
    Public Function GetTimeIndex(ByVal startTime As DateTime, ByVal endTime As DateTime, ByRef startIndex As Integer, ByRef endIndex As Integer) As Boolean
        Dim range(1) As Integer
        If stock_getTimeRange(handle_, startTime.Year, startTime.Month, startTime.Day, endTime.Year, endTime.Month, endTime.Day, range(0)) = False Then
            Return False
        End If
        startIndex = range(0)
        endIndex = range(1)
        Return True
    End Function


    ''' <summary>
    ''' 获取数据
    ''' </summary>
    ''' <param name="type">数据类型</param>
    Public Function GetParams(ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal type As StockParamType_E) As Double()
        Dim params(0) As Double
        ReDim params(endIndex - startIndex)
        stock_getData(handle_, type, startIndex, endIndex, params(0))
        Return params
    End Function

    ''' <summary>
    ''' 获取数据
    ''' </summary>
    ''' <param name="type">数据类型</param>
    Public Function GetParams(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal type As StockParamType_E) As Double()
        Dim startIndex As Integer
        Dim endIndex As Integer
        If GetTimeIndex(startTime, endTime, startIndex, endIndex) = False Then
            Return Nothing
        End If
        Dim params(0) As Double
        ReDim params(endIndex - startIndex)
        stock_getData(handle_, type, startIndex, endIndex, params(0))
        Return params
    End Function

    Public Function SaveToFile(ByVal f As String) As Boolean
        Return SaveToFile(New ClassStock() {Me}, f)
    End Function

    ''' <summary>
    ''' Copies each wrapper's handle into a contiguous UInt64 array and passes its first element
    ''' with the count, so all stocks are written to one file in one native call.
    ''' </summary>
    Public Function SaveToFile(ByVal stocks() As ClassStock, ByVal f As String) As Boolean
        Dim h(0) As UInt64
        ReDim h(stocks.Length - 1)
        For i = 0 To stocks.Length - 1
            h(i) = stocks(i).handle_
        Next
        Dim file As IntPtr = Marshal.StringToHGlobalAnsi(f)
        Dim res As Boolean = stock_saveStock(h(0), h.Length, file)
        Marshal.FreeHGlobal(file)
        Return res
    End Function

    ''' <summary>
    ''' The native call fills a fixed buffer of 20001 handle slots and returns how many it used.
    ''' Zero or a negative result yields an empty list.
    ''' </summary>
    Public Function LoadStocksFromFile(ByVal f As String) As List(Of ClassStock)
        Dim res(20000) As UInt64
        Dim pf As IntPtr = Marshal.StringToHGlobalAnsi(f)
        Dim count As Integer = stock_loadStock(pf, res(0))
        Marshal.FreeHGlobal(pf)
        If count <= 0 Then
            Return New List(Of ClassStock)
        End If
        ' Lowered by one because the For loop bound is inclusive.
        count -= 1
        Dim ss As List(Of ClassStock) = New List(Of ClassStock)
        For i = 0 To count
            Dim stock As ClassStock = New ClassStock()
            stock.handle_ = res(i)
            ss.Add(stock)
        Next
        Return ss
    End Function

    ''' <summary>
    ''' 获取所有股票
    ''' </summary>
    Public Function GetAllStocks() As List(Of ClassStock)
        Dim ss As List(Of ClassStock) = New List(Of ClassStock)
        Dim count As Integer = stock_getAllStocks(0, 0)
        If count <= 0 Then
            Return ss
        End If
        Dim res(0) As UInt64
        ReDim res(count - 1)
        stock_getAllStocks(count, res(0))
        For Each h In res
            Dim stock As ClassStock = New ClassStock()
            stock.handle_ = h
            ss.Add(stock)
        Next
        Return ss
    End Function

    ''' <summary>
    ''' 获取所有股票实时数据
    ''' </summary>
    Public Function GetAllStockRealTimeData(ByVal type As GetStockDataType_E) As Boolean
        Dim m_link_221 As String = "https://22.push2.eastmoney.com/api/qt/clist/get?pn=1&pz=6000&po=1&fid=f3&fs=m:0+t:6,m:0+t:80,m:1+t:2,m:1+t:23,m:0+t:81+s:2048&fields=f2,f3,f5,f6,f8,f9,f12,f14,f15,f16,f17,f20,f21"
        Dim m_link_86 As String = "http://87.push2.eastmoney.com/api/qt/clist/get?cb=jQuery112406526563715394427_1631116233755&pn=1&pz=10000&po=1&np=1&ut=YOUR_UT_TOKEN&fltt=2&invt=2&fid=f3&fs=m:0+t:6,m:0+t:80,m:1+t:2,m:1+t:23&fields=f2,f3,f5,f6,f8,f9,f12,f14,f15,f16,f17,f20,f21"
        Select Case type
            Case GetStockDataType_E.XinLang1_E
                Return GetAllStockRealTimeDataByXinLang(m_link_86, 1)
            Case GetStockDataType_E.XinLang2_E
                Return GetAllStockRealTimeDataByXinLang(m_link_221, 100)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The link with its scheme and host replaced by My.Settings.StockServer when that is set.
    ''' </summary>
    Private Function StockLink(ByVal link As String) As String
        Dim server As String = My.Settings.StockServer
        If server = "" Then Return link
        Return server.TrimEnd("/"c) & New Uri(link).PathAndQuery
    End Function

    ''' <summary>
    ''' Each record runs from a "f2" key up to the next "}". This relies on f2 being the first field
    ''' of every object, which the fields list requests. The result is True if at least one record
    ''' was stored.
    ''' </summary>
    Private Function GetAllStockRealTimeDataByXinLang(ByVal link As String, ByVal div As Double) As Boolean
        Dim s As String = GetDataFromWeb(StockLink(link))
        If s = "" Then
            Return False
        End If
        Dim pos As Integer = s.IndexOf("""f2""", 0)
        Dim res As Boolean = False
        Do While (pos <> -1)
            Dim p2 As Integer = s.IndexOf("}", pos)
            If p2 = -1 Then
                Exit Do
            End If
            Dim str As String = s.Substring(pos, p2 - pos)
            If ParseDataForRealTimeByXinLang(str, div) Then
                res = True
            End If
            ' Searching from p2 + 2 skips past the closing brace and the separator after it.
            pos = s.IndexOf("""f2""", p2 + 2)
        Loop
        Return res
    End Function


    ''' <summary>
    ''' Builds the query from eight-digit dates and the six-digit zero-padded code, then walks the
    ''' bracketed rows after "[[" and checks that each has ten comma-separated fields.
    ''' </summary>
    Public Function GetDataBySouHu(ByVal startTime As DateTime, ByVal endTime As DateTime) As Boolean
        Dim url As String = "http://q.stock.sohu.com/hisHq?code=cn_@1&start=@2&end=@3&stat=1&order=D&period=d&callback=historySearchHandler&rt=jsonp"
        url = url.Replace("@2", DateToString(startTime))
        url = url.Replace("@3", DateToString(endTime))
        url = url.Replace("@1", StockCodeToString())
        Dim s As String = GetDataFromWeb(StockLink(url))
        If s = "" Then
            Return False
        End If
        Dim p As Integer = s.IndexOf("[[")
        If p < 1 Then
            Return False
        End If
        p += 1
        Do While p > 1
            p = p + 2
            Dim e As Integer = s.IndexOf("]", p)
            If e < p Then
                Return False
            End If
            Dim str As String = Mid(s, p, e - p)
            p = s.IndexOf("[", e)
            Dim ss() As String = str.Split(",")
            If ss.Length <> 10 Then
                Return False
            End If
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Trims, then strips at most one quote from each end, so "f12" with its quotes becomes f12. A
    ''' lone pair of quotes leaves one quote after the end strip, which the Length = 1 branch turns
    ''' into "".
    ''' </summary>
    Private Function RemoveSpace(ByVal s As String) As String
        s = Trim(s)
        If s.EndsWith("""") Then
            s = Mid(s, 1, s.Length - 1)
        End If
        If s.StartsWith("""") Then
            If s.Length = 1 Then
                Return ""
            End If
            s = Mid(s, 2, s.Length - 1)
        End If
        Return Trim(s)
    End Function
    ''' <summary>
    ''' Month and day are zero-padded, so month 3 day 5 appends 03 and 05 after the year, giving the
    ''' yyyyMMdd form used in the query.
    ''' </summary>
    Private Function DateToString(ByVal t As DateTime) As String
        Dim res As Text.StringBuilder = New Text.StringBuilder()
        res.Append(CStr(t.Year))
        If t.Month < 10 Then
            res.Append("0")
        End If
        res.Append(CStr(t.Month))
        If t.Day < 10 Then
            res.Append("0")
        End If
        res.Append(CStr(t.Day))
        Return res.ToString()
    End Function

    ''' <summary>
    ''' Splits on commas and then colons, keeping only pieces with exactly one colon. For a repeated
    ''' key the first occurrence wins, and empty keys are dropped.
    ''' </summary>
    Private Function ParseDataByXinLange(ByVal line As String) As Dictionary(Of String, ClassStrData)
        Dim ss() As String = line.Split(",")
        Dim res As Dictionary(Of String, ClassStrData) = New Dictionary(Of String, ClassStrData)
        For Each s In ss
            Dim kvp() As String = s.Split(":")
            If kvp.Count <> 2 Then
                Continue For
            End If
            Dim key As String = RemoveSpace(kvp(0))
            If key = "" Then
                Continue For
            End If
            If res.ContainsKey(key) Then
                Continue For
            End If
            Dim t As ClassStrData = New ClassStrData()
            t.key = key
            t.value = RemoveSpace(kvp(1))
            res.Add(key, t)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Needs all thirteen keys. f12 and f14 give the code and name for TryToInit, so an unparsable
    ''' code arrives as 0.
    ''' </summary>
    Private Function ParseDataForRealTimeByXinLang(ByVal line As String, ByVal div As Double) As Boolean
        Dim kvp As Dictionary(Of String, ClassStrData) = ParseDataByXinLange(line)
        If (Not (kvp.ContainsKey("f2")) Or Not (kvp.ContainsKey("f3")) Or Not (kvp.ContainsKey("f5")) Or Not (kvp.ContainsKey("f6")) Or Not (kvp.ContainsKey("f8")) Or Not (kvp.ContainsKey("f9")) Or Not (kvp.ContainsKey("f12")) Or Not (kvp.ContainsKey("f14")) Or Not (kvp.ContainsKey("f15")) Or Not (kvp.ContainsKey("f16")) Or Not (kvp.ContainsKey("f17")) Or Not (kvp.ContainsKey("f20")) Or Not (kvp.ContainsKey("f21"))) Then
            Return False
        End If
        Dim stock As ClassStock = New ClassStock()
        If stock.TryToInit(kvp("f12").ToInt32, kvp("f14").value) = False Then
            Return False
        End If

        ' f2, f3, f8, f9, f15, f16 and f17 are divided by div, while f5, f6, f20 and f21 are
        ' stored raw. With div 100, a value of 1234 is stored as 12.34.
        Dim v_3 As Double = kvp("f3").ToDouble / div
        Dim v_5 As Double = kvp("f5").ToDouble
        Dim v_6 As Double = kvp("f6").ToDouble
        Dim v_8 As Double = kvp("f8").ToDouble / div
        Dim v_9 As Double = kvp("f9").ToDouble / div
        Dim v_2 As Double = kvp("f2").ToDouble / div
        Dim v_15 As Double = kvp("f15").ToDouble / div
        Dim v_16 As Double = kvp("f16").ToDouble / div
        Dim v_17 As Double = kvp("f17").ToDouble / div
        Dim v_20 As Double = kvp("f20").ToDouble
        Dim v_21 As Double = kvp("f21").ToDouble
        ' The argument order differs from the key order, so keep it aligned with stock_setData's
        ' parameters: f15, f16, f17, f2, f3, f9, f8, f20, f21. The date is always the local
        ' current day.
        stock_setData(stock.handle_, Now.Year, Now.Month, Now.Day, v_15, v_16, v_17, v_2, v_3, v_9, v_8, v_20, v_21)
        Return True
    End Function
End Class

''' <summary>
''' One key/value pair from a parsed record, with number conversions that never throw.
''' </summary>
Public Class ClassStrData
    Public key As String
    Public value As String

    Sub New()

    End Sub

    ''' <summary>
    ''' Parses with Double.TryParse and the current culture. Empty or non-numeric text yields 0,
    ''' which cannot be told apart from a real zero.
    ''' </summary>
    Public Function ToDouble() As Double
        Dim res As Double = 0
        If Double.TryParse(value, res) Then
            Return res
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Parses with Integer.TryParse, so "600000" gives 600000 while "1.5" or an empty value gives
    ''' 0.
    ''' </summary>
    Public Function ToInt32() As Integer
        Dim res As Integer = 0
        If Integer.TryParse(value, res) Then
            Return res
        End If
        Return 0
    End Function
End Class
