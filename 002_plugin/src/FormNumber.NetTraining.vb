' Command handlers for the calculator form that drive neural-network objects: running a network or
' action on input data, reading and writing its variables, building solvers and optimizers,
' setting regularization and data, and starting training on a background thread. Each handler
' looks its arguments up by name, through GetObjFromVar for stored objects and GetMathIndex for
' matrices. It checks sizes and state, then passes the object's native handle (ptr) to an api_ or
' action_ routine. Results go to ShowMatrix or ShowObject, and most setters print 1 to signal
' success. Problems are reported through DispContant instead of exceptions. Before training, an
' optimizer needs a network (17), data (Net_SetData) and, where used, a solver (16), because
' api_SolveInit reports a code for each of these that is missing.
Imports TalteVio
Imports plugin.ModuleCalEX.ClassCal
Imports plugin.ModuleNet
Imports plugin.ModuleNumerial
Imports plugin.ModuleProbability
Imports plugin.ModuleStat
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Returns False only when work does not name a NetSetAction_c, which lets Net_RunWork fall
    ''' through to the NetWork_c path. Every other outcome, including a size mismatch, returns True
    ''' after showing a result or a message. x can be a number, a matrix name or a List(Of Double())
    ''' variable, and each output row of r is filled by one native call.
    ''' </summary>
    Private Function NetAction_Predict(ByRef work As String, ByRef x As String) As Boolean
        Dim net As NetSetAction_c = Nothing
        If Not GetObjFromVar(work, net, "NetSetAction_c") Then
            Return False
        End If
        Dim y As Double
        ' Default shape is one sample; the branches below reshape r to one row per sample.
        Dim r(0, net.GetOutputSize - 1) As Double
        If Double.TryParse(x, y) Then
            If net.GetInputSize <> 1 Then
                DispContant("第2个参数与第1个参数维度不匹配", False)
                Return True
            End If
            ' r(0, 0) is passed ByRef, so the native routine receives the address of the array's
            ' start. Rectangular arrays are stored row by row, so r(i, 0) is the start of output
            ' row i.
            action_NetAction_Predict(net.GetPtr, y, r(0, 0))
        Else
            Dim m As Matrix = Nothing
            Dim idx = GetMathIndex(x)
            If idx <> -1 Then
                m = Math1(idx)
                ' A one-element matrix is treated like a plain number and only fits a network with
                ' one input.
                If m.K1.Length = 1 Then
                    y = m.K1(0, 0)
                    If net.GetInputSize <> 1 Then
                        DispContant("第2个参数与第1个参数维度不匹配", False)
                        Return True
                    End If
                    action_NetAction_Predict(net.GetPtr, y, r(0, 0))
                ElseIf m.K1.Length = net.GetInputSize Then
                    ReDim r(0, net.GetOutputSize - 1)
                    action_NetAction_Predict(net.GetPtr, m.K1(0, 0), r(0, 0))
                ElseIf m.K1.Length = m.m * net.GetInputSize Then
                    ReDim r(m.m - 1, net.GetOutputSize - 1)
                    For i = 0 To m.m - 1 Step 1
                        action_NetAction_Predict(net.GetPtr, m.K1(i, 0), r(i, 0))
                    Next
                Else
                    DispContant("第2个参数与第1个参数维度不匹配", False)
                    Return True
                End If
            Else
                Dim data As List(Of Double()) = Nothing
                If Not GetObjFromVar(x, data, "List`1[System.Double[]]") Then
                    DispContant("第2个参数无法识别", False)
                    Return True
                End If
                ' An empty list, or one with a row shorter than the input size, is rejected.
                If data.Count = 0 OrElse data(0).Count <> net.GetInputSize OrElse data.Exists(Function(d) d.Length < net.GetInputSize) Then
                    DispContant("第2个参数与第1个参数维度不匹配", False)
                    Return True
                End If
                ReDim r(data.Count - 1, net.GetOutputSize - 1)
                For i = 0 To data.Count - 1 Step 1
                    ' Each row is its own array, so each call gets data(i)(0) as the start of that
                    ' sample.
                    action_NetAction_Predict(net.GetPtr, data(i)(0), r(i, 0))
                Next
            End If
        End If
        ShowMatrix(r, 0)
        Return True
    End Function

    ''' <summary>
    ''' If f is empty, a save dialog opens with a time-based default name, and cancelling ends the
    ''' command silently. Because f is ByRef, the chosen path is written back to the caller's
    ''' string.
    ''' </summary>
    Private Sub Net_ExportInfo(ByRef work As String, ByRef f As String)
        Dim net As NetWork_c = Nothing
        If NetGetWork(work, net, 1) Then
            If net.isInit = False Then
                DispContant("当前网络没有正常初始化", False)
                Exit Sub
            End If
            If f = "" Then
                Dim d1 As New SaveFileDialog
                d1.Filter = "*.txt|*.txt"
                d1.FileName = GetTimeString()
                If d1.ShowDialog <> DialogResult.OK Then
                    Exit Sub
                End If
                f = d1.FileName
            End If
            net.ExportInfo(f)
            DispContant("导出完毕:" & f, False)
        End If
    End Sub

    ''' <summary>
    ''' Accepts either a NetWork_c or a NetSetAction_c and returns it as Object. Callers then use
    ''' GetVarSize, SetVar and GetVar through late binding, so both types must offer those members.
    ''' k is only the argument position used in the error message.
    ''' </summary>
    Public Function GetNetObject(ByVal obj As String, ByVal k As Integer, ByVal isTip As Boolean) As Object
        Dim net As NetWork_c = Nothing
        If GetObjFromVar(obj, net, "NetWork_c") Then
            Return net
        End If
        Dim action As NetSetAction_c = Nothing
        If GetObjFromVar(obj, action, "NetSetAction_c") Then
            Return action
        End If
        If isTip Then
            DispContant("第" & k.ToString & "个参数有误", False)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets the variables of a network or action. A matrix whose length equals GetVarSize is copied
    ''' as is, and a number or one-element matrix is spread over every variable.
    ''' </summary>
    Private Sub Net_SetVarValue2(ByVal net As String, ByVal v As String)
        Dim obj = GetNetObject(net, 1, True)
        If obj Is Nothing Then Exit Sub
        Dim y As Double = 0
        Dim idx = GetMathIndex(v)
        If idx = -1 Then
            If Double.TryParse(v, y) = False Then
                DispContant("第2个参数无法识别", False)
                Exit Sub
            End If
        Else
            Dim m = Math1(idx)
            If m.K1.Length = 1 Then
                y = m.K1(0, 0)
            Else
                ' Any length other than 1 must match the variable count exactly, for example 6
                ' values for 6 variables.
                If m.K1.Length <> obj.GetVarSize Then
                    DispContant("第2个参数维度与第1个参数变量维度不一致", False)
                    Exit Sub
                End If
                obj.SetVar(m.K1)
                ShowMatrix(1, 0)
                Exit Sub
            End If
        End If
        ' A size of -1 is handled as a single scalar variable, so the value is passed without an
        ' array.
        If obj.GetVarSize = -1 Then
            obj.SetVar(y)
        Else
            ' Broadcast: with 4 variables and v = "0.5", x becomes {0.5, 0.5, 0.5, 0.5}.
            Dim x(obj.GetVarSize - 1) As Double
            For i = 0 To x.Length - 1 Step 1
                x(i) = y
            Next
            obj.SetVar(x)
        End If
        ShowMatrix(1, 0)
    End Sub

    Private Sub NetWorkGetVar(ByVal net As String)
        Dim obj = GetNetObject(net, 1, True)
        If obj Is Nothing Then Exit Sub
        ' The buffer is sized from GetVarSize so that GetVar can fill it in place.
        Dim x(obj.GetVarSize - 1) As Double
        obj.GetVar(x)
        ShowMatrix(x, 0)
    End Sub

    Private Sub Net_GetVarSize(ByVal s As String)
        Dim obj = GetNetObject(s, 1, True)
        If obj Is Nothing Then Exit Sub
        ShowMatrix(obj.GetVarSize, 0)
    End Sub

    Private Sub Net_RunWork(ByRef work As String, ByRef x As String)
        ' Actions are tried first. If work names a NetSetAction_c, prediction is done and shown
        ' there, and this method stops.
        If NetAction_Predict(work, x) Then Exit Sub
        Dim net As NetWork_c = Nothing
        If NetGetWork(work, net, 1) = False Then
            Exit Sub
        End If
        ' isInit and inputLayer are checked before outputLayer.n is used to size the result.
        If net.isInit = False Then
            DispContant("当前网络没有正常初始化,因此还不能参与计算", False)
            Exit Sub
        End If
        If net.inputLayer Is Nothing Then
            DispContant("第1个参数还未正常设置网络", False)
            Exit Sub
        End If
        Dim y As Double
        Dim r(0, net.outputLayer.n - 1) As Double
        Dim flag As Boolean = False
        If Double.TryParse(x, y) Then
            If net.inputLayer.n <> 1 Then
                DispContant("第2个参数与第1个参数维度不匹配", False)
                Exit Sub
            End If
            ' api_RunWork returns False while the network is busy being optimized. That flag
            ' drives the message at the end.
            flag = api_RunWork(net.ptr, y, r(0, 0))
        Else
            Dim m As Matrix = Nothing
            Dim idx = GetMathIndex(x)
            If idx <> -1 Then
                m = Math1(idx)
                If m.K1.Length = 1 Then
                    y = m.K1(0, 0)
                    If net.inputLayer.n <> 1 Then
                        DispContant("第2个参数与第1个参数维度不匹配", False)
                        Exit Sub
                    End If
                    flag = api_RunWork(net.ptr, y, r(0, 0))
                ElseIf m.K1.Length = net.inputLayer.n Then
                    ReDim r(0, net.outputLayer.n - 1)
                    flag = api_RunWork(net.ptr, m.K1(0, 0), r(0, 0))
                ElseIf m.K1.Length = m.m * net.inputLayer.n Then
                    ReDim r(m.m - 1, net.outputLayer.n - 1)
                    ' The batch loop stops at the first refused sample. The remaining rows are
                    ' never shown, because the busy message replaces the output.
                    For i = 0 To m.m - 1 Step 1
                        flag = api_RunWork(net.ptr, m.K1(i, 0), r(i, 0))
                        If flag = False Then
                            Exit For
                        End If
                    Next
                Else
                    DispContant("第2个参数与第1个参数维度不匹配", False)
                    Exit Sub
                End If
            Else
                Dim data As List(Of Double()) = Nothing
                If Not GetObjFromVar(x, data, "List`1[System.Double[]]") Then
                    DispContant("第2个参数无法识别", False)
                    Exit Sub
                End If
                If data.Count = 0 OrElse data(0).Count <> net.inputLayer.n OrElse data.Exists(Function(d) d.Length < net.inputLayer.n) Then
                    DispContant("第2个参数与第1个参数维度不匹配", False)
                    Exit Sub
                End If
                ReDim r(data.Count - 1, net.outputLayer.n - 1)
                For i = 0 To data.Count - 1 Step 1
                    flag = api_RunWork(net.ptr, data(i)(0), r(i, 0))
                    If flag = False Then
                        Exit For
                    End If
                Next
            End If
        End If
        ' Every size error has already exited, so a False flag here can only come from
        ' api_RunWork.
        If flag = False Then
            DispContant("当前网络还在优化中,不能直接计算", False)
            Exit Sub
        End If
        ShowMatrix(r, 0)
    End Sub

    ''' <summary>
    ''' With isCreate True, ty is the solver type and a new solver takes the name in Names(0).
    ''' Otherwise ty names an existing NetSolver_c to update. Each numeric argument may be a literal
    ''' or a symbol resolved by getSymMatrix, and unparsable ones fall back to defaults.
    ''' </summary>
    Private Sub Net_CreateSolver(ByVal ty As String, ByVal initAlpha As String, ByVal finalAlpha As String, ByVal maxiter As String,
                                 ByVal beta1 As String, ByVal beta2 As String, ByVal beta3 As String, Optional ByVal isCreate As Boolean = True)
        Dim solver As NetSolver_c = Nothing
        If isCreate Then
            ty = getSymMatrix(ty)
            solver = New NetSolver_c(GetSolveType(ty))
            solver.name = Names(0)
        ElseIf GetObjFromVar(ty, solver, "NetSolver_c") = False Then
            Exit Sub
        End If
        initAlpha = getSymMatrix(initAlpha)
        finalAlpha = getSymMatrix(finalAlpha)
        maxiter = getSymMatrix(maxiter)
        beta1 = getSymMatrix(beta1)
        beta2 = getSymMatrix(beta2)
        beta3 = getSymMatrix(beta3)
        ' An unparsable initAlpha keeps the solver's current value.
        solver.initAlpha = StrToDouble(initAlpha, solver.initAlpha)
        ' The fallback reads solver.initAlpha after the line above has set it, so an empty
        ' finalAlpha becomes the new initAlpha. Swapping these two lines would change that
        ' default.
        solver.finalAlpha = StrToDouble(finalAlpha, solver.initAlpha)
        ' The default iteration limit of 1E+30 is a very large count.
        solver.maxIter = StrToDouble(maxiter, 1E+30)
        solver.beta1 = StrToDouble(beta1, 0.8)
        solver.beta2 = StrToDouble(beta2, 0.6)
        solver.beta3 = StrToDouble(beta3, 0.0001)
        ' All six settings are pushed to the native solver in one call, even when only some
        ' arguments were given.
        api_SetSolverVar(solver.ptr, solver.beta1, solver.beta2, solver.beta3, solver.initAlpha, solver.finalAlpha, solver.maxIter)
        ' A newly created solver is shown as an object, and an update shows 1.
        If isCreate Then
            ShowObject(solver, 0)
        Else
            ShowMatrix(1, 0)
        End If
    End Sub

    Private Function NetGetSolver(ByRef s As String, ByRef solver As NetSolver_c, ByVal k As Integer) As Boolean
        If GetObjFromVar(s, solver, "NetSolver_c") Then
            Return True
        End If
        DispContant("第" & k.ToString & "参数有误", False)
        Return False
    End Function

    Private Sub Net_CreateOptimizer()
        Dim s As New NetOptimizer_c
        ShowObject(s, 0)
    End Sub

    Private Function NetGetOptimizer(ByRef s As String, ByRef solver As NetOptimizer_c, ByVal k As Integer) As Boolean
        If GetObjFromVar(s, solver, "NetOptimizer_c") Then
            Return True
        End If
        DispContant("第" & k.ToString & "参数有误", False)
        Return False
    End Function

    ''' <summary>
    ''' ty selects which setting v applies to. Codes below 16 take a number, 16 to 18 take a named
    ''' object or cost function, 32 to 37 query or assign variables, and 64 starts optimization.
    ''' Queries exit early so they do not print 1.
    ''' </summary>
    Private Sub Net_SetOptimizerOneVar(ByRef opt As String, ByRef v As String, ByVal ty As Byte)
        Dim x As Double
        Dim y As Long
        Dim s As NetOptimizer_c = Nothing
        If NetGetOptimizer(opt, s, 1) Then
            ' Every numeric code, including those with no case below, must parse v. y is the value
            ' converted to Long, so 2.5 becomes 2 by VB rounding.
            If ty < 16 Then
                v = getSymMatrix(v)
                If Double.TryParse(v, x) = False Then
                    DispContant("第2个参数有误", False)
                    Exit Sub
                End If
                y = x
            End If
            Select Case ty
                Case 0
                    api_SetEvaluateByClass(s.ptr, x)
                Case 1
                    api_SetEvaluateBySquaredError(s.ptr, x)
                Case 3
                    ' Preprocess types other than 0 or 1 are forced to 2. For example, 5 becomes
                    ' 2.
                    If y <> 0 And y <> 1 Then
                        y = 2
                    End If
                    api_SetPreprocessType(s.ptr, y)
                Case 4
                    s.iterNum = y
                    ' The three counts are kept on the managed object so that every change resends
                    ' all three together.
                    api_SetIterCount(s.ptr, s.iterNum, s.calNum, s.batchNum)
                Case 5
                    s.calNum = y
                    api_SetIterCount(s.ptr, s.iterNum, s.calNum, s.batchNum)
                Case 6
                    s.batchNum = y
                    api_SetIterCount(s.ptr, s.iterNum, s.calNum, s.batchNum)
                Case 7
                    api_OptSetDxCorrectByMaxStep(s.ptr, x)
                Case 16
                    Dim solver As NetSolver_c = Nothing
                    If Not NetGetSolver(v, solver, 2) Then
                        Exit Sub
                    End If
                    ' The solver object is stored on s, and its handle is given to the native
                    ' optimizer.
                    s.solver = solver
                    api_SetSolver(s.ptr, solver.ptr)
                Case 17
                    Dim net As NetWork_c = Nothing
                    If Not NetGetWork(v, net, 2) Then
                        Exit Sub
                    End If
                    ' s.net is stored here, and codes 36 and 37 check it before touching
                    ' optimization variables.
                    s.net = net
                    api_SetNewWork(s.ptr, net.ptr)
                Case 18
                    v = getSymMatrix(v)
                    api_SetCostFun(s.ptr, NetGetCostFun(v))
                Case 32
                    api_Stop(s.ptr)
                Case 33
                    ShowMatrix(s.isRun, 0)
                    Exit Sub
                Case 34
                    ShowMatrix(api_GetOptVarSize(s.ptr), 0)
                    Exit Sub
                Case 35
                    ' The native result fills 7 doubles. Elements 2 to 6 are shown as a 1 x 5 row,
                    ' and the first two are not displayed.
                    Dim x2(6) As Double
                    Dim res(0, 4) As Double
                    api_GetOptRes(s.ptr, x2(0))
                    res(0, 0) = x2(2)
                    res(0, 1) = x2(3)
                    res(0, 2) = x2(4)
                    res(0, 3) = x2(5)
                    res(0, 4) = x2(6)
                    ShowMatrix(res, 0)
                    Exit Sub
                Case 36
                    If s.net Is Nothing Then
                        DispContant("当前优化器未设置网络任务,无法获取优化变量值", False)
                        Exit Sub
                    End If
                    Dim size = api_GetOptVarSize(s.ptr)
                    Dim vals(0, 0) As Double
                    ' One column with one row per optimization variable, filled from vals(0, 0)
                    ' onward.
                    ReDim vals(size - 1, 0)
                    api_OptGetOptVarValue(s.ptr, vals(0, 0))
                    ShowMatrix(vals, 0)
                    Exit Sub
                Case 37 '添加对优化变量的赋值
                    If s.net Is Nothing Then
                        DispContant("当前优化器未设置网络任务,无法设置优化变量值", False)
                        Exit Sub
                    End If
                    Dim size = api_GetOptVarSize(s.ptr)
                    Dim idx As Integer = GetMathIndex(v)
                    If idx <> -1 Then
                        ' A single value is written with count 1. A full matrix must match the
                        ' native variable count and is written with count size.
                        If Math1(idx).K1.Length = 1 Then
                            api_OptSetOptVarValue(s.ptr, Math1(idx).K1(0, 0), 1)
                        ElseIf Math1(idx).K1.Length <> size Then
                            DispContant("第2个参数元素个数和优化变量个数不一致", False)
                            Exit Sub
                        Else
                            api_OptSetOptVarValue(s.ptr, Math1(idx).K1(0, 0), size)
                        End If
                    Else
                        If Double.TryParse(v, x) = False Then
                            DispContant("第2个参数有误", False)
                            Exit Sub
                        End If
                        api_OptSetOptVarValue(s.ptr, x, 1)
                    End If
                Case 64 '优化求解
                    ' The managed isRun flag is checked first, and api_SolveInit reports code 10
                    ' if the native side is still running.
                    If s.isRun Then
                        DispContant("当前优化还在进行中", False)
                        Exit Sub
                    End If
                    ' Codes 10 to 18 are the failures api_SolveInit reports for missing or
                    ' mismatched setup, and any other value lets training start.
                    Select Case api_SolveInit(s.ptr)
                        Case 10
                            DispContant("当前优化还在进行中", False)
                            Exit Sub
                        Case 11
                            DispContant("优化器未设置训练数据", False)
                            Exit Sub
                        Case 12
                            DispContant("优化器未设置网络任务", False)
                            Exit Sub
                        Case 13
                            DispContant("优化器设置的网络任务没有正常初始化", False)
                            Exit Sub
                        Case 14
                            DispContant("优化器设置的输入训练集维度和网络任务输入层节点数不一致", False)
                            Exit Sub
                        Case 15
                            DispContant("优化器设置的输出训练集维度和网络任务输出层节点数不一致", False)
                            Exit Sub
                        Case 16
                            DispContant("优化器设置的网络任务没有可优化的变量", False)
                            Exit Sub
                        Case 17
                            DispContant("优化器设置的输入评估集维度和网络任务输入层节点数不一致", False)
                            Exit Sub
                        Case 18
                            DispContant("优化器设置的输出评估集维度和网络任务输出层节点数不一致", False)
                            Exit Sub
                        Case Else
                            If s.ptr <> IntPtr.Zero Then
                                s.isRun = True
                            End If
                            ' Solve runs on its own thread, so the command returns at once, and
                            ' code 32 can stop it or code 33 can poll isRun.
                            Dim th As New Threading.Thread(AddressOf s.Solve)
                            th.Start()
                            v = getSymMatrix(v)
                            Dim timer As Long
                            ' v here is a reporting interval rather than a setting: when it parses
                            ' as a whole number between 1 and 35999999, a second thread runs
                            ' PrintOptRes and writes progress to RichTextBox_math1. Any other
                            ' value starts training without progress output.
                            If Long.TryParse(v, timer) AndAlso (timer > 0 And timer < 36000000) Then
                                s.interTime = timer
                                s.obj = RichTextBox_math1
                                Dim th1 As New Thread(AddressOf s.PrintOptRes)
                                th1.Start()
                            End If
                    End Select
                ' These codes parse v but change nothing, and still print 1.
                Case 2, 8, 9, 10, 11, 12, 13, 14, 15
            End Select
            ShowMatrix(1, 0)
        End If
    End Sub

    ''' <summary>
    ''' Empty a or n means the defaults 0.68 and 32. The 2 and 3 passed to GetDoubleFromStr are the
    ''' argument positions used in its error message.
    ''' </summary>
    Private Sub Net_OptSetLookahead(ByRef opt As String, ByVal a As String, ByVal n As String)
        Dim s As NetOptimizer_c = Nothing
        If NetGetOptimizer(opt, s, 1) = False Then
            Exit Sub
        End If
        Dim a1, n1 As Double
        a1 = 0.68
        If a <> "" AndAlso Not GetDoubleFromStr(a, a1, 0.68, 2) Then
            Exit Sub
        End If
        n1 = 32
        If n <> "" AndAlso Not GetDoubleFromStr(n, n1, 32, 3) Then
            Exit Sub
        End If
        ' A step count with magnitude below 1 becomes 1E+30. For example, n = "0.5" gives n1 =
        ' 1E+30.
        If Abs(n1) < 1 Then
            n1 = 1E+30
        End If
        api_optSetLookahead(s.ptr, a1, n1)
        ShowMatrix(1, 0)
    End Sub

    ''' <summary>
    ''' tp 0 sets regularization for one variable, or for all variables when var is empty. tp 1 sets
    ''' it for a layer, with r as the strength. Any other tp changes nothing and still prints 1.
    ''' </summary>
    Private Sub Net_SetOptReg(ByRef opt As String, ByRef var As String, ByRef f As String, ByRef r As String, ByVal tp As Byte)
        Dim s As NetOptimizer_c = Nothing
        If NetGetOptimizer(opt, s, 1) = False Then
            Exit Sub
        End If
        If tp = 0 Then
            Dim v As NetVar_c = Nothing
            If var <> "" AndAlso NetGetVar(var, v, 2) = False Then
                Exit Sub
            End If
            f = getSymMatrix(f)
            ' An empty function name passes strength 0 and type 0 to the native routine, for one
            ' variable or for all of them.
            If f = "" Then
                If v Is Nothing Then
                    api_setRegForAllVar(s.ptr, 0, 0)
                Else
                    api_setRegForVar(s.ptr, v.ptr, 0, 0)
                End If
            Else
                Dim x As Integer = NetGetRegFun(f)
                ' NetGetRegFun returns 255 for a name it does not recognize.
                If x = 255 Then
                    DispContant("第3个参数设置有误", False)
                    Exit Sub
                End If
                r = getSymMatrix(r)
                Dim z As Double
                If Double.TryParse(r, z) = False Then
                    DispContant("第4个参数设置有误", False)
                    Exit Sub
                End If
                If v Is Nothing Then
                    api_setRegForAllVar(s.ptr, z, x)
                Else
                    api_setRegForVar(s.ptr, v.ptr, z, x)
                End If
            End If
        ElseIf tp = 1 Then
            Dim y As NetLayer_c = Nothing
            ' In the layer case, f is not read and r is the third user argument, which is why the
            ' message below says 第3个.
            If NetGetLayer(var, y, 2) = False Then
                Exit Sub
            End If
            r = getSymMatrix(r)
            Dim z As Double
            If Double.TryParse(r, z) = False Then
                DispContant("第3个参数设置有误", False)
                Exit Sub
            End If
            api_setRegForLayer(s.ptr, y.ptr, z)
        End If
        ShowMatrix(1, 0)
    End Sub

    ''' <summary>
    ''' x and y may each be a matrix or a ClassData2d, in any mix. isTrain is passed on to
    ''' NetSetData to choose the training or evaluation set, and these sets match the 训练集 and 评估集
    ''' codes checked by api_SolveInit.
    ''' </summary>
    Private Sub Net_SetData(ByRef opt As String, ByRef x As String, ByRef y As String, ByVal isTrain As Boolean)
        Dim s As NetOptimizer_c = Nothing
        If NetGetOptimizer(opt, s, 1) = False Then
            Exit Sub
        End If
        Dim idx, x_n, y_n As Integer
        Dim m1 As Matrix = Nothing
        Dim m2 As Matrix = Nothing
        Dim data1 As ClassData2d = Nothing
        Dim data2 As ClassData2d = Nothing
        idx = GetMathIndex(x)
        If idx <> -1 Then
            m1 = Math1(idx)
            ' For a matrix, the sample count is its row count m. For a ClassData2d, it is Width.
            x_n = m1.m
        Else
            If GetObjFromVar(x, data1, "ClassData2d") = False Then
                DispContant("第2个参数有误", False)
                Exit Sub
            End If
            x_n = data1.Width
        End If
        ' Only x is tested for zero samples, and the equality test below carries that check over
        ' to y.
        If x_n = 0 Then
            DispContant("第2个参数有误", False)
            Exit Sub
        End If
        idx = GetMathIndex(y)
        If idx <> -1 Then
            m2 = Math1(idx)
            y_n = m2.m
        Else
            If GetObjFromVar(y, data2, "ClassData2d") = False Then
                DispContant("第3个参数有误", False)
                Exit Sub
            End If
            y_n = data2.Width
        End If
        If x_n <> y_n Then
            DispContant("第2,3个参数样本数不一致", False)
            Exit Sub
        End If
        ' Only one of m1 or data1, and one of m2 or data2, is non-null, depending on how each
        ' argument was found.
        NetSetData(s, m1, m2, data1, data2, isTrain)
        ShowMatrix(1, 0)
    End Sub

End Class
