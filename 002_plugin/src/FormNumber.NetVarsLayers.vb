' Implements script commands on the form: shortest-path and linear-programming solvers, a rational
' multi-variable fit, writing variables to a binary file, and building a network out of variable,
' layer, optimizer and network objects that each hold a handle in ptr. Every command follows the
' same path: resolve its string arguments through the form's variable tables, validate them,
' report the first problem through DispContant and stop, otherwise call a solver or api_ routine
' and publish results with ShowMatrix, ShowObject or ShowSym at output slots 0, 1, 2. Network
' objects must exist before they can be linked with the Net_Set* commands, and Net_InitWork is the
' step that ties an input and output layer to a network.
Imports TalteVio
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Solves a shortest-path problem given as a square-style matrix. The node count n is the
    ''' larger of the row and column counts, e.g. a 3×5 matrix has Length 15, 15\3 = 5 &gt; 3, so n
    ''' = 5. Both indices are 1-based and must lie in 1..n. Any non-success state from Solve stops
    ''' before output; otherwise the distances go to slot 0 and the path to slot 1.
    ''' </summary>
    Private Sub LinProgSP(ByRef a As String, ByRef startIndex As String, ByRef endIndex As String)
        Dim mat As Matrix = Nothing
        If GetMatrixFromVar(a, 1, mat) = False Then Return
        Dim n As Integer
        Dim start As Integer
        Dim last As Integer
        Dim num As Double
        n = mat.K1.GetLength(0)

        ' K1.Length \ n is the column count, so this keeps n as the larger dimension.
        If mat.K1.Length \ n > n Then
            n = mat.K1.Length \ n
        End If
        If GetDoubleFromStr(startIndex, num, -1, 2) = False Then Return
        start = num
        If start < 1 Or start > n Then
            DispContant("第2个参数有误", False)
            Return
        End If
        If GetDoubleFromStr(endIndex, num, -1, 3) = False Then Return
        last = num
        If last < 1 Or last > n Then
            DispContant("第3个参数有误", False)
            Return
        End If
        Dim a1 As New ClassLingProgShortPath
        a1.Solve(mat.K1, start, last)
        Select Case a1.state
            Case SolutionState_E.ParamIsError_E
                DispContant("参数有误", False)
                Return
            Case SolutionState_E.NoSolution_E
                DispContant("当前问题无解", False)
                Return
            Case SolutionState_E.Failed_E
                DispContant("求解失败", False)
                Return
        End Select
        ShowMatrix(a1.minDist, 0)
        ShowMatrix(a1.bestPath, 1)
    End Sub
    ''' <summary>
    ''' Variant taking a three-column matrix, one row per entry, e.g. 4 rows give Length 12 = 4*3.
    ''' Unlike LinProgSP, start and end indices are not range-checked here; Solve2 reports bad input
    ''' through its state, which is handled by the same Select as LinProgSP.
    ''' </summary>
    Private Sub LinProgSP2(ByRef sw As String, ByRef startIndex As String, ByRef endIndex As String)
        Dim mat As Matrix = Nothing
        If GetMatrixFromVar(sw, 1, mat) = False Then Return
        Dim start As Integer
        Dim last As Integer
        Dim num As Double
        If mat.K1.GetLength(0) * 3 <> mat.K1.Length Then
            DispContant("第1个参数必须为列数为3的矩阵变量", False)
            Return
        End If
        If GetDoubleFromStr(startIndex, num, -1, 2) = False Then Return
        start = num
        If GetDoubleFromStr(endIndex, num, -1, 3) = False Then Return
        last = num
        Dim a1 As New ClassLingProgShortPath
        a1.Solve2(mat.K1, start, last)
        Select Case a1.state
            Case SolutionState_E.ParamIsError_E
                DispContant("参数有误", False)
                Return
            Case SolutionState_E.NoSolution_E
                DispContant("当前问题无解", False)
                Return
            Case SolutionState_E.Failed_E
                DispContant("求解失败", False)
                Return
        End Select
        ShowMatrix(a1.minDist, 0)
        ShowMatrix(a1.bestPath, 1)
    End Sub
    ''' <summary>
    ''' Minimizes a linear objective with optional inequality (A·x ≤ b) and equality constraint
    ''' pairs, bounds, variable types and starting values. Each constraint pair is read only when
    ''' either of its two names is non-empty, and then both must resolve and the b length must equal
    ''' the A row count. The objective value goes to slot 0 and the variable vector to slot 1.
    ''' </summary>
    Private Sub LineProgByOpt(ByRef minf As String, ByRef Aless As String, ByRef bLess As String, ByRef Aequ As String, ByRef bEqu As String, ByRef varMax As String, ByRef varMin As String, ByRef varType As String, ByRef initVar As String)
        Dim mat As Matrix = Nothing
        If GetMatrixFromVar(minf, 1, mat) = False Then Return

        Dim f(0) As Double
        f = CopyArry2DTo1D(mat.K1) '目标函数

        Dim Aless_(0, 0) As Double
        Dim bless_(0) As Double
        Dim m1 As Matrix = Nothing
        Dim m2 As Matrix = Nothing
        If Aless <> "" Or bLess <> "" Then
            If GetMatrixFromVar(Aless, 2, m1) = False Then Return
            If GetMatrixFromVar(bLess, 3, m2) = False Then Return
            If m2.K1.Length <> m1.m Then
                DispContant("第2,3个参数维度不对", False)
                Return
            End If
            Aless_ = m1.K1
            bless_ = CopyArry2DTo1D(m2.K1)
        End If

        Dim Aequ_(0, 0) As Double
        Dim bequ_(0) As Double
        Dim m1_ As Matrix = Nothing
        Dim m2_ As Matrix = Nothing

        If Aequ <> "" Or bEqu <> "" Then
            If GetMatrixFromVar(Aequ, 4, m1_) = False Then Return
            If GetMatrixFromVar(bEqu, 5, m2_) = False Then Return
            If m2_.K1.Length <> m1_.m Then
                DispContant("第4,5个参数维度不对", False)
                Return
            End If
            Aequ_ = m1_.K1
            bequ_ = CopyArry2DTo1D(m2_.K1)  '二维变一维
        End If

        Dim n As Integer '优化变量的个数
        ' Highest variable index: the largest of the objective length and the column counts of
        ' both A matrices (Length \ b length), minus 1. Unused constraints stay 1×1 with b length
        ' 1, giving 1. Example: f has 4 entries and A_less is 2×4 → 8\2 = 4, so n = 3 and the
        ' arrays below hold 4 values.
        n = Math.Max(Math.Max(f.Count, Aless_.Length \ bless_.Length), Aequ_.Length \ bequ_.Length) - 1
        Dim varMaxValue(0) As Double
        Dim varMinValue(0) As Double
        Dim varInitvalue(0) As Double
        Dim varTypeValue(0) As Double
        ReDim varMaxValue(n)
        ReDim varMinValue(n)
        ReDim varInitvalue(n)
        ReDim varTypeValue(n)

        Dim num As Double

        ' The literals 10000, -10000, 0 and 1 accompany the upper bounds, lower bounds, types and
        ' initial values respectively; the arrays are already sized n+1 when passed.
        If Get1DFromVar(varMax, 6, 10000, varMaxValue) = False Then Return
        If Get1DFromVar(varMin, 7, -10000, varMinValue) = False Then Return
        If Get1DFromVar(varType, 8, 0, varTypeValue) = False Then Return
        If Get1DFromVar(initVar, 9, 1, varInitvalue) = False Then Return

        ' num starts at Double.MaxValue before the solver call; after a successful call it is
        ' shown as the objective result.
        num = Double.MaxValue

        If ModuleFun.LineProgByOpt(f, Aless_, bless_, Aequ_, bequ_, varTypeValue, varMaxValue, varMinValue, varInitvalue, num) = False Then
            DispContant("参数有误", False)
            Return
        End If
        ShowMatrix(num, 0)
        ShowMatrix(varInitvalue, 1)
    End Sub

    ''' <summary>
    ''' Fits y against the columns of x. Both must have the same row count and y must be a single
    ''' column (row count equal to element count). An order below 1 is replaced by 3. A False return
    ''' from ModuleFun.RationalMulFit is reported as the first argument being all zeros; otherwise
    ''' the parameters, error value and info text go to slots 0, 1 and 2.
    ''' </summary>
    Private Sub RationalMulFit(ByRef x As String, ByRef y As String, ByRef n As String)
        Dim x1 As Matrix = Nothing
        Dim y1 As Matrix = Nothing
        Dim num As Integer
        If GetMatrixFromVar(x, 1, x1) = False Then Return
        If GetMatrixFromVar(y, 2, y1) = False Then Return
        If x1.m <> y1.m Then
            DispContant("1,2参数行数不一致", False)
            Return
        End If
        If y1.m <> y1.K1.Length Then
            DispContant("第2个参数的列数必须为1", False)
            Return
        End If
        If GetDoubleFromStr(n, num, 3, 3) = False Then
            DispContant("第3个参数有误", False)
            Return
        End If
        If num < 1 Then num = 3
        Dim params(0) As Double
        Dim errValue As Double

        Dim info As String = ""
        If ModuleFun.RationalMulFit(y1.K1, x1.K1, num, params, errValue, info) = False Then
            DispContant("第1个参数不能全为0", False)
            Return
        End If
        ShowMatrix(params, 0)
        ShowMatrix(errValue, 1)
        ShowSym(info, 2)

    End Sub
    Private Sub WriteBinary(ByRef ar() As String)
        '把fun(ob)写出到二进制文件中
        '第1个参数是符号变量, 表示要写出的二进制文件
        '第2个参数表示要待写出的变量.
        Dim sy1 As String = GetSymOnlyItem(ar(0))
        ' With no file name given, a save dialog proposes a time-based name; cancelling ends the
        ' command with nothing written.
        If sy1 = "" Then
            Dim f1 As New SaveFileDialog
            f1.Filter = "*.bin|*.bin"
            f1.FileName = GetTimeString()
            If f1.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Return
            sy1 = f1.FileName
        End If
        Dim obj1 As ArrayList
        obj1 = New ArrayList
        Dim index1 As Integer
        Dim i As Integer
        Dim v1 As Double
        ' Each remaining argument is tried in turn as a matrix variable (its K1 array), a numeric
        ' literal, then an object variable (its Value). Arguments matching none of these are
        ' skipped without a message, so the written count can be lower than the argument count.
        For i = 1 To ar.Count - 1 Step 1
            index1 = GetMathIndex(ar(i))
            If index1 <> -1 Then
                obj1.Add(Math1(index1).K1)
            Else
                If Double.TryParse(ar(i), v1) = True Then
                    obj1.Add(v1)
                Else
                    index1 = GetObjIndex(ar(i))
                    If index1 <> -1 Then
                        obj1.Add(ObjVar_(index1).Value)
                    End If
                End If
            End If
        Next
        If obj1.Count = 0 Then
            DispContant("当前变量程序不支持写出", False)
            Return
        End If

        Dim n As Integer
        ' The returned count is the number of variables written; 0 is treated as failure.
        n = ModuleFun.WriteBinary(sy1, obj1)
        If n = 0 Then
            DispContant("写出失败", False)
        Else
            DispContant("成功写出变量数:" & n.ToString, False)
        End If
    End Sub
    ''' <summary>
    ''' Lets a command accept either a symbol variable or a literal: a known symbol yields the first
    ''' item of its ArryValue, any other text is returned unchanged.
    ''' </summary>
    Public Function GetStringFromVar(ByRef name As String) As String
        Dim index1 As Integer = GetSymIndex(name)
        If index1 <> -1 Then
            Return SymValue_(index1).ArryValue.Item(0)
        Else
            Return name
        End If
    End Function
    ''' <summary>
    ''' Creates a network variable of m×n. With only one argument the shape becomes a row vector,
    ''' e.g. m = "5", n = "" gives 1×5. Both sizes must be at least 1; the cached m and n are what
    ''' later commands use to check matrix sizes.
    ''' </summary>
    Private Sub Net_CreateVar(ByVal m As String, ByVal n As String)
        Dim num1 As Integer
        Dim num2 As Integer
        If GetIntegerFromStr(m, num1, -1, 1) = False Then Return
        If num1 < 1 Then
            DispContant("第1个参数有误", False)
            Return
        End If
        If n = "" Then
            num2 = num1
            num1 = 1
        Else
            If GetIntegerFromStr(n, num2, -1, 2) = False Then Return
            If num2 < 1 Then
                DispContant("第2个参数有误", False)
                Return
            End If
        End If
        Dim obj As New NetVar_c
        obj.m = num1
        obj.n = num2
        obj.name = Names(0)
        obj.ptr = api_CreateNetVar(num1, num2)
        ShowObject(obj, 0)
    End Sub
    ''' <summary>
    ''' Resolves a NetVar_c object by name, reporting argument number k on failure so callers only
    ''' need to test the Boolean.
    ''' </summary>
    Private Function NetGetVar(ByRef s As String, ByRef var As NetVar_c, ByVal k As Integer) As Boolean
        If GetObjFromVar(s, var, "NetVar_c") Then
            Return True
        Else
            DispContant("第" & k.ToString & "参数有误", False)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Accepts a numeric literal, a 1-element matrix, or a matrix with exactly m*n elements. The
    ''' first two cases go through api_SetNetVarV with a single value; the last passes K1(0,0) to
    ''' api_SetNetVarValue. Success is signalled by showing 1 in slot 0, as in the other Net_Set
    ''' commands.
    ''' </summary>
    Private Sub Net_SetVarValue(ByRef net As String, ByRef v As String)
        Dim var As NetVar_c = Nothing
        If NetGetVar(net, var, 1) = False Then Return
        Dim v1 As Double
        If Double.TryParse(v, v1) = True Then
            api_SetNetVarV(var.ptr, v1)
            ShowMatrix(1, 0)
            Return
        End If
        Dim obj As Matrix = Nothing
        If GetMatrixFromVar(v, 1, obj) = False Then Return
        If obj.K1.Length = 1 Then
            api_SetNetVarV(var.ptr, obj.K1(0, 0))
            ShowMatrix(1, 0)
            Return
        End If

        If obj.K1.Length <> var.m * var.n Then
            DispContant("第2个参数维度和第1个参数变量维度不匹配", False)
            Return
        End If
        api_SetNetVarValue(var.ptr, obj.K1(0, 0))
        ShowMatrix(1, 0)
    End Sub
    Private Sub Net_SetVarFixed(ByRef net As String, ByRef v As String)
        Dim var As NetVar_c = Nothing
        If NetGetVar(net, var, 1) = False Then Return
        ' The value may be a symbol, so it is resolved before parsing as an integer.
        v = getSymMatrix(v)
        Dim n1 As Integer = 0
        If Integer.TryParse(v, n1) = False Then
            DispContant("第2个参数有误", False)
            Return
        End If
        ' Any non-zero integer marks the variable fixed; the flag is cached so Net_GetVarInfo can
        ' report it without calling the API.
        var.fixed = n1 <> 0
        api_SetNetVarFixed(var.ptr, var.fixed)
        ShowMatrix(1, 0)
    End Sub
    Private Sub Net_SetVarFlag(ByRef net As String, ByRef v As String)
        Dim var As NetVar_c = Nothing
        If NetGetVar(net, var, 1) = False Then Return
        v = getSymMatrix(v)
        Dim n1 As Integer = 0
        If Integer.TryParse(v, n1) = False Then
            DispContant("第2个参数有误", False)
            Return
        End If
        ' Unlike the fixed flag, the parsed integer is passed straight through and not kept on the
        ' object.
        api_SetVarFlag(var.ptr, n1)
        ShowMatrix(1, 0)
    End Sub
    Private Sub Net_GetVarInfo(ByRef net As String, ByVal ty As Byte)
        '这里主要得到变量行数,列数,固定性,以及值
        Dim var As NetVar_c = Nothing
        If NetGetVar(net, var, 1) = False Then Return
        Dim v(0, 0) As Double
        ' ty 0 returns [m, n] as a 1×2 row, ty 1 returns 1 or 0 from the cached fixed flag, ty 2
        ' fills an m×n buffer through api_GetNetVarValue; any other ty shows the initial 1×1 zero.
        Select Case ty
            Case 0
                ReDim v(0, 1)
                v(0, 0) = var.m
                v(0, 1) = var.n
            Case 1
                If var.fixed Then
                    v(0, 0) = 1
                Else
                    v(0, 0) = 0
                End If
            Case 2
                ReDim v(var.m - 1, var.n - 1)
                api_GetNetVarValue(var.ptr, v(0, 0))
        End Select
        ShowMatrix(v, 0)
    End Sub
    ''' <summary>
    ''' Creates a layer from a function name and node count. Two codes are derived from the name:
    ''' the Byte from NetGetFunType2 (&amp;HFE means unrecognised) is what api_CreateNetLayer
    ''' receives, while the Integer from NetGetFunType is stored in funType and drives all later
    ''' checks in Net_GetLayerInfo and Net_SetLayerInfo.
    ''' </summary>
    Private Sub Net_CreateLayer(ByRef fun As String, ByRef size As String)
        fun = GetStringFromVar(fun) '这里考虑字符串从变量转换
        Dim funtype As Byte = NetGetFunType2(fun)
        If funtype = &HFE Then
            DispContant("第1个参数有误", False)
            Return
        End If
        Dim n1 As Integer = 1
        Dim funtype1 As Integer = NetGetFunType(fun)

        ' Types 5 and 14 have fixed sizes of 1 and 2 and ignore the size argument; every other
        ' type requires a size of at least 1.
        Select Case funtype1
            Case 5
                n1 = 1
            Case 14
                n1 = 2
            Case Else
                If GetIntegerFromStr(size, n1, 0, 2) = False Then Return
                If n1 < 1 Then
                    DispContant("第2个参数有误", False)
                    Return
                End If
        End Select
        Dim layer As New NetLayer_c
        layer.name = Names(0)
        layer.n = n1
        layer.funType = CByte(funtype1)
        layer.funName = Trim(fun)
        layer.ptr = api_CreateNetLayer(n1, funtype)
        ShowObject(layer, 0)
    End Sub
    ''' <summary>
    ''' Resolves a NetLayer_c object by name, reporting argument number k on failure.
    ''' </summary>
    Private Function NetGetLayer(ByRef s As String, ByRef layer As NetLayer_c, ByVal k As Integer) As Boolean
        If GetObjFromVar(s, layer, "NetLayer_c") Then
            Return True
        Else
            DispContant("第" & k.ToString & "参数有误", False)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads back a layer property selected by ty. Most properties come from fields cached by
    ''' Net_SetLayerInfo and Net_SetLayer2Var, so they reflect what was set through these commands;
    ''' only ty 5 queries the layer's values through the API.
    ''' </summary>
    Private Sub Net_GetLayerInfo(ByRef layer As String, ByVal ty As Byte)
        Dim obj As NetLayer_c = Nothing
        If NetGetLayer(layer, obj, 1) = False Then Return
        Select Case ty
            Case 0
                ShowMatrix(obj.n, 0)
            Case 1 '权重变量
                ' Only the W_dot_x, W_sub_x_squared and x_div_a layer types carry a weight
                ' variable.
                If obj.funType <> LayerFunType_E.W_dot_x_E And obj.funType <> LayerFunType_E.W_sub_x_squared_E And obj.funType <> LayerFunType_E.x_div_a_E Then
                    DispContant("当前层不包含优化变量", False)
                    Return
                End If
                If obj.var Is Nothing Then
                    DispContant("当前层未设置优化变量", False)
                    Return
                End If
                ShowObject(obj.var, 0)
            Case 2 '输入层
                If obj.funType = LayerFunType_E.Nothing_E Then
                    DispContant("当前层只能作为输入层使用,因此层不包含上一个层输入", False)
                    Return
                End If
                ' Quadratic layers and type 6 get a message naming the first input, since they are
                ' the types this method treats as having two inputs.
                If obj.input1 Is Nothing Then
                    If obj.funType <> LayerFunType_E.Quadratic_E And obj.funType <> 6 Then
                        DispContant("当前层还未设置上一个输入层", False)
                        Return
                    Else
                        DispContant("当前层未设置第1个输入层", False)
                        Return
                    End If
                End If
                ShowObject(obj.input1, 0)
            Case 3 '输入层2
                If obj.funType <> LayerFunType_E.Quadratic_E And obj.funType <> 6 Then
                    DispContant("当前层因为不能设置第2个输入层,因此不包含第2个输入层信息", False)
                    Return
                End If
                If obj.input2 Is Nothing Then
                    DispContant("当前层未设置第2个输入层", False)
                    Return
                End If
                ShowObject(obj.input2, 0)
            Case 4 '函数
                ShowSym(obj.funName, 0)
            Case 5 '对应层的值 就是固定输入
                Dim val(0, 0) As Double
                ' Buffer of one row with one entry per node, filled through the layer handle.
                ReDim val(0, obj.n - 1)
                api_GetNetLayerValue(obj.ptr, val(0, 0))
                ShowMatrix(val, 0)


            Case 6 '起始索引 向量拆分
                If obj.funType = 7 Or obj.funType = 8 Or obj.funType = 9 Or obj.funType = 10 Then
                    ' startIndex is shown as stored, i.e. 1-based as it was entered.
                    ShowMatrix(obj.startIndex, 0)
                Else
                    DispContant("当前层没有起始索引信息", False)
                End If
            Case 7 '重复次数. 向量拆分
            Case 8 '优化变量1
                If obj.funType <> 9 Then
                    DispContant("当前参数非卷积层", False)
                    Return
                End If
                If obj.var Is Nothing Then
                    DispContant("当前层未设置共享权重变量", False)
                    Return
                End If
                ShowObject(obj.var, 0)
            Case 9
                If obj.funType <> 9 Then
                    DispContant("当前参数非卷积层", False)
                    Return
                End If
                If obj.var2 Is Nothing Then
                    DispContant("当前层未设置共享偏置变量", False)
                    Return
                End If
                ShowObject(obj.var2, 0)
            Case 10 '输入层维度
                If obj.funType <> 9 And obj.funType <> 10 Then
                    DispContant("当前层没有输入层维度属性", False)
                    Return
                End If
                ' Input dimensions exist for types 9 and 10, as set by Net_SetLayer2Var with ty 1.
                Dim v(0, 1) As Double
                v(0, 0) = obj.inputRow
                v(0, 1) = obj.inputCol
                ShowMatrix(v, 0)
            Case 11 '滑窗维度
                If obj.funType <> 10 Then
                    DispContant("当前层没有滑窗维度属性", False)
                    Return
                End If
                Dim v(0, 1) As Double
                v(0, 0) = obj.windowRow
                v(0, 1) = obj.windowCol
                ShowMatrix(v, 0)
        End Select
    End Sub

    ''' <summary>
    ''' Sets a layer property selected by ty, storing each linked object or value on the NetLayer_c
    ''' as well as passing it to the API, so Net_GetLayerInfo can read it back. Each case checks the
    ''' layer type first and returns without changes when it does not allow the property.
    ''' </summary>
    Private Sub Net_SetLayerInfo(ByRef layer As String, ByRef v As String, ByVal ty As Byte)
        Dim obj As NetLayer_c = Nothing
        If NetGetLayer(layer, obj, 1) = False Then Return
        Dim var As NetVar_c = Nothing
        Dim obj1 As NetLayer_c = Nothing
        Select Case ty
            Case 1 '设置优化变量
                If obj.funType <> LayerFunType_E.W_dot_x_E And obj.funType <> LayerFunType_E.W_sub_x_squared_E And obj.funType <> LayerFunType_E.x_div_a_E Then
                    DispContant("当前层不能设置优化变量", False)
                    Return
                End If
                If NetGetVar(v, var, 2) = False Then Return
                ' Type 6 layers need a single-row variable, x_div_a layers exactly a 1×2 variable;
                ' other allowed types accept any shape.
                If obj.funType = 6 Then
                    If var.m <> 1 Then
                        DispContant("当前层的变量行数必须为1", False)
                        Return
                    End If

                ElseIf obj.funType = LayerFunType_E.x_div_a_E Then
                    If var.m <> 1 Or var.n <> 2 Then
                        DispContant("当前层的变量必须为2个元素的向量", False)
                        Return
                    End If
                End If
                obj.var = var
                api_SetVarToNetLayer(obj.ptr, var.ptr)
            Case 2 '链接层
                If obj.funType = LayerFunType_E.Nothing_E Then
                    DispContant("当前层只能作为输入层使用, 因此不能设置上一个层输入", False)
                    Return
                End If
                If obj.funType = 6 Then
                    DispContant("当前层不能设置输入层", False)
                    Return
                End If
                If NetGetLayer(v, obj1, 2) = False Then Return
                ' For a layer whose function name is signmap (ignoring spaces and case), only a
                ' 1-node layer is accepted as input.
                If obj.funName.Replace(" ", "").ToLower = "signmap" Then
                    If obj1.n <> 1 Then
                        DispContant("当前层只有1个节点的层能作为输入层", False)
                        Return
                    End If
                End If
                obj.input1 = obj1
                api_SetInput1ToNetLayer(obj.ptr, obj1.ptr)
            Case 3 '设置第2个输入
                If obj.funType <> LayerFunType_E.Quadratic_E Then
                    DispContant("当前层不能设置第2个输入层", False)
                    Return
                End If
                If NetGetLayer(v, obj1, 2) = False Then Return
                obj.input2 = obj1
                api_SetInput2ToNetLayer(obj.ptr, obj1.ptr)
            Case 5 '设置固定输入
                Dim aim As Double
                ' A 1-element matrix or numeric literal is broadcast to every node, e.g. n = 3 and
                ' "2" gives [2, 2, 2]. A matrix with exactly n elements is passed directly, and
                ' Exit Select skips the broadcast below.
                Dim n2 As Integer = GetMathIndex(v)
                If n2 <> -1 Then
                    If Math1(n2).K1.Length = 1 Then
                        aim = Math1(n2).K1(0, 0)
                    Else
                        If Math1(n2).K1.Length <> obj.n Then
                            DispContant("第1,2个参数维度不匹配", False)
                            Return
                        End If

                        api_SetNetLayerValue(obj.ptr, Math1(n2).K1(0, 0))
                        Exit Select
                    End If
                Else
                    If Double.TryParse(v, aim) = False Then
                        DispContant("第2个参数无法识别", False)
                        Return
                    End If
                End If

                Dim val(0) As Double
                ReDim val(obj.n - 1)
                For n2 = 0 To obj.n - 1 Step 1
                    val(n2) = aim
                Next
                api_SetNetLayerValue(obj.ptr, val(0))
            Case 6 '起始索引 向量拆分
                If obj.funType <> 7 And obj.funType <> 8 And obj.funType <> 9 And obj.funType <> 10 Then
                    DispContant("当前层不能设置起始索引", False)
                    Return
                End If
                Dim n1 As Integer = 0
                If GetIntegerFromStr(v, n1, -1, 2) = False Then Return
                If n1 < 1 Then
                    DispContant("第2个参数有误", False)
                    Return
                End If
                obj.startIndex = n1
                ' The index is entered 1-based and kept that way on the object, but the API
                ' receives it 0-based, e.g. 1 becomes 0.
                api_SetLayerIndex(obj.ptr, n1 - 1)
            Case 8 '设置共享优化变量
                If obj.funType <> 9 Then
                    DispContant("当前层不能设置共享权重变量", False)
                    Return
                End If
                If NetGetVar(v, var, 2) = False Then Return
                obj.var = var
                api_SetVarToNetLayer(obj.ptr, var.ptr)
            Case 9 '设置共享偏置变量
                If obj.funType <> 9 Then
                    DispContant("当前层不能设置共享偏置变量", False)
                    Return
                End If
                If NetGetVar(v, var, 2) = False Then Return
                obj.var2 = var
                api_SetVar2ToNetLayer(obj.ptr, var.ptr)

            Case 10 '设置第2优化变量
                ' A second optimisation variable is only accepted by x_sub_a_squared layers and
                ' must have one row.
                If obj.funType <> LayerFunType_E.x_sub_a_squared_E Then
                    DispContant("当前层不能设置第2优化变量", False)
                    Return
                End If
                If NetGetVar(v, var, 2) = False Then Return
                If var.m <> 1 Then
                    DispContant("当前层的变量行数必须为1", False)
                    Return
                End If
                obj.var2 = var
                api_SetVar2ToNetLayer(obj.ptr, var.ptr)
        End Select
        ShowMatrix(1, 0)

    End Sub
    ''' <summary>
    ''' Sets a two-part dimension on a layer: ty 1 is the input size for types 9 and 10, ty 2 the
    ''' sliding-window size for type 10. The second number is optional and defaults to the first,
    ''' e.g. m = "3", n = "" gives 3×3.
    ''' </summary>
    Private Sub Net_SetLayer2Var(ByRef layer As String, ByVal m As String, ByVal n As String, ByVal ty As Byte)
        Dim obj As NetLayer_c = Nothing
        If NetGetLayer(layer, obj, 1) = False Then Return
        Dim n1 As Integer = 0
        Dim n2 As Integer = 0
        If GetIntegerFromStr(m, n1, 0, 2) = False Then Return
        If n1 < 1 Then
            DispContant("第2个参数范围有误", False)
            Return
        End If

        If n = "" Then
            n2 = n1
        Else
            If GetIntegerFromStr(n, n2, 0, 2) = False Then Return
            If n2 < 1 Then
                DispContant("第3个参数范围有误", False)
                Return
            End If
        End If
        Select Case ty
            Case 1
                If obj.funType <> 9 And obj.funType <> 10 Then
                    DispContant("当前层不能设置输入层维度", False)
                    Return
                End If
                obj.inputRow = n1
                obj.inputCol = n2
                api_SetLayerInputDim(obj.ptr, n1, n2)
            Case 2
                If obj.funType <> 10 Then
                    DispContant("当前层不能设置滑窗维度", False)
                    Return
                End If
                obj.windowRow = n1
                obj.windowCol = n2
                api_SetLayerWindowDim(obj.ptr, n1, n2)
        End Select
        ShowMatrix(1, 0)
    End Sub
    ''' <summary>
    ''' Loads training or test data (per istrain) from a binary file into an optimizer. An empty
    ''' name opens a file dialog; a non-empty name that does not exist is an error. The file must
    ''' hold at least samplesize*(xsize+ysize) values of 8 bytes each.
    ''' </summary>
    Private Sub Net_ReadDataFromFile(ByRef opt As String, ByRef f As String, ByRef samplesize As String, ByRef xsize As String, ByRef ysize As String, ByVal istrain As Boolean)
        Dim obj As NetOptimizer_c = Nothing
        If NetGetOptimizer(opt, obj, 1) = False Then Return
        f = getSymMatrix(f)
        Dim samplesize1 As Integer
        Dim xsize1 As Integer
        Dim ysize1 As Integer
        If My.Computer.FileSystem.FileExists(f) = False Then
            If f <> "" Then
                DispContant("第2个参数有误", False)
                Return
            End If
            Dim dlg As New OpenFileDialog
            dlg.Filter = "*.bin|*.bin"
            If dlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Return
            f = dlg.FileName
        End If
        If GetIntegerFromStr(samplesize, samplesize1, -1, 3) = False Then Return
        If GetIntegerFromStr(xsize, xsize1, -1, 4) = False Then Return
        If GetIntegerFromStr(ysize, ysize1, -1, 5) = False Then Return
        If samplesize1 < 1 Then
            DispContant("第3个参数有误", False)
            Return
        End If
        If xsize1 < 1 Then
            DispContant("第4个参数有误", False)
            Return
        End If
        If ysize1 < 1 Then
            DispContant("第5个参数有误", False)
            Return
        End If
        Dim len1 As Long
        ' The product is formed in Double so large counts do not overflow Integer arithmetic, e.g.
        ' 1000 samples with 784 inputs and 10 outputs need 1000*794*8 = 6,352,000 bytes.
        len1 = CDbl(samplesize1) * (xsize1 + ysize1) * 8
        '第2个文件长度要比第3个参数乘以第4个参数和第5个参数的和乘以8要大

        Try
            ' The stream is opened only to check the length; returning from inside Using still
            ' closes it before the optimizer opens the file.
            Using f2 As New FileStream(f, FileMode.Open, FileAccess.Read)
                If f2.Length < len1 Then
                    DispContant("第2个文件长度小于第3,4,5个参数所表示的内容长度", False)
                    Return
                End If
            End Using
        Catch ex As Exception
            DispContant("第2个参数对应的文件打开失败", False)
            Return
        End Try
        Dim str1 As IntPtr
        ' The path is copied into unmanaged ANSI memory for the call and released right after it
        ' returns.
        str1 = Marshal.StringToHGlobalAnsi(f)
        api_OptReadDataFromFile(obj.ptr, str1, samplesize1, xsize1, ysize1, istrain)
        Marshal.FreeHGlobal(str1)
        ShowMatrix(1, 0)
    End Sub
    Private Sub Net_CreateWork()
        Dim work As New NetWork_c
        work.ptr = api_CreateNetWork()
        ShowObject(work, 0)
    End Sub
    Private Function NetGetWork(ByRef s As String, ByRef work As NetWork_c, ByVal k As Integer) As Boolean
        If GetObjFromVar(s, work, "NetWork_c") Then
            Return True
        Else
            DispContant("第" & k.ToString & "参数有误", False)
            Return False
        End If
    End Function
    ''' <summary>
    ''' ty 0 and 1 query the output and input sizes through the handle; ty 2 shows the matrix from
    ''' GetDiffInput.
    ''' </summary>
    Private Sub Net_GetWorkInfo(ByRef work As String, ByVal ty As Byte)
        Dim work1 As NetWork_c = Nothing
        If NetGetWork(work, work1, 1) = False Then Return
        Select Case ty
            Case 0
                ShowMatrix(api_GetOutputSize(work1.ptr), 0)
            Case 1
                ShowMatrix(api_GetInputSize(work1.ptr), 0)
            Case 2
                Dim v(,) As Double
                v = work1.GetDiffInput
                ShowMatrix(v, 0)
        End Select
    End Sub
    ''' <summary>
    ''' Binds an input and output layer to a network. NetWorkInit first checks the pair and returns
    ''' a non-empty message on failure; then api_NetWorkInit must return 1. Only after both succeed
    ''' are the layers and isInit stored, so a failed attempt leaves the network object as it was.
    ''' </summary>
    Private Sub Net_InitWork(ByRef work As String, ByRef input As String, ByRef output As String)
        Dim work1 As NetWork_c = Nothing
        If NetGetWork(work, work1, 1) = False Then Return
        Dim input1 As NetLayer_c = Nothing
        Dim output1 As NetLayer_c = Nothing
        If NetGetLayer(input, input1, 2) = False Then Return
        If NetGetLayer(output, output1, 3) = False Then Return
        Dim obj1 As String = NetWorkInit(input1, output1)
        If obj1.Length <> 0 Then
            DispContant(obj1, False)
            Return
        End If
        Dim n As Integer = api_NetWorkInit(work1.ptr, input1.ptr, output1.ptr)
        If n <> 1 Then
            DispContant("当前网络不能正常初始化,错误码:" & n.ToString, False)
            Return
        End If
        work1.inputLayer = input1
        work1.outputLayer = output1
        work1.isInit = True
        ShowMatrix(1, 0)
    End Sub

End Class
