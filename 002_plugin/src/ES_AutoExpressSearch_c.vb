''' <summary>
''' Prepares data through an ES_ExpressSearch_c instance, hands it to the handle from
''' api_AutoES_Create, and turns the search's results into text. SetXY must run before Run,
''' CalExpress or GetResultExpress, because it stores setFun_ and loads normObj_'s columns.
''' SetCondition sets expressNum_, which sizes the result buffers. CalExpress loads other X columns
''' and sets isCal_, so the next Run reloads normObj_'s columns first. Disp loops only while Run
''' holds isRun_ set, so it reports progress only when called alongside Run.
''' </summary>
Class ES_AutoExpressSearch_c
    Private setFun_ As HashSet(Of String)
    Private normObj_ As New ES_ExpressSearch_c()
    Private handle_ As IntPtr
    Private isRun_ As Boolean = False
    Private isCal_ As Boolean = False
    Private expressNum_ As Integer = 0
    Private varNum_ As Integer = 0
    Private xNum_ As Integer = 0
    Private isInit_ As Boolean = False
    Private obj_ As RichTextBox = Nothing
    Public Sub New()
        handle_ = api_AutoES_Create()
    End Sub
    Public Function SetXY(ByRef x As Double(,), ByRef y As Double(), ByRef setFun As HashSet(Of String)) As Boolean
        setFun_ = setFun
        ' Total element count divided by row count gives the column count, e.g. a 100×3 array
        ' gives 300 \ 100 = 3.
        xNum_ = x.Length \ x.GetLength(0)
        If normObj_.setXY(x, y, setFun) = False Then Return False
        Dim lx = normObj_.getX()
        ' The first column is sent with True and later ones with False, each passed by its first
        ' element, with y.Length as the row count.
        api_AutoES_AddX(handle_, lx(0).Value(0), y.Length, True)
        For i As Integer = 1 To lx.Count - 1
            api_AutoES_AddX(handle_, lx(i).Value(0), y.Length, False)
        Next
        api_AutoES_SetY(handle_, y(0), y.Length)
        isCal_ = False
        Return True
    End Function
    Public Sub SetCondition(varNum As Integer, expressNum As Integer, limitError As Double, limitCandidateNum As Integer)
        varNum_ = varNum
        expressNum_ = expressNum
        api_AutoES_SetLimitCondition(handle_, varNum, expressNum, limitError, limitCandidateNum)
    End Sub
    Public Sub RunStop()
        api_AutoES_Stop(handle_)
    End Sub
    Public Function IsRun() As Boolean
        Return isRun_
    End Function
    Public Sub Run()
        ' CalExpress replaced the handle's columns with its own data, so the training columns are
        ' resent before searching.
        If isCal_ = True Then
            isCal_ = False
            Dim lx = normObj_.getX()
            api_AutoES_AddX(handle_, lx(0).Value(0), lx(0).Value.Length, True)
            For i As Integer = 1 To lx.Count - 1
                api_AutoES_AddX(handle_, lx(i).Value(0), lx(0).Value.Length, False)
            Next
        End If
        isRun_ = True
        api_AutoES_Search(handle_)
        isRun_ = False
        ' Only an error below 1e16 counts as a usable result.
        isInit_ = (api_AutoES_GetError(handle_) < 1.0E+16)
    End Sub
    Public Function GetSquaredError() As Double
        Return api_AutoES_GetError(handle_)
    End Function
    Public Function CalExpress(ByRef x As Double(,)) As Double()
        isCal_ = True
        Dim obj As New ES_ExpressSearch_c()
        Dim y(0) As Double
        ' y gets one slot per row of x and is filled by api_AutoES_CalExpress through its first
        ' element.
        ReDim y(x.GetLength(0) - 1)
        obj.setXY(x, y, setFun_)
        Dim lx = obj.getX()
        api_AutoES_AddX(handle_, lx(0).Value(0), lx(0).Value.Length, True)
        For i As Integer = 1 To lx.Count - 1
            api_AutoES_AddX(handle_, lx(i).Value(0), lx(0).Value.Length, False)
        Next
        api_AutoES_CalExpress(handle_, y(0))
        Return y
    End Function
    Public Function GetResultExpress(Optional latex As Boolean = False) As String()
        Dim info(0), handle(0) As Double
        ' ReDim gives expressNum_ + 1 slots, and api_AutoES_GetResult returns how many were used.
        ReDim info(expressNum_), handle(expressNum_)
        Dim num = api_AutoES_GetResult(handle_, info(0), handle(0))
        Dim sbY As New System.Text.StringBuilder
        Dim sbx As New System.Text.StringBuilder
        Dim varID As Integer = 1
        Dim i As Integer
        ' Seven slots are read in order: searchType, yType, varNum, addY, mulY, squaredError,
        ' correlationR.
        Dim tmp(6) As Double
        sbY.Append("y = ")
        For i = 0 To num - 1
            Dim result As New ES_Result_c
            result.handle = CLng(handle(i))
            api_ES_GetResultInfo(result.handle, tmp(0))
            result.searchType = CInt(tmp(0))
            result.yType = CInt(tmp(1))
            result.varNum = CInt(tmp(2))
            result.addY = tmp(3)
            result.mulY = tmp(4)
            result.squaredError = tmp(5)
            result.correlationR = tmp(6)
            ' getResultInfo appends to both builders and returns the next varID, so variable
            ' numbering continues across terms.
            varID = normObj_.getResultInfo(result, sbx, sbY, varID, latex)
            If i < num - 1 Then
                sbY.Append(" + ")
                sbx.Append(vbCrLf)
            End If
        Next
        Dim s(1) As String
        s(1) = sbx.ToString()
        ' s(0) stays Nothing when no term wrote x text; otherwise each "* 1 " is dropped, e.g. "y
        ' = a * 1 + b" becomes "y = a + b".
        If s(1) <> "" Then
            Dim rt As New System.Text.RegularExpressions.Regex("\* 1 ")
            s(0) = rt.Replace(sbY.ToString(), "")
        End If
        Return s
    End Function
    Public Function GetXColNum() As Integer
        Return xNum_
    End Function
    Public Function IsInit() As Boolean
        Return isInit_
    End Function
    Public Function GetVarNum() As Integer
        Return varNum_
    End Function
    Public Sub SetObj(ByRef obj As RichTextBox)
        obj_ = obj
    End Sub
    Delegate Sub RichTextBoxAppendText(ByVal s As String)
    Public Sub Disp()
        ' Starting at -1 makes the first finite error differ, so it is always printed.
        Dim se As Double = -1
        Dim ee As Double
        Dim d As New RichTextBoxAppendText(AddressOf obj_.AppendText)
        Dim d2 As New System.Action(Of Boolean)(
            Sub(flag As Boolean)
                ee = api_AutoES_GetError(handle_)
                ' A line is printed only for an error below 1e200 that moved more than 1e-6 since
                ' the last print.
                If (ee < 1.0E+200) AndAlso
                   (Math.Abs(se - ee) > 0.000001) Then
                    se = ee
                    obj_.Invoke(d, "SearchNum:" & api_AutoES_GetSearchNum(handle_).ToString() & ", SquaredError:" & se.ToString() & vbCrLf)
                End If
            End Sub)
        Do While isRun_ = True
            d2.Invoke(True)
            Threading.Thread.Sleep(128)
        Loop
        ' One more poll after the loop shows the final error.
        d2.Invoke(True)
        obj_.Invoke(d, "搜索完毕!" & vbCrLf)
    End Sub
End Class
