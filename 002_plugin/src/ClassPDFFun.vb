' Wraps a native probability-distribution object held as the handle vPtr_, which is created from a
' type code, from a name, by cloning, by SetPtr or by ReadData. The query, evaluation and
' parameter methods pass that handle to a pdf_* native routine, and when the handle is zero they
' return a default (0, an empty string, Nothing or False) without calling it. The array overloads
' allocate the output in managed code and pass the first input element, the first output element
' and the element count. WriteData stores the type, the parameter count and the parameters, and
' ReadData reads them back in that order. Dispose releases the handle through api_FreeHandle.
Option Strict On
Imports System.IO

''' <summary>
''' PDF模型
''' </summary>
Public Class ClassPDFFun

    ''' <summary>
    ''' 返回指针
    ''' </summary>
    ''' <returns></returns>
    Public Function GetPtr() As IntPtr
        ' Hands out the raw handle without transferring ownership, so Dispose on this object still
        ' frees it.
        Return vPtr_
    End Function

    ''' <summary>
    ''' 获取误差值
    ''' </summary>
    ''' <returns></returns>
    Public Function GetError() As Double
        ' Returning Nothing from a Double function yields 0, so an uninitialised object reports an
        ' error of 0.
        If vPtr_ = IntPtr.Zero Then Return Nothing
        Return pdf_getError(vPtr_)
    End Function

    ''' <summary>
    ''' 构建函数
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' 重载构建函数
    ''' </summary>
    ''' <param name="pdfType">PDF类型</param>
    Public Sub New(ByVal pdfType As Integer)
        ' A type code the native side rejects leaves vPtr_ at zero, which IsNothing reports.
        vPtr_ = pdf_initPDFFun(pdfType)
    End Sub

    ''' <summary>
    ''' 根据名称构建函数
    ''' </summary>
    ''' <param name="name">名称</param>
    Public Sub New(ByVal name As String)
        ' The name is copied into an unmanaged ANSI buffer that lives only until FreeHGlobal just
        ' after pdf_initPDFFunByName returns.
        Dim ptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(name)
        vPtr_ = pdf_initPDFFunByName(ptr)
        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
    End Sub

    ''' <summary>
    ''' 返回自身
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ClonePDF() As ClassPDFFun
        ' The copy is built with the parameterless constructor, so cloning an empty object gives
        ' another empty object rather than Nothing.
        Dim res As New ClassPDFFun
        If vPtr_ = IntPtr.Zero Then Return res
        ' The clone gets its own handle from pdf_clone, so each object must be disposed
        ' separately.
        res.vPtr_ = pdf_clone(vPtr_)
        Return res
    End Function

    ''' <summary>
    ''' 返回PDF名称
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetName() As String
        If vPtr_ = IntPtr.Zero Then Return ""
        ' The native string is copied into a managed String by PtrToStringAnsi before returning.
        Return Runtime.InteropServices.Marshal.PtrToStringAnsi(pdf_getName(vPtr_))
    End Function

    ''' <summary>
    ''' 返回latex公式
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetExpress() As String
        If vPtr_ = IntPtr.Zero Then Return ""
        Dim str As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(pdf_getLatexExpress(vPtr_))
        ' Also puts the expression on the Windows clipboard as a side effect; Clipboard.SetText
        ' needs an STA thread.
        Clipboard.SetText(str)
        Return str
    End Function

    ''' <summary>
    ''' 计算pdf的值
    ''' </summary>
    ''' <param name="x">自变量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcPDF(ByVal x As Double) As Double
        If vPtr_ = IntPtr.Zero Then Return 0
        Dim res As Double = 0
        ' The count of 1 tells the native routine to evaluate a single point and write it into
        ' res.
        Call pdf_calcPDF(vPtr_, x, res, 1)
        Return res
    End Function

    ''' <summary>
    ''' 计算CDF的值
    ''' </summary>
    ''' <param name="x">自变量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcCDF(ByVal x As Double) As Double
        If vPtr_ = IntPtr.Zero Then Return 0
        Dim res As Double = 0
        Call pdf_calcCDF(vPtr_, x, res, 1)
        Return res
    End Function

    ''' <summary>
    ''' 计算pdf的1D数组
    ''' </summary>
    ''' <param name="x">自变量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcPDF(ByVal x() As Double) As Double()
        ' Dim res(-1) gives a zero-length array, so an empty x returns an empty result before x(0)
        ' is touched.
        Dim res(x.Length - 1) As Double
        If x.Length = 0 Then Return res
        If vPtr_ = IntPtr.Zero Then Return res
        ' The native routine reads x.Length values starting at x(0) and writes the same number
        ' starting at res(0).
        Call pdf_calcPDF(vPtr_, x(0), res(0), x.Length)
        Return res
    End Function
    ''' <summary>
    ''' 计算CDF的1D数组
    ''' </summary>
    ''' <param name="x">自变量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcCDF(ByVal x() As Double) As Double()
        Dim res(x.Length - 1) As Double
        If x.Length = 0 Then Return res
        If vPtr_ = IntPtr.Zero Then Return res
        Call pdf_calcCDF(vPtr_, x(0), res(0), x.Length)
        Return res
    End Function

    ''' <summary>
    ''' 计算pdf的2D数组
    ''' </summary>
    ''' <param name="x">自变量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcPDF(ByVal x(,) As Double) As Double(,)
        ' The output takes the shape of x: for a 3 by 4 input m=3 and n=12/3=4, and after the
        ' decrement ReDim res(2,3) gives a 3 by 4 result.
        Dim res(0, 0) As Double
        Dim m As Integer = x.GetLength(0)
        Dim n As Integer = CInt(x.Length / m)
        m -= 1 : n -= 1

        ReDim res(m, n)
        If vPtr_ = IntPtr.Zero Then Return res
        ' The whole 2D array is treated as one run of x.Length values beginning at element (0,0).
        Call pdf_calcPDF(vPtr_, x(0, 0), res(0, 0), x.Length)
        Return res
    End Function
    ''' <summary>
    ''' 计算CDF的2D数组
    ''' </summary>
    ''' <param name="x">自变量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcCDF(ByVal x(,) As Double) As Double(,)
        ' Same shaping as the 2D CalcPDF: rows from GetLength(0), columns from the total length
        ' divided by rows.
        Dim res(0, 0) As Double
        Dim m As Integer = x.GetLength(0)
        Dim n As Integer = CInt(x.Length / m)
        m -= 1 : n -= 1

        ReDim res(m, n)
        If vPtr_ = IntPtr.Zero Then Return res
        Call pdf_calcCDF(vPtr_, x(0, 0), res(0, 0), x.Length)
        Return res
    End Function

    ''' <summary>
    ''' 获取参数尺寸
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetParamSize() As Integer
        If vPtr_ = IntPtr.Zero Then Return Nothing
        ' Calling with a zero value and a Nothing count is used as a size query: the return value
        ' is taken as the number of parameters.
        Return pdf_getParam(vPtr_, 0, Nothing)
    End Function

    ''' <summary>
    ''' 返回参数1D数组
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetParams() As Double()
        If vPtr_ = IntPtr.Zero Then Return Nothing

        Dim n As Integer = GetParamSize()
        ' A distribution with no parameters gives Nothing rather than an empty array.
        If n = 0 Then Return Nothing
        ' The buffer is sized to the reported count so the native routine can write n values
        ' starting at params(0).
        Dim params(n - 1) As Double
        pdf_getParam(vPtr_, params(0), n)
        Return params
    End Function

    ''' <summary>
    ''' 设置参数
    ''' </summary>
    ''' <param name="params">参数数组</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetParams(ByRef params() As Double) As Boolean
        If vPtr_ = IntPtr.Zero Then Return False
        ' The native routine signals success by returning 1; any other value maps to False.
        Return pdf_setParam(vPtr_, params(0), params.Length) = 1
    End Function
    ''' <summary>
    ''' 设置参数
    ''' </summary>
    ''' <param name="params">参数数组</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetParams(ByRef params(,) As Double) As Boolean
        If vPtr_ = IntPtr.Zero Then Return False
        ' A 2D array is passed as its flat run of params.Length values starting at (0,0).
        Return pdf_setParam(vPtr_, params(0, 0), params.Length) = 1
    End Function

    ''' <summary>
    ''' 设置指针
    ''' </summary>
    ''' <param name="h">指针地址</param>
    ''' <remarks></remarks>
    Public Sub SetPtr(ByVal h As ULong)
        ' CLng throws OverflowException for values above Long.MaxValue; the object then owns the
        ' given handle and Dispose will free it.
        vPtr_ = New IntPtr(CLng(h))
    End Sub

    ''' <summary>
    ''' 释放函数
    ''' </summary>
    Public Sub Dispose()
        If vPtr_ <> IntPtr.Zero Then
            ' Resetting to zero after freeing makes a second Dispose call do nothing.
            Call api_FreeHandle(vPtr_)
            vPtr_ = IntPtr.Zero
        End If
    End Sub

    ''' <summary>
    ''' 检测指针是否为空
    ''' </summary>
    ''' <returns></returns>
    Public Function IsNothing() As Boolean
        Return vPtr_ = IntPtr.Zero
    End Function

    ''' <summary>
    ''' 返回pdf类型
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPDFType() As Integer
        If vPtr_ = IntPtr.Zero Then Return Nothing
        Return pdf_getType(vPtr_)
    End Function

    ''' <summary>
    ''' 读取文件
    ''' </summary>
    ''' <param name="fr">文件流</param>
    Public Sub ReadData(ByRef fr As FileStream)
        ' The first integer in the stream is the type code written by WriteData; an unknown code
        ' leaves the handle zero and stops reading there.
        vPtr_ = pdf_initPDFFun(ReadInteger(fr))
        If vPtr_ = IntPtr.Zero Then Return

        ' The second integer is the parameter count written by WriteData, used here only as a zero
        ' or nonzero flag.
        If ReadInteger(fr) <> 0 Then
            Dim a(0) As Double
            ' a starts as a one-element placeholder, and whatever length it has after ReadDouble1D
            ' is the count passed to pdf_setParam.
            ReadDouble1D(a, fr)
            Call pdf_setParam(vPtr_, a(0), a.Length)
        End If
    End Sub

    ''' <summary>
    ''' 保存文件
    ''' </summary>
    ''' <param name="fw">文件流</param>
    Public Sub WriteData(ByRef fw As FileStream)
        ' Writes nothing for an empty object, so a later ReadData on this stream would read the
        ' next record's data instead.
        If vPtr_ = IntPtr.Zero Then Return
        WriteInteger(pdf_getType(vPtr_), fw)

        ' Same size query as GetParamSize, done directly on the handle.
        Dim n As Integer = pdf_getParam(vPtr_, 0, Nothing)
        WriteInteger(n, fw)

        If n <> 0 Then
            Dim params(0) As Double
            ReDim params(n - 1)
            pdf_getParam(vPtr_, params(0), n)
            WriteDouble1D(params, fw)
        End If

    End Sub

    ''' <summary>
    ''' Native handle owned by this object; zero means no distribution exists.
    ''' </summary>
    Private vPtr_ As IntPtr = IntPtr.Zero

End Class
