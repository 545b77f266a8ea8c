' Form methods that turn script arguments into neural-network layers and parameter variables,
' MNIST data objects and expression-search objects. Each method resolves its named inputs first:
' layers through NetGetLayer, integers through GetIntegerFromStr, and search objects through
' ES_GetExpressSearch. It checks sizes and, on the first bad argument, reports that argument's
' 1-based position through DispContant and exits. A network builder then creates a NetLayer_c or
' NetVar_c wrapper and, in step with it, the native handle through the matching api_ call, linking
' inputs and variables on both. Results go to numbered output slots through ShowObject, ShowMatrix
' or ShowSym, and slot 0 always holds the main result.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports TalteVio

Partial Public Class FormNumber
    Inherits Form

#Region "全连接"
    ''' <summary>
    ''' ar(0) names the input layer and the remaining items come in pairs of function and node
    ''' count; every pair becomes a chain of three layers: w*x, then x+a, then the activation. Index
    ''' 0 of ls, funLs, lsFlag and lsFunName describes the input layer and holds placeholder values,
    ''' so index i in the second loop refers to pair i.
    ''' </summary>
    Private Sub NetCreateConnectLayer(ByRef ar() As String)
        Dim ls As New List(Of Integer)
        Dim funLs As New List(Of Integer)
        Dim lsFlag As New List(Of Byte)
        Dim lsFunName As New List(Of String)

        Dim n As Integer
        Dim inputLayer As NetLayer_c = Nothing
        If NetGetLayer(ar(0), inputLayer, 1) = False Then
            Exit Sub
        End If
        ' Function names that are accepted when NetGetFunType reports newFun_E; names are compared
        ' after removing spaces and lowering case.
        Dim funHash As New HashSet(Of String)(New String() {"swish", "isrlu", "elu", "prelu",
                                                       "(x-a)^2", "sqnl", "sline"})
        n = inputLayer.n
        ls.Add(n)
        funLs.Add(0) : lsFlag.Add(0) : lsFunName.Add("")
        ' i visits the function items of the pairs; for ar of length 5 it takes i = 1 and i = 3,
        ' reading the counts from ar(2) and ar(4).
        For i = 1 To ar.Count - 2 Step 2
            ' The converted text is written back into ar, so the caller's array holds the
            ' converted values after this call.
            ar(i) = getSymMatrix(ar(i))
            Dim flag As Byte = ModuleNet.NetGetFunType(ar(i))
            ' Only these flag values are accepted as a stage function; any other value is reported
            ' as argument i+1, the 1-based position of the function item.
            If flag <> 4 And flag <> LayerFunType_E.none_E And flag <> LayerFunType_E.newFun_E And flag <> 13 And flag <> 15 And flag <> LayerFunType_E.none2_E Then
                DispContant("第" + (i + 1).ToString + "个参数有误", False)
                Exit Sub
            End If
            If flag = LayerFunType_E.newFun_E Then
                If funHash.Contains(ar(i).Replace(" ", "").ToLower) = False Then
                    DispContant("第" + (i + 1).ToString + "个参数有误", False)
                    Exit Sub
                End If
            End If
            lsFunName.Add(ar(i).Replace(" ", "").ToLower)
            lsFlag.Add(flag)
            funLs.Add(ModuleNet.NetGetFunType2(ar(i)))
            ' The stage width is read from ar(i+1), defaulting to 0, and must be at least 1. A
            ' none_E stage is forced to width 1, and a none2_E stage copies the previous width, so
            ' 10 followed by none2 gives 10 again.
            If flag <> LayerFunType_E.none_E And flag <> LayerFunType_E.none2_E Then
                If GetIntegerFromStr(ar(i + 1), n, 0, i + 2) = False Then Exit Sub
                If n < 1 Then
                    DispContant("第" + (i + 2).ToString + "个参数有误", False)
                    Exit Sub
                End If
            ElseIf flag = LayerFunType_E.none_E Then
                n = 1
            ElseIf flag = LayerFunType_E.none2_E Then
                n = ls(ls.Count - 1)
            End If
            ls.Add(n)
        Next

        ' Second pass: lastLayer carries the output of the previous stage, so each w gets as many
        ' columns as the previous width.
        Dim lastLayer As NetLayer_c = inputLayer
        Dim layerLs As New List(Of NetVar_c)
        For i = 1 To ls.Count - 1
            Dim layer1 As New NetLayer_c
            Dim var As NetVar_c
            layer1.name = "layerw" + i.ToString
            layer1.n = ls(i)
            layer1.funType = LayerFunType_E.W_dot_x_E
            layer1.funName = "w*x"
            ' w has ls(i) rows and lastLayer.n columns, and b is a single row of ls(i) entries; a
            ' 784-node input with a first stage of 128 gives w1 as 128x784 and b1 as 1x128.
            layer1.ptr = api_CreateNetLayer(layer1.n, NetGetFunType2(layer1.funName))
            var = New NetVar_c
            var.m = layer1.n
            var.n = lastLayer.n
            var.name = "w" + i.ToString
            var.ptr = api_CreateNetVar(var.m, var.n)
            layer1.input1 = lastLayer
            layer1.var = var
            api_SetInput1ToNetLayer(layer1.ptr, lastLayer.ptr)
            api_SetVarToNetLayer(layer1.ptr, var.ptr)


            Dim layer2 As New NetLayer_c
            Dim var2 As NetVar_c
            layer2.name = "layerb" + i.ToString
            layer2.n = ls(i)
            layer2.funType = LayerFunType_E.W_sub_x_squared_E
            layer2.funName = "x+a"
            layer2.ptr = api_CreateNetLayer(layer2.n, NetGetFunType2(layer2.funName))
            var2 = New NetVar_c
            var2.m = 1
            var2.n = layer2.n
            var2.name = "b" + i.ToString
            var2.ptr = api_CreateNetVar(var2.m, var2.n)
            layer2.input1 = layer1
            layer2.var = var2
            api_SetInput1ToNetLayer(layer2.ptr, layer1.ptr)
            api_SetVarToNetLayer(layer2.ptr, var2.ptr)

            ' The activation layer takes its type and name from the first pass; the native
            ' function code comes from funLs.
            Dim layer3 As New NetLayer_c
            layer3.name = "layer" + i.ToString
            layer3.n = ls(i)
            layer3.funType = lsFlag(i)
            layer3.funName = lsFunName(i)
            layer3.ptr = api_CreateNetLayer(layer3.n, funLs(i))
            layer3.input1 = layer2
            api_SetInput1ToNetLayer(layer3.ptr, layer2.ptr)
            ' Advancing lastLayer here is what sizes the next stage's w from this stage's width.
            lastLayer = layer3
            ' layerLs keeps the variables in creation order for each stage: w, b, then c and d
            ' when they exist.
            layerLs.Add(var)
            layerLs.Add(var2)
            ' These activation types need an extra parameter c: one entry per node, except
            ' x_div_a_E, which takes exactly 2.
            If layer3.funType = LayerFunType_E.W_sub_x_squared_E Or layer3.funType = LayerFunType_E.x_sub_a_squared_E Or
                layer3.funType = LayerFunType_E.x_div_a_E Then
                var = New NetVar_c
                var.m = 1
                If layer3.funType = LayerFunType_E.x_div_a_E Then
                    var.n = 2
                Else
                    var.n = layer3.n
                End If
                var.name = "c" + i.ToString
                var.ptr = api_CreateNetVar(var.m, var.n)
                api_SetVarToNetLayer(layer3.ptr, var.ptr)
                layer3.var = var
                layerLs.Add(var)

                ' sqnl and sline set flag 1 on c and give it a preset value. Because of the
                ' ElseIf, only other x_sub_a_squared_E activations also get the second parameter
                ' d.
                If layer3.funName = "sqnl" Then
                    api_SetVarFlag(var.ptr, 1)
                    api_SetNetVarV(var.ptr, 6)
                ElseIf layer3.funName = "sline" Then
                    api_SetVarFlag(var.ptr, 1)
                    api_SetNetVarV(var.ptr, 0.05)
                ElseIf layer3.funType = LayerFunType_E.x_sub_a_squared_E Then
                    Dim var3 As New NetVar_c
                    var3.m = 1
                    var3.n = layer3.n
                    var3.name = "d" + i.ToString
                    var3.ptr = api_CreateNetVar(var3.m, var3.n)
                    api_SetVar2ToNetLayer(layer3.ptr, var3.ptr)
                    layer3.var2 = var3
                    layerLs.Add(var3)
                End If
            End If
        Next
        ' Slot 0 gets the final activation layer, and the variables fill slots 1 onward, limited
        ' by Names.Count minus one. With 4 variables and 3 names, n becomes 3 and then 2, so only
        ' w1 and b1 are shown; with n of 1 or less, no variables are shown.
        ShowObject(lastLayer, 0)
        n = Min(layerLs.Count, Names.Count)
        If n > 1 Then
            n -= 1
            For i = 1 To n
                ShowObject(layerLs(i - 1), i)
            Next

        End If
    End Sub
#End Region

#Region "二维卷积"
    ''' <summary>
    ''' Builds a 2-D convolution over an xr x xc block of the input layer's nodes, starting at the
    ''' 1-based startIndex. It uses a wr x wc weight window, a single bias, and strides stx and sty
    ''' that default to 1.
    ''' </summary>
    Private Sub NetCreateConvLayer(x As String, xrow As String, xcol As String,
                                   wrow As String, wcol As String, spx As String, spy As String,
                                   startIndex As String)
        Dim inputLayer As NetLayer_c = Nothing
        Dim xr As Integer, xc As Integer, wr As Integer, wc As Integer
        Dim stx As Integer = 1, sty As Integer = 1
        Dim startIndex2 As Integer
        If NetGetLayer(x, inputLayer, 1) = False Then Exit Sub

        If GetIntegerFromStr(xrow, xr, 0, 2) = False Then Exit Sub
        If GetIntegerFromStr(xcol, xc, 0, 3) = False Then Exit Sub
        If GetIntegerFromStr(wrow, wr, 0, 4) = False Then Exit Sub
        If GetIntegerFromStr(wcol, wc, 0, 5) = False Then Exit Sub

        ' startIndex defaults to 1 when not given.
        If GetIntegerFromStr(startIndex, startIndex2, 1, 9) = False Then Exit Sub

        ' The window must fit inside the input block in both directions.
        If wr < 1 Or wr > xr Then
            DispContant("第4个参数范围有误", False)
            Exit Sub
        End If
        If wc < 1 Or wc > xc Then
            DispContant("第5个参数范围有误", False)
            Exit Sub
        End If
        If xr < 1 Then
            DispContant("第2个参数范围有误", False)
            Exit Sub
        End If
        If xc < 1 Then
            DispContant("第3个参数范围有误", False)
            Exit Sub
        End If

        ' The block must lie wholly inside the input layer: with n = 800 and a 28x28 block, 784 +
        ' 17 - 1 = 800 passes, while a start of 18 fails.
        If xr * xc + startIndex2 - 1 > inputLayer.n Or startIndex2 < 1 Then
            DispContant("第8个参数范围有误", False)
            Exit Sub
        End If
        ' An empty stride argument keeps the default of 1, and a given stride must be at least 1.
        If spx <> "" Then
            If GetIntegerFromStr(spx, stx, 0, 6) = False Then Exit Sub
            If stx < 1 Then
                DispContant("第6个参数必须大于0", False)
                Exit Sub
            End If
        End If
        If spy <> "" Then
            If GetIntegerFromStr(spy, sty, 0, 7) = False Then Exit Sub
            If sty < 1 Then
                DispContant("第7个参数必须大于0", False)
                Exit Sub
            End If
        End If
        Dim func As Func(Of Integer, Integer, Integer, Integer) = AddressOf API_LAYER_CONV_INFO_c.GetN

        Dim conv As New NetLayer_c
        ' The output size is the row count from GetN times the column count from GetN, each
        ' computed from input size, window size and stride along that direction.
        conv.n = func(xr, wr, stx) * func(xc, wc, sty)
        conv.windowRow = wr
        conv.windowCol = wc
        conv.inputRow = xr
        conv.inputCol = xc
        conv.intervalRow = stx
        conv.intervalCol = sty
        conv.input1 = inputLayer
        conv.funType = LayerFunType_E.convolution_E
        conv.funName = "convolution"
        conv.ptr = api_CreateNetLayer(conv.n, NetGetFunType2(conv.funName))
        api_SetLayerWindowDim(conv.ptr, wr, wc)
        api_SetLayerInputDim(conv.ptr, xr, xc)
        api_SetInput1ToNetLayer(conv.ptr, inputLayer.ptr)
        api_SetMoveDiff(conv.ptr, stx, sty)


        ' The native side takes a 0-based start index, hence the subtraction.
        api_SetLayerIndex(conv.ptr, startIndex2 - 1)

        ' The weight is a wr x wc matrix attached as var, and the bias is a 1x1 value attached as
        ' var2.
        conv.var = New NetVar_c
        conv.var.m = wr
        conv.var.n = wc
        conv.var.name = "w"

        conv.var.ptr = api_CreateNetVar(wr, wc)
        api_SetVarToNetLayer(conv.ptr, conv.var.ptr)

        conv.var2 = New NetVar_c
        conv.var2.m = 1
        conv.var2.n = 1
        conv.var2.name = "b"
        conv.var2.ptr = api_CreateNetVar(1, 1)
        api_SetVar2ToNetLayer(conv.ptr, conv.var2.ptr)


        ShowObject(conv, 0)
        ShowObject(conv.var, 1)
        ShowObject(conv.var2, 2)
    End Sub

#End Region

#Region "组装层"
    ''' <summary>
    ''' Concatenates several existing layers into one assembly layer whose size is the sum of
    ''' theirs, for example 10 + 5 = 15. Inputs are added in argument order, and any lookup failure
    ''' stops the build with that argument's position.
    ''' </summary>
    Private Sub NetCreateAssemblyLayer(ByRef ar() As String)
        Dim ls As New List(Of NetLayer_c)

        Dim l As NetLayer_c = Nothing
        Dim n As Integer = 0
        For i = 0 To ar.Length - 1
            If NetGetLayer(ar(i), l, i + 1) = False Then Exit Sub
            ls.Add(l)
            n += l.n
        Next
        Dim result As New NetLayer_c
        result.n = n
        result.funName = "assembly"
        result.funType = NetGetFunType(result.funName)
        result.ptr = api_CreateNetLayer(result.n, NetGetFunType2(result.funName))
        For Each item In ls
            api_AddAssemblyLayer(result.ptr, item.ptr)
            result.vecInput.Add(item)
        Next

        ShowObject(result, 0)

    End Sub
#End Region
    ''' <summary>
    ''' ty 0 builds only a w*x layer of n2 nodes on top of lay; ty 1 adds an x+a layer after it. Any
    ''' other ty creates nothing and shows nothing. In both cases w is n2 x l.n.
    ''' </summary>
    Private Sub NetCreateLayerByTwoVar(lay As String, n As String, ty As Byte)
        Dim l As NetLayer_c = Nothing
        Dim n2 As Integer = 0
        If NetGetLayer(lay, l, 1) = False Then Exit Sub
        If GetIntegerFromStr(n, n2, 0, 2) = False Then Exit Sub
        If n2 < 1 Then
            DispContant("第2个参数必须大于1", False)
            Exit Sub
        End If

        Select Case ty
            Case 0
                Dim layerDot As New NetLayer_c()
                layerDot.name = "layerDot"
                layerDot.n = n2
                layerDot.funName = "w*x"
                layerDot.funType = ModuleNet.NetGetFunType2(layerDot.funName)
                layerDot.ptr = ModuleNet.api_CreateNetLayer(layerDot.n, layerDot.funType)
                Dim w As New NetVar_c()
                w.m = layerDot.n
                w.n = l.n
                w.name = "w"
                w.ptr = ModuleNet.api_CreateNetVar(w.m, w.n)
                layerDot.input1 = l
                layerDot.var = w
                ModuleNet.api_SetInput1ToNetLayer(layerDot.ptr, l.ptr)
                ModuleNet.api_SetVarToNetLayer(layerDot.ptr, w.ptr)
                ShowObject(layerDot, 0)
            ' Only layerAdd is output; the dot layer and both variables stay reachable through its
            ' input1 and var fields.
            Case 1
                Dim layerDot As New NetLayer_c()
                layerDot.name = "layerDot"
                layerDot.n = n2
                layerDot.funName = "w*x"
                layerDot.funType = ModuleNet.NetGetFunType2(layerDot.funName)
                layerDot.ptr = ModuleNet.api_CreateNetLayer(layerDot.n, layerDot.funType)
                Dim w As New NetVar_c()
                w.m = layerDot.n
                w.n = l.n
                w.name = "w"
                w.ptr = ModuleNet.api_CreateNetVar(w.m, w.n)
                layerDot.input1 = l
                layerDot.var = w
                ModuleNet.api_SetInput1ToNetLayer(layerDot.ptr, l.ptr)
                ModuleNet.api_SetVarToNetLayer(layerDot.ptr, w.ptr)
                Dim layerAdd As New NetLayer_c()
                layerAdd.name = "layerAdd"
                layerAdd.n = layerDot.n
                layerAdd.funName = "x+a"
                layerAdd.funType = ModuleNet.NetGetFunType2(layerAdd.funName)
                layerAdd.ptr = ModuleNet.api_CreateNetLayer(layerAdd.n, layerAdd.funType)
                Dim a As New NetVar_c()
                a.m = 1
                a.n = layerAdd.n
                a.name = "a"
                a.ptr = ModuleNet.api_CreateNetVar(a.m, a.n)
                layerAdd.input1 = layerDot
                layerAdd.var = a
                ModuleNet.api_SetInput1ToNetLayer(layerAdd.ptr, layerDot.ptr)
                ModuleNet.api_SetVarToNetLayer(layerAdd.ptr, a.ptr)
                ShowObject(layerAdd, 0)

        End Select

    End Sub

#Region "缩放层"
    ''' <summary>
    ''' Reshapes lay through a weight: the input's nodes are split into row groups, and the output
    ''' is row x col. With l.n = 12, row = 3 and col = 2, the output has 6 nodes and w is 4x2.
    ''' </summary>
    Private Sub NetCreateZoomLayer(lay As String, outRow As String, outCol As String)
        Dim l As NetLayer_c = Nothing
        Dim row As Integer = 0, col As Integer
        If NetGetLayer(lay, l, 1) = False Then Exit Sub
        If GetIntegerFromStr(outRow, row, 0, 2) = False Then Exit Sub
        If row < 1 Then
            DispContant("第2个参数有误", False)
            Exit Sub
        End If
        ' row must divide the input node count exactly, because l.n \ row becomes the weight's row
        ' count.
        If l.n Mod row <> 0 Or l.n < row Then
            DispContant("第2个参数必须能被第1个参数的节点数整除", False)
            Exit Sub
        End If
        ' An empty column argument means a single column.
        If outCol = "" Then
            col = 1
        Else
            If GetIntegerFromStr(outCol, col, 0, 3) = False Then Exit Sub
            If col < 1 Then
                DispContant("第3个参数有误", False)
                Exit Sub
            End If
        End If
        Dim zoom As New NetLayer_c
        zoom.input1 = l
        zoom.n = row * col
        zoom.funName = "zoom"
        zoom.ptr = ModuleNet.api_CreateNetLayer(row * col, ModuleNet.NetGetFunType2(zoom.funName))
        zoom.var = New NetVar_c()
        zoom.var.m = l.n \ row
        zoom.var.n = col
        zoom.var.name = "w"
        zoom.var.ptr = ModuleNet.api_CreateNetVar(zoom.var.m, zoom.var.n)
        ModuleNet.api_SetInput1ToNetLayer(zoom.ptr, l.ptr)
        ModuleNet.api_SetVarToNetLayer(zoom.ptr, zoom.var.ptr)
        ShowObject(zoom, 0)
        ShowObject(zoom.var, 1)
    End Sub
#End Region

    ''' <summary>
    ''' Maps a single-node layer to a 2-node SignMap layer named after the first output name; any
    ''' input with more than one node is rejected.
    ''' </summary>
    Private Sub NetCreateSignMapLayer(lay As String)
        Dim l As NetLayer_c = Nothing
        If NetGetLayer(lay, l, 1) = False Then Exit Sub
        If l.n <> 1 Then
            DispContant("参数层上节点数不为1", False)
            Exit Sub
        End If
        Dim re As New NetLayer_c
        re.name = Names(0)
        re.n = 2
        re.funName = "SignMap"
        re.funType = NetGetFunType(re.funName)
        re.ptr = ModuleNet.api_CreateNetLayer(2, ModuleNet.NetGetFunType2(re.funName))
        re.input1 = l
        ModuleNet.api_SetInput1ToNetLayer(re.ptr, l.ptr)
        ShowObject(re, 0)
    End Sub

#Region "池化层"
    ''' <summary>
    ''' Treats lay as a grid of inputRow2 rows and l.n \ inputRow2 columns and pools it with a
    ''' windowRow2 x windowCol2 window. The output size uses integer division per direction: 24
    ''' nodes with 4 rows give 6 columns, and a 2x4 window yields 2 x 1 = 2 nodes.
    ''' </summary>
    Private Sub NetCreatePoolLayer(lay As String, inputRow As String, windowRow As String, windowCol As String, fun As String)
        Dim l As NetLayer_c = Nothing
        If NetGetLayer(lay, l, 1) = False Then Exit Sub
        Dim inputRow2 As Integer, windowRow2 As Integer, windowCol2 As Integer
        If GetIntegerFromStr(inputRow, inputRow2, 0, 2) = False Then Exit Sub
        If inputRow2 < 1 Or inputRow2 > l.n Then
            DispContant("第2个参数范围有误", False)
            Exit Sub
        End If

        Dim inputCol As Integer = l.n \ inputRow2
        ' Rejects a row count that does not divide the node count, since the truncated column
        ' count would not cover every node.
        If inputCol * inputRow2 <> l.n Then
            DispContant("第2个参数必须能被第1个参数节点数整除", False)
            Exit Sub
        End If

        If GetIntegerFromStr(windowRow, windowRow2, 0, 3) = False Then Exit Sub
        If windowRow2 < 1 Or windowRow2 > inputRow2 Then
            DispContant("第3个参数范围有误", False)
            Exit Sub
        End If

        If GetIntegerFromStr(windowCol, windowCol2, 0, 4) = False Then Exit Sub
        If windowCol2 < 1 Or windowCol2 > inputCol Then
            DispContant("第4个参数范围有误", False)
            Exit Sub
        End If

        fun = getSymMatrix(fun)
        Dim funType As Byte = NetGetFunType(fun)
        ' node_max_pooling_E is the only pooling function accepted here.
        If funType <> LayerFunType_E.node_max_pooling_E Then
            DispContant("第5个参数有误", False)
            Exit Sub
        End If

        Dim result As New NetLayer_c()
        result.n = (inputRow2 \ windowRow2) * (inputCol \ windowCol2)
        result.funName = fun
        result.funType = funType
        result.input1 = l
        result.inputRow = inputRow2
        result.inputCol = inputCol
        result.windowRow = windowRow2
        result.windowCol = windowCol2
        result.ptr = api_CreateNetLayer(result.n, NetGetFunType2(fun))
        api_SetInput1ToNetLayer(result.ptr, l.ptr)
        api_SetLayerWindowDim(result.ptr, windowRow2, windowCol2)
        api_SetLayerInputDim(result.ptr, inputRow2, inputCol)
        ShowObject(result, 0)
    End Sub

#End Region

#Region "标准化处理"
    ''' <summary>
    ''' Adds a normalization layer of the same width as lay; only the five listed normalization
    ''' types are accepted.
    ''' </summary>
    Private Sub NetCreateNormLayer(lay As String, ty As String)
        Dim l As NetLayer_c = Nothing
        If NetGetLayer(lay, l, 1) = False Then Exit Sub
        ' The type text is resolved from a variable, and spaces are removed and case lowered
        ' before lookup, so the stored funName is the normalized form.
        ty = GetStringFromVar(ty).Replace(" ", "").ToLower
        Dim typeIndex As Byte = NetGetFunType2(ty)
        If typeIndex <> LayerFunType_E.sum_norm_E And typeIndex <> LayerFunType_E.avg_norm_E And typeIndex <> LayerFunType_E.max_norm_E And typeIndex <> LayerFunType_E.min_min_E And typeIndex <> LayerFunType_E.max_norm2_E Then
            DispContant("第2个参数有误", False)
            Exit Sub
        End If

        Dim result As New NetLayer_c
        result.input1 = l
        result.n = l.n
        result.funName = ty
        result.funType = NetGetFunType(result.funName)
        result.ptr = api_CreateNetLayer(result.n, typeIndex)
        api_SetInput1ToNetLayer(result.ptr, l.ptr)
        ShowObject(result, 0)
    End Sub

#End Region


#Region "读取MNIST文件"
    ''' <summary>
    ''' Reads an MNIST image or label file into a ClassData2d. An empty path opens a file dialog,
    ''' and cancelling it ends the call quietly.
    ''' </summary>
    Private Sub NetReadMnist(f As String, div As String, v As String, isImage As Boolean)
        f = getSymMatrix(f)
        If f = "" Then
            Dim opf As New OpenFileDialog
            opf.Filter = "*.*|*.*"
            If opf.ShowDialog <> DialogResult.OK Then Exit Sub
            f = opf.FileName
        End If
        If My.Computer.FileSystem.FileExists(f) = False Then
            DispContant("文件不存在:" + f, False)
            Exit Sub
        End If
        Dim div2 As Double
        If isImage Then
            ' Values are divided by div2, which defaults to 256 for images and 1 for labels; a
            ' divisor within 1e-12 of zero is rejected.
            div2 = StrToDouble(div, 256)
        Else
            div2 = StrToDouble(div, 1)
        End If
        If Abs(div2) < 1.0E-12 Then
            DispContant("第2个参数不合理", False)
            Exit Sub
        End If
        Dim result As ClassData2d = Nothing
        If isImage Then
            result = NetReadMnistImage(f, div2)
        Else
            ' For labels, v defaults to 1, must be at least 1, and is passed on to
            ' NetReadMnistLabel.
            Dim v2 = 1
            If GetIntegerFromStr(v, v2, 1, 3) = False Then Exit Sub
            If v2 < 1 Then
                DispContant("第3个参数必须大于0", False)
                Exit Sub
            End If
            result = NetReadMnistLabel(f, div2, v2)
        End If
        If result Is Nothing Then
            DispContant("读取数据失败, 请检查文件", False)
            Exit Sub
        End If
        ShowObject(result, 0)
    End Sub


#End Region

#Region "表达式搜索"

    ''' <summary>
    ''' Looks up a search object by name; on failure it reports argument k and returns False, so
    ''' callers just exit.
    ''' </summary>
    Private Function ES_GetExpressSearch(name As String, ByRef obj As ES_AutoExpressSearch_c, k As Integer) As Boolean
        If GetObjFromVar(name, obj, "ES_AutoExpressSearch_c") = True Then Return True
        DispContant("第" + k.ToString + "参数有误", False)
        Return False
    End Function
    Private Sub ES_CreateExpressSearch()
        Dim obj As New ES_AutoExpressSearch_c
        ShowObject(obj, 0)
    End Sub

    ''' <summary>
    ''' Loads training data into a stopped search object: x is a matrix with one row per sample, y a
    ''' single column with one value per row, and fun lists the functions the search may use.
    ''' </summary>
    Private Sub ES_SetData(obj As String, x As String, y As String, fun As String)
        Dim mx As Matrix = Nothing
        Dim ym As Matrix = Nothing
        Dim es As ES_AutoExpressSearch_c = Nothing
        If ES_GetExpressSearch(obj, es, 1) = False Then Exit Sub
        If es.IsRun = True Then
            DispContant("当前搜索对象还在运行中, 无法进行数据设置", False)
            Exit Sub
        End If
        If GetMatrixFromVar(x, 2, mx) = False Then Exit Sub
        If GetMatrixFromVar(y, 3, ym) = False Then Exit Sub
        ' K1.Length counts every element, so it equals the row count only for one column: 5x1
        ' gives 5 = 5, while 5x2 gives 10 and is rejected.
        If ym.m <> ym.K1.Length Then
            DispContant("第3个参数列数必须为1", False)
            Exit Sub
        End If
        If mx.m <> ym.m Then
            DispContant("第2、3个参数行数不一致", False)
            Exit Sub
        End If
        Dim funHash As New HashSet(Of String)

        ' If fun is not a symbol, a fixed set of 14 standard functions is used. Otherwise the
        ' symbol's array items are joined with commas, spaces are stripped, and the text is split
        ' back into names.
        Dim funIndex As Integer = GetSymIndex(fun)
        If funIndex = -1 Then '标准函数
            For Each f In {"sin", "cos", "tan", "asin", "acos", "atan", "sinh", "cosh", "tanh",
                           "log", "exp", "erf", "gamma", "abs"}
                funHash.Add(f)
            Next
        Else
            Dim sb As New StringBuilder
            For Each item In SymValue_(funIndex).ArryValue
                sb.Append(item)
                sb.Append(",")
            Next
            For Each f In sb.ToString.Replace(" ", "").Split(",")

                funHash.Add(f)
            Next
        End If
        ' SetXY takes y as a flat 1-D array, so the single column is flattened first.
        Dim yy(0) As Double
        yy = CopyArry2DTo1D(ym.K1)
        es.SetXY(mx.K1, yy, funHash)

        ' Writes 1.0 to slot 0 to report success.
        ShowMatrix(1.0, 0)
    End Sub

    ''' <summary>
    ''' Sets the search limits on a stopped object. Defaults are 4 variables, 6 expressions, an
    ''' error limit of 1e-12 and 0 candidates; the variable count is raised to at least 2, the
    ''' expression count to at least 1, and negative candidate counts become 0.
    ''' </summary>
    Private Sub ES_SetCondition(obj As String, varNum As String, expressNum As String, limitError As String, limitCandidateNum As String)
        Dim es As ES_AutoExpressSearch_c = Nothing
        If ES_GetExpressSearch(obj, es, 1) = False Then Exit Sub
        If es.IsRun = True Then
            DispContant("当前搜索对象还在运行中, 无法进行条件设置", False)
            Exit Sub
        End If
        Dim varNum2, expressNum2, limitCandidateNum2 As Integer
        Dim limitError2 As Double
        If GetIntegerFromStr(varNum, varNum2, 4, 2) = False Then Exit Sub
        If varNum2 < 2 Then varNum2 = 2
        If GetIntegerFromStr(expressNum, expressNum2, 6, 3) = False Then Exit Sub
        If expressNum2 < 1 Then expressNum2 = 1
        If GetDoubleFromStr(limitError, limitError2, 1.0E-12, 4) = False Then Exit Sub
        If GetIntegerFromStr(limitCandidateNum, limitCandidateNum2, 0, 5) = False Then Exit Sub
        If limitCandidateNum2 < 0 Then limitCandidateNum2 = 0
        es.SetCondition(varNum2, expressNum2, limitError2, limitCandidateNum2)
        ShowMatrix(1.0, 0)
    End Sub

    ''' <summary>
    ''' type selects the action: 1 stops the run, 2 reports whether it is running, 3 returns the
    ''' squared error, and 4 returns the two result expressions to slots 0 and 1. Expressions are
    ''' refused while the search runs, and an empty first expression means no result yet.
    ''' </summary>
    Private Sub ES_Fun(obj As String, type As Byte)
        Dim es As ES_AutoExpressSearch_c = Nothing
        If ES_GetExpressSearch(obj, es, 1) = False Then Exit Sub
        Select Case type
            Case 1 '停止
                es.RunStop()
                ShowMatrix(1.0, 0)
            Case 2 '返回是否正在运行
                ShowMatrix(es.IsRun, 0)
            Case 3
                ShowMatrix(es.GetSquaredError, 0)
            Case 4
                If es.IsRun = True Then
                    DispContant("当前对象还在运行,无法获得表达式", False)
                    Exit Sub
                End If
                Dim se() As String = es.GetResultExpress(False)
                If se(0) = "" Then
                    DispContant("当前没有任何结果", False)
                    Exit Sub
                End If


                ShowSym(se(0), 0)
                ShowSym(se(1), 1)
        End Select
    End Sub

    ''' <summary>
    ''' Evaluates the found expression on new inputs. This requires an initialized object whose data
    ''' has been set, and x must have the same column count as the training x: 3 rows with 2
    ''' training columns need exactly 6 elements.
    ''' </summary>
    Private Sub ES_CalExpress(obj As String, x As String)
        Dim es As ES_AutoExpressSearch_c = Nothing
        If ES_GetExpressSearch(obj, es, 1) = False Then Exit Sub
        If es.IsInit = False Or es.GetXColNum = 0 Then
            DispContant("第1个参数还未正常获取过表达式结果, 因此不能计算", False)
            Exit Sub
        End If

        Dim mx As Matrix = Nothing
        If GetMatrixFromVar(x, 2, mx) = False Then Exit Sub
        If mx.m * es.GetXColNum <> mx.K1.Length Then
            DispContant("第2个变量列数与第1个对象的输入x列数不一致", False)
            Exit Sub
        End If
        ShowMatrix(es.CalExpress(mx.K1), 0)


    End Sub

    ''' <summary>
    ''' Starts the search on a background thread and returns 1.0 at once without waiting. If a
    ''' search is already running, it returns 1.0 without starting another. Data and conditions must
    ''' both have been set first.
    ''' </summary>
    Private Sub ES_Run(obj As String, disp As String)
        Dim es As ES_AutoExpressSearch_c = Nothing
        If ES_GetExpressSearch(obj, es, 1) = False Then Exit Sub
        Dim disp2 As Integer = 1
        If disp <> "" Then
            If GetIntegerFromStr(disp, disp2, 1, 2) = False Then Exit Sub
        End If
        If es.IsRun Then
            ShowMatrix(1.0, 0)
            Exit Sub
        End If
        If es.GetXColNum = 0 Then
            DispContant("当前搜索对象还未设置数据", False)
            Exit Sub
        End If
        If es.GetVarNum = 0 Then
            DispContant("当前搜索对象还未设置搜索条件", False)
            Exit Sub
        End If
        Dim th As New Threading.Thread(AddressOf es.Run)
        th.Start()
        ' Any nonzero disp, 1 by default, binds the output text box and starts a second thread
        ' running es.Disp beside the search.
        If disp2 Then
            es.SetObj(RichTextBox_math1)
            Dim th2 As New Threading.Thread(AddressOf es.Disp)
            th2.Start()
        End If
        ShowMatrix(1.0, 0)
    End Sub


#End Region

End Class
