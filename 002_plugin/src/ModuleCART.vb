''' <summary>
''' Wraps a native CART decision tree held in MathLib.dll. CARTTree owns the native tree handle,
''' sets limits, passes training data, trains on a background thread and predicts. CARTNode turns
''' native nodes into records of a binary stream and back. Saving walks the native tree breadth
''' first, numbers each node in order of discovery and writes one record per node, with child links
''' written as those numbers. Loading allocates every native node first, then fills each one from
''' its record and relinks children by number. While training runs, most public methods of the tree
''' return at once.
''' </summary>
Module ModuleCART

    ''' <summary>
    ''' Managed view of one native node used for serialization: ptr is the native node and id its
    ''' breadth-first number. left and right are set only by CARTTree.WriteData so that WriteData
    ''' here can write the children's numbers.
    ''' </summary>
    Public Class CARTNode

        Public ptr As IntPtr
        Public left As CARTNode = Nothing
        Public right As CARTNode = Nothing
        Public id As Integer

        Sub New()
        End Sub
        Sub New(h As IntPtr, i As Integer)
            ptr = h
            id = i
        End Sub

        ''' <summary>
        ''' Record layout: for left and then right, a byte 1 followed by the child's id, or a byte 0
        ''' alone; then the flag byte, compare index, compare class byte and compare real value.
        ''' ReadData must consume the fields in exactly this order.
        ''' </summary>
        Public Sub WriteData(ByRef fw As IO.FileStream)
            If (left IsNot Nothing) Then
                fw.WriteByte(1)
                WriteInteger(left.id, fw)
            Else
                fw.WriteByte(0)
            End If
            If (right IsNot Nothing) Then
                fw.WriteByte(1)
                WriteInteger(right.id, fw)
            Else
                fw.WriteByte(0)
            End If
            ' The node fields come from the native node rather than from this object, so only
            ' left, right and id need to be set beforehand.
            fw.WriteByte(cart_BaseNode_GetFlag(ptr))
            WriteInteger(cart_BaseNode_GetCompareIndex(ptr), fw)
            fw.WriteByte(cart_BaseNode_GetCompareClass(ptr))
            WriteDouble(cart_BaseNode_GetCompareReal(ptr), fw)
        End Sub
        ''' <summary>
        ''' Mirrors WriteData's layout. mapId must already hold a native node for every id in the
        ''' stream, so a child can be linked before its own record is read. An id missing from mapId
        ''' makes the lookup throw KeyNotFoundException.
        ''' </summary>
        Public Sub ReadData(ByRef fr As IO.FileStream, mapId As Dictionary(Of Integer, IntPtr))
            ' A presence byte other than 1, including -1 at the end of the stream, leaves the link
            ' unset.
            If (fr.ReadByte() = 1) Then
                Dim t As IntPtr = mapId(ReadChildId(fr))
                cart_BaseNode_setLeftNode(ptr, t)
            End If
            If (fr.ReadByte() = 1) Then
                Dim t As IntPtr = mapId(ReadChildId(fr))
                cart_BaseNode_SetRightNode(ptr, t)
            End If
            Dim f As Byte
            f = fr.ReadByte()
            cart_BaseNode_SetFlag(ptr, f)
            Dim c As Integer = ReadInteger(fr)
            cart_BaseNode_SetCompareIndex(ptr, c)
            f = fr.ReadByte()
            cart_BaseNode_SetCompareClass(ptr, f)
            Dim r As Double = ReadDouble(fr)
            cart_BaseNode_SetCompareReal(ptr, r)
        End Sub

        ''' <summary>
        ''' Breadth-first numbering always gives a child a larger id than its parent, so a child id
        ''' at or below this node's id cannot come from WriteData. Rejecting such an id also rules
        ''' out self-links and cycles, e.g. node 3 naming child 3 or child 1.
        ''' </summary>
        Private Function ReadChildId(ByRef fr As IO.FileStream) As Integer
            Dim childId As Integer = ReadInteger(fr)
            If childId <= id Then Throw New IO.InvalidDataException("Invalid child node index.")
            Return childId
        End Function

    End Class

    ''' <summary>
    ''' Owns one native tree handle. Calls need this order: Init (or ReadData, which creates its own
    ''' handle), then SetLimitCondition and SetData, then Train. Once training has finished, Predict
    ''' and WriteData work on the trained native tree.
    ''' </summary>
    Public Class CARTTree

        Private ptr_ As IntPtr
        ''' <summary>
        ''' Number of input variables, set by SetData from x.Height or read from a stream. WriteData
        ''' uses it to size the flag buffer.
        ''' </summary>
        Private varNum_ As Integer

        ''' <summary>
        ''' True from Train until the background cart_Train returns; this is the gate that most
        ''' methods check.
        ''' </summary>
        Private isTrain_ As Boolean = False

        ''' <summary>
        ''' Default limits passed to cart_SetLimitCondition; SetLimitCondition replaces each one
        ''' only with an accepted value.
        ''' </summary>
        Private limitMinCount_ As Integer = 4
        Private limitSplitDist_ As Double = 0.5
        Private limitMinScore_ As Double = 0.1
        Private deep_ As Byte = 6

        Private setData_ As Boolean = False

        Public Sub Init()
            ptr_ = cart_Create()
        End Sub
        ''' <summary>
        ''' True only when the variable count is known, a root exists and no training is running.
        ''' For example, right after Init varNum_ is 0, so this returns False.
        ''' </summary>
        Public Function InitCal() As Boolean
            If varNum_ = 0 Or cart_GetRoot(ptr_) = IntPtr.Zero Or isTrain_ Then Return False
            Return True
        End Function

        '1.Tree Ptr is Null, write a byte 0
        '2.Tree Ptr is not Null, write a byte 1, go to write tree data
        Public Sub WriteData(ByRef fw As IO.FileStream)
            ' During training nothing at all is written, not even the presence byte.
            If isTrain_ Then Return
            If cart_GetRoot(ptr_) = IntPtr.Zero Then
                fw.WriteByte(0)
                Return
            End If
            fw.WriteByte(1)
            ' Header order: class flag, real count, class count, variable count, then one flag per
            ' variable. ReadData reads them back in this same order.
            WriteBoolean(cart_isClass(ptr_), fw)
            WriteInteger(cart_GetRealNum(ptr_), fw)
            WriteInteger(cart_GetClassNum(ptr_), fw)
            WriteInteger(varNum_, fw)
            ' The buffer is sized from varNum_ so the native code can fill one flag per variable
            ' through the Out array binding.
            Dim flag(varNum_ - 1) As Boolean
            cart_GetFlagArray(ptr_, flag)
            Write1D_Boolean(flag, fw)

            ' Breadth-first walk in which allNode also serves as the queue, and each node's id is
            ' the list count when it is added. Example: a root whose left child has one left child
            ' and whose right child is a leaf gives root 0, left 1, right 2, left-left 3.
            Dim allNode As New List(Of CARTNode)
            allNode.Add(New CARTNode(cart_GetRoot(ptr_), 0))
            Dim now As CARTNode
            Dim i As Integer = 0
            While i < allNode.Count
                now = allNode(i)
                If cart_BaseNode_GetLeftNode(now.ptr) <> 0 Then
                    now.left = New CARTNode(cart_BaseNode_GetLeftNode(now.ptr), allNode.Count)
                    allNode.Add(now.left)
                End If

                If cart_BaseNode_GetRightNode(now.ptr) <> 0 Then
                    now.right = New CARTNode(cart_BaseNode_GetRightNode(now.ptr), allNode.Count)
                    allNode.Add(now.right)
                End If
                i += 1
            End While

            ' The node count comes before the records so that ReadData can allocate every native
            ' node before reading any record.
            WriteInteger(allNode.Count, fw)
            For Each node As CARTNode In allNode
                node.WriteData(fw)
            Next

        End Sub

        Public Sub ReadData(ByRef fr As IO.FileStream)
            If isTrain_ Then Return

            ' A fresh native tree replaces ptr_ before anything is read, so a presence byte of 0
            ' leaves an empty tree that InitCal rejects.
            ptr_ = cart_Create()
            If fr.ReadByte = 0 Then Return
            Dim isClass As Boolean = ReadBoolean(fr)
            cart_SetRealNum(ptr_, ReadInteger(fr))
            cart_SetClassNum(ptr_, ReadInteger(fr))
            varNum_ = ReadInteger(fr)

            ' Whatever array Read1D_Boolean leaves here must hold exactly varNum_ entries, or the
            ' stream is rejected.
            Dim flag(1 - 1) As Boolean
            Read1D_Boolean(flag, fr)
            If varNum_ <= 0 OrElse flag Is Nothing OrElse flag.Length <> varNum_ Then
                Throw New IO.InvalidDataException("Invalid variable count.")
            End If
            cart_SetFlag(ptr_, flag, flag.Length)

            ' The stored count minus one, so N is the last valid id, and a stored count of 0 is
            ' rejected. The bound divides the bytes left by 16, the smallest record size, so an
            ' impossible count fails before any allocation. For example, 160 bytes left allow at
            ' most 10 nodes.
            Dim N As Integer = ReadInteger(fr) - 1
            If N < 0 OrElse CLng(N) + 1 > (fr.Length - fr.Position) \ 16 Then
                Throw New IO.InvalidDataException("Invalid node count.")
            End If
            Dim allNode(N) As IntPtr
            Dim mapId As New Dictionary(Of Integer, IntPtr)

            ' Every native node exists before any record is read, because a record names its
            ' children by ids that come later in the stream.
            For i As Integer = 0 To N
                allNode(i) = cart_CreateBaseCARTNode(isClass)
                mapId.Add(i, allNode(i))
            Next

            ' A single CARTNode is reused for every record, since only ptr and id matter to
            ' ReadData.
            Dim node As New CARTNode
            For i As Integer = 0 To N
                node.ptr = allNode(i)
                node.id = i
                node.ReadData(fr, mapId)
                ' Only nodes with at least one child must have a compare index from 0 to varNum_ -
                ' 1; leaves are not checked.
                If cart_BaseNode_GetLeftNode(node.ptr) <> IntPtr.Zero OrElse cart_BaseNode_GetRightNode(node.ptr) <> IntPtr.Zero Then
                    Dim c As Integer = cart_BaseNode_GetCompareIndex(node.ptr)
                    If c < 0 OrElse c >= varNum_ Then Throw New IO.InvalidDataException("Invalid compare index.")
                End If
            Next
            ' Id 0 is always the root, matching WriteData's numbering.
            cart_SetRoot(ptr_, allNode(0))

        End Sub
        Public Sub StopRun()
            cart_Stop(ptr_)
        End Sub
        ''' <summary>
        ''' Returns False if training is already running or SetData was never called. isTrain_ is
        ''' set before the thread starts, so a caller sees training as running as soon as this
        ''' returns True.
        ''' </summary>
        Public Function Train() As Boolean
            If isTrain_ Or Not setData_ Then Return False
            Dim t As New System.Threading.Thread(AddressOf RunTree)
            isTrain_ = True
            t.Start()
            Return True
        End Function
        ''' <summary>
        ''' Each argument is accepted only in range: min count above 0, split distance and min score
        ''' above -0.1, depth 0 or more, clamped to 255 to fit a byte. Otherwise the previous value
        ''' stays. Example: (0, -1, 0.2, 300) keeps 4 and 0.5 and sets 0.2 and 255. All four current
        ''' values are then sent to the native tree, so Init must have run.
        ''' </summary>
        Public Sub SetLimitCondition(limitMinCount As Integer, limitSplitDist As Double, limitMinScore As Double, deep As Integer)
            If isTrain_ Then Return

            If limitMinCount > 0 Then limitMinCount_ = limitMinCount
            If limitSplitDist > -0.1 Then limitSplitDist_ = limitSplitDist
            If limitMinScore > -0.1 Then limitMinScore_ = limitMinScore
            If deep > -1 Then
                If deep > 255 Then deep_ = 255 Else deep_ = deep
            End If
            cart_SetLimitCondition(ptr_, limitMinCount_, limitSplitDist_, limitMinScore_, deep_)
        End Sub
        ''' <summary>
        ''' x(0) is passed by reference, so the native code gets the address of the array's first
        ''' element and reads the feature values from there. Returns 0 while training.
        ''' </summary>
        Public Function Predict(ByRef x As Double()) As Double
            If isTrain_ Then Return 0
            Return cart_Predict(ptr_, x(0))
        End Function
        ''' <summary>
        ''' Width is the sample count and Height the variable count, matching SetData. Each sample
        ''' is copied into xx row by row, and y becomes a Width-by-1 array with one prediction per
        ''' sample.
        ''' </summary>
        Public Sub Predict(ByRef x As ClassData2d, ByRef y As Double(,))
            If isTrain_ Then Return
            Dim n As Integer = x.Width() - 1
            Dim xx(0) As Double
            ReDim y(n, 0)
            ReDim xx(x.Height() - 1)
            For i As Integer = 0 To n
                x.GetDataByRow(i, xx)
                y(i, 0) = cart_Predict(ptr_, xx(0))
            Next
        End Sub
        ''' <summary>
        ''' Rows of a rectangular .NET array are contiguous, so passing x(i, 0) by reference gives
        ''' the native code the start of row i. y gets one prediction per row.
        ''' </summary>
        Public Sub Predict(ByRef x As Double(,), ByRef y As Double(,))
            If isTrain_ Then Return
            Dim n As Integer = x.GetLength(0) - 1
            ReDim y(n, 0)
            For i As Integer = 0 To n
                y(i, 0) = cart_Predict(ptr_, x(i, 0))
            Next
        End Sub

        Public Function GetVarSize() As Integer
            Return varNum_
        End Function
        ''' <summary>
        ''' Records the variable count from x.Height and hands the native data handles and type
        ''' flags to the tree; the native return value is ignored. Setting setData_ is what allows
        ''' Train to run.
        ''' </summary>
        Public Sub SetData(ByRef x As ClassData2d, ByRef y As ClassData2d, ByRef isClass As Boolean(), outIsClass As Boolean)
            If isTrain_ Then Return
            setData_ = True
            varNum_ = x.Height()
            cart_SetDataArray(ptr_, x.ptr, y.ptr, isClass, outIsClass)
        End Sub

        ''' <summary>
        ''' Runs on the worker thread. isTrain_ returns to False only after cart_Train comes back,
        ''' which re-enables the other methods.
        ''' </summary>
        Private Sub RunTree()
            isTrain_ = True
            cart_Train(ptr_)
            isTrain_ = False
        End Sub
        Public Function isTrain() As Boolean
            Return isTrain_
        End Function

    End Class

    ''' <summary>
    ''' Allocates one empty native node of the kind selected by isClass; ReadData calls it once per
    ''' stored node.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_CreateBaseCARTNode(isClass As Boolean) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_BaseNode_SetFlag(node As IntPtr, tp As Byte)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_BaseNode_GetFlag(node As IntPtr) As Byte
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_BaseNode_setLeftNode(node As IntPtr, left As IntPtr)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_BaseNode_GetLeftNode(node As IntPtr) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_BaseNode_SetRightNode(node As IntPtr, left As IntPtr)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_BaseNode_GetRightNode(node As IntPtr) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_BaseNode_SetCompareIndex(node As IntPtr, i As Integer)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_BaseNode_GetCompareIndex(node As IntPtr) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_BaseNode_SetCompareClass(node As IntPtr, tp As Byte)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_BaseNode_GetCompareClass(node As IntPtr) As Byte
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_BaseNode_SetCompareReal(node As IntPtr, v As Double)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_BaseNode_GetCompareReal(node As IntPtr) As Double
    End Function

    ''' <summary>
    ''' Returns a new native tree handle; Init and ReadData each store one in ptr_.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_Create() As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_isClass(tree As IntPtr) As Boolean
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_SetRealNum(tree As IntPtr, n As Integer)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_GetRealNum(tree As IntPtr) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_SetClassNum(tree As IntPtr, n As Integer)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_GetClassNum(tree As IntPtr) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_SetRoot(tree As IntPtr, root As IntPtr)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_GetRoot(tree As IntPtr) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_SetFlag(tree As IntPtr, flag As Boolean(), n As Integer)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_GetFlag(tree As IntPtr, ByRef flag As Boolean) As Integer
    End Function
    ''' <summary>
    ''' A second binding of the native cart_GetFlag that takes a whole array. With Out, the
    ''' marshaller copies the filled elements back into the caller's array, which must already have
    ''' the right length.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="cart_GetFlag", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Private Function cart_GetFlagArray(tree As IntPtr, <Runtime.InteropServices.Out()> flag As Boolean()) As Integer
    End Function
    ''' <summary>
    ''' x is passed by reference so the native code gets a pointer to the first feature value, which
    ''' all three Predict overloads rely on.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_Predict(tree As IntPtr, ByRef x As Double) As Double
    End Function

    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Function cart_SetData(tree As IntPtr, x As IntPtr, y As IntPtr, ByRef isClass As Double, outClass As Boolean) As Integer
    End Function
    ''' <summary>
    ''' A second binding of cart_SetData that passes isClass as a Boolean array instead of a single
    ''' Double by reference; SetData uses this form.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="cart_SetData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Private Function cart_SetDataArray(tree As IntPtr, x As IntPtr, y As IntPtr, isClass As Boolean(), outClass As Boolean) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_Stop(tree As IntPtr)
    End Sub
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_Train(tree As IntPtr)
    End Sub

    ''' <summary>
    ''' The depth is passed as a single byte, which is why SetLimitCondition clamps it to 255.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> Public Sub cart_SetLimitCondition(tree As IntPtr, limitMinCount As Integer, limitSplitDist As Double, limitMinScore As Double, deep As Byte)
    End Sub

End Module
