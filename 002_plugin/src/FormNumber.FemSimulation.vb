' Implements script commands on a form. Each Sub takes string arguments and resolves them through
' the form's variable tables: GetMathIndex and Math1 for matrices, GetSymIndex or SymIndex with
' SymValue_ for strings, and getSymMatrix for scalar text. The commands filter a matrix to a
' range, extract a matched run of data, call a three-array fit, fetch web text, read the clock,
' write a money amount in Chinese capital numerals, and run a 2D finite-element solve through
' ClassFEM. Bad input is reported through DispContant and the Sub exits at once. Results go to the
' output names in Names, in order, through ShowMatrix, 显示矩阵 or DispSyms.
Imports System.Math
Imports TalteVio
Imports System.Text
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Private Sub Range(ByVal obj As String, ByVal a As String, ByVal b As String)
        '对矩阵范围进行限制
        '判断obj 的值是否位于[a,b]之间,如果在则取值，不在则为0；
        Dim index, i, j, col As Integer
        Dim v, vl0, vl1, c As Double
        Dim m1 As Matrix
        Dim C1(0, 0) As Double

        ' When obj is not a matrix variable it is parsed as a number and wrapped in a new Matrix
        ' with m set to 1, so the filter loop below treats constants and matrices alike.
        index = GetMathIndex(obj)  '如果为常数
        If index = -1 Then
            Try
                c = CDbl(obj)
            Catch ex As Exception
                DispContant("第1个参数有误", False)
                Exit Sub
            End Try
            m1 = New Matrix
            m1.m = 1
            m1.K1(0, 0) = c
        Else
            m1 = Math1(index)
        End If

        ' Only the exact lowercase tokens "inf" and "-inf" are recognised. Any other bound goes
        ' through getSymMatrix and then CDbl.
        If a = "inf" Then
            vl0 = Double.PositiveInfinity
        ElseIf a = "-inf" Then
            vl0 = Double.NegativeInfinity
        Else
            a = getSymMatrix(a)
            Try
                vl0 = CDbl(a)
            Catch ex As Exception
                DispContant("第2个参数有误", False)
                Exit Sub
            End Try
        End If

        If b = "inf" Then
            vl1 = Double.PositiveInfinity
        ElseIf b = "-inf" Then
            vl1 = Double.NegativeInfinity
        Else
            b = getSymMatrix(b)
            Try
                vl1 = CDbl(b)
            Catch ex As Exception
                DispContant("第3个参数有误", False)
                Exit Sub
            End Try
        End If

        ' The bounds may be given in either order. For example a=5, b=2 is swapped to the interval
        ' [2,5].
        If vl0 > vl1 Then
            c = vl1
            vl1 = vl0
            vl0 = c
        End If

        ' The loop bounds come from m and from K1.Length \ m. C1 is freshly ReDim'd, so every cell
        ' starts at 0 and only values inside the closed interval are copied. For example [1,7,3]
        ' with bounds 2 and 5 gives [0,0,3].
        i = m1.m - 1
        j = m1.K1.Length \ m1.m - 1
        ReDim C1(i, j)
        For index = 0 To i
            For col = 0 To j
                v = m1.K1(index, col)
                If v <= vl1 And v >= vl0 Then
                    C1(index, col) = v
                End If
            Next
        Next
        ShowMatrix(C1, 0)
    End Sub
    Private Sub DataMatch(ByVal x As String, ByVal y As String, ByVal StartIndex0 As String, ByVal EndIndex0 As String, ByVal er As String)
        'x0=DataMatch(x,y,0,1000,1e-3,ex);
        '获取x的子集，取第3个参数0为匹配的起始索引，x(0)的匹配值为y的第一个索引（从0开始）
        '第4个参数结束索引x[EndIndex]为终止索引，第5个er为匹配精度，第六个ex是输出
        ' ex = x[StartIndex0:x0-1]，ex也可以是二维矩阵，数据类型必须与一维x一致
        'x=[1,2,3,4,5,6,7,8,9]
        'y=[6,7,8]
        'ex(x0)就是x的元素6所在的索引，x0放回变量值
        Dim x1(0) As Double
        Dim y1(0) As Double
        Dim temp As Double
        Dim C1(0, 0) As Double
        Dim ix, iy, Row, Colum, C, R, indexBegin, indexEnd, Bei, i, StartIndex, EndIndex As Integer
        ' Both x and y must already be matrix variables. Literal data is rejected here.
        ix = GetMathIndex(x)
        If ix = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        iy = GetMathIndex(y)
        If iy = -1 Then DispContant("第2个参数必须为矩阵变量", False) : Exit Sub

        '2021-5-19 修改代码以允许数据以变量的形式进行输入，之前是输入的数据寻找变量中的相关匹配数据

        StartIndex0 = getSymMatrix(StartIndex0)
        ' Text that cannot be parsed becomes 0, which then fails the 1-based range check below.
        ' Bad start text is therefore reported as a range error.
        Try
            StartIndex = CInt(StartIndex0)
        Catch ex As Exception


            StartIndex = 0

        End Try

        If StartIndex < 1 Or StartIndex > Math1(ix).K1.Length Then DispContant("第3个起始索引参数范围有误", False) : Exit Sub
        ' An empty end index means the last element of x. A reversed start and end pair is
        ' swapped.
        If EndIndex0 = "" Then
            EndIndex = Math1(ix).K1.Length
        Else
            EndIndex0 = getSymMatrix(EndIndex0)
            Try
                EndIndex = CInt(EndIndex0)
            Catch ex As Exception


                EndIndex = 0

            End Try

            If EndIndex < 1 Or EndIndex > Math1(ix).K1.Length Then DispContant("第4个结束索引参数范围有误", False) : Exit Sub
            If EndIndex < StartIndex Then
                indexEnd = EndIndex
                EndIndex = StartIndex
                StartIndex = indexEnd
            End If
        End If
        '匹配精度：
        er = getSymMatrix(er)
        ' Tolerance text that cannot be parsed falls back to 0.0.
        Try
            temp = CDbl(er)
        Catch ex As Exception
            temp = 0.0
        End Try

        ' Both matrices are flattened to 1D. C takes y's m and R the element count divided by it,
        ' and these two values choose the output shape below.
        x1 = CopyArry2DTo1D(Math1(ix).K1)
        y1 = CopyArry2DTo1D(Math1(iy).K1)
        C = Math1(iy).m
        R = y1.Length \ C
        ' The 1-based indices are turned into 0-based ones for Run_Function.DataMatch. indexBegin
        ' and indexEnd are read after the call as its results.
        StartIndex -= 1
        EndIndex -= 1

        Run_Function.DataMatch(x1, y1, StartIndex, EndIndex, indexBegin, indexEnd, temp)

        ' When C is 1 the output is one row, copied from indexBegin. It is capped both by what is
        ' left of x and by y's length. For example x=[1..9] with a match at indexBegin=5:
        ' R=9-1-5=3, capped to 2, giving [6,7,8].
        If C = 1 Then
            R = x1.Length - 1 - indexBegin

            If R > y1.Length - 1 Then R = y1.Length - 1
            ReDim C1(0, R)
            For i = 0 To R
                C1(0, i) = x1(i + indexBegin)
            Next
        ElseIf R = 1 Then
            C = x1.Length - 1 - indexBegin
            If C > y1.Length - 1 Then C = y1.Length - 1
            ReDim C1(C, 0)
            For i = 0 To C
                C1(i, 0) = x1(i + indexBegin)
            Next
        Else
            ' For a 2D y, the output is reshaped to C by R only when enough of x remains to fill
            ' y's full count. Otherwise it falls back to a single column of the elements that
            ' remain.
            Bei = x1.Length - 1 - indexBegin
            If Bei > y1.Length - 1 Then Bei = y1.Length - 1
            If Bei = y1.Length - 1 Then
                C -= 1
                R -= 1
                ReDim C1(C, R)
                StartIndex = indexBegin
                For Row = 0 To C
                    For Colum = 0 To R
                        C1(Row, Colum) = x1(StartIndex)
                        StartIndex += 1
                    Next
                Next
            Else
                C = x1.Length - 1 - indexBegin
                If C > y1.Length - 1 Then C = y1.Length - 1
                ReDim C1(C, 0)
                For i = 0 To C
                    C1(i, 0) = x1(i + indexBegin)
                Next
            End If
        End If
        ' Slot 0 gets the extracted data and slot 1 gets indexBegin turned back to 1-based.
        ' indexEnd is shown in slot 2 exactly as returned.
        ShowMatrix(C1, 0)
        ShowMatrix(indexBegin + 1, 1)
        ShowMatrix(indexEnd, 2)
    End Sub

    ''' <summary>
    ''' All three arguments must be matrix variables whose m and element count match x's. Their K1
    ''' arrays go to Run_Function.Line3Fit, and the two output arrays (each starting as 1 by 3) are
    ''' shown: B in slot 0, A in slot 1.
    ''' </summary>
    Private Sub LineFit2(ByVal x As String, ByVal y As String, ByVal z As String)
        Dim ix, iy, iz As Integer
        Dim A(0, 2) As Double
        Dim B(0, 2) As Double
        ix = GetMathIndex(x)
        If ix = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        iy = GetMathIndex(y)

        If iy = -1 Then DispContant("第2个参数必须为矩阵变量", False) : Exit Sub
        If Math1(ix).m <> Math1(iy).m Or Math1(ix).K1.Length <> Math1(iy).K1.Length Then DispContant("第1、2个矩阵变量维数不对应", False) : Exit Sub

        iz = GetMathIndex(z)
        If iz = -1 Then DispContant("第3个参数必须为矩阵变量", False) : Exit Sub

        If Math1(ix).m <> Math1(iz).m Or Math1(ix).K1.Length <> Math1(iz).K1.Length Then DispContant("第2、3个矩阵变量维数不对应", False) : Exit Sub

        Run_Function.Line3Fit(Math1(ix).K1, Math1(iy).K1, Math1(iz).K1, A, B)
        ShowMatrix(B, 0)
        ShowMatrix(A, 1)
    End Sub

    Private Sub GetTextFromUrl(ByVal Url As String, ByVal Encoding As String)
        Dim Index As Integer
        ' Url or Encoding may name a string variable, in which case its first stored value
        ' replaces the literal text.
        Index = GetSymIndex(Url)

        If Index <> -1 Then Url = SymValue_(Index).ArryValue.Item(0)
        Index = GetSymIndex(Encoding) '支持变量绑定
        If Index <> -1 Then Encoding = SymValue_(Index).ArryValue.Item(0) '支持变量绑定
        Url = Url.Replace(":_", ":/")
        Url = Url.Replace("\", "/")
        If (Url.StartsWith("http://") = False) And (Url.StartsWith("https://") = False) Then
            Url = "http://" & Url
        End If
        Dim WebResp As System.Net.HttpWebResponse = Nothing
        Try
            Dim WebReq As System.Net.HttpWebRequest
            WebReq = DirectCast(System.Net.HttpWebRequest.Create(Url), System.Net.HttpWebRequest)

            WebReq.UserAgent = " User-Agent:Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705"

            WebReq.Accept = "*/*"
            WebReq.KeepAlive = True
            WebReq.Headers.Add("Accept-Language", "zh-cn,en-us;q=0.5")
            ''关于返回乱码的问题,直接去掉这Headers中的 Accept-Encoding, gzip, deflate, 便可以了,!!!
            WebResp = DirectCast(WebReq.GetResponse(), System.Net.HttpWebResponse)
            ' Only a 200 OK response is read. Any other status, or any exception (GetResponse
            ' throws WebException for error statuses), sets Url to "", which later acts as the
            ' failure flag.
            If WebResp.StatusCode = System.Net.HttpStatusCode.OK Then
                Dim respStream As System.IO.Stream = WebResp.GetResponseStream()

                Dim respStreamReader As System.IO.StreamReader
                Dim encod As System.Text.Encoding
                ' With no encoding given, the charset that the response's Content-Type names is
                ' used. Without one, or with a name shorter than 2 characters, Encoding.Default,
                ' the system ANSI code page, is used.
                If Encoding = "" Then
                    If InStr(WebResp.ContentType, "charset=", CompareMethod.Text) > 0 Then Encoding = WebResp.CharacterSet
                    If Encoding.Length < 2 Then
                        encod = System.Text.Encoding.Default
                    Else
                        encod = System.Text.Encoding.GetEncoding(Encoding)
                    End If
                Else
                    encod = System.Text.Encoding.GetEncoding(Encoding)
                End If

                respStreamReader = New System.IO.StreamReader(respStream, encod)
                ' The downloaded text is appended to the list of the string variable that SymIndex
                ' returns for Names(0).
                Index = SymIndex(Names(0))
                SymValue_(Index).ArryValue.Add(respStreamReader.ReadToEnd())
                respStreamReader.Close()
                respStream.Close()
                WebResp.Close()
                DispSyms(Index)
            Else
                WebResp.Close()
                Url = ""
            End If
        Catch ex As Exception
            Url = ""
        Finally
            ' Closes the response on the exception path as well.
            If WebResp IsNot Nothing Then WebResp.Close()
        End Try
        ' An optional second output Names(1) gets m set to 1. On success K1 is replaced by the
        ' single value 1; on failure K1 is left as it was.
        If Names.Length > 1 Then
            Index = MathIndex(Names(1))
            Math1(Index).m = 1
            If Url <> "" Then
                ReDim Math1(Index).K1(0, 0)
                Math1(Index).K1(0, 0) = 1
            End If
            显示矩阵(Math1(Index).K1, 1, Index)
        End If
    End Sub

    ''' <summary>
    ''' Writes a 1 by 9 row to Names(0): year, month, day, hour, minute, second, millisecond,
    ''' DayOfWeek (Sunday is 0) and day of year.
    ''' </summary>
    Private Sub GetTime()
        Dim Index As Integer
        Dim Now As DateTime = DateTime.Now
        Index = MathIndex(Names(0))
        Math1(Index).m = 1
        ReDim Math1(Index).K1(0, 8)
        Math1(Index).K1(0, 0) = Now.Year
        Math1(Index).K1(0, 1) = Now.Month
        Math1(Index).K1(0, 2) = Now.Day
        Math1(Index).K1(0, 3) = Now.Hour
        Math1(Index).K1(0, 4) = Now.Minute
        Math1(Index).K1(0, 5) = Now.Second
        Math1(Index).K1(0, 6) = Now.Millisecond
        Math1(Index).K1(0, 7) = Now.DayOfWeek
        Math1(Index).K1(0, 8) = Now.DayOfYear
        显示矩阵(Math1(Index).K1, 1, Index)
    End Sub

    ''' <summary>
    ''' numChar holds the digits 0 to 9 followed by the yuan, jiao and fen signs. units gives the
    ''' suffix for each four-digit group from the low end: none, 万, 亿, 万, 亿.
    ''' </summary>
    Private Sub RMBInWord(ByVal a As String)
        Dim numChar As String() = New String() {"零", "壹", "贰", "叁", "肆", "伍", "陆", "柒", "捌", "玖", "元", "角", "分"}
        Dim units As String() = New String() {"", "万", "亿", "万", "亿"}
        Dim Y As Double
        Dim result, Number, Index, counter As Integer
        Dim num As Long
        Dim Numstr, str As String
        a = getSymMatrix(a)
        Try
            Y = CDbl(a)
            If Y < 0 Or Y > 10 ^ 17 Then DispContant("数据范围有误", False) : Exit Sub
        Catch ex As Exception
            DispContant("数据有误", False)
            Exit Sub
        End Try

        ' CLng rounds, so the integer part is lowered when it came out above Y. For example 12.7
        ' gives 13, which is corrected to 12, leaving Y=0.7.
        num = CLng(Y)
        If num > Y Then num -= 1
        Y -= num
        ' CInt(Y*100) rounds the fraction to cents. A value that rounds up to 100 carries into the
        ' integer part, so 3.996 becomes 4 with no cents.
        Number = CInt(Y * 100)
        If Number = 100 Then Number = 0 : num += 1
        ' The numeric echo shows two decimals only when the cents are nonzero. For example 12.05
        ' gives "12.05" and 12.5 gives "12.50".
        Numstr = num.ToString
        If Number <> 0 Then
            If Number < 10 Then
                Numstr = Numstr & ".0" & Number.ToString
            Else
                Numstr = Numstr & "." & Number.ToString
            End If
        End If
        ' The words are built from right to left, starting with the tail: "整" for no cents, or
        ' only fen when the cents are below 10 (5 gives "伍分").
        If Number = 0 Then
            str = "整"
        Else
            If Number < 10 Then
                str = numChar(Number) + "分"
            Else
                ' Cents are split into jiao and fen. For example 37 gives "叁角柒分" and 30 gives
                ' "叁角".
                result = Number Mod 10
                Number = (Number - result) \ 10
                str = numChar(Number) & "角"
                If result > 0 Then str &= (numChar(result) & "分")
            End If


            ' When there are cents but no integer part, the yuan sign and the group loop are
            ' skipped entirely. An amount of 0 still reaches the yuan sign and gives "元整 = 0".
            If num = 0 Then GoTo loop0
        End If
        str = "元" & str

        ' Each four-digit group is spelled from the low end and gets its unit. For example 1205
        ' gives "壹仟贰佰零伍", and with the tail the result is "壹仟贰佰零伍元整".
        counter = 0
        While num <> 0
            Number = num Mod 10000
            num = (num - Number) \ 10000
            str = RMBInWord_Call(numChar, Number) & units(counter) & str
            counter += 1
        End While
        ' Runs of zeros collapse, and zeros before 万 or 亿 are dropped, repeating until none
        ' remain. For example 10000 starts as "零零零壹万零零零零元整" and becomes "零壹万零元整".
        While (str.IndexOf("零零") <> -1) Or (str.IndexOf("零万") <> -1) Or (str.IndexOf("零亿") <> -1)
            str = str.Replace("零零", "零")
            str = str.Replace("零万", "万")
            str = str.Replace("零亿", "亿")
        End While

        ' Leading zeros and bare unit characters left by the top group are stripped, so "零壹万零元整"
        ' becomes "壹万零元整".
        While (str.StartsWith("零")) Or (str.StartsWith("万")) Or (str.StartsWith("亿")) Or (str.StartsWith("仟")) Or (str.StartsWith("佰")) Or (str.StartsWith("拾"))
            str = Mid(str, 2, str.Length - 1)

        End While
        ' These clean up an empty middle group and a zero before the yuan sign. For example
        ' 100000000 reaches "壹亿万零元整", which becomes "壹亿元整".
        str = str.Replace("亿万", "亿")
        str = str.Replace("拾零元", "拾元")
        str = str.Replace("佰零元", "佰元")
        str = str.Replace("仟零元", "仟元")
        str = str.Replace("万零元", "万元")
        str = str.Replace("亿零元", "亿元")
loop0:
        ' The result "words = digits" is appended to the string variable Names(0).
        Index = SymIndex(Names(0))
        SymValue_(Index).ArryValue.Add(str & " = " & Numstr)
        DispSyms(Index)
    End Sub


    ''' <summary>
    ''' Spells a 0 to 9999 group as exactly four places, thousands down to units. Each zero digit
    ''' becomes Str(0), and the caller later collapses those zeros. The caller passes only Mod 10000
    ''' values, so d stays a single digit.
    ''' </summary>
    Public Function RMBInWord_Call(ByRef Str() As String, ByVal Value As Integer) As String
        Dim b, a, c, d, Y As Integer
        Dim Result As String = ""
        a = Value Mod 10
        Y = (Value - a) / 10
        b = Y Mod 10
        Y = (Y - b) / 10
        c = Y Mod 10
        d = (Y - c) / 10
        If d <> 0 Then
            Result = Str(d) & "仟"
        Else
            Result = Str(0)
        End If
        If c = 0 Then
            Result &= Str(0)
        Else

            Result &= Str(c) & "佰"

        End If
        If b = 0 Then
            Result &= Str(0)
        Else

            Result &= Str(b) & "拾"

        End If
        If a = 0 Then
            Result &= Str(0)
        Else
            Result &= Str(a)
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Nodes, elements and loads each come either from a matrix variable or from text handed to the
    ''' ClassFEM import methods. Failures jump to FailureExit with a status code and a message.
    ''' </summary>
    Private Sub SimulationFEM2D(ByRef NodeF As String, ByRef ElementF As String, ByRef LoadF As String, ByRef IsPlaneStress0 As String, ByRef ThickNess0 As String)
        Dim ix, Index, NodeIndex, E, F, NodeNum As Integer
        Dim THICK As Double
        Dim IsPlaneStress As Boolean
        Dim Node(0) As Class_FEM_Node
        Dim Element(0) As Class_FEM_Element
        Dim LoadForce(0) As Class_FEM_LoadForce
        Dim Displacement(0) As Class_FEM_Displacement
        Dim FForce(0) As Double
        Dim UU(0) As Double
        Dim Stiff(0) As Double
        Dim ColumIndex(0) As Integer
        Dim StartIndex(0) As Integer
        Dim IsHaveDis(0) As Boolean

        Dim FEM2D As New ClassFEM
        Dim Message As String = ""


        ' Each of the three arguments may name a string variable whose first value replaces it.
        ix = GetSymIndex(NodeF)
        If ix <> -1 Then NodeF = SymValue_(ix).ArryValue.Item(0)
        ix = GetSymIndex(ElementF)
        If ix <> -1 Then ElementF = SymValue_(ix).ArryValue.Item(0)
        ix = GetSymIndex(LoadF)
        If ix <> -1 Then LoadF = SymValue_(ix).ArryValue.Item(0)
        ThickNess0 = getSymMatrix(ThickNess0)
        IsPlaneStress0 = getSymMatrix(IsPlaneStress0)
        ' A thickness that is not positive or cannot be parsed becomes 1. For the plane-stress
        ' flag, any nonzero integer means True and text that cannot be parsed means False.
        Try
            THICK = CDbl(ThickNess0)
            If THICK <= 0 Then THICK = 1
        Catch ex As Exception
            THICK = 1
        End Try
        Try
            If CInt(IsPlaneStress0) Then
                IsPlaneStress = True
            Else
                IsPlaneStress = False
            End If
        Catch ex As Exception
            IsPlaneStress = False
        End Try
        ' Node rows are [index, x, y]. Each node is stored at index-1, so indices must lie in
        ' 1..m. An index out of range throws and ends with status -1.
        ix = GetMathIndex(NodeF)
        If ix <> -1 Then
            ReDim Node(Math1(ix).m - 1)
            Try
                For Index = 0 To Math1(ix).m - 1
                    NodeIndex = Math1(ix).K1(Index, 0)
                    Dim Node1 As New Class_FEM_Node
                    Node1.NodeIndex = NodeIndex
                    Node1.x = Math1(ix).K1(Index, 1)
                    Node1.y = Math1(ix).K1(Index, 2)
                    Node(NodeIndex - 1) = Node1
                Next
            Catch ex As Exception
                Message = ex.Message
                Index = -1
                GoTo FailureExit
            End Try

        Else

            ' Otherwise the importer fills Node from NodeF, with an empty element argument.
            If FEM2D.ImportNodeElement(NodeF, "", Node, Element) = False Then
                Index = -1
                GoTo FailureExit
            End If
        End If
        ' NodeF is cleared before the element import below, which receives the Node array already
        ' built.
        NodeF = ""
        ix = GetMathIndex(ElementF)
        If ix = -1 Then
            If FEM2D.ImportNodeElement(NodeF, ElementF, Node, Element) = False Then
                Index = -2
                GoTo FailureExit
            End If
        Else

            ' Element rows are [index, n1, n2, n3, n4, E, v], with 1-based node numbers that refer
            ' to the Node array. A bad row ends with status -2.
            ReDim Element(Math1(ix).m - 1)

            Try
                For Index = 0 To Math1(ix).m - 1
                    NodeIndex = Math1(ix).K1(Index, 0)
                    Dim Element1 As New Class_FEM_Element
                    Element1.Node = New Class_FEM_Node(3) {}

                    Element1.Index = NodeIndex
                    Element1.Node(0) = Node(Math1(ix).K1(Index, 1) - 1)
                    Element1.Node(1) = Node(Math1(ix).K1(Index, 2) - 1)
                    Element1.Node(2) = Node(Math1(ix).K1(Index, 3) - 1)
                    Element1.Node(3) = Node(Math1(ix).K1(Index, 4) - 1)

                    Element1.Material_E = Math1(ix).K1(Index, 5)
                    Element1.Material_v = Math1(ix).K1(Index, 6)
                    Element(NodeIndex - 1) = Element1
                Next

            Catch ex As Exception
                Index = -2
                Message = ex.Message
                GoTo FailureExit
            End Try
        End If
        ' With a matrix, load rows are [kind, node, type, value]. Kind 0 is a force and kind 1 a
        ' prescribed displacement. Any other kind, or a node outside 1..Node.Length, fails with -4
        ' and a message giving the row number. A first pass counts the rows of each kind and a
        ' second pass fills them.
        ix = GetMathIndex(LoadF)
        If ix = -1 Then
            If FEM2D.ImportLoad(LoadF, Message, Node, LoadForce, Displacement) = False Then
                Index = -4
                GoTo FailureExit
            End If
        Else
            E = 0
            F = 0
            NodeNum = Node.Length
            Try
                For Index = 0 To Math1(ix).m - 1
                    If Math1(ix).K1(Index, 0) = 0 Then
                        E += 1
                    ElseIf Math1(ix).K1(Index, 0) = 1 Then

                        F += 1
                    Else
                        Message = (Index + 1).ToString & ":边界加载类型有误"
                        Index = -4
                        GoTo FailureExit
                    End If
                    If CInt(Math1(ix).K1(Index, 1)) < 1 Or CInt(Math1(ix).K1(Index, 1)) > NodeNum Then
                        Message = (Index + 1).ToString & ":节点索引指向有误"
                        Index = -4
                        GoTo FailureExit
                    End If
                Next
                ' The counts become upper bounds for ReDim. A kind with no rows still keeps one
                ' slot holding Nothing, so 3 forces and 0 displacements give LoadForce(2) and
                ' Displacement(0).
                If E > 0 Then E -= 1
                If F > 0 Then F -= 1
                ReDim LoadForce(E)
                ReDim Displacement(F)
                E = 0
                F = 0
                For Index = 0 To Math1(ix).m - 1
                    If Math1(ix).K1(Index, 0) = 0 Then
                        LoadForce(E) = New Class_FEM_LoadForce
                        LoadForce(E).LoadNodeIndex = Math1(ix).K1(Index, 1)
                        LoadForce(E).Type = Math1(ix).K1(Index, 2)
                        LoadForce(E).F = Math1(ix).K1(Index, 3)
                        E += 1
                    Else

                        Displacement(F) = New Class_FEM_Displacement
                        Displacement(F).LoadNodeIndex = Math1(ix).K1(Index, 1)
                        Displacement(F).Type = Math1(ix).K1(Index, 2)
                        Displacement(F).D = Math1(ix).K1(Index, 3)
                        F += 1
                    End If
                Next

            Catch ex As Exception
                Index = -4
                Message = ex.Message
                GoTo FailureExit
            End Try

        End If
' Upper bound Node.Length*2, one entry per x/y direction of each node. The steps run in a fixed
' order: assemble stiffness, gather displacements and forces, build StartIndex, apply the
' displacements with PTromU before LLT factors, then solve and derive the node displacements,
' strain and stress.
SuccessProcess:
        ReDim FForce(Node.Length * 2)

        ReDim UU(Node.Length * 2)
        ReDim IsHaveDis(Node.Length * 2)
        FEM2D.FEM2D_GetK(Node, Element, THICK, IsPlaneStress, Stiff, ColumIndex)
        Index = ColumIndex(ColumIndex.Length - 1)
        FEM2D.GetLoadU(Displacement, IsHaveDis, UU)
        FEM2D.GetLoadF(LoadForce, FForce)
        FEM2D.GetStartIndex(ColumIndex, StartIndex)

        FEM2D.PTromU(Stiff, ColumIndex, StartIndex, IsHaveDis, UU, FForce)
        If FEM2D.LLT(Stiff, ColumIndex, StartIndex, IsHaveDis, Node.Length * 2) Then
            FEM2D.LLT_Solve(Stiff, ColumIndex, StartIndex, Node.Length * 2, FForce, UU)

            FEM2D.GetUFromData(Node, UU)
            FEM2D.GetStrain(Node, Element, THICK)
            FEM2D.GetStress(Element, IsPlaneStress)
        Else
            ' When LLT returns False, status 0 is reported and no results are written.
            Index = 0
            GoTo FailureExit
        End If
        ' The node results go to Names(0), one row per node at NodeIndex-1: [index, x, y, Ux, Uy].
        ix = MathIndex(Names(0))
        Math1(ix).m = Node.Length
        ReDim Math1(ix).K1(Node.Length - 1, 4)
        For Index = 0 To Node.Length - 1
            NodeIndex = Node(Index).NodeIndex - 1
            Math1(ix).K1(NodeIndex, 0) = Node(Index).NodeIndex
            Math1(ix).K1(NodeIndex, 1) = Node(Index).x
            Math1(ix).K1(NodeIndex, 2) = Node(Index).y
            Math1(ix).K1(NodeIndex, 3) = Node(Index).Ux
            Math1(ix).K1(NodeIndex, 4) = Node(Index).Uy
        Next
        显示矩阵(Math1(ix).K1, Node.Length, ix)

        ' The element results go to Names(1) as 16 columns: connectivity, material, the stress and
        ' strain parts, von Mises, first principal stress, maximum shear and first principal
        ' strain.
        If Names.Length > 1 Then
            ix = MathIndex(Names(1))
            Math1(ix).m = Element.Length
            ReDim Math1(ix).K1(Element.Length - 1, 15)
            For Index = 0 To Element.Length - 1
                NodeIndex = Element(Index).Index - 1
                Math1(ix).K1(NodeIndex, 0) = Element(Index).Index
                Math1(ix).K1(NodeIndex, 1) = Element(Index).Node(0).NodeIndex
                Math1(ix).K1(NodeIndex, 2) = Element(Index).Node(1).NodeIndex
                Math1(ix).K1(NodeIndex, 3) = Element(Index).Node(2).NodeIndex
                Math1(ix).K1(NodeIndex, 4) = Element(Index).Node(3).NodeIndex
                Math1(ix).K1(NodeIndex, 5) = Element(Index).Material_E
                Math1(ix).K1(NodeIndex, 6) = Element(Index).Material_v
                Math1(ix).K1(NodeIndex, 7) = Element(Index).Stress_X
                Math1(ix).K1(NodeIndex, 8) = Element(Index).Stress_Y
                Math1(ix).K1(NodeIndex, 9) = Element(Index).Strain_X
                Math1(ix).K1(NodeIndex, 10) = Element(Index).Strain_Y
                Math1(ix).K1(NodeIndex, 11) = Element(Index).Strain_XY
                Math1(ix).K1(NodeIndex, 12) = Element(Index).StressMisses
                Math1(ix).K1(NodeIndex, 13) = Element(Index).StressMainFirst
                Math1(ix).K1(NodeIndex, 14) = Element(Index).StressMaxShear
                Math1(ix).K1(NodeIndex, 15) = Element(Index).StrainMainFirst
            Next
            显示矩阵(Math1(ix).K1, Element.Length, ix)
        End If
        ' Success falls through into the shared status report. The codes are 1 for success, 0 for
        ' a failed factorization, and -1, -2 or -4 for node, element or load input. The status is
        ' shown only when there are at least three output names, and the message goes to Names(3)
        ' when there are four.
        Index = 1
FailureExit:
        If Names.Length > 2 Then
            ShowMatrix(Index, 2)
            If Message <> "" And Names.Length > 3 Then
                E = SymIndex(Names(3))
                SymValue_(E).ArryValue.Add(Message)
                DispSyms(E)
            End If
        End If


    End Sub
End Class
