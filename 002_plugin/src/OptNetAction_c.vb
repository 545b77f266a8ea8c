' Wraps one native optimization action that binds a network to either a gradient optimizer
' (NetOptimizer_c built on a NetSolver_c) or a dense solver (NetDenseSolver_c). InitNetOpt reads
' the settings from named nodes of a mind-map tree and picks one of the two paths from the solver
' type. It pushes every setting into the native objects through api_* calls and then attaches the
' result with SetNetOptimizer. SetNetOptimizer and SetNetWork each finish with UpdateOptNet, so
' the network reaches whichever optimizer is present in either call order. Free releases the
' action handle and the attached optimizer.
Imports MathSword.Data2d

Class OptNetAction_c
    ''' <summary>
    ''' Native action handle from action_Create; reset to IntPtr.Zero by Free, which makes a second
    ''' Free do nothing.
    ''' </summary>
    Private ptr_ As IntPtr
    Private type_ As ActionType_E
    Private denseOpt_ As NetDenseSolver_c = Nothing
    Private opt_ As NetOptimizer_c = Nothing
    Private net_ As NetWork_c = Nothing

    Sub New()
        type_ = ActionType_E.OptNet_E
        ptr_ = action_Create(type_)
    End Sub

    ''' <summary>
    ''' Registers the gradient optimizer's handle with its print interval, so opt_ must be set;
    ''' Dictionary.Add throws if the same handle is already in the map.
    ''' </summary>
    Public Sub UpdateInterTime(ByRef mapTime As Dictionary(Of IntPtr, Integer))
        mapTime.Add(opt_.ptr, opt_.interTime)
    End Sub

    Public Function GetPtr() As IntPtr
        Return ptr_
    End Function

    Public Function Type() As ActionType_E
        Return type_
    End Function

    ''' <summary>
    ''' The gradient optimizer takes precedence and also receives the network natively through
    ''' api_SetNewWork, while the dense solver only gets the managed reference.
    ''' </summary>
    Private Sub UpdateOptNet()
        If net_ IsNot Nothing Then
            If opt_ IsNot Nothing Then
                opt_.net = net_
                api_SetNewWork(opt_.ptr, net_.ptr)
            ElseIf denseOpt_ IsNot Nothing Then
                denseOpt_.net = net_
            End If
        End If
    End Sub

    Public Sub SetNetOptimizer(ByVal opt As NetOptimizer_c)
        opt_ = opt
        ' Both overloads hand a native handle to the same native setter, so the action links to
        ' whichever optimizer was set last.
        action_OptNetAction_SetNetOptimizer(ptr_, opt_.ptr)
        UpdateOptNet()
    End Sub

    Public Sub SetNetOptimizer(ByVal opt As NetDenseSolver_c)
        denseOpt_ = opt
        action_OptNetAction_SetNetOptimizer(ptr_, denseOpt_.ptr)
        UpdateOptNet()
    End Sub

    Public Sub SetNetWork(ByVal net As NetWork_c)
        net_ = net
        action_NetAction_SetNetWork(ptr_, net.ptr)
        UpdateOptNet()
    End Sub

    ''' <summary>
    ''' The action handle is released first, then the optimizer: NetOptimizer_c.Free also releases
    ''' its attached solver, and the dense solver's handle is freed directly. The network is only
    ''' dropped, not freed here.
    ''' </summary>
    Public Sub Free()
        If ptr_ <> IntPtr.Zero Then
            api_FreeHandle(ptr_)
            ptr_ = IntPtr.Zero
            If opt_ IsNot Nothing Then
                opt_.Free()
                opt_ = Nothing
            End If
            If denseOpt_ IsNot Nothing Then
                api_FreeHandle(denseOpt_.ptr)
                denseOpt_ = Nothing
            End If
            net_ = Nothing
        End If
    End Sub

    Public Sub InitNetOpt(ByVal root As ClassMindMapNode, ByRef comboxCFun_ As ComboBox, ByRef comboxReg_ As ComboBox)
        Dim solve As SolverType_E = GetSolveType(root.FindNodeByName("Solver").text)
        ' LM and DogLeg choose the dense-solver path; every other solver type goes through
        ' NetSolver_c and NetOptimizer_c.
        Dim denseSolve As Boolean = solve = SolverType_E.LM_E Or solve = SolverType_E.DogLeg_E
        Dim EvalNum As Integer = StrToInteger(root.FindNodeByName("EvalNum").otherStr(1), 16)
        Dim BatchNum As Integer = StrToInteger(root.FindNodeByName("BatchNum").otherStr(1), 64)
        Dim MaxIter As Long = StrToInteger(root.FindNodeByName("MaxIter").otherStr(1), 1000000000000)
        Dim TryNum As Long = StrToInteger(root.FindNodeByName("TryNum").otherStr(1), 1)
        Dim v0 As Double = StrToDouble(root.FindNodeByName("Alpha0").otherStr(1), 1)
        Dim v1 As Double = StrToDouble(root.FindNodeByName("Alpha1").otherStr(1), 0.1)
        Dim v2 As Double = StrToDouble(root.FindNodeByName("Beta1").otherStr(1), 0.8)
        Dim v3 As Double = StrToDouble(root.FindNodeByName("Beta2").otherStr(1), 0.6)
        Dim v4 As Double = StrToDouble(root.FindNodeByName("Beta3").otherStr(1), 0.0001)
        Dim maxIter_ As Integer = StrToInteger(root.FindNodeByName("AlphaNum").otherStr(1), 2000)
        Dim cFunType_ = root.FindNodeByName("CostFun")
        ' otherStr(0) of CostFun picks the evaluation: 0 evaluates by squared error and 1 by
        ' class. With 1, the value passed alongside the threshold becomes 0.98 instead of 1e-12.
        Dim tp = CType(cFunType_.otherStr(0), Integer)
        Dim dft As Double = 0.000000000001
        If tp = 1 Then
            dft = 0.98
        End If
        Dim mse As Double = StrToDouble(cFunType_.otherStr(1), dft)
        ' The dense path only applies the evaluation, cost function, try count and solver
        ' variables; EvalNum, BatchNum, MaxIter, lookahead, LogNum and regularization are not used
        ' on it.
        If denseSolve Then
            Dim opt As New NetDenseSolver_c(solve)
            If tp = 0 Then
                api_SetEvaluateBySquaredError(opt.ptr, mse)
            ElseIf tp = 1 Then
                api_SetEvaluateByClass(opt.ptr, mse)
            End If
            ' CFun holds an index into the combo box items, and NetGetCostFun maps the item text
            ' to the native cost-function code.
            Dim cFun_ As Integer = CType(root.FindNodeByName("CFun").otherStr(1), Integer)
            api_SetCostFun(opt.ptr, NetGetCostFun(CType(comboxCFun_.Items(cFun_), String)))
            api_SetTryNum(opt.ptr, TryNum)
            ' Argument order is beta1, beta2, beta3, Alpha0, Alpha1, AlphaNum, the same order used
            ' for the gradient solver below.
            api_SetSolverVar(opt.ptr, v2, v3, v4, v0, v1, maxIter_)
            SetNetOptimizer(opt)
            Return
        End If

        Dim solver As New NetSolver_c(solve)
        solver.initAlpha = v0
        solver.finalAlpha = v1
        solver.beta1 = v2
        solver.beta2 = v3
        solver.beta3 = v4
        solver.maxIter = maxIter_
        api_SetSolverVar(solver.ptr, solver.beta1, solver.beta2, solver.beta3, solver.initAlpha, solver.finalAlpha, solver.maxIter)
        ' This local shadows the field opt_; the field only changes through SetNetOptimizer at the
        ' end of the method.
        Dim opt_ As New NetOptimizer_c()
        api_SetSolver(opt_.ptr, solver.ptr)
        api_SetIterCount(opt_.ptr, MaxIter, EvalNum, BatchNum)
        If tp = 0 Then
            api_SetEvaluateBySquaredError(opt_.ptr, mse)
        ElseIf tp = 1 Then
            api_SetEvaluateByClass(opt_.ptr, mse)
        End If
        Dim cFun As Integer = CType(root.FindNodeByName("CFun").otherStr(1), Integer)
        api_SetCostFun(opt_.ptr, NetGetCostFun(CType(comboxCFun_.Items(cFun), String)))
        api_SetTryNum(opt_.ptr, TryNum)
        opt_.calNum = EvalNum
        opt_.batchNum = BatchNum
        opt_.iterNum = MaxIter
        Dim laWeight As Double = StrToDouble(root.FindNodeByName("LWeight").otherStr(1), 0.68)
        Dim laNum As Long = StrToDouble(root.FindNodeByName("LNum").otherStr(1), 0)
        api_optSetLookahead(opt_.ptr, laWeight, laNum)
        ' interTime is later collected by UpdateInterTime into OptNetSet_c.mapInterTime and sets
        ' the polling interval for printed progress.
        opt_.interTime = StrToInteger(root.FindNodeByName("LogNum").otherStr(1), 2000)

        ' 获取正则化选项设置
        Dim regType As Integer = CType(root.FindNodeByName("VarRegT").otherStr(1), Integer)
        ' Regularization is applied only when VarRegT is nonzero and VarRegV exceeds 1e-16, and
        ' VarRegT also indexes the regularization combo box items.
        If regType <> 0 Then
            Dim regV As Double = StrToDouble(root.FindNodeByName("VarRegV").otherStr(1), 0)
            If regV > 1.0E-16 Then
                Dim fun As Integer = NetGetRegFun(comboxReg_.Items(regType))
                api_setRegForAllVar(opt_.ptr, regV, fun)
            End If
        End If

        SetNetOptimizer(opt_)
    End Sub

End Class
