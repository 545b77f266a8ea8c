''' <summary>
''' Builds a tree that mirrors a mind-map description of a single neural network or of a nested
''' ensemble of networks, checks it, and creates the native network and optimizer objects for it.
''' InitNet walks down from the root to the first network entry. InitNetWork then builds the child
''' tree and validates layer widths, with leaf networks resolving every layer's width in
''' InitNodeSize. CreateNetWork turns each leaf into native layers and variables and gathers leaves
''' into set objects. InitOptimizer must follow InitNet, since it loads four data sets and builds an
''' optimizer tree over each node's net in the same child order. Failures return False, many after
''' showing a message box.
''' </summary>
Friend Class ClassNetMangSet
    ''' <summary>
    ''' The mind-map node this manager was built from; FindNode matches against it by reference.
    ''' </summary>
    Public ptr As ClassMindMapNode
    ''' <summary>
    ''' Child managers, one per child of a set node, in the mind-map's order; stays empty for a
    ''' single network. Element 0 fixes the expected widths, and for stacking the last element is
    ''' the combining network.
    ''' </summary>
    Public nodes As List(Of ClassNetMangSet) = New List(Of ClassNetMangSet)

    ''' <summary>
    ''' Net_E for a single network, otherwise the ensemble kind read from the combo box; decides
    ''' whether CreateNetWork fills net or setNet.
    ''' </summary>
    Public type As ActionType_E '结构类型 
    Public isRoot As Boolean = False

    ''' <summary>
    ''' Native ensemble wrapper, filled by CreateNetWork only for set nodes; InitNet runs the native
    ''' check on it.
    ''' </summary>
    Public setNet As NetSetAction_c = Nothing
    ''' <summary>
    ''' Native network wrapper, filled only when type is Net_E.
    ''' </summary>
    Public net As NetAction_c = Nothing

    ''' <summary>
    ''' Holds the four data sets and the root of the optimizer tree; SetPreDotValue forwards to it.
    ''' </summary>
    Public setOpt As OptNetSet_c = Nothing
    ''' <summary>
    ''' Optimizer for a set node, built by InitOptimizer or by the parent's InitSetOpt; optNet below
    ''' is the single-network counterpart.
    ''' </summary>
    Public optSet As OptNetSetAction_c = Nothing
    Public optNet As OptNetAction_c = Nothing

    ''' <summary>
    ''' Width of every layer node of a single network, keyed by mind-map node and filled in
    ''' dependency order by InitNodeSize. CreateNet sizes native layers from it, and its insertion
    ''' order decides the order layers are connected and numbered.
    ''' </summary>
    Private mapNodeSize_ As Dictionary(Of ClassMindMapNode, Integer) '记录每个中间节点的输入数组的维度


    ''' <summary>
    ''' Depth-first search through this manager and its descendants for the one built from key,
    ''' compared by reference; returns Nothing when no node in the subtree matches.
    ''' </summary>
    Public Function FindNode(ByRef key As ClassMindMapNode) As ClassNetMangSet
        If key Is ptr Then
            Return Me
        End If
        Dim ret As ClassNetMangSet = Nothing
        For Each o In nodes
            ret = o.FindNode(key)
            If ret IsNot Nothing Then
                Return ret
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Entry point: descends from a root or top-level set node to the first network entry below it,
    ''' then validates the structure and builds the native objects. For ensembles it returns whether
    ''' the native check reports 1. comType supplies the ensemble type names that set nodes index
    ''' into.
    ''' </summary>
    Public Function InitNet(root As ClassMindMapNode, ByRef comType As ComboBox) As Boolean '配置函数 
        Dim h As ClassMindMapNode

        ' Under the root, networks hang below its second child (index 1), and only the first of
        ' them is used.
        If root.type = MapNodeType_E.Root_E Then
            If root.nodes(1).nodes.Count = 0 Then
                MessageBox.Show("没有添加任何网络")
                Return False
            End If
            h = root.nodes(1).nodes(0)
            Return InitNet(h, comType)
        End If

        ' A set directly under the root is a container, not an ensemble, so the walk descends into
        ' its first child.
        If root.type = MapNodeType_E.Set_E And root.father.type = MapNodeType_E.Root_E Then
            If root.nodes.Count = 0 Then
                MessageBox.Show("没有添加任何网络")
                Return False
            End If
            h = root.nodes(0)
            Return InitNet(h, comType)
        End If

        If InitNetWork(root, comType) = False Then
            Return False
        End If

        If CreateNetWork() = False Then
            Return False
        End If

        '初始化节点
        If setNet IsNot Nothing Then
            ' Only set nodes own setNet; a single network was already checked by its native init
            ' inside CreateNet.
            Return ModuleNet.action_NetAction_Check(setNet.GetPtr()) = 1
        End If
        Return True
    End Function

    ''' <summary>
    ''' Recursively builds the manager tree under root and checks that widths agree. A leaf network
    ''' resolves its own widths, while a set node takes inputSize and outputSize from its first
    ''' child before comparing the rest.
    ''' </summary>
    Private Function InitNetWork(root As ClassMindMapNode, ByRef comType As ComboBox) As Boolean '结构初始化 
        ptr = root
        If ptr.type = MapNodeType_E.Action_E Then '检查完整性
            ' The network's layers sit under the first child of its second child, and an output
            ' layer must exist somewhere below it.
            Dim node = ptr.nodes(1).nodes(0).FindByType(MapNodeType_E.OutputLayer_E)
            If node Is Nothing Then
                MessageBox.Show("网络" + ptr.nodes(1).otherStr(1) + "没有设置输出层")
                Return False
            End If
            type = ActionType_E.Net_E
            Return InitNodeSize()
        End If

        If ptr.type = MapNodeType_E.Set_E Then
            If ptr.nodes.Count = 0 Then
                MessageBox.Show("节点" & ptr.otherStr(0) & "没有添加任何子网络")
                Return False
            End If

            ' Cleared so a repeated call does not append a second copy of the children.
            nodes.Clear()
            Dim node As ClassMindMapNode
            Dim child As ClassNetMangSet
            For Each node In ptr.nodes
                child = New ClassNetMangSet
                If child.InitNetWork(node, comType) = False Then
                    Return False
                End If
                nodes.Add(child)
            Next

            ' otherStr(1) holds an index into the combo box's items, and that item's text is
            ' mapped to the ensemble type.
            type = ModuleNet.GetNetSetType(CStr(comType.Items(CInt(ptr.otherStr(1)))))
            inputSize = nodes(0).inputSize
            outputSize = nodes(0).outputSize

            If nodes.Count = 1 Then
                Return True
            End If

            ' Compares children 1..n against child 0's widths, so the caller chooses which
            ' children must match by choosing n.
            Dim check = Function(ByVal n As Integer) As Boolean
                            For i = 1 To n
                                If nodes(i).inputSize <> inputSize Then
                                    MessageBox.Show("节点" & ptr.otherStr(0) & "的第" & i.ToString & "和第" + (i + 1).ToString() & "子网络输入层节点维度不一致")
                                    Return False
                                End If
                                If nodes(i).outputSize <> outputSize Then
                                    MessageBox.Show("节点" & ptr.otherStr(0) & "的第" & i.ToString & "和第" + (i + 1).ToString() & "子网络输出层节点维度不一致")
                                    Return False
                                End If
                            Next
                            Return True
                        End Function

            ' Boosting and both bagging kinds need every child to share input and output widths.
            If type = ActionType_E.NetBoosting_E Or type = ActionType_E.NetBaggingMean_E Or type = ActionType_E.NetBaggingVote_E Then
                Return check(nodes.Count - 1)
            End If

            ' Stacking: all children but the last share widths, and the last takes the
            ' concatenated outputs of the others. Example: four children each outputting 2 values
            ' need the last child's input width to be 3*2 = 6, and its output width must still be
            ' 2.
            If type = ActionType_E.NetStacking_E Then
                If check(nodes.Count - 2) = False Then
                    Return False
                End If

                If nodes(nodes.Count - 1).inputSize <> (nodes.Count - 1) * outputSize Then
                    MessageBox.Show("节点" & ptr.otherStr(0) & "的最后一个子网络输入层节点大小必须为前面所有子网络输出层节点数之和")
                    Return False
                End If

                If nodes(nodes.Count - 1).outputSize <> outputSize Then
                    MessageBox.Show("节点" & ptr.otherStr(0) & "的第" & (nodes.Count - 1).ToString() & "和第" + nodes.Count.ToString() & "子网络输出层节点维度不一致")
                    Return False
                End If
            End If

            Return True
        End If

        ' Any other node type cannot be turned into a network.
        Return False
    End Function

    ''' <summary>
    ''' Widths of the model's input and output, set by InitNodeSize for a network or copied from the
    ''' first child for a set; InitOptimizer checks the data sets against them.
    ''' </summary>
    Public inputSize As Integer
    Public outputSize As Integer
    ''' <summary>
    ''' Fixed-point pass that sizes every layer of one network. The first layer takes its width from
    ''' otherStr(2), and other layers either carry their own width or derive it from inputs already
    ''' sized. Each While pass resolves one node, and a pass that resolves nothing makes the
    ''' function fail.
    ''' </summary>
    Private Function InitNodeSize() As Boolean
        mapNodeSize_ = New Dictionary(Of ClassMindMapNode, Integer)
        Dim node As ClassMindMapNode
        node = ptr.nodes(1).nodes(0)
        ' CInt raises an exception here for text that is not a number.
        mapNodeSize_.Add(node, CInt(ptr.nodes(1).nodes(0).otherStr(2)))
        Dim ss As HashSet(Of ClassMindMapNode) = New HashSet(Of ClassMindMapNode)
        node.GetAllNodes(ss)
        Dim addFlag As Boolean = True
        While ss.Count <> 0
            addFlag = False
            For Each n In ss
                Select Case n.type
                    ' Direct and output layers keep their father's width, so they wait until the
                    ' father is sized.
                    Case MapNodeType_E.DirectLayer_E
                        If mapNodeSize_.ContainsKey(n.father) Then
                            mapNodeSize_.Add(n, mapNodeSize_(n.father))
                            addFlag = True
                            ' Removing from ss while enumerating it would break the For Each, so
                            ' each removal jumps straight to the end of the pass and the next
                            ' While iteration restarts the enumeration.
                            ss.Remove(n)
                            GoTo addFlagLable
                        End If
                    ' Weight and quadratic layers declare their own width in otherStr(2) and need
                    ' nothing sized first.
                    Case MapNodeType_E.WeightLayer_E
                        mapNodeSize_.Add(n, CInt(ModuleFun.StrToInteger(n.otherStr(2), 0)))
                        addFlag = True
                        ss.Remove(n)
                        GoTo addFlagLable
                    Case MapNodeType_E.Quadratic_E
                        mapNodeSize_.Add(n, CInt(ModuleFun.StrToInteger(n.otherStr(2), 0)))
                        addFlag = True
                        ss.Remove(n)
                        GoTo addFlagLable
                    ' Maxout reads its width from otherStr(3); otherStr(2) is the branch count
                    ' used by ConnectMaxOutLayer.
                    Case MapNodeType_E.MaxoutLayer_E
                        mapNodeSize_.Add(n, CInt(ModuleFun.StrToInteger(n.otherStr(3), 0)))
                        addFlag = True
                        ss.Remove(n)
                        GoTo addFlagLable
                    ' Counts window positions: the window's far edge starts at the window size and
                    ' moves by the interval while it stays inside the input. Example: a 28x28
                    ' input with a 2x2 window and interval 2 gives 14 positions per axis, so 196
                    ' outputs.
                    Case MapNodeType_E.SampleLayer_E
                        Dim rowSize As Integer = CInt(n.otherStr(2))
                        Dim colSize As Integer = CInt(n.otherStr(3))
                        Dim windowRow As Integer = CInt(n.otherStr(4))
                        Dim windowCol As Integer = CInt(n.otherStr(5))
                        Dim rowInterval As Integer = CInt(n.otherStr(6))
                        Dim colInterval As Integer = CInt(n.otherStr(7))
                        Dim size As Integer = 0
                        Dim i As Integer = windowRow
                        While i <= rowSize
                            Dim j As Integer = windowCol
                            While j <= colSize
                                size += 1
                                j += colInterval
                            End While
                            i += rowInterval
                        End While
                        ' A window larger than the input yields no positions, which fails without
                        ' a message.
                        If size = 0 Then
                            Return False
                        End If
                        mapNodeSize_.Add(n, size)
                        addFlag = True
                        ss.Remove(n)
                        GoTo addFlagLable
                    ' Two-input layers wait for both inputs. MixProduct2 gives
                    ' (size0+1)*(size1+1)-1, so widths 3 and 4 give 19, and Append gives their
                    ' sum, 7. Every other function needs equal widths and keeps that width.
                    Case MapNodeType_E.DoubleLayer_E
                        If mapNodeSize_.ContainsKey(n.inputNode(0)) AndAlso mapNodeSize_.ContainsKey(n.inputNode(1)) Then
                            Dim size0 As Integer = mapNodeSize_(n.inputNode(0))
                            Dim size1 As Integer = mapNodeSize_(n.inputNode(1))
                            Dim t As LayerFunType_E = ModuleNet.NetGetFunType2(n.otherStr(1))
                            If t = LayerFunType_E.MixProduct2_E Then
                                size1 = (size0 + 1) * (size1 + 1) - 1
                            ElseIf t = LayerFunType_E.Append_x1_x2_E Then
                                size1 = size0 + size1
                            ElseIf size0 <> size1 Then
                                MessageBox.Show("层" + n.otherStr(0) + "的两个输入层维度大小不一致")
                                Return False
                            End If

                            mapNodeSize_.Add(n, size1)
                            addFlag = True
                            ss.Remove(n)
                            GoTo addFlagLable
                        End If
                    Case MapNodeType_E.OutputLayer_E
                        If mapNodeSize_.ContainsKey(n.father) Then
                            mapNodeSize_.Add(n, mapNodeSize_(n.father))
                            addFlag = True
                            ss.Remove(n)
                            GoTo addFlagLable
                        End If
                End Select
            Next
addFlagLable:
            ' No node was sized during a whole pass, so the remaining ones depend on something
            ' that will never be sized.
            If addFlag = False Then
                Return False
            End If
        End While

        If CheckSpecialLayerInputSize() = False Then
            Return False
        End If

        ' The output width is the width recorded for the output-layer node, which equals its
        ' father's.
        inputSize = mapNodeSize_(node)
        outputSize = mapNodeSize_(node.FindByType(MapNodeType_E.OutputLayer_E))
        Return True
    End Function


    ''' <summary>
    ''' Any sized layer whose text contains rotation3d, ignoring case, must have width 3 and an
    ''' already-sized father of width 3; a missing father fails without a message.
    ''' </summary>
    Private Function CheckSpecialLayerInputSize() As Boolean
        For Each kv In mapNodeSize_
            If kv.Key.text.ToLower.IndexOf("rotation3d") <> -1 Then
                If mapNodeSize_.ContainsKey(kv.Key.father) = False Then
                    Return False
                End If
                If (kv.Value <> 3) Or (mapNodeSize_(kv.Key.father) <> 3) Then
                    MessageBox.Show(kv.Key.text + "对应节点的输入节点数必须为3")
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' For a single network, splits the sized nodes into input, output and hidden and builds the
    ''' native network. For a set, builds every child recursively and adds each child's native
    ''' object to a new set wrapper in child order, stopping at the first failure.
    ''' </summary>
    Public Function CreateNetWork() As Boolean
        If type = ActionType_E.Net_E Then
            If mapNodeSize_ Is Nothing Then
                Return False
            End If

            Dim inputNode As ClassMindMapNode = Nothing
            Dim outputNode As ClassMindMapNode = Nothing
            Dim hideNodes As List(Of ClassMindMapNode) = New List(Of ClassMindMapNode)
            For Each kv In mapNodeSize_
                If kv.Key.type = MapNodeType_E.InputLayer_E Then
                    inputNode = kv.Key
                ElseIf kv.Key.type = MapNodeType_E.OutputLayer_E Then
                    ' The output-layer node itself is not a native layer; its father is the layer
                    ' whose values form the network output.
                    outputNode = kv.Key.father
                Else
                    hideNodes.Add(kv.Key)
                End If
            Next
            net = New NetAction_c
            net.SetNetWork(CreateNet(inputNode, outputNode, hideNodes))
            ' CreateNet returns Nothing when native init fails, which is reported here as False.
            Return Not net.NetIsNothing()
        End If
        setNet = New NetSetAction_c(type)
        For i = 0 To nodes.Count - 1
            If nodes(i).CreateNetWork() = False Then
                Return False
            End If
            If nodes(i).type = ActionType_E.Net_E Then
                setNet.AddNet(nodes(i).net)
            Else
                setNet.AddNet(nodes(i).setNet)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Works in two phases: every native layer is created first, then the connections are made, so
    ''' a layer may refer to any other layer whatever the order of hideLayers. id numbers the extra
    ''' layers and variables created while connecting.
    ''' </summary>
    Private Function CreateNet(ByRef inputNode As ClassMindMapNode, ByRef outNode As ClassMindMapNode,
                                       ByRef hideLayers As List(Of ClassMindMapNode)) As NetWork_c
        Dim map As Dictionary(Of ClassMindMapNode, NetLayer_c) = New Dictionary(Of ClassMindMapNode, NetLayer_c)
        Dim inputLayer As NetLayer_c = New NetLayer_c
        inputLayer.name = "x"
        inputLayer.n = mapNodeSize_(inputNode)
        inputLayer.funName = ""
        inputLayer.funType = ModuleNet.NetGetFunType(inputLayer.funName)
        inputLayer.ptr = ModuleNet.api_CreateNetLayer(inputLayer.n, CByte(ModuleNet.NetGetFunType2(inputLayer.funName)))
        map.Add(inputNode, inputLayer)

        For Each node In hideLayers
            Dim layer As NetLayer_c = New NetLayer_c
            layer.name = node.otherStr(0)
            layer.n = mapNodeSize_(node)
            ' Lower-casing and removing spaces lets names such as "Poly 3" match the literal names
            ' tested in ConnectLayer.
            layer.funName = node.otherStr(1).ToLower.Replace(" ", "")
            layer.funType = ModuleNet.NetGetFunType(layer.funName)
            layer.ptr = ModuleNet.api_CreateNetLayer(layer.n, CByte(ModuleNet.NetGetFunType2(layer.funName)))
            map.Add(node, layer)
        Next

        'connect
        Dim id As Integer = 0
        For i = 0 To hideLayers.Count - 1
            Dim hideNode As ClassMindMapNode = hideLayers(i)
            Dim hidelayer As NetLayer_c = map(hideNode)
            Select Case hideNode.type
                Case MapNodeType_E.DirectLayer_E
                    ConnectLayer(map(hideNode.father), hidelayer, id)
                Case MapNodeType_E.WeightLayer_E
                    ' A weight layer becomes the affine chain from CreateWBLayer, followed by the
                    ' node's own layer as activation.
                    Dim layer = CreateWBLayer(map(hideNode.father), hidelayer.n, id)
                    ConnectLayer(layer, hidelayer, id)
                Case MapNodeType_E.Quadratic_E
                    ' otherStr(3) gives the row count of each per-output quadratic matrix.
                    Dim layer = CreateQuadraticLayer(map(hideNode.father), hidelayer.n, CInt(hideNode.otherStr(3)), id)
                    ConnectLayer(layer, hidelayer, id)
                Case MapNodeType_E.DoubleLayer_E
                    ' Two-input layers are wired directly, with no variables.
                    hidelayer.input1 = map(hideNode.inputNode(0))
                    hidelayer.input2 = map(hideNode.inputNode(1))
                    ModuleNet.api_SetInput1ToNetLayer(hidelayer.ptr, hidelayer.input1.ptr)
                    ModuleNet.api_SetInput2ToNetLayer(hidelayer.ptr, hidelayer.input2.ptr)
                Case MapNodeType_E.SampleLayer_E
                    ConnectPoolLayer(map(hideNode.father), hidelayer, hideNode, id)
                Case MapNodeType_E.MaxoutLayer_E
                    ' otherStr(2) is the number of affine branches attached to the maxout layer.
                    ConnectMaxOutLayer(map(hideNode.father), CInt(hideNode.otherStr(2)), hidelayer, id)
                ' Any other node type gets no incoming connection here.
                Case Else
                    Continue For
            End Select
        Next

        Dim net As NetWork_c = New NetWork_c
        net.inputLayer = inputLayer
        net.outputLayer = map(outNode)
        net.ptr = ModuleNet.api_CreateNetWork()
        ' Native init returns 1 on success; any other value is shown to the user and the network
        ' is dropped.
        Dim ret = ModuleNet.api_NetWorkInit(net.ptr, net.inputLayer.ptr, net.outputLayer.ptr)
        If ret <> 1 Then
            MessageBox.Show("There is a bug in initNet, Error Code is " + ret.ToString())
            Return Nothing
        End If
        net.isInit = True
        Return net
    End Function

    ''' <summary>
    ''' Builds four native layers from the input. The first is W*x with an outSize by input.n
    ''' matrix, and the second adds a 1 by outSize bias vector. The third is a quadratic layer fed
    ''' straight from the input that owns one vSize by input.n matrix per output, and the fourth,
    ''' returned, is an x1+x2 layer summing the bias and quadratic results. Native function types
    ''' come from funName through NetGetFunType2; funType is only stored on the managed object.
    ''' </summary>
    Private Function CreateQuadraticLayer(ByRef input As NetLayer_c, outSize As Integer,
                                            ByVal vSize As Integer,
                                            ByRef id As Integer) As NetLayer_c
        Dim layerWX As NetLayer_c = New NetLayer_c
        ' Example with id starting at 0 and outSize 2: layer_wx1, varW2, layer_b3, varb4,
        ' layer_quad5, varQ6, varQ7, layer_c8.
        id += 1
        layerWX.name = "layer_wx" + id.ToString()
        layerWX.n = outSize
        layerWX.funType = LayerFunType_E.W_dot_x_E
        layerWX.funName = "w*x"
        layerWX.ptr = ModuleNet.api_CreateNetLayer(layerWX.n, CByte(ModuleNet.NetGetFunType2(layerWX.funName)))
        Dim varWX As NetVar_c = New NetVar_c
        varWX.m = layerWX.n
        varWX.n = input.n
        id += 1
        varWX.name = "varW" + id.ToString()
        varWX.ptr = ModuleNet.api_CreateNetVar(varWX.m, varWX.n)
        layerWX.input1 = input
        layerWX.var = varWX
        ModuleNet.api_SetInput1ToNetLayer(layerWX.ptr, input.ptr)
        ModuleNet.api_SetVarToNetLayer(layerWX.ptr, varWX.ptr)

        Dim layerB As NetLayer_c = New NetLayer_c
        id += 1
        layerB.name = "layer_b" + id.ToString()
        layerB.n = outSize
        layerB.funType = LayerFunType_E.W_sub_x_squared_E
        layerB.funName = "x+a"
        layerB.ptr = ModuleNet.api_CreateNetLayer(layerB.n, CByte(ModuleNet.NetGetFunType2(layerB.funName)))
        Dim varB As NetVar_c = New NetVar_c
        varB.m = 1
        varB.n = layerB.n
        id += 1
        varB.name = "varb" + id.ToString()
        varB.ptr = ModuleNet.api_CreateNetVar(varB.m, varB.n)
        layerB.input1 = layerWX
        layerB.var = varB
        ModuleNet.api_SetInput1ToNetLayer(layerB.ptr, layerWX.ptr)
        ModuleNet.api_SetVarToNetLayer(layerB.ptr, varB.ptr)

        Dim layerQ As NetLayer_c = New NetLayer_c
        id += 1
        layerQ.name = "layer_quad" + id.ToString()
        layerQ.n = outSize
        layerQ.funType = LayerFunType_E.Swish_E
        layerQ.funName = "quadratic"
        layerQ.ptr = ModuleNet.api_CreateNetLayer(layerQ.n, CByte(ModuleNet.NetGetFunType2(layerQ.funName)))
        layerQ.input1 = input
        ModuleNet.api_SetInput1ToNetLayer(layerQ.ptr, input.ptr)
        ' One matrix per output unit, so outSize 3 adds three matrices.
        For i = 1 To outSize
            Dim varQ0 As NetVar_c = New NetVar_c
            varQ0.m = vSize
            varQ0.n = input.n
            id += 1
            varQ0.name = "varQ" + id.ToString()
            varQ0.ptr = ModuleNet.api_CreateNetVar(varQ0.m, varQ0.n)
            ModuleNet.api_AddVarToNetLayer(layerQ.ptr, varQ0.ptr)
            layerQ.vecVar.Add(varQ0)
        Next
        Dim layerC As NetLayer_c = New NetLayer_c
        id += 1
        layerC.name = "layer_c" + id.ToString()
        layerC.n = outSize
        layerC.funType = LayerFunType_E.Quadratic_E
        layerC.funName = "x1+x2"
        layerC.ptr = ModuleNet.api_CreateNetLayer(layerC.n, CByte(ModuleNet.NetGetFunType2(layerC.funName)))
        layerC.input1 = layerB
        layerC.input2 = layerQ
        ModuleNet.api_SetInput1ToNetLayer(layerC.ptr, layerB.ptr)
        ModuleNet.api_SetInput2ToNetLayer(layerC.ptr, layerQ.ptr)
        Return layerC
    End Function

    ''' <summary>
    ''' Builds the same W*x and bias layers as the first half of CreateQuadraticLayer and returns
    ''' the bias layer, so the caller can attach an activation on top.
    ''' </summary>
    Private Function CreateWBLayer(ByRef input As NetLayer_c, outSize As Integer, ByRef id As Integer) As NetLayer_c
        Dim layerWX As NetLayer_c = New NetLayer_c
        id += 1
        layerWX.name = "layer_wx" + id.ToString()
        layerWX.n = outSize
        layerWX.funType = LayerFunType_E.W_dot_x_E
        layerWX.funName = "w*x"
        layerWX.ptr = ModuleNet.api_CreateNetLayer(layerWX.n, CByte(ModuleNet.NetGetFunType2(layerWX.funName)))
        Dim varWX As NetVar_c = New NetVar_c
        varWX.m = layerWX.n
        varWX.n = input.n
        id += 1
        varWX.name = "varW" + id.ToString()
        varWX.ptr = ModuleNet.api_CreateNetVar(varWX.m, varWX.n)
        layerWX.input1 = input
        layerWX.var = varWX
        ModuleNet.api_SetInput1ToNetLayer(layerWX.ptr, input.ptr)
        ModuleNet.api_SetVarToNetLayer(layerWX.ptr, varWX.ptr)

        Dim layerB As NetLayer_c = New NetLayer_c
        id += 1
        layerB.name = "layer_b" + id.ToString()
        layerB.n = outSize
        layerB.funType = LayerFunType_E.W_sub_x_squared_E
        layerB.funName = "x+a"
        layerB.ptr = ModuleNet.api_CreateNetLayer(layerB.n, CByte(ModuleNet.NetGetFunType2(layerB.funName)))
        Dim varB As NetVar_c = New NetVar_c
        varB.m = 1
        varB.n = layerB.n
        id += 1
        varB.name = "varb" + id.ToString()
        varB.ptr = ModuleNet.api_CreateNetVar(varB.m, varB.n)
        layerB.input1 = layerWX
        layerB.var = varB
        ModuleNet.api_SetInput1ToNetLayer(layerB.ptr, layerWX.ptr)
        ModuleNet.api_SetVarToNetLayer(layerB.ptr, varB.ptr)
        Return layerB
    End Function

    ''' <summary>
    ''' Reads the grid, window, step and start index from otherStr(2) to otherStr(8), the same order
    ''' InitNodeSize uses for the width, and passes them to the native layer. The start index is
    ''' one-based in the mind-map and zero-based natively.
    ''' </summary>
    Private Sub ConnectPoolLayer(ByRef x As NetLayer_c, ByRef y As NetLayer_c, ByRef node As ClassMindMapNode, ByRef id As Integer)
        y.input1 = x
        y.inputRow = CInt(node.otherStr(2))
        y.inputCol = CInt(node.otherStr(3))
        y.windowRow = CInt(node.otherStr(4))
        y.windowCol = CInt(node.otherStr(5))
        y.intervalRow = CInt(node.otherStr(6))
        y.intervalCol = CInt(node.otherStr(7))
        y.startIndex = CInt(node.otherStr(8))
        ModuleNet.api_SetInput1ToNetLayer(y.ptr, y.input1.ptr)
        ModuleNet.api_SetLayerInputDim(y.ptr, y.inputRow, y.inputCol)
        ModuleNet.api_SetLayerWindowDim(y.ptr, y.windowRow, y.windowCol)
        ModuleNet.api_SetMoveDiff(y.ptr, y.intervalRow, y.intervalCol)
        ModuleNet.api_SetLayerIndex(y.ptr, y.startIndex - 1)

        ' A convolution gets a window-sized weight filled with 1/(windowRow*windowCol), e.g. 1/9
        ' for a 3x3 window, plus a 1 by 1 bias set to 0.
        If y.funName = "convolution" Then
            id += 1
            y.var = New NetVar_c
            y.var.id = id
            y.var.name = "W" + id.ToString()
            y.var.m = y.windowRow
            y.var.n = y.windowCol
            y.var.ptr = ModuleNet.api_CreateNetVar(y.var.m, y.var.n)
            ModuleNet.api_SetVarToNetLayer(y.ptr, y.var.ptr)
            ModuleNet.api_SetNetVarV(y.var.ptr, 1 / (y.windowCol * y.windowRow))
            id += 1
            y.var2 = New NetVar_c
            y.var2.id = id
            y.var2.name = "b" + id.ToString()
            y.var2.m = 1
            y.var2.n = 1
            y.var2.ptr = ModuleNet.api_CreateNetVar(1, 1)
            ModuleNet.api_SetVar2ToNetLayer(y.ptr, y.var2.ptr)
            ModuleNet.api_SetNetVarV(y.var2.ptr, 0)
        End If
    End Sub
    ''' <summary>
    ''' Sets x as y's first input and attaches the parameter variables that y's function needs,
    ''' chosen by funType and in a few cases by funName; functions not listed get no variables.
    ''' </summary>
    Private Sub ConnectLayer(ByRef x As NetLayer_c, ByRef y As NetLayer_c, ByRef id As Integer)
        y.input1 = x
        ModuleNet.api_SetInput1ToNetLayer(y.ptr, x.ptr)
        ' These functions take a 1 by n vector, except x_div_a, which takes a 1 by 2 vector.
        If y.funType = LayerFunType_E.W_sub_x_squared_E Or y.funType = LayerFunType_E.x_sub_a_squared_E _
            Or y.funType = LayerFunType_E.x_div_a_E Then
            Dim v = New NetVar_c
            v.m = 1
            If y.funType = LayerFunType_E.x_div_a_E Then
                v.n = 2
            Else
                v.n = y.n
            End If
            id += 1
            v.name = "var" + id.ToString()
            v.ptr = ModuleNet.api_CreateNetVar(v.m, v.n)
            ModuleNet.api_SetVarToNetLayer(y.ptr, v.ptr)
            y.var = v

            ' sqnl and sline get flag 1 and a fixed start value, and never reach the
            ' second-variable step.
            If y.funName = "sqnl" Then
                ModuleNet.api_SetVarFlag(v.ptr, 1)
                ModuleNet.api_SetNetVarV(v.ptr, 6)
                Exit Sub
            End If

            If y.funName = "sline" Then
                ModuleNet.api_SetVarFlag(v.ptr, 1)
                ModuleNet.api_SetNetVarV(v.ptr, 0.05)
                Exit Sub
            End If

            ' x_sub_a_squared also takes a second 1 by n vector; weibull and a*x+b start both
            ' vectors from fixed values.
            If y.funType = LayerFunType_E.x_sub_a_squared_E Then
                Dim v1 = New NetVar_c
                v1.m = 1
                v1.n = y.n
                id += 1
                v1.name = "var" + id.ToString()
                v1.ptr = ModuleNet.api_CreateNetVar(v1.m, v1.n)
                ModuleNet.api_SetVar2ToNetLayer(y.ptr, v1.ptr)
                y.var2 = v1

                If y.funName = "weibull" Then
                    ModuleNet.api_SetVarFlag(y.var.ptr, 1)
                    ModuleNet.api_SetVarFlag(y.var2.ptr, 1)
                    ModuleNet.api_SetNetVarV(y.var.ptr, 0.1) 'a
                    ModuleNet.api_SetNetVarV(y.var2.ptr, 1.0) 'b
                    Exit Sub
                End If

                If y.funName = "a*x+b" Then
                    ModuleNet.api_SetNetVarV(y.var.ptr, 1.0) 'a
                    ModuleNet.api_SetNetVarV(y.var2.ptr, 0) 'b
                    Exit Sub
                End If
            End If
        ElseIf y.funType = LayerFunType_E.W_dot_x_E Then
            '连接一个权重矩阵
            Dim v = New NetVar_c
            ' Weight matrix with one row per output unit and one column per input unit, e.g. 10 by
            ' 784 when a 784-wide input feeds 10 units.
            v.m = y.n
            v.n = y.input1.n
            id += 1
            v.name = "var" + id.ToString()
            v.ptr = ModuleNet.api_CreateNetVar(v.m, v.n)
            ModuleNet.api_SetVarToNetLayer(y.ptr, v.ptr)
            y.var = v
        ElseIf y.funType = LayerFunType_E.Swish_E Then
            ' poly3 takes four 1 by n coefficient vectors; any other Swish-type function gets
            ' none.
            If y.funName.ToLower() = "poly3" Then
                For j = 1 To 4 '3次项 
                    Dim v = New NetVar_c
                    v.m = 1
                    v.n = y.n
                    id += 1
                    v.name = "var" + id.ToString()
                    v.ptr = ModuleNet.api_CreateNetVar(v.m, v.n)
                    y.vecVar.Add(v)
                    ModuleNet.api_AddVarToNetLayer(y.ptr, v.ptr)
                Next
                Exit Sub
            End If
        ElseIf y.funType = LayerFunType_E.ELU_E Then
            '连接一个向量,向量的初始值是1
            Dim v = New NetVar_c
            ' ELU-type layers get a 1 by n vector set to 1, with flag 2 unless the name is rbf2,
            ' plus a y.n by x.n matrix set to 0.
            v.m = 1
            v.n = y.n
            id += 1
            v.name = "var" + id.ToString()
            v.ptr = ModuleNet.api_CreateNetVar(v.m, v.n)
            ModuleNet.api_SetVarToNetLayer(y.ptr, v.ptr)
            y.var = v
            If y.funName <> "rbf2" Then
                ModuleNet.api_SetVarFlag(v.ptr, 2)
            End If
            ModuleNet.api_SetNetVarV(v.ptr, 1)
            Dim v2 = New NetVar_c
            v2.m = y.n
            v2.n = x.n
            id += 1
            v2.name = "var" + id.ToString()
            v2.ptr = ModuleNet.api_CreateNetVar(v2.m, v2.n)
            ModuleNet.api_SetVar2ToNetLayer(y.ptr, v2.ptr)
            y.var2 = v2
            ModuleNet.api_SetNetVarV(v2.ptr, 0)
        ElseIf y.funType = LayerFunType_E.x_pow_a_E Then
            ' x_pow_a uses a fixed 1 by 3 vector whatever the layer width.
            Dim v = New NetVar_c
            v.m = 1
            v.n = 3 '枚举本函数的3种exp 
            id += 1
            v.name = "var" + id.ToString()
            v.ptr = ModuleNet.api_CreateNetVar(v.m, v.n)
            ModuleNet.api_SetVarToNetLayer(y.ptr, v.ptr)
            y.var = v
        End If
    End Sub

    ''' <summary>
    ''' Attaches n separate affine branches to the maxout layer, each outlayer.n wide and fed from
    ''' input, and records them in vecInput.
    ''' </summary>
    Private Sub ConnectMaxOutLayer(ByRef input As NetLayer_c, ByVal n As Integer, ByRef outlayer As NetLayer_c, ByRef id As Integer)
        For i = 1 To n
            Dim layer = CreateWBLayer(input, outlayer.n, id)
            ModuleNet.api_AddAssemblyLayer(outlayer.ptr, layer.ptr)
            outlayer.vecInput.Add(layer)
        Next
    End Sub

    ''' <summary>
    ''' Each data set list is read as Item(0) true for matrix data, Item(1) sample count, Item(2)
    ''' width and Item(3) the data. Counts and widths are checked against each other and against
    ''' inputSize and outputSize. Any previous optimizer objects are then freed and a new tree is
    ''' built over the nets from InitNet, so InitNet must succeed first.
    ''' </summary>
    Public Function InitOptimizer(trainX As List(Of Object), trainY As List(Of Object), testX As List(Of Object), testY As List(Of Object),
                                      ByRef comboxCFun_ As ComboBox, ByRef comboxReg_ As ComboBox) As Boolean
        If trainX.Count = 0 Or trainY.Count = 0 Then
            MessageBox.Show("请设置训练集")
            Return False
        End If
        If testX.Count = 0 Or testY.Count = 0 Then
            MessageBox.Show("请设置评估集")
            Return False
        End If
        If trainX.Item(1) <> trainY.Item(1) Then
            MessageBox.Show("训练集样本数不一致")
            Return False
        End If
        If testX.Item(1) <> testY.Item(1) Then
            MessageBox.Show("评估集样本数不一致")
            Return False
        End If
        If trainX.Item(2) <> testX.Item(2) Then
            MessageBox.Show("训练集与评估集输入样本维度不一致")
            Return False
        End If
        If trainY.Item(2) <> testY.Item(2) Then
            MessageBox.Show("训练集与评估集输出样本维度不一致")
            Return False
        End If
        If inputSize <> trainX.Item(2) Then
            MessageBox.Show("数据集输入维度与模型输入层维度不一致")
            Return False
        End If
        If outputSize <> trainY.Item(2) Then
            MessageBox.Show("数据集输出维度与模型输出层维度不一致")
            Return False
        End If
        ' Previous optimizer objects are freed before new ones replace them.
        If setOpt IsNot Nothing Then
            setOpt.Free()
            setOpt = Nothing
        End If
        If optSet IsNot Nothing Then
            optSet.Free()
            optSet = Nothing
        End If
        If optNet IsNot Nothing Then
            optNet.Free()
            optNet = Nothing
        End If
        setOpt = New OptNetSet_c
        ' Slots 0 to 3 are training input, training output, evaluation input and evaluation
        ' output.
        If trainX.Item(0) Then
            setOpt.SetDataByMatrix(trainX.Item(3), 0) '训练输入数据集
        Else
            setOpt.SetDataByClassData2d(trainX.Item(3), 0) '训练输入数据集
        End If
        If trainY.Item(0) Then
            setOpt.SetDataByMatrix(trainY.Item(3), 1) '训练输出数据集
        Else
            setOpt.SetDataByClassData2d(trainY.Item(3), 1) '训练输出数据集
        End If
        If testX.Item(0) Then
            setOpt.SetDataByMatrix(testX.Item(3), 2) '评估输入数据集
        Else
            setOpt.SetDataByClassData2d(testX.Item(3), 2) '评估输入数据集
        End If
        If testY.Item(0) Then
            setOpt.SetDataByMatrix(testY.Item(3), 3) '评估输出数据集
        Else
            setOpt.SetDataByClassData2d(testY.Item(3), 3) '评估输出数据集
        End If

        If type = ActionType_E.Net_E Then
            optNet = New OptNetAction_c
            ' Optimizer settings come from the network node's first child, while the layers came
            ' from its second.
            optNet.InitNetOpt(ptr.nodes.Item(0), comboxCFun_, comboxReg_)
            optNet.SetNetWork(net.net_)
            setOpt.SetRoot(optNet)
        Else
            optSet = New OptNetSetAction_c(type)
            InitSetOpt(comboxCFun_, comboxReg_)
            setOpt.SetRoot(optSet)
        End If
        setOpt.Init()
        Return setOpt.IsInit()
    End Function

    ''' <summary>
    ''' Mirrors CreateNetWork's recursion: each child gets an optimizer over its own net or a nested
    ''' set optimizer, added to this node's optSet in child order. optSet must be assigned before
    ''' the call.
    ''' </summary>
    Private Sub InitSetOpt(ByRef comboxCFun_ As ComboBox, ByRef comboxReg_ As ComboBox)
        For i = 0 To nodes.Count - 1
            If nodes(i).type = ActionType_E.Net_E Then
                nodes(i).optNet = New OptNetAction_c
                nodes(i).optNet.InitNetOpt(nodes(i).ptr.nodes(0), comboxCFun_, comboxReg_)
                nodes(i).optNet.SetNetWork(nodes(i).net.net_)
                optSet.AddOptNet(nodes(i).optNet)
            Else
                nodes(i).optSet = New OptNetSetAction_c(nodes(i).type)
                nodes(i).InitSetOpt(comboxCFun_, comboxReg_)
                optSet.AddOptNet(nodes(i).optSet)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Forwards the flag to the data holder and does nothing before InitOptimizer has run.
    ''' </summary>
    Public Sub SetPreDotValue(flag As Boolean)
        If setOpt IsNot Nothing Then
            setOpt.SetPreDotValue(flag)
        End If
    End Sub

End Class
