' Wraps native neural-network objects (variables, layers, networks and action containers) and
' saves and loads them as a binary stream. Each managed object keeps an IntPtr to its native
' counterpart and mirrors that object's links, so saving walks those links and loading rebuilds
' both graphs through the api_ and action_ calls. A network is saved by walking back from its
' output layer, numbering variables from 1 and layers from 0, and writing variables before layers.
' Loading reads in the same order: variables into a map, then empty layers, then each layer's
' record, then native wiring and initialisation. Action classes nest networks in a tree, and each
' child is preceded by a flag that tells the reader which class to build.
Imports System.IO
Imports System.Security

''' <summary>
''' Managed record for one native m×n variable matrix; ptr is the native handle holding the numbers,
''' and id is assigned only while a network is being written.
''' </summary>
Public Class NetVar_c
    Public id As Integer = 0
    Public name As String = ""
    Public fixed As Boolean = False
    Public m As Integer = 1
    Public n As Integer = 0
    Public ptr As IntPtr = IntPtr.Zero
    Public Sub WriteData(ByRef fw As FileStream)
        ' fixed is stored as one byte, and ReadData reads any nonzero byte back as True.
        fw.WriteByte(CByte(fixed))
        WriteString(name, fw)
        Dim value(0, 0) As Double
        ' m and n must match the native variable's shape, because only the first element is passed
        ' by reference as the start of the buffer.
        ReDim value(m - 1, n - 1)
        api_GetNetVarValue(ptr, value(0, 0))
        Write2D_Double(value, fw)
    End Sub
    Public Sub ReadData(ByRef fr As FileStream)
        fixed = fr.ReadByte()
        name = ReadString(fr)
        Dim value(,) As Double = Read2D_Double(fr)
        m = value.GetLength(0)
        ' The column count comes from the total, e.g. a 3×4 array has Length 12, so n = 12 \ 3 =
        ' 4.
        n = value.Length \ m
        ' Each read creates a fresh native variable of the read shape and copies the values in, in
        ' the row-by-row order .NET uses for 2D arrays.
        ptr = api_CreateNetVar(m, n)
        api_SetNetVarValue(ptr, value(0, 0))
    End Sub
End Class
''' <summary>
''' Managed mirror of one native layer: its links to variables (var, var2, vecVar) and input layers
''' (input1, input2, vecInput), plus n values held natively; id is its index in the layer list while
''' saving or loading.
''' </summary>
Public Class NetLayer_c
    Public id As Integer = 0
    Public name As String = ""
    Public funType As LayerFunType_E = LayerFunType_E.Nothing_E
    Public funName As String = ""
    Public var As NetVar_c = Nothing
    Public var2 As NetVar_c = Nothing
    Public input1 As NetLayer_c = Nothing
    Public input2 As NetLayer_c = Nothing
    Public vecInput As New List(Of NetLayer_c)
    Public n As Integer = 0
    Public startIndex As Integer = 1
    Public ptr As IntPtr = IntPtr.Zero
    Public vecVar As New List(Of NetVar_c)
    Public windowRow As Integer = 0
    Public windowCol As Integer = 0
    Public inputRow As Integer = 0
    Public inputCol As Integer = 0
    Public intervalRow As Integer = 1
    Public intervalCol As Integer = 1
    Public Sub WriteData(ByRef fw As FileStream)
        fw.WriteByte(CByte(funType))
        WriteString(name, fw)
        WriteString(funName, fw)
        ' Each single reference is written as an id, with 0 standing for no reference; ReadData
        ' skips any zero id.
        If var IsNot Nothing Then
            WriteInteger(var.id, fw)
        Else
            WriteInteger(0, fw)
        End If
        If var2 IsNot Nothing Then
            WriteInteger(var2.id, fw)
        Else
            WriteInteger(0, fw)
        End If
        If input1 IsNot Nothing Then
            WriteInteger(input1.id, fw)
        Else
            WriteInteger(0, fw)
        End If
        If input2 IsNot Nothing Then
            WriteInteger(input2.id, fw)
        Else
            WriteInteger(0, fw)
        End If

        ' Lists are written as a count followed by that many ids, with no zero placeholders.
        WriteInteger(vecInput.Count, fw)
        For i = 0 To vecInput.Count - 1
            WriteInteger(vecInput(i).id, fw)
        Next
        WriteInteger(vecVar.Count, fw)
        For i = 0 To vecVar.Count - 1
            WriteInteger(vecVar(i).id, fw)
        Next
        Dim val() As Double
        ReDim val(0)
        ' n must equal the native layer's value count, since the buffer is sized from it and only
        ' its first element is handed over.
        ReDim val(n - 1)
        api_GetNetLayerValue(ptr, val(0))
        Write1D_Double(val, fw)
    End Sub
    ''' <summary>
    ''' vecLayer must already hold a constructed layer at every index a record can name, so
    ''' references to later layers resolve; mapVar is keyed by the 1-based variable ids. Native
    ''' links are made afterwards by NetWork_c.ReadData.
    ''' </summary>
    Public Sub ReadData(ByRef fr As FileStream, ByRef vecLayer As List(Of NetLayer_c), ByRef mapVar As Dictionary(Of Integer, NetVar_c))
        funType = fr.ReadByte()
        name = ReadString(fr)
        funName = ReadString(fr)

        ' Nonzero ids are looked up directly, so an id missing from mapVar or outside vecLayer
        ' throws.
        Dim id As Integer = ReadInteger(fr)
        If id Then
            var = mapVar(id)
        End If
        id = ReadInteger(fr)
        If id Then
            var2 = mapVar(id)
        End If
        id = ReadInteger(fr)
        If id Then
            ' Layer ids are list indices, not map keys.
            input1 = vecLayer(id)
        End If
        id = ReadInteger(fr)
        If id Then
            input2 = vecLayer(id)
        End If

        Dim c As Integer = ReadInteger(fr)
        For i = 1 To c
            id = ReadInteger(fr)
            vecInput.Add(vecLayer(id))
        Next
        c = ReadInteger(fr)
        For i = 1 To c
            id = ReadInteger(fr)
            vecVar.Add(mapVar(id))
        Next
        Dim val() As Double
        val = Read1D_Double(fr)
        n = val.Length

        ' The native layer kind comes from funName via NetGetFunType2; the funType byte read above
        ' is not passed here.
        ptr = api_CreateNetLayer(n, NetGetFunType2(funName))
        api_SetNetLayerValue(ptr, val(0))
    End Sub

End Class
''' <summary>
''' Owns a native network handle plus the input and output layers that define it; isInit records
''' whether native initialisation reported success.
''' </summary>
Public Class NetWork_c
    Public inputLayer As NetLayer_c = Nothing
    Public outputLayer As NetLayer_c = Nothing
    Public isInit As Boolean = False
    Public ptr As IntPtr = IntPtr.Zero
    Public Sub New()

    End Sub

    Public Sub New(h As IntPtr)
        ptr = h
    End Sub

    Public Sub WriteData(ByRef fw As FileStream)
        ' An uninitialised or empty network is written as a single 0 byte, which ReadData treats
        ' as nothing to load.
        If inputLayer Is Nothing Or ptr = IntPtr.Zero Or isInit = False Then
            fw.WriteByte(0)
            Exit Sub
        End If
        fw.WriteByte(1)
        Dim setLayer As New HashSet(Of NetLayer_c)
        Dim setVar As New HashSet(Of NetVar_c)
        Dim vecLayer As New List(Of NetLayer_c)
        ' Breadth-first walk backwards from the output layer through every input link; the set
        ' stops a shared layer being queued twice, and list order becomes the layer ids, so the
        ' output layer gets id 0.
        vecLayer.Add(outputLayer)
        setLayer.Add(outputLayer)
        Dim i As Integer = 0
        While i < vecLayer.Count
            Dim iL As NetLayer_c = vecLayer(i)
            If Not iL.input1 Is Nothing Then
                If Not setLayer.Contains(iL.input1) Then
                    setLayer.Add(iL.input1)
                    vecLayer.Add(iL.input1)
                End If
            End If
            If Not iL.input2 Is Nothing Then
                If Not setLayer.Contains(iL.input2) Then
                    setLayer.Add(iL.input2)
                    vecLayer.Add(iL.input2)
                End If
            End If
            For Each iL2 In iL.vecInput
                If Not setLayer.Contains(iL2) Then
                    setLayer.Add(iL2)
                    vecLayer.Add(iL2)
                End If
            Next

            ' Variables are collected from each visited layer but not walked further, since they
            ' hold no links.
            If Not iL.var Is Nothing Then
                If Not setVar.Contains(iL.var) Then
                    setVar.Add(iL.var)
                End If
            End If
            If Not iL.var2 Is Nothing Then
                If Not setVar.Contains(iL.var2) Then
                    setVar.Add(iL.var2)
                End If
            End If
            For Each iL2 In iL.vecVar
                If Not setVar.Contains(iL2) Then
                    setVar.Add(iL2)
                End If
            Next
            i += 1
        End While
        WriteInteger(setVar.Count, fw)
        i = 1
        ' Variables are numbered from 1 in set enumeration order, and the id is written after each
        ' variable's data; ReadData keys its map by that trailing value.
        For Each iL In setVar
            iL.id = i
            iL.WriteData(fw)
            WriteInteger(iL.id, fw)
            i += 1
        Next
        WriteInteger(vecLayer.Count, fw)
        ' Every layer id is assigned before any layer is written, because a layer record names
        ' other layers by id, including later ones.
        i = 0
        For Each iL In vecLayer
            iL.id = i
            i += 1
        Next
        For Each v In vecLayer
            v.WriteData(fw)
        Next
        ' The last two integers give the input and output layers as indices into the layer list.
        WriteInteger(inputLayer.id, fw)
        WriteInteger(outputLayer.id, fw)

    End Sub
    Public Sub ReadData(ByRef fr As FileStream)
        If fr.ReadByte() Then
            Dim mapVar As New Dictionary(Of Integer, NetVar_c)
            Dim c As Integer = ReadInteger(fr)
            For i = 1 To c
                Dim v As New NetVar_c
                v.ReadData(fr)
                Dim id As Integer = ReadInteger(fr)
                mapVar.Add(id, v)
            Next
            Dim vecLayer As New List(Of NetLayer_c)
            ' s is the last index, e.g. a stored count of 5 gives s = 4 and layers 0 to 4.
            Dim s As Integer = ReadInteger(fr) - 1
            For i = 0 To s
                ' Empty layers are created first so a record can point to a layer not yet read.
                vecLayer.Add(New NetLayer_c)
            Next
            For i = 0 To s
                vecLayer(i).ReadData(fr, vecLayer, mapVar)
            Next

            ' Native wiring waits until every layer has its native handle, since links may point
            ' anywhere in the list.
            For Each iL In vecLayer
                If iL.var IsNot Nothing Then
                    api_SetVarToNetLayer(iL.ptr, iL.var.ptr)
                End If
                If iL.var2 IsNot Nothing Then
                    api_SetVar2ToNetLayer(iL.ptr, iL.var2.ptr)
                End If
                If iL.input1 IsNot Nothing Then
                    api_SetInput1ToNetLayer(iL.ptr, iL.input1.ptr)
                End If
                If iL.input2 IsNot Nothing Then
                    api_SetInput2ToNetLayer(iL.ptr, iL.input2.ptr)
                End If
                For Each iL2 In iL.vecInput
                    api_AddAssemblyLayer(iL.ptr, iL2.ptr)
                Next
                For Each iL2 In iL.vecVar
                    api_AddVarToNetLayer(iL.ptr, iL2.ptr)
                Next
            Next
            inputLayer = vecLayer(ReadInteger(fr))
            outputLayer = vecLayer(ReadInteger(fr))

            ptr = api_CreateNetWork()
            ' Parsed as isInit = (1 = result), so only a native return of 1 counts as initialised.
            isInit = 1 = api_NetWorkInit(ptr, inputLayer.ptr, outputLayer.ptr)
        End If

    End Sub
    ''' <summary>
    ''' Frees every native handle reachable from the input and output layers, then the network
    ''' handle; zeroing ptr makes a second call return at once.
    ''' </summary>
    Public Sub Free()
        If ptr = IntPtr.Zero Then Exit Sub
        If inputLayer IsNot Nothing Then
            Dim setVar As New HashSet(Of NetVar_c)
            Dim setLayer As New HashSet(Of NetLayer_c)
            Dim vecLayer As New List(Of NetLayer_c)
            ' Both end layers seed the walk, and the identity check avoids a duplicate entry when
            ' they are the same object.
            setLayer.Add(inputLayer)
            vecLayer.Add(inputLayer)
            If Not outputLayer Is Nothing Then
                If Not outputLayer Is inputLayer Then
                    setLayer.Add(outputLayer)
                    vecLayer.Add(outputLayer)
                End If
            End If
            Dim i As Integer = 0
            While i < vecLayer.Count
                Dim iL As NetLayer_c = vecLayer(i)
                If Not iL.var Is Nothing Then
                    If Not setVar.Contains(iL.var) Then
                        setVar.Add(iL.var)
                    End If
                End If
                If Not iL.var2 Is Nothing Then
                    If Not setVar.Contains(iL.var2) Then
                        setVar.Add(iL.var2)
                    End If
                End If

                If Not iL.input1 Is Nothing Then
                    If Not setLayer.Contains(iL.input1) Then
                        setLayer.Add(iL.input1)
                        vecLayer.Add(iL.input1)
                    End If
                End If
                If Not iL.input2 Is Nothing Then
                    If Not setLayer.Contains(iL.input2) Then
                        setLayer.Add(iL.input2)
                        vecLayer.Add(iL.input2)
                    End If
                End If
                For Each iL2 In iL.vecInput
                    If Not setLayer.Contains(iL2) Then
                        setLayer.Add(iL2)
                        vecLayer.Add(iL2)
                    End If
                Next
                For Each iL2 In iL.vecVar
                    If Not setVar.Contains(iL2) Then
                        setVar.Add(iL2)
                    End If
                Next
                i += 1
            End While
            ' Variable handles are freed before layer handles; the managed objects keep their old
            ' ptr values.
            For Each iL In setVar
                api_FreeHandle(iL.ptr)
            Next
            For Each iL In vecLayer
                api_FreeHandle(iL.ptr)
            Next
        End If

        api_FreeHandle(ptr)
        ptr = IntPtr.Zero
    End Sub
    Public Sub Dispose()
        Free()
    End Sub

    Public Sub ExportInfo(ByRef f As String)
        Dim fs As New ClassString(f)
        ' The string is wrapped in a ClassString so the native call receives a handle, and the
        ' wrapper is closed right after.
        api_NetExportInfo(ptr, fs.GetHandle())
        fs.Close()
    End Sub
    Public Function GetOutputSize() As Integer
        Return api_GetOutputSize(ptr)
    End Function
    Public Function GetInputSize() As Integer
        Return api_GetInputSize(ptr)
    End Function
    Public Function GetVarSize() As Integer
        Return api_NetWorkGetVarSize(ptr)
    End Function
    ''' <summary>
    ''' SetVar and GetVar pass only the first element by reference, so no length reaches the native
    ''' side and the array must be big enough.
    ''' </summary>
    Public Sub SetVar(ByRef var() As Double)
        api_NetWorkSetVar(ptr, var(0))
    End Sub
    Public Sub SetVar(ByRef var(,) As Double)
        api_NetWorkSetVar(ptr, var(0, 0))
    End Sub
    Public Sub SetVar(ByRef var As Double)
        api_NetWorkSetVar(ptr, var)
    End Sub
    Public Sub GetVar(ByRef x() As Double)
        api_NetWorkGetVar(ptr, x(0))
    End Sub
    Public Sub GetVar(ByRef x(,) As Double)
        api_NetWorkGetVar(ptr, x(0, 0))
    End Sub
    Public Function GetDiffInput() As Double(,)
        ' Bounds are sizes minus one, e.g. 2 outputs and 3 inputs give a 2×3 matrix: one row per
        ' output, one column per input.
        Dim m As Integer = GetOutputSize() - 1
        Dim n As Integer = GetInputSize() - 1
        Dim value(0, 0) As Double
        ReDim value(m, n)
        api_NetWorkGetDiffValue(ptr, value(0, 0))
        Return value
    End Function
End Class
''' <summary>
''' Native action of type Net_E that may hold one network; the action handle and the network are
''' released together.
''' </summary>
Public Class NetAction_c
    Private ptr_ As IntPtr = IntPtr.Zero
    Private type_ As ActionType_E
    Public net_ As NetWork_c = Nothing
    Public Sub New()
        type_ = ActionType_E.Net_E
        ptr_ = action_Create(type_)
    End Sub
    Public Sub New(h As IntPtr)
        type_ = ActionType_E.Net_E
        ptr_ = h
    End Sub
    Public Sub Free()
        ' The network is freed only while the action handle is live, so a repeated Free does
        ' nothing.
        If ptr_ <> IntPtr.Zero Then
            api_FreeHandle(ptr_)
            ptr_ = IntPtr.Zero
            If net_ IsNot Nothing Then
                net_.Free()
                net_ = Nothing
            End If
        End If
    End Sub
    Public Function GetPtr() As IntPtr
        Return ptr_
    End Function
    Public Function Type() As ActionType_E
        Return type_
    End Function
    Public Function NetIsNothing() As Boolean
        Return net_ Is Nothing
    End Function
    Public Sub SetNetWork(net As NetWork_c)
        ' A Nothing argument is ignored and leaves any current network attached.
        If net Is Nothing Then Exit Sub
        net_ = net
        action_NetAction_SetNetWork(ptr_, net_.ptr)
    End Sub
    Public Sub SetVar(ByRef x() As Double)
        net_.SetVar(x)
    End Sub
    Public Sub WriteData(ByRef fw As FileStream)
        If net_ Is Nothing Then
            fw.WriteByte(0)
        Else
            fw.WriteByte(1)
            net_.WriteData(fw)
        End If
    End Sub
    Public Sub ReadData(ByRef fr As FileStream)
        ' Only a flag byte of exactly 1 loads a network, and it is attached to the action handle,
        ' so ptr_ must already be live.
        If fr.ReadByte() = 1 Then
            net_ = New NetWork_c
            net_.ReadData(fr)
            action_NetAction_SetNetWork(ptr_, net_.ptr)
        End If
    End Sub
    Public Function GetInputSize() As Integer
        Return action_NetAction_GetInputSize(ptr_)
    End Function
    Public Function GetOutputSize() As Integer
        Return action_NetAction_GetOutputSize(ptr_)
    End Function
    Public Sub Predict(ByRef x() As Double, ByRef y() As Double)
        action_NetAction_Predict(ptr_, x(0), y(0))
    End Sub
    ''' <summary>
    ''' Passes the start of row index: for x sized (10, 4) and index 3, the native call sees the
    ''' fourth row's 4 values.
    ''' </summary>
    Public Sub Predict(ByRef x(,) As Double, ByRef y() As Double, index As Integer)
        action_NetAction_Predict(ptr_, x(index, 0), y(0))
    End Sub
    Public Sub Predict(ByRef x As Double, ByRef y() As Double)
        action_NetAction_Predict(ptr_, x, y(0))
    End Sub
    Public Sub Predict(ByRef x(,) As Double, ByRef y() As Double)
        action_NetAction_Predict(ptr_, x(0, 0), y(0))
    End Sub
    Public Sub RandValue(amp As Double)
        ' Uses the network handle directly, so net_ must be set first.
        api_NetRandValue(net_.ptr, amp)
    End Sub
End Class
''' <summary>
''' Composite action whose children are NetAction_c or nested NetSetAction_c objects, stored as
''' Object and called late-bound; each child is also registered with the native container.
''' </summary>
Public Class NetSetAction_c
    Private ptr_ As IntPtr = IntPtr.Zero
    Private type_ As ActionType_E
    Private vecNet_ As New List(Of Object)
    Public Sub New(tp As ActionType_E)
        type_ = tp
        ptr_ = action_Create(tp)
    End Sub
    ''' <summary>
    ''' Leaves ptr_ at zero; ReadData creates the native handle from the stored type.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(tp As ActionType_E, h As IntPtr)
        ptr_ = h
        type_ = tp
    End Sub
    Public Sub Free()
        If ptr_ <> IntPtr.Zero Then
            ' Children are freed before the container holding them, and the list is cleared so
            ' nothing is freed twice.
            For Each nt In vecNet_
                nt.Free()
            Next
            api_FreeHandle(ptr_)
            ptr_ = IntPtr.Zero
            vecNet_.Clear()
        End If
    End Sub
    Public Function GetPtr() As IntPtr
        Return ptr_
    End Function
    Public Function Type() As ActionType_E
        Return type_
    End Function
    Public Sub WriteData(ByRef fw As FileStream)
        WriteInteger(type_, fw)
        WriteInteger(vecNet_.Count, fw)

        For i = 0 To vecNet_.Count - 1
            ' The flag is True for any child whose Type is not Net_E, so ReadData builds a nested
            ' set; a nested set writes its own type first, while a plain action does not.
            WriteBoolean(vecNet_(i).Type <> ActionType_E.Net_E, fw)

            vecNet_(i).WriteData(fw)
        Next
    End Sub
    Public Sub ReadData(ByRef fr As FileStream)
        type_ = ReadInteger(fr)
        ptr_ = action_Create(type_)

        Dim c As Integer = ReadInteger(fr)
        For i = 1 To c
            ' Each child is fully read, including any network or nested children, before it is
            ' added to the native container.
            If ReadBoolean(fr) Then
                Dim nt As New NetSetAction_c
                nt.ReadData(fr)
                vecNet_.Add(nt)
                action_NetSetAction_AddAction(ptr_, nt.GetPtr())
            Else
                Dim nt As New NetAction_c
                nt.ReadData(fr)
                vecNet_.Add(nt)
                action_NetSetAction_AddAction(ptr_, nt.GetPtr())
            End If
        Next
    End Sub
    Public Sub AddNet(net As Object)
        vecNet_.Add(net)
        ' net must expose GetPtr, and keeping it in the list lets Free and RandValue reach it.
        action_NetSetAction_AddAction(ptr_, net.GetPtr())
    End Sub
    Public Function GetInputSize() As Integer
        Return action_NetAction_GetInputSize(ptr_)
    End Function
    Public Function GetOutputSize() As Integer
        Return action_NetAction_GetOutputSize(ptr_)
    End Function
    Public Sub Predict(ByRef x() As Double, ByRef y() As Double)
        action_NetAction_Predict(ptr_, x(0), y(0))
    End Sub
    Public Sub Predict(ByRef x(,) As Double, ByRef y() As Double, index As Integer)
        action_NetAction_Predict(ptr_, x(index, 0), y(0))
    End Sub
    Public Sub Predict(ByRef x As Double, ByRef y() As Double)
        action_NetAction_Predict(ptr_, x, y(0))
    End Sub
    Public Sub Predict(ByRef x(,) As Double, ByRef y() As Double)
        action_NetAction_Predict(ptr_, x(0, 0), y(0))
    End Sub
    Public Function GetVarSize() As Integer
        Return api_NetActionGetVarSize(ptr_)
    End Function
    Public Sub SetVar(ByRef var() As Double)
        api_NetActionSetVar(ptr_, var(0))
    End Sub
    Public Sub SetVar(ByRef var(,) As Double)
        api_NetActionSetVar(ptr_, var(0, 0))
    End Sub
    Public Sub SetVar(ByRef var As Double)
        api_NetActionSetVar(ptr_, var)
    End Sub
    Public Sub GetVar(ByRef x() As Double)
        api_NetActionGetVar(ptr_, x(0))
    End Sub
    Public Sub GetVar(ByRef x(,) As Double)
        api_NetActionGetVar(ptr_, x(0, 0))
    End Sub
    Public Sub RandValue(amp As Double)
        ' Recurses through nested sets down to every network action.
        For Each iL In vecNet_
            iL.RandValue(amp)
        Next
    End Sub
End Class
