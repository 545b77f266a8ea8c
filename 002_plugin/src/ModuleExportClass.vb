' Wraps native handles from the filter_, fir_, optFun_ and piecePoly_ entry points in three
' classes, plus a plain holder of scratch fields. Each wrapper keeps one IntPtr and passes the
' first element of each array together with an element count, so the native side works on the
' array's contiguous block. Handles are released through api_FreeHandle in Dispose or Close, which
' then zero the handle. Most methods of the vibration and piecewise-polynomial wrappers check for
' a zero handle first and return a neutral value. Both of those classes save and restore state on
' a FileStream through the Write/Read helpers, and text comes back from native memory as ANSI
' strings.
Option Explicit On
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing.Imaging

Public Module ModuleExportClass

    Public Class OptFilter
        Private vHandle_ As IntPtr
        Public Sub New()
            vHandle_ = filter_Create()
        End Sub
        ''' <summary>
        ''' Zeroing the handle after freeing it makes repeated Dispose calls do nothing.
        ''' </summary>
        Public Sub Dispose()
            If vHandle_ <> IntPtr.Zero Then
                api_FreeHandle(vHandle_)
                vHandle_ = IntPtr.Zero
            End If
        End Sub

        Public Function CalcError(ByRef var As Double()) As Double
            ' Only the first element is passed and no count, unlike SetSampleData, which also
            ' sends the length.
            Return filter_optFun(vHandle_, var(0))
        End Function
        Public Function SetFIROptVarNum(n As Integer) As Boolean
            ' The native call returns an integer status, and any nonzero value maps to True.
            Return filter_setFIROpt(vHandle_, n) <> 0
        End Function

        Public Function SetIIROptVarNum(upNum As Integer, downNum As Integer) As Boolean
            Return filter_setIIROpt(vHandle_, upNum, downNum) <> 0
        End Function

        Public Sub SetSampleData(ByRef w() As Double, ByRef h() As Double)
            filter_setSampleData(vHandle_, w(0), h(0), w.Length)
        End Sub
        Public Sub SetSampleData(ByRef w(,) As Double, ByRef h(,) As Double)
            ' w.Length is the total element count of the 2-D array (a 4×3 array gives 12), and the
            ' same count is used for h.
            filter_setSampleData(vHandle_, w(0, 0), h(0, 0), w.Length)
        End Sub

        Public Sub SetSampleSize(n As Integer)
            filter_setSampleSize(vHandle_, n)
        End Sub

        Public Sub SetSamplingFrequency(f As Double)
            fir_setSamplingFrequency(vHandle_, f)
        End Sub

        Public Sub SetLowPassLimitFrequency(f As Double)
            fir_setType(vHandle_, FirFilterType_E.LowPass_E)
            fir_setLimitFrequency(vHandle_, f)
        End Sub

        Public Sub SetHighPassLimitFrequency(f As Double)
            fir_setType(vHandle_, FirFilterType_E.HighPass_E)
            fir_setLimitFrequency(vHandle_, f)
        End Sub

        Public Sub SetBandPassLimitFrequency(low As Double, high As Double)
            ' Bounds given in reverse order are swapped by recursing once with the arguments
            ' exchanged, so (50, 10) becomes (10, 50). Equal bounds pass straight through.
            If low > high Then
                SetBandPassLimitFrequency(high, low)
                Return
            End If
            fir_setType(vHandle_, FirFilterType_E.BandPass_E)
            fir_setLowLimitFrequency(vHandle_, low)
            fir_setHighLimitFrequency(vHandle_, high)
        End Sub

        Public Sub SetBandStopLimitFrequency(low As Double, high As Double)
            ' Reversed bounds are swapped in the same way as for the band-pass setter.
            If low > high Then
                SetBandStopLimitFrequency(high, low)
                Return
            End If
            fir_setType(vHandle_, FirFilterType_E.BandStop_E)
            fir_setLowLimitFrequency(vHandle_, low)
            fir_setHighLimitFrequency(vHandle_, high)
        End Sub

        Public Sub Filter(ByRef x As Double(), ByRef y As Double())
            ' y is reallocated only when its length differs. Because it is ByRef, the caller's
            ' variable receives the new array, while an equal-length y is overwritten in place.
            If y.Length <> x.Length Then
                ReDim y(x.Length - 1)
            End If
            fir_filter(vHandle_, x(0), y(0), x.Length)
        End Sub

        Public Sub Filter(ByRef x As Double(,), ByRef y As Double(,))
            If y.Length <> x.Length Then
                ' The column count is the total length divided by the row count, so a 4×3 x gives
                ' y(3, 2). A y with the same total but a different shape, such as 3×4, is kept as
                ' it is.
                ReDim y(x.GetLength(0) - 1, x.Length / x.GetLength(0) - 1)
            End If
            fir_filter(vHandle_, x(0, 0), y(0, 0), x.Length)
        End Sub

        Public Sub SetParam(ByRef var As Double())
            filter_setParam(vHandle_, var(0))
        End Sub

        Public Sub SetParam(ByRef var As Double(,))
            filter_setParam(vHandle_, var(0, 0))
        End Sub

        Public Sub SetImagWeight(w As Double)
            filter_setImagWeight(vHandle_, w)
        End Sub
    End Class

    ''' <summary>
    ''' Public scratch fields only. The arrays start as one-element or 1×1 arrays and the lists
    ''' start empty, so none of them is Nothing after construction.
    ''' </summary>
    Public Class ClassTempData
        Public a, b, c, d, e, f, g As Double
        Public alpha, beta, sigma, eta As Double
        Public m, n, num As Integer
        Public flag As Boolean
        Public x(0), y(0), z(0), w(0), param1(0), param2(0), param3(0), param4(0), param5(0), param6(0) As Double
        Public srcX(0), srcY(0), srcZ(0) As Double
        Public dx(0, 0), dy(0, 0), dz(0, 0) As Double
        Public srcData(0, 0), dstData(0, 0), diffData(0, 0) As Double
        Public list1DData As New List(Of Double())
        Public list2DData As New List(Of Double(,))
        Public list1DDataInt As New List(Of Integer())
        Public list2DDataInt As New List(Of Integer(,))
        Public listString As New List(Of String)
        Public listObject As New List(Of Object)
    End Class

    Public Class ClassByOptFunForVibration
        Private vHandle_ As IntPtr = IntPtr.Zero
        ''' <summary>
        ''' Holds the six counts given to the native creator, so that WriteData can save them and
        ''' ReadData can rebuild an equivalent handle. A handle adopted through the IntPtr
        ''' constructor leaves these counts at zero.
        ''' </summary>
        Private vn_(5) As Integer

        Public Sub New()
        End Sub
        Public Sub New(v As IntPtr)
            vHandle_ = v
        End Sub

        Public Function GetPtr() As IntPtr
            Return vHandle_
        End Function

        ''' <summary>
        ''' 函数初始化
        ''' </summary>
        Public Function Init(n1 As Integer, n2 As Integer, n3 As Integer, n4 As Integer, n5 As Integer, n6 As Integer) As Boolean
            ' Any negative count rejects the call and leaves the current handle alone. Otherwise
            ' the old handle is freed before a new one is created, so re-initialising does not
            ' keep two handles.
            If n1 < 0 Or n2 < 0 Or n3 < 0 Or n4 < 0 Or n5 < 0 Or n6 < 0 Then
                Init = False
            Else
                Me.Close()
                ' Init returns True whatever handle comes back; a zero handle simply sends later
                ' calls down their zero-handle branches.
                vHandle_ = optFun_createVibration(n1, n2, n3, n4, n5, n6)
                vn_(0) = n1
                vn_(1) = n2
                vn_(2) = n3
                vn_(3) = n4
                vn_(4) = n5
                vn_(5) = n6
                Init = True
            End If
        End Function

        Public Sub WriteData(ByRef fw As IO.FileStream)
            ' Writes the six counts and then every parameter, in the order ReadData reads them
            ' back.
            Write1D_Integer(vn_, fw)
            Dim var() As Double = Me.GetAllParam()
            Write1D_Double(var, fw)
        End Sub

        Public Sub ReadData(ByRef fr As IO.FileStream)
            ' The counts must come first because they are needed to recreate the handle before the
            ' saved parameters can be loaded into it.
            vn_ = Read1D_Integer(fr)
            Me.Close()
            vHandle_ = optFun_createVibration(vn_(0), vn_(1), vn_(2), vn_(3), vn_(4), vn_(5))
            Dim var() As Double = Read1D_Double(fr)
            optFun_setAllParam(vHandle_, var(0), var.Length)
        End Sub

        ''' <summary>
        ''' 设置为常量，不做优化
        ''' </summary>
        ''' <param name="flag">为true，则设置为常量，不做优化</param>
        Public Sub SetConst(flag As Boolean)
            ' Does nothing without a handle; otherwise the Boolean is sent to the native side as 1
            ' or 0.
            If vHandle_ = IntPtr.Zero Then Return
            If flag Then
                optFun_setConstFlag(vHandle_, 1)
            Else
                optFun_setConstFlag(vHandle_, 0)
            End If
        End Sub

        ''' <summary>
        ''' 设置待优化的数据
        ''' </summary>
        ''' <param name="data">数据序列，可以是二维或者3维数组，一行代表一个顶点，列数代表顶点坐标的个数</param>
        ''' <returns>设置是否成功</returns>
        Public Function SetData(ByRef data(,) As Double) As Boolean
            ' The column count comes from the total length, so a 10×3 array gives n = 10 and m =
            ' 3. With zero rows the division is 0/0, and the resulting NaN cannot convert to
            ' Integer and throws.
            Dim n As Integer = data.GetLength(0)
            Dim m As Integer = data.Length / n
            ' Only 2 or 3 columns are accepted, and this check runs before the handle check.
            If m <> 2 And m <> 3 Then Return False
            If vHandle_ = IntPtr.Zero Then Return False
            optFun_setData(vHandle_, data(0, 0), n, m)
            Return True
        End Function


        ''' <summary>
        ''' 设置rank个变量值，用于构建函数
        ''' </summary>
        ''' <param name="var">rank个变量值,rank是函数的参数个数</param>
        ''' <returns>返回设置是否成功</returns>
        Public Function SetVar(ByRef var As Double()) As Boolean
            If vHandle_ = IntPtr.Zero Then
                Return False
            ElseIf optFun_getVarSize(vHandle_) <> var.Length Then
                Return False
            End If
            optFun_setVar(vHandle_, var(0))
            Return True
        End Function

        ''' <summary>
        ''' 获取轮次参数向量
        ''' </summary>
        Public Function GetN() As Double()
            ' Returns a Double copy of the stored counts, so changing the result does not change
            ' vn_.
            Dim var(vn_.Length - 1) As Double
            For i As Integer = 0 To vn_.Length - 1
                var(i) = vn_(i)
            Next
            Return var
        End Function

        Public Function GetVarSize() As Integer
            If vHandle_ = IntPtr.Zero Then
                Return 0
            End If
            Return optFun_getVarSize(vHandle_)
        End Function

        Public Function CalcError(ByRef var() As Double) As Double
            ' 1E+300 stands in for an error when there is no handle, so it compares as worse than
            ' ordinary error values.
            If vHandle_ = IntPtr.Zero Then Return 1E+300
            ' The variables are sent without the size comparison that SetVar makes, then the error
            ' is evaluated. The parameterless overload evaluates whatever was set last.
            optFun_setVar(vHandle_, var(0))
            Return optFun_calcError(vHandle_)
        End Function

        Public Function CalcError() As Double
            If vHandle_ = IntPtr.Zero Then Return 1E+300
            Return optFun_calcError(vHandle_)
        End Function

        Public Function SetAllParam(ByRef var As Double()) As Boolean
            If vHandle_ = IntPtr.Zero Then Return False
            ' Success means the native side reports taking every element: sending 12 values and
            ' getting 10 back returns False.
            Return optFun_setAllParam(vHandle_, var(0), var.Length) = var.Length
        End Function

        Public Function SetAllParam(ByRef var As Double(,)) As Boolean
            If vHandle_ = IntPtr.Zero Then Return False
            Return optFun_setAllParam(vHandle_, var(0, 0), var.Length) = var.Length
        End Function

        Public Function SetAllParam(var As Double) As Boolean
            If vHandle_ = IntPtr.Zero Then Return False
            Return optFun_setAllParam(vHandle_, var, 1) = 1
        End Function

        Public Function GetAllParam() As Double()
            Dim n As Integer
            Dim var As Double()
            If vHandle_ = IntPtr.Zero Then Return Nothing
            ' The first try uses a 1001-element buffer, since ReDim var(1000) gives indices
            ' 0..1000. The code treats the return as the full parameter count. If that count is
            ' larger, the buffer is resized exactly and the call repeated; otherwise the buffer is
            ' trimmed with Preserve. So 25 parameters trim to 25, and 1500 are fetched again into
            ' 1500.
            ReDim var(1000)
            n = optFun_getAllParam(vHandle_, var(0), var.Length)
            If n > var.Length Then
                ReDim var(n - 1)
                optFun_getAllParam(vHandle_, var(0), var.Length)
            Else
                ' Zero parameters gives Nothing rather than an empty array, which WriteData then
                ' passes to Write1D_Double.
                If n = 0 Then Return Nothing
                ReDim Preserve var(n - 1)
            End If
            Return var
        End Function

        Public Function GetParamSize() As Integer
            If vHandle_ = IntPtr.Zero Then Return 0
            Dim t1 As Double
            ' A single scratch Double with capacity 1 is passed only to obtain the count that the
            ' getter returns.
            Return optFun_getAllParam(vHandle_, t1, 1)
        End Function

        Public Function CalcFirstDiff(ByRef t() As Double) As Double()
            If vHandle_ = IntPtr.Zero Then Return Nothing
            Dim x(0) As Double
            ' Each array overload sizes the output like the input, so the native routine can write
            ' t.Length results.
            ReDim x(t.Length - 1)
            optFun_calcFirstDiff(vHandle_, t(0), t.Length, x(0))
            Return x
        End Function

        Public Function CalcFirstDiff(t As Double) As Double
            ' The scalar overloads return 0 without a handle, unlike CalcError's 1E+300.
            If vHandle_ = IntPtr.Zero Then Return 0
            Dim x As Double
            optFun_calcFirstDiff(vHandle_, t, 1, x)
            Return x
        End Function

        Public Function CalcFirstDiff(t(,) As Double) As Double(,)
            If vHandle_ = IntPtr.Zero Then Return Nothing
            Dim x(0, 0) As Double
            ' The output has the same shape as t: a 5×2 input gives x(4, 1), and the native side
            ' sees 10 flat values.
            ReDim x(t.GetLength(0) - 1, t.Length / t.GetLength(0) - 1)
            optFun_calcFirstDiff(vHandle_, t(0, 0), t.Length, x(0, 0))
            Return x
        End Function

        ''' <summary>
        ''' Uses the same sizing and zero-handle results as the CalcFirstDiff overloads, with a
        ''' different native routine.
        ''' </summary>
        Public Function CalcSecondDiff(ByRef t() As Double) As Double()
            If vHandle_ = IntPtr.Zero Then Return Nothing
            Dim x(0) As Double
            ReDim x(t.Length - 1)
            optFun_calcSecondDiff(vHandle_, t(0), t.Length, x(0))
            Return x
        End Function

        Public Function CalcSecondDiff(t As Double) As Double
            If vHandle_ = IntPtr.Zero Then Return 0.0
            Dim x As Double
            optFun_calcSecondDiff(vHandle_, t, 1, x)
            Return x
        End Function

        Public Function CalcSecondDiff(t(,) As Double) As Double(,)
            If vHandle_ = IntPtr.Zero Then Return Nothing
            Dim x(0, 0) As Double
            ReDim x(t.GetLength(0) - 1, t.Length / t.GetLength(0) - 1)
            optFun_calcSecondDiff(vHandle_, t(0, 0), t.Length, x(0, 0))
            Return x
        End Function

        ''' <summary>
        ''' Uses the same sizing and zero-handle results as the CalcFirstDiff overloads, with a
        ''' different native routine.
        ''' </summary>
        Public Function CalcExpress(ByRef t() As Double) As Double()
            If vHandle_ = IntPtr.Zero Then Return Nothing
            Dim x(0) As Double
            ReDim x(t.Length - 1)
            optFun_calcExpress(vHandle_, t(0), t.Length, x(0))
            Return x
        End Function

        Public Function CalcExpress(t As Double) As Double
            If vHandle_ = IntPtr.Zero Then Return 0
            Dim x As Double
            optFun_calcExpress(vHandle_, t, 1, x)
            Return x
        End Function

        Public Function CalcExpress(t(,) As Double) As Double(,)
            If vHandle_ = IntPtr.Zero Then Return Nothing
            Dim x(0, 0) As Double
            ReDim x(t.GetLength(0) - 1, t.Length / t.GetLength(0) - 1)
            optFun_calcExpress(vHandle_, t(0, 0), t.Length, x(0, 0))
            Return x
        End Function

        Public Function SetRange(vMin As Double, vMax As Double) As Boolean
            If vHandle_ = IntPtr.Zero Then Return False
            optFun_setRange(vHandle_, vMin, vMax)
            Return True
        End Function

        Public Function GetInitOptVar() As Double()
            If vHandle_ = IntPtr.Zero Then Return Nothing
            ' The output buffer is sized from the native variable count; a count of zero returns
            ' Nothing.
            Dim n As Integer = optFun_getVarSize(vHandle_)
            If n = 0 Then Return Nothing
            Dim v(n - 1) As Double
            optFun_getInitOptVar(vHandle_, v(0))
            Return v
        End Function

        Public Function AutoRange() As Boolean
            If vHandle_ = IntPtr.Zero Then Return False
            optFun_autoRange(vHandle_)
            Return True
        End Function

        Public Sub SetOptVarRange(ByRef vMin() As Double, ByRef vMax() As Double, ByRef vIndex() As Integer, tp As Byte)
            If vHandle_ = IntPtr.Zero Then Return
            ' The count sent is vMax.Length, so vMin and vIndex are read for that many entries as
            ' well. tp is passed through unchanged.
            optFun_setOptVarRange(vHandle_, vMin(0), vMax(0), vIndex(0), vMax.Length, tp)
        End Sub

        Public Function GetRange(ByRef vMin() As Double, ByRef vMax() As Double) As Boolean
            If vHandle_ = IntPtr.Zero Then Return False
            ' n is the last index, so a variable count of zero gives -1 and returns False with the
            ' arrays untouched. Otherwise both ByRef arrays are resized to the variable count and
            ' filled.
            Dim n As Integer = optFun_getVarSize(vHandle_) - 1
            If n < 0 Then Return False
            ReDim vMin(n)
            ReDim vMax(n)
            optFun_getRangeVar(vHandle_, vMin(0), vMax(0))
            Return True
        End Function

        Public Function GetCurrentInfo() As String
            Return GetText(2)
        End Function

        ''' <summary>
        ''' 获取计算结果
        ''' </summary>
        Public Function GetResult() As String
            Return GetText(1)
        End Function

        ''' <summary>
        ''' 获取函数关系式的Latex表达式
        ''' </summary>
        Public Function GetLatexInfo() As String
            Return GetText(0)
        End Function

        ''' <summary>
        ''' The selector maps 0 to the LaTeX getter, 1 to the result getter and 2 to the
        ''' current-info getter, matching the three public wrappers above.
        ''' </summary>
        Private Function GetText(tp As Byte) As String
            If vHandle_ = IntPtr.Zero Then Return ""
            ' A 1024-space string is copied into unmanaged ANSI memory to act as a writable buffer
            ' of s.Length bytes.
            Dim s As String = StrDup(1024, " ")
            Dim pstr As IntPtr = Marshal.StringToHGlobalAnsi(s)
            Dim n As Integer = 0
            Select Case tp
                Case 0 : n = optFun_getLatexInfo(vHandle_, pstr, s.Length)
                Case 1 : n = optFun_getResult(vHandle_, pstr, s.Length)
                Case 2 : n = optFun_getCurrentInfo(vHandle_, pstr, s.Length)
            End Select
            ' The getter returns the length it needs. If that is more than the buffer, the memory
            ' is freed and the same getter is called again with n + 100 spaces, so a need of 3000
            ' gets a 3100-byte buffer.
            If n > s.Length Then
                Marshal.FreeHGlobal(pstr)
                s = StrDup(n + 100, " ")
                pstr = Marshal.StringToHGlobalAnsi(s)
                Select Case tp
                    Case 0 : n = optFun_getLatexInfo(vHandle_, pstr, s.Length)
                    Case 1 : n = optFun_getResult(vHandle_, pstr, s.Length)
                    Case 2 : n = optFun_getCurrentInfo(vHandle_, pstr, s.Length)
                End Select
            End If
            ' The text is read up to its terminating zero, then cut before the first '|', so
            ' "abc|..." becomes "abc". Without a '|', IndexOf gives -1 and Mid throws an
            ' ArgumentException for the negative length.
            s = Marshal.PtrToStringAnsi(pstr)
            Marshal.FreeHGlobal(pstr)
            n = s.IndexOf("|")
            s = Mid(s, 1, n)
            Return s
        End Function

        Public Sub Close()
            ' After Close, later calls take their zero-handle branches until Init or ReadData
            ' creates a new handle.
            If vHandle_ <> IntPtr.Zero Then
                api_FreeHandle(vHandle_)
                vHandle_ = IntPtr.Zero
            End If
        End Sub
    End Class


    ''' <summary>
    ''' 分段多项式曲线的建模与拟合;
    ''' </summary>
    Public Class ClassByPiecewisePoly
        ''' <summary>
        ''' Created by the parameterless constructor or adopted from the IntPtr constructor.
        ''' </summary>
        Private ptr_ As IntPtr
        Public Sub New()
            ptr_ = piecePoly_create()
        End Sub
        Public Sub New(h As IntPtr)
            ptr_ = h
        End Sub

        ''' <summary>
        ''' Format: one flag byte, then, when the flag is 1, the polyExp constants b followed by the
        ''' polyExp×n matrix a. A zero handle or an empty model writes only the 0 byte.
        ''' </summary>
        Public Sub WriteData(ByRef fw As IO.FileStream)
            If ptr_ = IntPtr.Zero Then
                fw.WriteByte(0)
                Return
            End If
            Dim polyExp As Integer = 0
            Dim n As Integer = 0
            ' The first call passes zeros for both buffers only to learn polyExp and n. The second
            ' call fills arrays sized from those counts.
            piecePoly_getParams(ptr_, 0, 0, polyExp, n)
            If polyExp = 0 Or n = 0 Then
                fw.WriteByte(0)
                Return
            Else
                fw.WriteByte(1)
            End If
            Dim a(0, 0) As Double
            Dim b(0) As Double
            ReDim a(polyExp - 1, n - 1)
            ReDim b(polyExp - 1)
            piecePoly_getParams(ptr_, a(0, 0), b(0), polyExp, n)
            Write1D_Double(b, fw)
            Write2D_Double(a, fw)
        End Sub

        Public Sub ReadData(ByRef fr As IO.FileStream)
            ' Only a 0 flag stops here; any other value, including -1 from ReadByte at end of
            ' stream, goes on to read the arrays.
            Dim b As Integer = fr.ReadByte()
            If b = 0 Then Return
            Dim a(0, 0) As Double
            Dim c(0) As Double
            c = Read1D_Double(fr)
            a = Read2D_Double(fr)
            ' The column count is recovered as a.Length / c.Length, so 12 matrix values over 3
            ' constants gives 4, and c.Length becomes the row count.
            piecePoly_setParams(ptr_, a(0, 0), c(0), c.Length, a.Length / c.Length)
        End Sub

        Public Function GetPtr() As IntPtr
            Return ptr_
        End Function

        Public Function Init(ByRef b() As Double, polyExp As Integer, diffNum As Integer) As Boolean
            If ptr_ = IntPtr.Zero Then Return False
            ' The native status is a byte in which 0 and 3 both count as success; every other
            ' value returns False.
            Dim n As Byte = piecePoly_init(ptr_, polyExp, b.Length, diffNum, b(0))
            If n = 0 Or n = 3 Then Return True
            Return False
        End Function

        Public Function Init(ByRef b(,) As Double, polyExp As Integer, diffNum As Integer) As Boolean
            If ptr_ = IntPtr.Zero Then Return False
            Dim n As Byte = piecePoly_init(ptr_, polyExp, b.Length, diffNum, b(0, 0))
            If n = 0 Or n = 3 Then Return True
            Return False
        End Function

        Public Function Init(b As Double, polyExp As Integer, diffNum As Integer) As Boolean
            If ptr_ = IntPtr.Zero Then Return False
            Dim n As Byte = piecePoly_init(ptr_, polyExp, 1, diffNum, b)
            If n = 0 Or n = 3 Then Return True
            Return False
        End Function

        Public Function SetParam(ByRef A(,) As Double, ByRef b(,) As Double) As Boolean
            If ptr_ = IntPtr.Zero Then Return False
            ' A's row count must equal the number of elements in b. The column count sent is
            ' A.Length / b.Length, so a 3×4 A with 3 values gives 4.
            If A.GetLength(0) <> b.Length Then Return False
            piecePoly_setParams(ptr_, A(0, 0), b(0, 0), b.Length, A.Length / b.Length)
            Return True
        End Function

        Public Function SetParam(ByRef A(,) As Double, ByRef b() As Double) As Boolean
            If ptr_ = IntPtr.Zero Then Return False
            If A.GetLength(0) <> b.Length Then Return False
            piecePoly_setParams(ptr_, A(0, 0), b(0), b.Length, A.Length / b.Length)
            Return True
        End Function

        Public Sub SetVar(ByRef var() As Double)
            If ptr_ = IntPtr.Zero Then Return
            ' Only the first element is passed, with no count.
            piecePoly_setOptB(ptr_, var(0))
        End Sub

        Public Sub SetVar(ByVal var As Double)
            If ptr_ = IntPtr.Zero Then Return
            piecePoly_setOptB(ptr_, var)
        End Sub

        Public Function CalcError() As Double
            If ptr_ = IntPtr.Zero Then Return 1.0E+300
            ' Runs the native solver and returns its value. Without a handle it gives 1.0E+300,
            ' whereas RunSolver gives NaN in the same case.
            Return piecePoly_runOptSolver(ptr_)
        End Function

        Public Function CalcY(x As Double) As Double
            Dim y As Double
            If ptr_ = IntPtr.Zero Then Return Double.NaN
            ' A failed native evaluation gives NaN, the same as having no handle.
            If piecePoly_calcY(ptr_, x, y, 1) Then
                Return y
            End If
            Return Double.NaN
        End Function

        Public Function CalcY(ByRef x() As Double) As Double()
            Dim y(0) As Double
            ' The output has x's length. With no handle or a failed native call, every entry
            ' becomes NaN, so callers always get an array of the same size rather than Nothing.
            ReDim y(x.Length - 1)
            If ptr_ <> IntPtr.Zero Then
                If piecePoly_calcY(ptr_, x(0), y(0), y.Length) Then
                    Return y
                End If
            End If
            For i As Integer = 0 To y.Length - 1
                y(i) = Double.NaN
            Next
            Return y
        End Function

        Public Function CalcY(ByRef x(,) As Double) As Double(,)
            Dim m As Integer = x.GetLength(0)
            ' n is the last column index, computed before m is lowered to the last row index. A
            ' 4×3 x gives m = 3, n = 2, so y(3, 2).
            Dim n As Integer = x.Length / m - 1
            m -= 1
            Dim y(m, n) As Double
            If ptr_ <> IntPtr.Zero Then
                If piecePoly_calcY(ptr_, x(0, 0), y(0, 0), y.Length) Then
                    Return y
                End If
            End If
            For i As Integer = 0 To m
                For j As Integer = 0 To n
                    y(i, j) = Double.NaN
                Next
            Next
            Return y
        End Function

        Public Function CalcFirstDiff(x As Double) As Double
            ' The first and second derivative helpers are CalcNDiff with order 1 or 2.
            Return CalcNDiff(x, 1)
        End Function


        Public Function CalcFirstDiff(ByRef x() As Double) As Double()
            Return CalcNDiff(x, 1)
        End Function


        Public Function CalcFirstDiff(ByRef x(,) As Double) As Double(,)
            Return CalcNDiff(x, 1)
        End Function


        Public Function CalcSecondDiff(x As Double) As Double
            Return CalcNDiff(x, 2)
        End Function


        Public Function CalcSecondDiff(ByRef x() As Double) As Double()
            Return CalcNDiff(x, 2)
        End Function


        Public Function CalcSecondDiff(ByRef x(,) As Double) As Double(,)
            Return CalcNDiff(x, 2)
        End Function


        Public Function CalcNDiff(x As Double, n As Integer) As Double
            Dim y As Double
            If ptr_ <> IntPtr.Zero Then
                ' Returns 0.0 both without a handle and when the native call reports failure.
                If piecePoly_diffX(ptr_, x, y, 1, n) Then Return y
            End If
            Return 0.0
        End Function

        Public Function CalcNDiff(x() As Double, n As Integer) As Double()
            Dim y(0) As Double
            ReDim y(x.Length - 1)
            If ptr_ <> IntPtr.Zero Then
                ' Unlike the scalar overload, the native status is ignored. Without a handle the
                ' newly allocated zeros are returned.
                piecePoly_diffX(ptr_, x(0), y(0), y.Length, n)
                Return y
            End If
            Return y
        End Function

        Public Function CalcNDiff(x(,) As Double, n As Integer) As Double(,)
            Dim y(0, 0) As Double
            Dim m As Integer = x.GetLength(0)
            ' Uses the same shape derivation as CalcY: the column index comes from the total
            ' length before m is lowered.
            Dim k As Integer = x.Length / m - 1
            m -= 1
            ReDim y(m, k)
            If ptr_ <> IntPtr.Zero Then
                piecePoly_diffX(ptr_, x(0, 0), y(0, 0), y.Length, n)
            End If
            Return y
        End Function

        Public Function RunSolver() As Double
            ' Returns NaN without a handle, where CalcError returns 1.0E+300.
            If ptr_ = IntPtr.Zero Then Return Double.NaN
            Return piecePoly_runOptSolver(ptr_)
        End Function

        Public Function SetOptData(ByRef x(,) As Double, ByRef y(,) As Double) As Boolean
            If ptr_ = IntPtr.Zero Then Return False
            ' Only the total element counts must match, so 2-D inputs of 2×6 and 3×4 are both
            ' accepted.
            If x.Length <> y.Length Then Return False
            piecePoly_setOptData(ptr_, x(0, 0), y(0, 0), x.Length)
            Return True
        End Function

        Public Function SetOptData(ByRef x() As Double, ByRef y() As Double) As Boolean
            If ptr_ = IntPtr.Zero Then Return False
            If x.Length <> y.Length Then Return False
            piecePoly_setOptData(ptr_, x(0), y(0), x.Length)
            Return True
        End Function

        Public Function GetResult() As String
            Dim s As String
            If ptr_ = IntPtr.Zero Then Return ""
            s = Marshal.PtrToStringAnsi(piecePoly_getResult(ptr_))
            ' Also replaces the clipboard text when there is text and the thread is STA.
            ' Clipboard.SetText needs an STA thread and rejects an empty string.
            If Not String.IsNullOrEmpty(s) AndAlso
                Threading.Thread.CurrentThread.GetApartmentState() = Threading.ApartmentState.STA Then
                Clipboard.SetText(s)
            End If
            Return s
        End Function

        Public Function GetModel(row As Integer, col As Integer) As String
            If ptr_ = IntPtr.Zero Then Return ""
            ' row and col are passed through unchanged, and the returned native pointer is read as
            ' ANSI text.
            Return Marshal.PtrToStringAnsi(piecePoly_getModel(ptr_, row, col))
        End Function

        Public Sub ClearAllConstraint()
            If ptr_ <> IntPtr.Zero Then
                piecePoly_clearFixed(ptr_)
            End If
        End Sub


        Public Sub AddConstraint(n As Integer, x As Double, y As Double)
            If ptr_ <> IntPtr.Zero Then
                piecePoly_addFixed(ptr_, n, x, y)
            End If
        End Sub


        Public Function DeleteConstraint(n As Integer, x As Double, y As Double) As Boolean
            If ptr_ <> IntPtr.Zero Then
                ' Returns the native result as a Boolean, or False without a handle.
                Return piecePoly_deleteFixed(ptr_, n, x, y)
            End If
            Return False
        End Function


        Public Sub Close()
            ' Zeroing after the free makes repeated Close calls do nothing and sends later calls
            ' down their zero-handle branches.
            If ptr_ <> IntPtr.Zero Then
                api_FreeHandle(ptr_)
                ptr_ = IntPtr.Zero
            End If
        End Sub

        Public Function GetParams(ByRef b() As Double, ByRef A(,) As Double) As Boolean
            If ptr_ = IntPtr.Zero Then Return False
            Dim n, m As Integer
            ' Uses the same two-pass read as WriteData: n is the constant count (b's length and
            ' A's row count) and m is A's column count. Either count below 1 returns False and
            ' leaves the ByRef arrays untouched.
            piecePoly_getParams(ptr_, 0, 0, n, m)
            If n < 1 Or m < 1 Then Return False
            ReDim b(n - 1)
            ReDim A(n - 1, m - 1)
            piecePoly_getParams(ptr_, A(0, 0), b(0), n, m)
            Return True
        End Function
    End Class

End Module
