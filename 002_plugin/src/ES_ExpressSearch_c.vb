''' <summary>
''' 公式搜索: the handle of one formula search in the native library (api_ES_*). setXY hands the x
''' columns (each column, then each checked function of each column) and y to the engine; run
''' clones the engine once per (variable count, search type, y transform) and works through these
''' jobs on at most threadNum threads (ES_Work_c). A result is the fraction
''' F = sum(a(k)*t(aIndex(k))) / sum(b(k)*t(bIndex(k))) that api_ES_GetResultForTwoIndex gives
''' (t(i) is column i, a negative index the constant 1, a zero coefficient an unused slot), fitted
''' to the transformed y: T(y) = mulY*F + addY, with T chosen by the y type.
''' </summary>
Friend Class ES_ExpressSearch_c
    Public limitBirdIterSum_ As Integer = 16
    Public limitBirdNum_ As Integer = 4
    Public limitBirdRepeatSum_ As Byte = 3
    Public limitSolverIterSum_ As Integer = 512
    Public limitSolverLoopSum_ As Integer = 16
    Public limitSolverEps_ As Double = 0.001
    Public limitSolverError_ As Double = 0.000001
    Public limitCorrelationR As Double = 0.9
    Public limitSquaredError As Double = 0.001
    Public limitCandidateNum As Integer = 16
    Public minVarNum As Integer = 2
    Public maxVarNum As Integer = 4
    Public isOnlyNormal As Boolean = False
    Public normNum_ As Integer = 4
    Public isStop As Boolean = False
    Public isGetResult As Boolean = False
    Public result As New List(Of ES_Result_c)
    Public bestRes As New ES_Result_c

    Private handle_ As IntPtr
    Private x_ As New List(Of KeyValuePair(Of String, Double()))
    Private y_() As Double = New Double(0) {}
    Private isShow_ As Boolean = True
    Private isImplicit_ As Boolean = False
    Private todo_ As New Queue(Of ES_Work_c)
    Private works_ As New List(Of ES_Work_c)
    Private currentVarNum_ As Integer = 0
    Private lock_ As New Object

    Public Sub New()
        handle_ = api_ES_Create()
    End Sub

    ''' <summary>
    ''' isShow searches y itself (explicit formulas), isImplicit searches transforms of y.
    ''' </summary>
    Public Sub setFunction(isShow As Boolean, isImplicit As Boolean)
        isShow_ = isShow
        isImplicit_ = isImplicit
    End Sub

    ''' <summary>
    ''' Columns whose function value is not finite on some row are left out. Returns False when x
    ''' and y differ in rows or y has fewer than two rows.
    ''' </summary>
    Public Function setXY(ByRef x As Double(,), ByRef y As Double(), ByRef setFun As HashSet(Of String)) As Boolean
        Dim m As Integer = y.Length
        If x.GetLength(0) <> m Then Return False
        y_ = y
        x_.Clear()
        Dim col As Integer = x.Length \ m
        For j As Integer = 0 To col - 1
            Dim v(m - 1) As Double
            For i As Integer = 0 To m - 1
                v(i) = x(i, j)
            Next
            x_.Add(New KeyValuePair(Of String, Double())("x" & (j + 1).ToString, v))
        Next
        If setFun IsNot Nothing AndAlso isOnlyNormal = False Then
            For j As Integer = 0 To col - 1
                For Each f In setFun
                    Dim v(m - 1) As Double, ok As Boolean = True
                    For i As Integer = 0 To m - 1
                        v(i) = calFun(f, x_(j).Value(i))
                        If Double.IsNaN(v(i)) OrElse Double.IsInfinity(v(i)) Then ok = False : Exit For
                    Next
                    If ok Then x_.Add(New KeyValuePair(Of String, Double())(f & "(" & x_(j).Key & ")", v))
                Next
            Next
        End If
        For Each it In x_
            api_ES_AddX(handle_, it.Value(0), m)
        Next
        api_ES_SetY(handle_, y_(0), m)
        Return m > 1
    End Function

    Private Shared Function calFun(name As String, v As Double) As Double
        If name = "sign" Then Return Math.Sign(v)
        ' The one-argument functions of ModuleExportFun, named as the check boxes of FormES.
        Dim mi = Type.GetType("plugin.ModuleExportFun").GetMethod(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase, Nothing, {GetType(Double)}, Nothing)
        If mi Is Nothing Then Return Double.NaN
        Return CDbl(mi.Invoke(Nothing, New Object() {v}))
    End Function

    Public Function getX() As List(Of KeyValuePair(Of String, Double()))
        Return x_
    End Function

    Public Function getY() As Double()
        Return y_
    End Function

    ''' <summary>
    ''' Queues one job per variable count, search type and y transform, and starts threadNum of them.
    ''' </summary>
    Public Sub run(threadNum As Integer)
        api_ES_SetLimitCondition(handle_, limitSquaredError, limitCorrelationR, limitCandidateNum)
        api_ES_SetBirdParam(handle_, limitBirdIterSum_, limitBirdNum_, limitBirdRepeatSum_)
        api_ES_SetSolverParam(handle_, limitSolverIterSum_, limitSolverLoopSum_, limitSolverError_, limitSolverEps_)
        Dim types As ES_SearchType_E() = {ES_SearchType_E.Fractional1_E, ES_SearchType_E.Fractional2_E, ES_SearchType_E.Fractional3_E}
        Dim yTypes As New List(Of ES_ZoomYType_E)
        If isOnlyNormal Then
            yTypes.Add(ES_ZoomYType_E.Normal_E)
        Else
            If isShow_ Then yTypes.Add(ES_ZoomYType_E.Original_E)
            If isImplicit_ Then yTypes.AddRange({ES_ZoomYType_E.Exp_E, ES_ZoomYType_E.Log_E, ES_ZoomYType_E.Sqrt_E, ES_ZoomYType_E.ASigmod_E,
                                                 ES_ZoomYType_E.ASin_E, ES_ZoomYType_E.ACos_E, ES_ZoomYType_E.ATanh_E})
        End If
        isStop = False
        isStopped_ = False
        SyncLock lock_
            For n As Integer = minVarNum To maxVarNum
                For Each st In types
                    For Each yt In yTypes
                        Dim w As New ES_Work_c
                        w.handle = api_ES_Clone(handle_)
                        w.varNum = If(isOnlyNormal, Math.Min(n, normNum_), n)
                        w.searchType = st
                        w.yType = yt
                        w.obj = Me
                        todo_.Enqueue(w)
                    Next
                Next
            Next
        End SyncLock
        For i As Integer = 1 To Math.Max(1, threadNum)
            addNewThread()
        Next
    End Sub

    ''' <summary>
    ''' Starts the next queued job on a new thread; a finished job calls this again.
    ''' </summary>
    Public Sub addNewThread()
        SyncLock lock_
            If isStopped_ OrElse todo_.Count = 0 Then Return
            Dim w As ES_Work_c = todo_.Dequeue()
            w.isRun = True
            works_.Add(w)
            currentVarNum_ = w.varNum
            Dim th As New Threading.Thread(AddressOf w.search)
            th.IsBackground = True
            th.Start()
        End SyncLock
    End Sub
    Private isStopped_ As Boolean = False

    Public ReadOnly Property isRun As Boolean
        Get
            SyncLock lock_
                If todo_.Count > 0 AndAlso Not isStopped_ Then Return True
                For Each w In works_
                    If w.isRun Then Return True
                Next
                Return False
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property searchNum As UInt64
        Get
            Dim s As UInt64 = 0
            SyncLock lock_
                For Each w In works_
                    s += CULng(w.getSearchNum())
                Next
            End SyncLock
            Return s
        End Get
    End Property

    Public Function getCurrentVarNum() As Integer
        Return currentVarNum_
    End Function

    ''' <summary>
    ''' Collects the new results of every started job and keeps the one with the least squared error.
    ''' </summary>
    Public Sub getResult()
        isGetResult = True
        SyncLock lock_
            For Each w In works_
                w.getResult(result)
                If w.bestResult.squaredError < bestRes.squaredError Then bestRes = w.bestResult
            Next
        End SyncLock
        isGetResult = False
    End Sub

    ''' <summary>
    ''' code 1 is a stop by the user (isStop), 2 a stop because enough results were found.
    ''' </summary>
    Public Sub stopRun(code As Integer)
        If code = 1 Then isStop = True
        SyncLock lock_
            isStopped_ = True
            todo_.Clear()
            For Each w In works_
                If w.isRun Then w.stopRun()
            Next
        End SyncLock
    End Sub

    Public Sub sort()
        result.Sort(Function(a As ES_Result_c, b As ES_Result_c) a.squaredError.CompareTo(b.squaredError))
    End Sub

    Public Sub free()
        stopRun(0)
        Do While isRun
            Threading.Thread.Sleep(16)
        Loop
        For Each w In works_
            w.free()
        Next
        For Each w In todo_
            w.free()
        Next
        works_.Clear()
        If handle_ <> IntPtr.Zero Then
            api_FreeHandle(handle_)
            handle_ = IntPtr.Zero
        End If
    End Sub

    ''' <summary>
    ''' The found formula on the rows given to setXY.
    ''' </summary>
    Public Function calExpress(res As ES_Result_c) As Double()
        Dim y(y_.Length - 1) As Double
        api_ES_CalExpress(handle_, res.handle, y(0))
        Return y
    End Function

    ''' <summary>
    ''' The fraction F of a result, as text or LaTeX.
    ''' </summary>
    Private Function getFraction(res As ES_Result_c, latex As Boolean) As String
        Dim n As Integer = Math.Max(res.varNum, 1)
        Dim a(n) As Double, ai(n) As Integer, b(n) As Double, bi(n) As Integer
        api_ES_GetResultForTwoIndex(res.handle, a(0), ai(0), b(0), bi(0))
        Dim up As String = getSum(a, ai), down As String = getSum(b, bi)
        If down = "1" Then Return up
        If latex Then Return "\frac{" & up & "}{" & down & "}"
        Return "(" & up & ") / (" & down & ")"
    End Function

    Private Function getSum(c() As Double, idx() As Integer) As String
        Dim sb As New System.Text.StringBuilder
        For k As Integer = 0 To c.Length - 1
            If c(k) = 0 Then Continue For
            If sb.Length > 0 Then sb.Append(If(c(k) < 0, " - ", " + ")) Else If c(k) < 0 Then sb.Append("-")
            If idx(k) < 0 OrElse idx(k) >= x_.Count Then
                sb.Append(Math.Abs(c(k)).ToString)
            Else
                sb.Append(Math.Abs(c(k)).ToString & " * " & x_(idx(k)).Key)
            End If
        Next
        If sb.Length = 0 Then Return "0"
        Return sb.ToString
    End Function

    ''' <summary>
    ''' y written from T(y) = g: the inverse of the y transform applied to g.
    ''' </summary>
    Private Shared Function invZoom(yType As ES_ZoomYType_E, g As String) As String
        Select Case yType
            Case ES_ZoomYType_E.Exp_E : Return "log(" & g & ")"
            Case ES_ZoomYType_E.Log_E : Return "exp(" & g & ")"
            Case ES_ZoomYType_E.Sqrt_E : Return "(" & g & ")^2"
            Case ES_ZoomYType_E.ASigmod_E : Return "1 / (1 + exp(-(" & g & ")))"
            Case ES_ZoomYType_E.ASin_E : Return "sin(" & g & ")"
            Case ES_ZoomYType_E.ACos_E : Return "cos(" & g & ")"
            Case ES_ZoomYType_E.ATanh_E : Return "tanh(" & g & ")"
            Case Else : Return g
        End Select
    End Function

    Public Function getResultInfo(res As ES_Result_c) As String
        Dim sb As New System.Text.StringBuilder
        Dim g As String = res.mulY.ToString & " * (" & getFraction(res, False) & ")"
        If res.addY <> 0 Then g &= " + " & res.addY.ToString
        sb.AppendLine("y = " & invZoom(res.yType, g))
        sb.AppendLine("误差平方: " & res.squaredError.ToString)
        sb.AppendLine("相关系数: " & res.correlationR.ToString)
        sb.AppendLine("变量数: " & res.varNum.ToString)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Adds one term of a sum of results: its definition f{varID} = F to sbx and the term to sbY.
    ''' Returns the next free varID.
    ''' </summary>
    Public Function getResultInfo(res As ES_Result_c, sbx As System.Text.StringBuilder, sbY As System.Text.StringBuilder, varID As Integer, latex As Boolean) As Integer
        Dim name As String = "f" & varID.ToString
        sbx.Append(name & " = " & getFraction(res, latex))
        Dim g As String = name & " * " & res.mulY.ToString & " "
        If res.addY <> 0 Then g &= "+ " & res.addY.ToString
        sbY.Append(invZoom(res.yType, g))
        Return varID + 1
    End Function
End Class
