''' <summary>
''' Wraps a native shortest-path solver handle that must be created by one of the two Init methods
''' before CalcWeight or GetPath do anything. InitByWeightMatrix takes a dense weight matrix and
''' 1-based node IDs, converts the IDs to 0-based and sets vAddID to 1 so GetPath can shift the
''' returned nodes back. InitByIndexMatrix takes one edge per row as (from, to, weight), passes the
''' IDs unchanged and sets vAddID to 0. vDim_ is the expected length of the vector scored by
''' CalcWeight and sizes the path buffer in GetPath; a failed creation leaves the handle zero.
''' Dispose frees the handle.
''' </summary>
Public Class ClassProgShortPath
    Private vHandle_ As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' 点偏移量，此算法底层已经将起点与终点更新为0，因此需要将此数字添加到计算结果中
    ''' </summary>
    ''' <remarks></remarks>
    Private vAddID As Integer = 0

    ''' <summary>
    ''' 向量维度
    ''' </summary>
    ''' <remarks></remarks>
    Private vDim_ As Integer = 0

    ''' <summary>
    ''' 返回类是否初始化
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsInit() As Boolean
        Return vHandle_ <> IntPtr.Zero
    End Function

    ''' <summary>
    ''' 根据权值矩阵初始化，通过点的位置初始化需要转换为权值矩阵之后再调用
    ''' </summary>
    ''' <param name="weight">点的权值，即点到点的值，主对角线均为0</param>
    ''' <param name="startId">起点ID，取值范围[1,pointNum]，ID从1开始</param>
    ''' <param name="endId">终点ID，取值范围[1,pointNum]，ID从1开始</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InitByWeightMatrix(ByRef weight(,) As Double, ByVal startId As Integer, ByVal endId As Integer) As Boolean
        ' n is the row count and m the column count, taken as total length divided by rows.
        Dim n As Integer = weight.GetLength(0)
        Dim m As Integer = CInt(weight.Length / n)

        ' The 1-based IDs become 0-based here, which is why vAddID is set to 1 below.
        vHandle_ = progSP_Create2(weight(0, 0), n, m, startId - 1, endId - 1)
        If vHandle_ = IntPtr.Zero Then Return False
        ' vDim_ is the larger dimension, e.g. 5 for a 5 by 5 matrix.
        If n > m Then
            vDim_ = n
        Else
            vDim_ = m
        End If
        vAddID = 1
        Return True
    End Function

    ''' <summary>
    ''' 根据索引矩阵初始化，索引矩阵为A，B，W，即第一行到第二行的权值为W，因此矩阵为N*3的方阵，在调用还之前初始化
    ''' </summary>
    ''' <param name="abw">矩阵，即第一行到第二行权值W</param>
    ''' <param name="startId">起点ID，取值范围[1,pointNum]，ID从1开始</param>
    ''' <param name="endId">终点ID，取值范围[1,pointNum]，ID从1开始</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InitByIndexMatrix(ByRef abw(,) As Double, ByVal startId As Integer, ByVal endId As Integer) As Boolean
        Dim n As Integer = abw.GetLength(0)
        ' Requires exactly three columns: a 4 by 3 matrix has length 12 = 4*3 and passes, a 4 by 2
        ' one has length 8 and is rejected.
        If n * 3 <> abw.Length Then
            vHandle_ = IntPtr.Zero : Return False
        End If
        Dim hset = New HashSet(Of Integer)
        n -= 1
        Dim vw(0) As Double, veca(0) As Integer, vecb(0) As Integer
        ReDim vw(n) : ReDim veca(n) : ReDim vecb(n)
        For k = 0 To n
            ' CInt rounds to the nearest integer, so non-integer IDs are rounded before reaching
            ' the native side.
            veca(k) = CInt(abw(k, 0))
            vecb(k) = CInt(abw(k, 1))
            vw(k) = abw(k, 2)
            hset.Add(veca(k))
            hset.Add(vecb(k))
        Next
        ' vDim_ counts distinct node IDs in the first two columns: edges (1,2) and (2,3) give the
        ' set {1,2,3} and vDim_=3.
        vDim_ = hset.Count
        ' The IDs are passed as they appear in the matrix, so no offset is added back in GetPath.
        vHandle_ = progSP_Create(veca(0), vecb(0), vw(0), n + 1, startId, endId)
        If vHandle_ = IntPtr.Zero Then Return False
        vAddID = 0
        Return True
    End Function

    ''' <summary>
    ''' 计算最短路径长度
    ''' </summary>
    ''' <param name="var">可变参数，表示之后的路线</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcWeight(ByRef var() As Double) As Double
        ' A huge value stands in for an invalid score when there is no handle or the vector length
        ' differs from vDim_.
        If vHandle_ = IntPtr.Zero Or var.Length <> vDim_ Then Return 1.0E+300
        Return progSP_calcSPError(vHandle_, var(0))
    End Function

    ''' <summary>
    ''' 返回路径
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPath() As Integer()
        If vHandle_ = IntPtr.Zero Then Return Nothing
        Dim res(0) As Integer, n As Integer
        ' ReDim res(vDim_) gives vDim_+1 slots as room for the path the native routine writes.
        ReDim res(vDim_)
        n = progSP_getPath(vHandle_, res(0))
        ' A zero count from the native side means no path and gives Nothing.
        If n = 0 Then Return Nothing
        ReDim Preserve res(n - 1)
        ' Adds 1 back when the IDs were made 0-based at initialisation, e.g. native nodes 0,2,4
        ' come back as 1,3,5.
        If vAddID Then
            For k = 0 To res.Length - 1
                res(k) += vAddID
            Next
        End If
        Return res
    End Function

    ''' <summary>
    ''' 释放函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose()
        If vHandle_ <> IntPtr.Zero Then
            Call api_FreeHandle(vHandle_)
            vHandle_ = IntPtr.Zero
        End If
    End Sub

End Class
