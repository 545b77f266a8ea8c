''' 
''' <summary> kdTree类型。 </summary>
'''   
Public Class Class_kdTree
    ''' <summary> 样本 </summary>
    Public data(,) As Double

    ''' <summary> 样本数据的最大维数 </summary>
    Public maxDimension As Integer

    ''' <summary> 起始维数，一般为0 </summary>
    Public startDimension As Integer
    ''' <summary> 分割子集时，非叶节点的阈值（子集元素个数小于阈值就不再分割） </summary>
    Public medianCount As Integer
    ''' <summary> kdtree的建立期望达到的最大深度，实际的深度可能大于期望的深度 </summary>
    Public maxDepth As Byte

    ''' <summary> 叶节点的最大允许元素数量 </summary>
    Public maxCount As Integer
    ''' <summary> kd树的根节点 </summary>
    Public root As ClassKdTree

    ''' <summary>
    ''' Fields go out in a fixed order, with a flag telling whether a root node follows, and
    ''' ReadData must consume them in exactly this order.
    ''' </summary>
    Public Sub WriteData(ByRef fw As System.IO.FileStream)
        ModuleFun.Write2D_Double(data, fw)
        ModuleFun.WriteInteger(maxDimension, fw)
        ModuleFun.WriteInteger(startDimension, fw)
        ModuleFun.WriteInteger(medianCount, fw)
        fw.WriteByte(maxDepth)
        ModuleFun.WriteInteger(maxCount, fw)
        ModuleFun.WriteBoolean(root IsNot Nothing, fw)
        If root IsNot Nothing Then
            root.WriteData(fw)
        End If
    End Sub

    Public Sub ReadData(ByRef fr As System.IO.FileStream)
        data = ModuleFun.Read2D_Double(fr)
        maxDimension = ModuleFun.ReadInteger(fr)
        startDimension = ModuleFun.ReadInteger(fr)
        medianCount = ModuleFun.ReadInteger(fr)
        ' maxDepth is kept as one raw byte, matching the WriteByte call in WriteData.
        maxDepth = CByte(fr.ReadByte)
        maxCount = ModuleFun.ReadInteger(fr)
        ' When the stored flag is False, no node is read and root keeps whatever value it had
        ' before.
        If ModuleFun.ReadBoolean(fr) Then
            root = New ClassKdTree
            root.ReadData(fr)
        End If
    End Sub

    ''' 
    ''' <summary> 默认的maxDepth在建立KdTree时，会被调整为，根据元素个数，分割足够多的小子集 </summary>
    '''   
    Public Sub Init()
        root = New ClassKdTree
        ' GetLength(0) is the number of sample rows, and ReDim gives slots 0 to maxIndex.
        Dim maxIndex As Integer = data.GetLength(0)
        ReDim root.index(maxIndex)
        ' Each leaf is allowed at least two elements.
        If (Me.maxCount < 2) Then
            Me.maxCount = 2
        End If
        Dim i As Integer, index As Integer = 0
        ' The loop sets index(i) to i-1 from i = 1, so three rows give {0,0,1,2}, and slot 0 keeps
        ' its default 0.
        For i = 1 To maxIndex
            root.index(i) = index
            index = i
        Next
        root.depth = 0
        root.dimension = startDimension
        ' With no more rows than maxCount, or with maxDepth 0, the root stays one leaf and
        ' BuildNode is skipped.
        If (maxIndex <= Me.maxCount Or maxDepth = 0) Then
            root.isOwnNodes = False
            Return
        End If
        root.isOwnNodes = True
        root.GetMaxMin(data)
        root.BuildNode(data, maxDimension, maxDepth, maxCount, medianCount)
    End Sub

    ''' 
    ''' <summary> 搜索 <paramref name="x"/> 每行的最近邻点，返回下标索引，从1开始，
    ''' 如果没有找到，index为0 。  </summary>
    ''' <param name="x">搜索点</param>
    ''' <param name="d2">返回距离平方</param>
    '''   
    Public Sub SearchNearestNeighbor(ByRef x(,) As Double, ByRef d2(,) As Double, ByRef index(,) As Double)
        Dim i, j As Integer, dist2 As Double
        ' maxDimension is the last column index, so each query copies columns 0 to maxDimension of
        ' its row.
        Dim p() As Double = New Double(maxDimension) {}
        Dim maxIndex As Integer = x.GetLength(0) - 1
        ReDim d2(maxIndex, 0)
        ReDim index(maxIndex, 0)
        For i = 0 To maxIndex
            For j = 0 To maxDimension
                p(j) = x(i, j)
            Next
            ' Each row starts from index -1 and a distance bound of 1e300, and the +1 shift below
            ' turns an index still -1 into 0.
            j = -1
            dist2 = 1.0E+300
            root.SearchNearestNeighbor(data, p, maxDimension, dist2, j)
            d2(i, 0) = dist2
            index(i, 0) = j + 1
        Next
    End Sub

    ''' 
    ''' <summary> 搜索距离 <paramref name="p"/> 最近的点，index返回下标索引，从0开始 </summary>
    ''' <param name="p">搜索点</param>
    ''' <param name="dist2">返回的距离平方</param>
    '''   
    Public Function SearchNearestNeighbor(ByRef p() As Double, ByRef dist2 As Double) As Integer
        ' The caller's dist2 serves as the starting bound, and -1 comes back if the root search
        ' leaves the index unchanged.
        Dim index As Integer = -1
        root.SearchNearestNeighbor(data, p, maxDimension, dist2, index)
        Return index
    End Function

    ''' 
    ''' <summary> 搜索 <paramref name="x"/> 半径 <paramref name="radius"/> 之内的所有邻近点，matchIndex
    ''' 是匹配的结果，从1开始。  </summary>
    ''' <param name="x">搜索点</param>
    ''' <param name="radius">搜索半径</param>
    ''' <param name="matchIndex">搜索匹配的下标，从1开始</param>
    ''' <param name="matchd2">匹配的距离的平方</param>
    '''   
    Public Function SearchByRadius(ByRef x() As Double, ByRef radius As Double, ByRef matchIndex(,) As Double, ByRef matchd2(,) As Double) As Integer
        ' Buffers of 129 slots, with length 128, go to the root search together with the squared
        ' radius, and count receives the number of matches.
        Dim length As Integer = 128
        Dim count As Integer = 0
        Dim matchedIndex(128) As Integer
        Dim dist2(128) As Double
        root.SearchByRadius(data, x, maxDimension, radius * radius, matchedIndex, dist2, length, count)
        ' When count is 0 or less, the output arrays are left untouched. Otherwise the matches are
        ' copied with indices shifted to start at 1, so a matched row 4 is reported as 5.
        If Not (count <= 0) Then
            length = count - 1
            ReDim matchIndex(length, 0)
            ReDim matchd2(length, 0)
            Dim i As Integer
            For i = 0 To length
                matchIndex(i, 0) = matchedIndex(i) + 1
                matchd2(i, 0) = dist2(i)
            Next
        End If
        Return count
    End Function
End Class
