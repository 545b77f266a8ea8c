''' <summary>
''' 旅行商算法
''' </summary>
''' <remarks></remarks>
Public Class ClassProgTSP
    ''' <summary>
    ''' Native TSP solver handle; zero means not initialised.
    ''' </summary>
    Private vHandle_ As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Point count, which CalcWeight requires as the vector length and GetPath uses to size its
    ''' buffer.
    ''' </summary>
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
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InitByWeight(ByRef weight(,) As Double) As Boolean
        ' Accepts only a square matrix: a 4 by 4 matrix has length 16 = 4*4.
        If weight.GetLength(0) * weight.GetLength(0) <> weight.Length Then Return False
        vDim_ = weight.GetLength(0)
        vHandle_ = api_TSP_initByWeight(weight(0, 0), vDim_)
        Return vHandle_ <> IntPtr.Zero
    End Function

    ''' <summary>
    ''' 通过二维点的位置初始化事物
    ''' </summary>
    ''' <param name="xyPos">二维点位置，此矩阵为N*2</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InitBy2DPosition(ByRef xyPos(,) As Double) As Boolean
        ' Accepts only N by 2 input, e.g. 5 points give length 10 = 5*2.
        If xyPos.GetLength(0) * 2 <> xyPos.Length Then Return False
        vDim_ = xyPos.GetLength(0)
        vHandle_ = api_TSP_initBy2DPosition(xyPos(0, 0), vDim_)
        Return vHandle_ <> IntPtr.Zero
    End Function

    ''' <summary>
    ''' 通过三维点的位置初始化事物
    ''' </summary>
    ''' <param name="xyzPos">三维点位置，此矩阵为N*3</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InitBy3DPosition(ByRef xyzPos(,) As Double) As Boolean
        ' Accepts only N by 3 input; the point count is the row count.
        If xyzPos.GetLength(0) * 3 <> xyzPos.Length Then Return False
        vDim_ = xyzPos.GetLength(0)
        vHandle_ = api_TSP_initBy3DPosition(xyzPos(0, 0), vDim_)
        Return vHandle_ <> IntPtr.Zero
    End Function

    ''' <summary>
    ''' 计算路径长度
    ''' </summary>
    ''' <param name="var">路径值，应为点的偏序</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcWeight(ByRef var() As Double) As Double
        ' Returns a huge value as a penalty when uninitialised or when the vector length is not
        ' the point count.
        If vHandle_ = IntPtr.Zero Or var.Length <> vDim_ Then Return 1.0E+300
        Return api_TSP_calcTSPError(vHandle_, var(0))
    End Function

    ''' <summary>
    ''' 获取路径
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPath() As Integer()
        If vHandle_ = IntPtr.Zero Then Return Nothing
        Dim res(0) As Integer
        ' The buffer has vDim_+1 slots and is returned at full length, since the native call's
        ' result is not used to trim it.
        ReDim res(vDim_)
        Call api_TSP_getPath(vHandle_, res(0))
        Return res
    End Function

    ''' <summary>
    ''' 释放函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose()
        If vHandle_ <> IntPtr.Zero Then
            ' Resetting to zero makes repeated Dispose calls harmless.
            Call api_FreeHandle(vHandle_)
            vHandle_ = IntPtr.Zero
        End If
    End Sub

End Class
