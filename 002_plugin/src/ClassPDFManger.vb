Option Strict On

Public Class ClassPDFManger
    Private handle_ As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    Public Sub New()
        handle_ = pdfManger_create()
    End Sub

    ''' <summary>
    ''' 释放函数
    ''' </summary>
    Public Sub Dispose()
        If handle_ <> IntPtr.Zero Then
            Call api_FreeHandle(handle_)
            handle_ = IntPtr.Zero
        End If
    End Sub


    ''' <summary>
    ''' 设置数据
    ''' </summary>
    ''' <param name="data">矩阵数据，行为尺寸</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetData(ByRef data As Matrix) As Boolean
        If handle_ = IntPtr.Zero Then Return False
        Dim m As Integer = data.K1.GetLength(0)

        If (m <> 1) And (m + m = data.K1.Length) Then
            Return pdfManger_setXYData(handle_, data.K1(0, 0), m) <> 0
        End If

        Call pdfManger_setData(handle_, data.K1(0, 0), data.K1.Length)
        Return True
    End Function

    ''' <summary>
    ''' 获取原始数据
    ''' </summary>
    ''' <param name="x">数组</param>
    ''' <remarks></remarks>
    Public Sub GetSrcData(ByRef x() As Double)
        If handle_ = IntPtr.Zero Then Return
        Call pdfManger_getSrcData(handle_, x(0))
    End Sub

    ''' <summary>
    ''' 获取CDF的数据
    ''' </summary>
    ''' <param name="x">数组</param>
    ''' <remarks></remarks>
    Public Sub GetCDFData(ByRef x() As Double)
        If handle_ = IntPtr.Zero Then Return
        Call pdfManger_getCDFData(handle_, x(0))
    End Sub

    ''' <summary>
    ''' 获取PDF数据
    ''' </summary>
    ''' <param name="x">数组</param>
    ''' <remarks></remarks>
    Public Sub GetPDFData(ByRef x() As Double)
        If handle_ = IntPtr.Zero Then Return
        Call pdfManger_getPDFData(handle_, x(0))
    End Sub

    ''' <summary>
    ''' 获取进度值
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetProcess() As Integer
        If handle_ = IntPtr.Zero Then Return 0
        Return pdfManger_getProcess(handle_)
    End Function

    ''' <summary>
    ''' 获取数据尺寸
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataSize() As Integer
        If handle_ = IntPtr.Zero Then Return 0
        Return pdfManger_getDataSize(handle_)
    End Function

    ''' <summary>
    ''' 判断线面是否在运行
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsRun() As Boolean
        If handle_ = IntPtr.Zero Then Return False
        Return pdfManger_isRun(handle_) <> 0
    End Function

    ''' <summary>
    ''' 停止运行
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StopRun()
        If handle_ <> IntPtr.Zero Then
            Call pdfManger_stop(handle_)
        End If
    End Sub

    ''' <summary>
    ''' 返回指针
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPtr() As IntPtr
        Return handle_
    End Function

    ''' <summary>
    ''' 优化函数
    ''' </summary>
    ''' <param name="vecPDF_">PDF函数矢量</param>
    ''' <param name="solveType">优化类型</param>
    ''' <param name="threadNum">线程数</param>
    ''' <param name="nBirdNum">粒子个数</param>
    ''' <param name="iterNum">迭代次数</param>
    ''' <param name="stopError">迭代截止误差</param>
    ''' <remarks></remarks>
    Public Sub RunOptimizer(ByRef vecPDF_() As ClassPDFFun,
        ByRef solveType() As RandSolverType_E, ByVal threadNum As Integer,
        ByVal nBirdNum As Integer, ByVal iterNum As Integer, ByVal stopError As Double)

        Dim n As Integer = vecPDF_.Length - 1
        Dim pdfPtrArr(n) As ULong

        For k = 0 To n : pdfPtrArr(k) = CType(vecPDF_(k).GetPtr.ToInt64, ULong) : Next
        pdfManger_optimizer(handle_, pdfPtrArr(0), pdfPtrArr.Length, solveType(0), solveType.Length, nBirdNum, iterNum, threadNum, stopError)

    End Sub

End Class
