' Holds a computation graph of layers keyed by integer id, with id 0 as the input layer, plus the
' variable arrays those layers use, and runs forward and backward passes over it. Init walks back
' from the output layer to collect layers, renumbers vars, infers each layer's node count from its
' funType_ range, checks shapes, and sorts the layers into a run order. InitOpt then lays every
' non-fixed var out in one flat vector, so an optimizer can read and write values and gradients
' through the per-var delegating methods. GetError, CalDiff and CalFun load a sample row into the
' input layer and run vecRunNet_ in order; CalDiff also runs it in reverse for gradients.
' WriteData and ReadData store and restore the graph, and Clone copies it; all three restore links
' by id.
Imports System.IO

Partial Public Class CalNet
    ''' <summary>
    ''' Layers by id. Values are late-bound: ClassLGNet (netType_ 0, a single input_ and var_) or
    ''' ClassLGNet_Mul (netType_ 1, an input_ list). Each key must equal its layer's id_, because
    ''' ReadData and CloneFrom resolve links through id_.
    ''' </summary>
    Private mapNet_ As Dictionary(Of Integer, Object) = New Dictionary(Of Integer, Object)
    ''' <summary>
    ''' Vars keyed by their id_. InitVarFromeLayer refills this map on every Init.
    ''' </summary>
    Private mapVar_ As Dictionary(Of Integer, ClassLGNet_Var) = New Dictionary(Of Integer, ClassLGNet_Var)
    Private inputLayer_ As ClassLGNet
    ''' <summary>
    ''' The layer whose y_ is the net's result. Init rebuilds mapNet_ by walking back from it, so
    ''' layers it cannot reach are dropped.
    ''' </summary>
    Private outputLayer_ As Object

    ''' <summary>
    ''' Layers in dependency order. The input layer is never in it, because TryToInitRunSort marks
    ''' id 0 as done before sorting.
    ''' </summary>
    Private vecRunNet_ As ArrayList = New ArrayList

    ''' <summary>
    ''' Set by a successful Init, or copied in by ReadData and CloneFrom.
    ''' </summary>
    Private isInit_ As Boolean = False

    ''' <summary>
    ''' Non-fixed vars in the order InitOpt gave them offsets in the flat parameter vector. Only
    ''' InitOpt and CloneFrom fill it, so the optimizer methods do nothing before then.
    ''' </summary>
    Private optVar_ As ArrayList = New ArrayList

    ''' <summary>
    ''' With isRead False, builds the input layer as id 0 with funType_ 255, the marker GetLayer
    ''' uses to recognise an input. With True, both maps stay empty for ReadData or CloneFrom, which
    ''' add their own id 0 and whose Dictionary.Add would throw on a repeated key.
    ''' </summary>
    Public Sub New(ByVal isRead As Boolean)
        If Not isRead Then
            inputLayer_ = New ClassLGNet
            inputLayer_.id_ = 0
            inputLayer_.name_ = "inputLayer"
            inputLayer_.isInit_ = True
            inputLayer_.funType_ = 255
            mapNet_.Add(0, inputLayer_)
        End If
    End Sub
    ''' <summary>
    ''' Only the output layer is set. mapNet_ and inputLayer_ stay empty until Init walks back from
    ''' obj and finds a funType_ 255 layer.
    ''' </summary>
    Public Sub New(ByRef obj As Object)
        outputLayer_ = obj
    End Sub
    ''' <summary>
    ''' Needs inputLayer_ to exist. Layers sized from their input read this length during Init, so
    ''' set it before Init. n must not exceed the column count of the x matrices passed to GetError,
    ''' CalDiff or CalFun.
    ''' </summary>
    Public Sub SetInputSize(ByVal n As Integer)

        inputLayer_.y_ = New Double(n - 1) {}
        inputLayer_.dy_ = New Double(n - 1) {}
    End Sub
    ''' <summary>
    ''' Sizes propagate from inputs to consumers, so InitSize is retried over all layers until every
    ''' one is initialised. Each pass counts the already-initialised layers too. Example: with
    ''' mapNet_ order {0, B, A} where B takes A's size, pass one resolves 0 and A (2 layers), and
    ''' pass two resolves B (3 = Count), so the method returns True.
    ''' </summary>
    Public Function TryToInit(ByRef tip As String) As Boolean
        Dim resolved As Integer = 0
        Do
            Dim resolvedNow As Integer = 0
            For i As Integer = 0 To mapNet_.Count - 1
                If Me.InitSize(mapNet_.ElementAt(i).Value) Then
                    resolvedNow = resolvedNow + 1
                End If
            Next
            ' A pass that adds no layer means some size can never be inferred. The message names
            ' the key of the first layer that still fails.
            If resolvedNow <= resolved Then
                For i As Integer = 0 To mapNet_.Count - 1
                    If Not Me.InitSize(mapNet_.ElementAt(i).Value) Then
                        tip = "网络层[" & mapNet_.ElementAt(i).Key & "]无法正确初始化节点大小"
                        Return False
                    End If
                Next
                Return False
            End If
            resolved = resolvedNow
            If resolved = mapNet_.Count Then
                Return True
            End If
        Loop
    End Function
    ''' <summary>
    ''' Infers and applies one layer's node count from its funType_ range and its inputs or var. It
    ''' returns False while the needed input is not yet initialised, so TryToInit can retry the
    ''' layer later.
    ''' </summary>
    Public Function InitSize(ByVal obj As Object) As Boolean
        ' A node count set explicitly elsewhere takes precedence, and ResetSize is skipped for it.
        If obj.isSetNodeSize_ Then
            obj.isInit_ = True
            Return True
        End If
        If obj.isInit_ Then
            Return True
        End If
        ' The input layer keeps the length given by SetInputSize or ReadData.
        If obj.id_ = 0 Then
            obj.isInit_ = True
            Return True
        End If
        Dim size As Integer = 0
        ' The node count is the row count of var_.a_. For example, a 4×3 weight matrix gives 4
        ' nodes.
        Dim sizeFromVar As Func(Of Boolean) = Function()
                                            If obj.var_ Is Nothing Then
                                                Return False
                                            End If
                                            size = obj.var_.a_.GetLength(0)
                                            Return True
                                        End Function
        ' A length-1 input counts as a scalar, so the var decides the size instead. Examples:
        ' input of 5 gives 5; input of 1 with a var of 5 elements gives 5; an uninitialised input
        ' with a var of 5 gives 5. A var of 1 with no sized input decides nothing.
        Dim sizeLikeInput As Func(Of Boolean) = Function()
                                           If obj.input_ IsNot Nothing AndAlso obj.input_.isInit_ Then
                                               If obj.input_.y_.Length <> 1 Then
                                                   size = obj.input_.y_.Length
                                               ElseIf obj.var_ IsNot Nothing Then
                                                   size = obj.var_.a_.Length
                                               Else
                                                   Return False
                                               End If
                                           Else
                                               If obj.var_ Is Nothing Then
                                                   Return False
                                               End If
                                               If obj.var_.a_.Length = 1 Then
                                                   Return False
                                               End If
                                               size = obj.var_.a_.Length
                                           End If
                                           Return True
                                       End Function
        ' A length-1 x1 is treated as a scalar and x2 decides the size. Example: x1 of 1 and x2 of
        ' 5 gives 5; x1 of 3 gives 3 whatever x2 is. When both are scalars, the result is 1 only
        ' once x1 is initialised.
        Dim sizeFromTwoInputs As Func(Of Boolean) = Function()
                                            If obj.input_.Count = 0 Then
                                                Return False
                                            End If
                                            Dim x1 As Object = obj.input_.Item(0)
                                            If x1.isInit_ And x1.y_.Length <> 1 Then
                                                size = x1.y_.Length
                                            Else
                                                If obj.input_.Count = 1 Then
                                                    Return False
                                                End If
                                                Dim x2 As Object = obj.input_.Item(1)
                                                If x2.isInit_ Then
                                                    If x2.y_.Length = 1 Then
                                                        If x1.isInit_ = False Then
                                                            Return False
                                                        End If
                                                        size = 1
                                                    Else
                                                        size = x2.y_.Length
                                                    End If
                                                Else
                                                    Return False
                                                End If
                                            End If
                                            Return True
                                        End Function
        Dim sizeSameAsInput As Func(Of Boolean) = Function()
                                            If obj.input_ Is Nothing Then
                                                Return False
                                            End If
                                            If obj.input_.isInit_ Then
                                                size = obj.input_.y_.length
                                                Return True
                                            Else
                                                Return False
                                            End If
                                        End Function
        ' Only funType_ 200 is defined, and it concatenates its inputs: inputs of 3 and 4 give 7.
        ' Any other type of 200 or more returns False, so TryToInit fails for that layer.
        Dim sizeJoinInputs As Func(Of Boolean) = Function()
                                            If obj.input_.Count = 0 Then
                                                Return False
                                            End If
                                            For Each x As Object In obj.input_
                                                If x.isInit_ = False Then
                                                    Return False
                                                End If
                                            Next
                                            If obj.funType_ = 200 Then
                                                size = 0
                                                For Each x As Object In obj.input_
                                                    size = size + x.y_.length
                                                Next
                                                Return True
                                            Else
                                                Return False
                                            End If
                                        End Function
        ' Ranges: below 20 from the var's rows; 20–49 element-wise with the input or var; 50–79
        ' two inputs; 80–159 same as the input; 160–199 a single node; 200 and above joins all
        ' inputs.
        If obj.funType_ < 20 Then
            If Not sizeFromVar() Then
                Return False
            End If
        ElseIf obj.funType_ < 50 Then
            If Not sizeLikeInput() Then
                Return False
            End If
        ElseIf obj.funType_ < 80 Then
            If Not sizeFromTwoInputs() Then
                Return False
            End If
        ElseIf obj.funType_ < 160 Then
            If Not sizeSameAsInput() Then
                Return False
            End If
        ElseIf obj.funType_ < 200 Then
            size = 1
        ElseIf Not sizeJoinInputs() Then
            Return False
        End If
        ' isInit_ is set last, so later TryToInit passes count this layer and its consumers can
        ' read its y_ length.
        obj.ResetSize(size)
        obj.isInit_ = True
        Return True
    End Function
    ''' <summary>
    ''' name is the layer id as text, and CInt throws on non-numeric text. The lookup uses mapNet_,
    ''' so it only finds layers after Init, ReadData or the New(False) constructor has filled the
    ''' map. Id 0 is refused because the input layer cannot be the output.
    ''' </summary>
    Public Function SetOutPutLayer(ByVal name As String) As Boolean
        If Not Me.mapNet_.ContainsKey(CInt(name)) Then
            Return False
        End If
        Me.outputLayer_ = Me.mapNet_(CInt(name))
        If Me.outputLayer_.id_ = 0 Then
            Me.outputLayer_ = Nothing
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Repeated passes add each layer whose inputs are all done, giving a topological order. Layers
    ''' added earlier in a pass count for later ones in the same pass. Example: order {0, C(A,B),
    ''' A(0), B(A)} gives A then B in pass one, and C in pass two.
    ''' </summary>
    Public Function TryToInitRunSort() As Boolean
        Dim doneLayers As Dictionary(Of Integer, Boolean) = New Dictionary(Of Integer, Boolean)
        Me.vecRunNet_.Clear()
        doneLayers.Add(0, True)
        Do While doneLayers.Count <> Me.mapNet_.Count
            Dim count As Integer = doneLayers.Count
            For i As Integer = 0 To Me.mapNet_.Count - 1
                Dim obj As Object = Me.mapNet_.ElementAt(i).Value
                If Not doneLayers.ContainsKey(obj.id_) Then
                    If obj.netType_ = 0 Then
                        If doneLayers.ContainsKey(obj.input_.id_) Then
                            doneLayers.Add(obj.id_, True)
                            Me.vecRunNet_.Add(obj)
                        End If
                    ElseIf obj.netType_ = 1 Then
                        Dim flag As Boolean = True
                        For Each inLayer As Object In obj.input_
                            If Not doneLayers.ContainsKey(inLayer.id_) Then
                                flag = False
                                Exit For
                            End If
                        Next
                        If flag Then
                            doneLayers.Add(obj.id_, True)
                            Me.vecRunNet_.Add(obj)
                        End If
                    End If
                End If
            Next
            ' A pass with no progress means a cycle or an input outside mapNet_. The list is
            ' emptied so no partial order is left for RunFun.
            If doneLayers.Count = count Then
                Me.vecRunNet_.Clear()
                Return False
            End If
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Compares by id_, so a layer with the same id counts even if it is a different object.
    ''' </summary>
    Public Function CheckOutputIsInRunSort() As Boolean
        If Me.outputLayer_ Is Nothing Then
            Return False
        End If
        For i As Integer = 0 To Me.vecRunNet_.Count - 1
            If Me.vecRunNet_(i).id_ = Me.outputLayer_.id_ Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Writes, in this order: the init flag, layer records, var records, the output id, the run
    ''' order as ids, and a link table. ReadData reads the same order. Links come last, by id, so a
    ''' reader can create every object before wiring any of them.
    ''' </summary>
    Public Sub WriteData(ByRef fw As FileStream)
        WriteBoolean(isInit_, fw)
        WriteInteger(mapNet_.Count, fw)
        For i As Integer = 0 To mapNet_.Count - 1
            Net_WriteData(fw, mapNet_.ElementAt(i).Value)
        Next
        WriteInteger(mapVar_.Count, fw)
        Dim n As Object
        For j As Integer = 0 To mapVar_.Count - 1
            Dim value_ As ClassLGNet_Var = mapVar_.ElementAt(j).Value
            WriteInteger(value_.id_, fw)
            WriteInteger(value_.index_, fw)
            WriteString(value_.name_, fw)
            Write2D_Double(value_.a_, fw)
            Write2D_Double(value_.da_, fw)
            WriteBoolean(value_.isFixed_, fw)
        Next
        ' -1 stands for "no output layer". ReadData leaves outputLayer_ Nothing for it.
        If Me.outputLayer_ Is Nothing Then
            WriteInteger(-1, fw)
        Else
            WriteInteger(Me.outputLayer_.id_, fw)
        End If
        WriteInteger(Me.vecRunNet_.Count, fw)
        For k As Integer = 0 To Me.vecRunNet_.Count - 1
            WriteInteger(Me.vecRunNet_(k).id_, fw)
        Next
        ' Link table with one record per layer: the id, then either the input and var ids (-1 for
        ' none) or an input count followed by the ids.
        For m As Integer = 0 To Me.mapNet_.Count - 1
            Dim obj As Object = Me.mapNet_.ElementAt(m).Value
            WriteInteger(obj.id_, fw)
            If obj.netType_ = 0 Then
                If obj.input_ Is Nothing Then
                    WriteInteger(-1, fw)
                Else
                    WriteInteger(obj.input_.id_, fw)
                End If
                If obj.var_ Is Nothing Then
                    WriteInteger(-1, fw)
                Else
                    WriteInteger(obj.var_.id_, fw)
                End If
            ElseIf obj.netType_ = 1 Then
                WriteInteger(obj.input_.Count, fw)
                For n = 0 To obj.input_.Count - 1
                    If obj.input_.Item(n) Is Nothing Then
                        WriteInteger(-1, fw)
                    Else
                        WriteInteger(obj.input_.Item(n).id_, fw)
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' One generator, seeded from Environment.TickCount, is shared by all vars, so each var draws
    ''' different numbers. Two calls made while TickCount holds the same value produce identical
    ''' values.
    ''' </summary>
    Public Sub RandValue(ByVal min As Double, ByVal max As Double)
        Dim r As Random = New Random(Environment.TickCount)
        For Each item In mapVar_
            item.Value.RandValue(min, max, r)
        Next
    End Sub
    ''' <summary>
    ''' Call this on an instance built with New(True) whose maps are still empty: Dictionary.Add
    ''' throws on an id already present. Objects are created first and links resolved afterwards,
    ''' because a record may refer to an id that appears later in the stream.
    ''' </summary>
    Public Sub ReadData(ByRef fr As FileStream)

        Dim tempNet As Dictionary(Of Integer, Object) = New Dictionary(Of Integer, Object)
        Dim tempVar As Dictionary(Of Integer, Object) = New Dictionary(Of Integer, Object)

        Me.isInit_ = (fr.ReadByte() <> 0)
        Dim num As Integer = ModuleFun.ReadInteger(fr)
        For i As Integer = 1 To num
            ' The leading type byte chooses the class, so every layer record written by
            ' Net_WriteData must start with it.
            Dim netType As Byte = CByte(fr.ReadByte())
            Dim obj As Object = Nothing
            Select Case netType
                Case 0
                    obj = New ClassLGNet
                    Exit Select
                Case 1
                    obj = New ClassLGNet_Mul
                    Exit Select
            End Select
            Net_ReadData(fr, obj)
            tempNet.Add(obj.id_, obj)
            Me.mapNet_.Add(obj.id_, obj)
        Next

        num = ReadInteger(fr)
        For i As Integer = 1 To num
            Dim newVar As ClassLGNet_Var = New ClassLGNet_Var
            newVar.id_ = ReadInteger(fr)
            newVar.index_ = ReadInteger(fr)
            newVar.name_ = ReadString(fr)
            newVar.a_ = Read2D_Double(fr)
            newVar.da_ = Read2D_Double(fr)
            newVar.isFixed_ = (fr.ReadByte() <> 0)
            Me.mapVar_.Add(newVar.id_, newVar)
            tempVar.Add(newVar.id_, newVar)
        Next

        num = ReadInteger(fr)
        If num <> -1 AndAlso tempNet.ContainsKey(num) Then
            Me.outputLayer_ = tempNet(num)
        End If

        num = ReadInteger(fr)
        For i As Integer = 1 To num
            Dim id As Integer = ReadInteger(fr)
            ' Run-order ids with no matching layer are skipped rather than failing.
            If tempNet.ContainsKey(id) Then
                Me.vecRunNet_.Add(tempNet(id))
            End If
        Next

        ' One link record per layer, in any order. An id not found in tempNet or tempVar makes the
        ' lookup throw KeyNotFoundException.
        For i As Integer = 1 To Me.mapNet_.Count
            Dim id As Integer = ReadInteger(fr)
            Dim layer As Object = tempNet(id)
            If layer.netType_ = 0 Then
                id = ReadInteger(fr)
                If id <> -1 Then
                    layer.input_ = tempNet(id)
                End If
                id = ReadInteger(fr)
                If id <> -1 Then
                    layer.var_ = tempVar(id)
                End If
            ElseIf layer.netType_ = 1 Then
                num = ReadInteger(fr)
                For j As Integer = 1 To num
                    id = ReadInteger(fr)
                    If id <> -1 Then
                        layer.input_.Add(tempNet(id))
                    End If
                Next
            End If
        Next

        If tempNet.ContainsKey(0) Then
            Me.inputLayer_ = tempNet(0)
        End If
        ' Net_InitFun runs only once every input_ and var_ link is in place.
        For i As Integer = 0 To Me.mapNet_.Count - 1
            Dim layer As Object = Me.mapNet_.ElementAt(i).Value
            Net_InitFun(layer)
        Next
    End Sub
    ''' <summary>
    ''' Var ids are renumbered 0..n-1 in layer order. A var shared by several layers is registered
    ''' once, because after its first renumbering it is already a value. Only netType_ 0 layers
    ''' carry a var.
    ''' </summary>
    Private Sub InitVarFromeLayer()
        ' Clearing first drops vars that no reachable layer still uses.
        Me.mapVar_.Clear()
        For Each current As KeyValuePair(Of Integer, Object) In Me.mapNet_
            Dim value As Object = current.Value
            If value.netType_ = 0 AndAlso value.var_ IsNot Nothing AndAlso (Not Me.mapVar_.ContainsValue(value.var_)) Then
                value.var_.id_ = Me.mapVar_.Count
                Me.mapVar_.Add(value.var_.id_, value.var_)
            End If
        Next
    End Sub
    ''' <summary>
    ''' obj is enumerated as key/value pairs whose values carry id_. The result is the smallest id
    ''' of 1 or more not in use: ids {0, 1, 2, 4} give 3. A repeated id_ makes usedIds.Add throw.
    ''' </summary>
    Private Function GetAvailableID(ByRef obj As Object) As Integer
        Dim usedIds As Dictionary(Of Integer, Boolean) = New Dictionary(Of Integer, Boolean)
        For Each current As Object In obj
            usedIds.Add(current.Value.id_, True)
        Next
        Dim num As Integer = 1
        Do While usedIds.ContainsKey(num)
            num = num + 1
        Loop
        Return num
    End Function
    ''' <summary>
    ''' Checks every non-input layer's shapes against its funType_ rule after sizing, and reports
    ''' the first mismatch in tip with the layer's name. The lambdas' parameter types require layers
    ''' of 50–79 and of 200 or more to be ClassLGNet_Mul and all others ClassLGNet, or the
    ''' late-bound call fails with a cast error.
    ''' </summary>
    Private Function CheckInput(ByRef tip As String) As Boolean
        ' Matrix-product rule: W's rows equal this layer's nodes, and W's element count equals
        ' input nodes × layer nodes. Input 3 with 4 nodes needs 12 elements.
        Dim func0 As Func(Of ClassLGNet, String) = Function(obj As ClassLGNet)
                                                       If obj.input_ Is Nothing Then
                                                           Return "输入层x未设置"
                                                       ElseIf obj.input_.isInit_ = False Then
                                                           Return "输入层x未正确初始化"
                                                       ElseIf obj.var_ Is Nothing Then
                                                           Return "变量W未设置"
                                                       ElseIf obj.var_.a_.GetLength(0) <> obj.y_.Length Then
                                                           Return "变量W的行数与本层节点数不一致"
                                                       ElseIf obj.input_.y_.length * obj.y_.Length <> obj.var_.a_.Length Then
                                                           Return "变量W的列数与输入层x的节点数不一致"
                                                       Else
                                                           Return ""
                                                       End If
                                                   End Function
        ' Element-wise rule: a must be a single column. For a scalar input, a's length must equal
        ' the node count. Otherwise the input must match the node count, and a must be a scalar or
        ' the same length as the input.
        Dim func As Func(Of ClassLGNet, String) = Function(obj As ClassLGNet)
                                                      If obj.input_ Is Nothing Then
                                                          Return "输入层x未设置"
                                                      ElseIf obj.input_.isInit_ = False Then
                                                          Return "输入层x未正确初始化"
                                                      ElseIf obj.var_ Is Nothing Then
                                                          Return "变量a未设置"
                                                      ElseIf obj.var_.a_.GetLength(0) <> obj.var_.a_.Length Then
                                                          Return "变量a的列数必须为1"
                                                      Else
                                                          If obj.input_.y_.length = 1 Then
                                                              If obj.var_.a_.Length <> obj.y_.Length Then
                                                                  Return "变量a的大小与本层节点数不一致"
                                                              End If
                                                          ElseIf obj.input_.y_.length <> obj.y_.Length Then
                                                              Return "输入层x的大小与本层节点数不一致"
                                                          ElseIf obj.var_.a_.Length <> 1 AndAlso obj.var_.a_.Length <> obj.input_.y_.Length Then
                                                              Return "输入层x的大小与变量a的大小不一致"
                                                          End If
                                                          Return ""
                                                      End If
                                                  End Function
        ' Exactly two inputs. A scalar x1 requires x2 to match the node count; otherwise x1 must
        ' match it, and x2 must be a scalar or x1's length.
        Dim func2 As Func(Of ClassLGNet_Mul, String) = Function(obj As ClassLGNet_Mul)
                                                           If obj.input_.Count <> 2 Then
                                                               Return "输入层变量必须为2个"
                                                           End If
                                                           Dim x1 As Object = obj.input_(0)
                                                           Dim x2 As Object = obj.input_(1)
                                                           If x1.isInit_ = False Then
                                                               Return "输入层x1未正确初始化"
                                                           ElseIf x2.isInit_ = False Then
                                                               Return "输入层x2未正确初始化"
                                                           Else
                                                               If x1.y_.Length = 1 Then
                                                                   If x2.y_.Length <> obj.y_.Length Then
                                                                       Return "输入层x2的大小与本层节点数不一致"
                                                                   End If
                                                               ElseIf x1.y_.Length <> obj.y_.Length Then
                                                                   Return "输入层x1的大小与本层节点数不一致"
                                                               ElseIf x2.y_.Length <> 1 AndAlso x2.y_.Length <> x1.y_.Length Then
                                                                   Return "输入层x1与x2的大小不一致"
                                                               End If
                                                               Return ""
                                                           End If
                                                       End Function
        ' The input and this layer must have the same length.
        Dim func3 As Func(Of ClassLGNet, String) = Function(obj As ClassLGNet)
                                                       If obj.input_ Is Nothing Then
                                                           Return "输入层x未设置"
                                                       ElseIf obj.input_.isInit_ = False Then
                                                           Return "输入层x未正确初始化"
                                                       ElseIf obj.input_.y_.length <> obj.y_.Length Then
                                                           Return "输入层x的大小与本层节点数不一致"
                                                       Else
                                                           Return ""
                                                       End If
                                                   End Function
        ' Single-node layers only need an input to be set.
        Dim func4 As Func(Of ClassLGNet, String) = Function(obj As ClassLGNet)
                                                       If obj.input_ Is Nothing Then
                                                           Return "输入层x未设置"
                                                       Else
                                                           Return ""
                                                       End If
                                                   End Function
        ' Join layers need at least one input, and all of them initialised. The length is not
        ' checked again, since InitSize set it to the sum.
        Dim func5 As Func(Of ClassLGNet_Mul, String) = Function(obj As ClassLGNet_Mul)
                                                           If obj.input_.Count = 0 Then
                                                               Return "输入层xi未设置"
                                                           End If
                                                           For Each x As Object In obj.input_
                                                               If x.isInit_ = False Then
                                                                   Return "输入层" + x.name_ + "没有初始化"
                                                               End If
                                                           Next
                                                           Return ""
                                                       End Function
        tip = ""
        For Each item In Me.mapNet_
            Dim value As Object = item.Value
            If value.id_ <> 0 Then
                If value.funType_ < 20 Then
                    tip = func0(value)
                ElseIf value.funType_ < 50 Then
                    tip = func(value)
                ElseIf value.funType_ < 80 Then
                    tip = func2(value)
                ElseIf value.funType_ < 160 Then
                    tip = func3(value)
                ElseIf value.funType_ < 200 Then
                    tip = func4(value)
                Else
                    tip = func5(value)
                End If
                If tip <> "" Then
                    ' The check stops at the first failing layer and returns False.
                    tip = "网络层[" + value.name_ + "]" + tip
                    Return False
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Registers p and, recursively, everything feeding it. The ContainsValue check stops layers
    ''' shared by several consumers from being added twice, and stops cycles from recursing forever.
    ''' Ids are reassigned on each walk.
    ''' </summary>
    Private Sub GetLayer(ByRef p As Object)
        If Me.mapNet_.ContainsValue(p) Then
            Return
        End If
        If p.funType_ = 255 Then
            p.id_ = 0
            Me.mapNet_.Add(0, p)
            Me.inputLayer_ = p
        Else
            ' Count + 1 is always above every id assigned so far, since the input takes 0 and uses
            ' up one count. Walk output → A → input → B gives ids 1, 2, 0, 4.
            p.id_ = Me.mapNet_.Count + 1
            Me.mapNet_.Add(p.id_, p)
            If p.netType_ = 0 Then
                Me.GetLayer(p.input_)
            ElseIf p.netType_ = 1 Then
                For Each inLayer As Object In p.input_
                    Me.GetLayer(inLayer)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' inputLayer_ is cleared so Init can tell whether the walk reached a funType_ 255 layer.
    ''' </summary>
    Private Sub GetLayerFromOutLayer()
        Me.mapNet_.Clear()
        Me.vecRunNet_.Clear()
        If Me.outputLayer_ Is Nothing Then
            Return
        End If
        Me.inputLayer_ = Nothing
        Me.GetLayer(Me.outputLayer_)
    End Sub
    ''' <summary>
    ''' Returns "" on success, otherwise a message. The order matters: vars are renumbered before
    ''' sizing, CheckInput compares the sizes TryToInit set, and the run order is built last.
    ''' isInit_ is set only if every step succeeds.
    ''' </summary>
    Public Function Init() As String
        Dim text As String = ""
        If Me.outputLayer_ Is Nothing Then
            Return "没有设置输出层"
        End If
        Me.GetLayerFromOutLayer()
        If Me.inputLayer_ Is Nothing Then
            Return "网络连接层不完整,不存在输入层"
        End If
        Me.InitVarFromeLayer()
        If Not Me.TryToInit(text) Then
            Return text
        End If
        If Not Me.CheckInput(text) Then
            Return text
        End If
        For Each current As KeyValuePair(Of Integer, Object) In Me.mapNet_
            Dim value As Object = current.Value
            Net_InitFun(value)
        Next
        If Not Me.TryToInitRunSort() Then
            Return "无法推理出计算顺序"
        End If
        Me.isInit_ = True
        Return ""
    End Function
    Public Function IsInit() As Boolean
        Return Me.isInit_
    End Function
    ''' <summary>
    ''' Gives each free var an offset into one flat vector and returns its total length, or -1 if
    ''' Init fails. Example: free vars of 12 and 4 elements get index_ 0 and 12, and 16 is returned.
    ''' </summary>
    Public Function InitOpt() As Integer
        If Not Me.isInit_ Then
            Me.Init()
            If Not Me.isInit_ Then
                Return -1
            End If
        End If
        Dim num As Integer = 0
        Me.optVar_.Clear()
        For i As Integer = 0 To Me.mapVar_.Count - 1
            Dim value As ClassLGNet_Var = Me.mapVar_.ElementAt(i).Value
            If Not value.isFixed_ Then
                value.index_ = num
                Me.optVar_.Add(value)
                num = num + value.a_.Length
            End If
        Next
        Return num
    End Function
    ''' <summary>
    ''' x is the flat vector sized by InitOpt. Each var in optVar_ is handled in turn, so InitOpt
    ''' must have run first.
    ''' </summary>
    Public Sub GetOptVar(ByRef x As Double())
        For Each current As ClassLGNet_Var In Me.optVar_
            current.GetVar(x)
        Next
    End Sub
    ''' <summary>
    ''' Recounts the vector length from optVar_. It matches InitOpt's result unless isFixed_ changed
    ''' since then, in which case the offsets no longer agree.
    ''' </summary>
    Public Function GetOptSize() As Integer
        Dim num As Integer = 0
        For Each optItem As ClassLGNet_Var In Me.optVar_
            If Not optItem.isFixed_ Then
                num = num + optItem.a_.Length
            End If
        Next
        Return num
    End Function
    Public Sub SubDx(ByRef dx As Double())
        For Each current As ClassLGNet_Var In Me.optVar_
            current.SubDx(dx)
        Next
    End Sub
    Public Sub AddDx(ByRef dx As Double())
        For Each current As ClassLGNet_Var In Me.optVar_
            current.AddDx(dx)
        Next
    End Sub
    ''' <summary>
    ''' Runs over mapVar_, not optVar_, so fixed vars have their gradients cleared as well.
    ''' </summary>
    Public Sub SetOptDxZero()
        For Each current As KeyValuePair(Of Integer, ClassLGNet_Var) In Me.mapVar_
            current.Value.SetDxZero()
        Next
    End Sub
    Public Sub GetOptDx(ByRef dx As Double())
        For Each current As ClassLGNet_Var In Me.optVar_
            current.GetDx(dx)
        Next
    End Sub
    Public Sub SetOptVar(ByRef x As Double())
        For Each current As ClassLGNet_Var In Me.optVar_
            current.SetVar(x)
        Next
    End Sub
    ''' <summary>
    ''' The same scalar is passed to every var in optVar_.
    ''' </summary>
    Public Sub SetOptVar(ByVal x As Double)
        For Each current As ClassLGNet_Var In Me.optVar_
            current.SetVar(x)
        Next
    End Sub
    ''' <summary>
    ''' Loads row k of x, runs the forward pass, and returns the sum of squared differences from row
    ''' k of y. Output (1, 2) against target (0, 4) gives 1 + 4 = 5.
    ''' </summary>
    Public Function GetError(ByRef x As Double(,), ByRef y As Double(,), ByVal k As Integer) As Double
        For i As Integer = 0 To Me.inputLayer_.y_.Length - 1
            Me.inputLayer_.y_(i) = x(k, i)
        Next
        Me.RunFun()
        ' The total is kept in a String: each + converts it to Double and back, and Return
        ' converts the final text to Double.
        Dim text As String = 0
        Dim num As Double = 0
        For j As Integer = 0 To Me.outputLayer_.y_.Length - 1
            num = Me.outputLayer_.y_(j) - y(k, j)
            text += num * num
        Next
        Return text
    End Function
    ''' <summary>
    ''' Every layer's dy_ is zeroed first, so nothing left from an earlier sample remains when
    ''' RunDiff runs. Var gradients are not cleared here; SetOptDxZero does that.
    ''' </summary>
    Public Sub CalDiff(ByRef x As Double(,), ByRef y As Double(,), ByVal k As Integer)
        For Each item In Me.mapNet_
            Dim value As Object = item.Value
            For i As Integer = 0 To value.y_.Length - 1
                value.dy_(i) = 0
            Next
        Next
        For i As Integer = 0 To Me.inputLayer_.y_.Length - 1
            Me.inputLayer_.y_(i) = x(k, i)
        Next
        Me.RunFun()
        For i As Integer = 0 To Me.outputLayer_.y_.Length - 1
            ' The seed y − target is the gradient of half the squared error that GetError sums.
            Me.outputLayer_.dy_(i) = Me.outputLayer_.y_(i) - y(k, i)
        Next
        Me.RunDiff()
    End Sub
    ''' <summary>
    ''' Forward pass for every row of x. y must already be allocated with at least x's row count and
    ''' the output length as columns.
    ''' </summary>
    Public Sub CalFun(ByRef x As Double(,), ByRef y As Double(,))
        Dim lastRow As Integer = x.GetLength(0) - 1
        Dim lastIn As Integer = Me.inputLayer_.y_.Length - 1
        Dim lastOut As Integer = Me.outputLayer_.y_.Length - 1
        For i As Integer = 0 To lastRow
            For j As Integer = 0 To lastIn
                Me.inputLayer_.y_(j) = x(i, j)
            Next
            For Each obj As Object In Me.vecRunNet_
                obj.Fun()
            Next
            For k As Integer = 0 To lastOut
                y(i, k) = Me.outputLayer_.y_(k)
            Next
        Next
    End Sub
    ''' <summary>
    ''' New(True) gives an empty net, so CloneFrom can add id 0 without a repeated key.
    ''' </summary>
    Public Function Clone() As CalNet
        Dim newNet As CalNet = New CalNet(True)
        newNet.CloneFrom(Me.mapNet_, Me.mapVar_, Me.outputLayer_, Me.isInit_, Me.vecRunNet_, Me.optVar_)
        Return newNet
    End Function
    ''' <summary>
    ''' Fills this empty net with copies of the given layers and vars, each with its own arrays.
    ''' Links are rebuilt by id as ReadData does, so the copy shares no layer or var with the
    ''' source.
    ''' </summary>
    Public Sub CloneFrom(ByRef mapNet As Dictionary(Of Integer, Object), ByRef mapVar As Dictionary(Of Integer, ClassLGNet_Var), ByRef outputLayer As Object, ByVal isInit As Boolean, ByRef vecRunNet As ArrayList, ByRef optVar As ArrayList)
        ' Vars are cloned first, so the layer pass can look them up by id.
        For Each kv As KeyValuePair(Of Integer, ClassLGNet_Var) In mapVar
            Me.mapVar_.Add(kv.Key, kv.Value.Clone())
        Next
        For Each kv As KeyValuePair(Of Integer, Object) In mapNet
            Me.mapNet_.Add(kv.Key, kv.Value.Clone())
        Next
        ' A second pass after all clones exist, because an input may have a higher id than the
        ' layer that uses it.
        For Each kv As KeyValuePair(Of Integer, Object) In mapNet
            Dim src As Object = kv.Value
            Dim dst As Object = Me.mapNet_(kv.Key)
            If src.netType_ = 1 Then
                For Each x As Object In src.input_
                    dst.input_.Add(Me.mapNet_(x.id_))
                Next
            Else
                If src.input_ IsNot Nothing Then dst.input_ = Me.mapNet_(src.input_.id_)
                ' var_ may be a single ClassLGNet_Var or a collection of them, and each form is
                ' remapped by id.
                If TypeOf src.var_ Is ClassLGNet_Var Then
                    dst.var_ = Me.mapVar_(src.var_.id_)
                ElseIf src.var_ IsNot Nothing Then
                    For Each v As ClassLGNet_Var In src.var_
                        dst.var_.Add(Me.mapVar_(v.id_))
                    Next
                End If
            End If
        Next
        ' The input, output, run order and optVar_ are all remapped by id_, so they point into the
        ' new graph.
        If Me.mapNet_.ContainsKey(0) Then Me.inputLayer_ = Me.mapNet_(0)
        If outputLayer IsNot Nothing Then Me.outputLayer_ = Me.mapNet_(outputLayer.id_)
        Me.isInit_ = isInit
        For Each x As Object In vecRunNet
            Me.vecRunNet_.Add(Me.mapNet_(x.id_))
        Next
        For Each v As ClassLGNet_Var In optVar
            Me.optVar_.Add(Me.mapVar_(v.id_))
        Next
    End Sub
    ''' <summary>
    ''' -1 means no input layer is set.
    ''' </summary>
    Public Function GetInputSize() As Integer
        If Me.inputLayer_ Is Nothing Then
            Return -1
        End If
        Return Me.inputLayer_.y_.Length
    End Function
    ''' <summary>
    ''' -1 means no output layer is set.
    ''' </summary>
    Public Function GetOutputSize() As Integer
        If Me.outputLayer_ Is Nothing Then
            Return -1
        End If
        Return Me.outputLayer_.y_.Length
    End Function
    ''' <summary>
    ''' The input layer is not in vecRunNet_, so its y_ must be filled before this runs.
    ''' </summary>
    Public Sub RunFun()
        For Each obj As Object In Me.vecRunNet_
            obj.Fun()
        Next
    End Sub
    ''' <summary>
    ''' Reverse order runs each layer's Diff after every layer that consumes it has run its own.
    ''' </summary>
    Public Sub RunDiff()
        For i As Integer = Me.vecRunNet_.Count - 1 To 0 Step -1
            Me.vecRunNet_(i).Diff()
        Next
    End Sub
End Class
