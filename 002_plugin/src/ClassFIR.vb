' Wraps native numeric routines in .NET classes. ClassFIR and ClassKDE each hold a native handle
' that every call passes along, and ClassKdTree builds and searches a spatial index over rows of a
' Double matrix. Smaller classes carry fitting settings, plot line settings and callback adapters.
' The handle classes need their handle created first (the ClassFIR constructor, ClassKDE.Init) and
' released through Dispose. Arrays go to native code as their first element by reference plus an
' element count, so an empty array throws before the call. ClassKdTree nodes keep point row
' numbers in 1-based index arrays and leave slot 0 unused.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class ClassFIR
    Public vForm As FormFIR
    ''' <summary>
    ''' Returns a fixed number per window type: 0 for windows such as Hanning or Rectangular, 1 for
    ''' Kaiser, Gaussian, Tukey and the like, 2 for DolphChebyshev and Ultraspherical, and -1 for
    ''' CosineSum and GPA; a type not listed also returns 0.
    ''' </summary>
    Public Function GetWindowTypeParamNum(ByVal tp As FirWindowFunType_E) As Integer
        Select Case tp
            Case FirWindowFunType_E.BartlettHann_E
                Return 0
            Case FirWindowFunType_E.Blackman_E
                Return 1
            Case FirWindowFunType_E.BlackmanHarris_E
                Return 0
            Case FirWindowFunType_E.BlackmanNuttall_E
                Return 0
            Case FirWindowFunType_E.ConfinedGaussian_E
                Return 1
            Case FirWindowFunType_E.CosineSum_E
                Return -1
            Case FirWindowFunType_E.GPA_E
                Return -1
            Case FirWindowFunType_E.Gaussian_E
                Return 1
            Case FirWindowFunType_E.Hamming_E
                Return 1
            Case FirWindowFunType_E.Hanning_E
                Return 0
            Case FirWindowFunType_E.HannPoisson_E
                Return 1
            Case FirWindowFunType_E.Kaiser_E
                Return 1
            Case FirWindowFunType_E.Lanczos_E
                Return 0
            Case FirWindowFunType_E.Nuttall_E
                Return 0
            Case FirWindowFunType_E.PlanckTaper_E
                Return 1
            Case FirWindowFunType_E.PowerSine_E
                Return 1
            Case FirWindowFunType_E.Rectangular_E
                Return 0
            Case FirWindowFunType_E.Sine_E
                Return 0
            Case FirWindowFunType_E.Triangular_E
                Return 0
            Case FirWindowFunType_E.Tukey_E
                Return 1
            Case FirWindowFunType_E.Welch_E
                Return 0
            Case FirWindowFunType_E.Flattop_E
                Return 0
            Case FirWindowFunType_E.Parzen_E
                Return 0
            Case FirWindowFunType_E.DolphChebyshev_E
                Return 2
            Case FirWindowFunType_E.Ultraspherical_E
                Return 2
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Native filter handle created in the constructor and passed to every call; Dispose zeroes it
    ''' so a second Dispose skips the free.
    ''' </summary>
    Private vFIR_ As IntPtr
    ''' <summary>
    ''' Set True by SolveByWindow, by solveByIIR, and by a LineSolve whose result is below 1.0E+200;
    ''' LineSolve clears it before solving.
    ''' </summary>
    Private vIsOwnData_ As Boolean = False
    ''' <summary>
    ''' True after LineSolve or SolveByWindow and False after solveByIIR, so it reports which kind
    ''' of solve ran last.
    ''' </summary>
    Private vIsFir_ As Boolean = True
    Public Function IsOwnData() As Boolean
        Return vIsOwnData_
    End Function
    Public Sub New()
        vFIR_ = fir_Create()
    End Sub
    Public Sub Dispose()
        If vFIR_ <> IntPtr.Zero Then
            api_FreeHandle(vFIR_)
            vFIR_ = IntPtr.Zero
        End If
    End Sub
    Public Function IsFir() As Boolean
        Return vIsFir_
    End Function
    Public Function GetWindowParam(ByVal id As Integer) As Double
        Return fir_getWindowParam(vFIR_, id)
    End Function
    Public Sub SetFilterType(ByVal tp As FirFilterType_E)
        fir_setType(vFIR_, tp)
    End Sub
    Public Sub SetSamplingFrequency(ByVal f As Double)
        fir_setSamplingFrequency(vFIR_, f)
    End Sub
    Public Sub SetLimitFrequency(ByVal f As Double)
        fir_setLimitFrequency(vFIR_, f)
    End Sub
    Public Sub SetLowLimitFrequency(ByVal f As Double)
        fir_setLowLimitFrequency(vFIR_, f)
    End Sub
    Public Sub SetHighLimitFrequency(ByVal f As Double)
        fir_setHighLimitFrequency(vFIR_, f)
    End Sub
    Public Sub SetWindow(ByVal tp As FirWindowFunType_E)
        fir_setWindow(vFIR_, tp)
    End Sub
    Public Sub SetWindowParam(ByVal v As Double)
        fir_setWindowParam(vFIR_, v)
    End Sub
    ''' <summary>
    ''' Passes v(0) by reference with v.Length so the native side gets the whole array.
    ''' </summary>
    Public Sub SetWindowParam(ByRef v() As Double)
        fir_setWindowParam2(vFIR_, v(0), v.Length)
    End Sub
    Public Sub Nrom(ByVal flag As Double)
        fir_norm(vFIR_, flag)
    End Sub
    ''' <summary>
    ''' The filter order becomes the total element count of x (rows times columns) before the
    ''' coefficients are read from x(0, 0).
    ''' </summary>
    Public Function SetCoefficient(ByRef x(,) As Double) As Boolean
        fir_setFilterOrder(vFIR_, x.Length)
        Return fir_setCoefficient(vFIR_, x(0, 0))
    End Function
    Public Function GetCoefficient(ByRef x(,) As Double) As Boolean
        ' When the native side reports no coefficients this returns False and leaves x untouched;
        ' otherwise x is reallocated as an n by 1 column and filled.
        Dim n As Integer = fir_getCoefficientSize(vFIR_)
        If n = 0 Then
            Return False
        Else
            ReDim x(n - 1, 0)
            fir_getCoefficient(vFIR_, x(0, 0))
            Return True
        End If

    End Function
    Public Function GetCoefficientSize() As Integer
        Return fir_getCoefficientSize(vFIR_)
    End Function
    Public Function GetCoefficient(ByRef x() As Double) As Boolean
        Dim n As Integer = fir_getCoefficientSize(vFIR_)
        If n = 0 Then
            Return False
        Else
            ReDim x(n - 1)
            fir_getCoefficient(vFIR_, x(0))
            Return True
        End If
    End Function
    ''' <summary>
    ''' Clears the line solver, then adds each src row with the matching dst row; .NET stores
    ''' rectangular arrays row by row, so src(i, 0) starts row i. A 100 by 3 src gives n = 99 and nc
    ''' = 3, which is 100 samples of 3 values each; dst needs at least as many rows.
    ''' </summary>
    Public Sub SetSample(ByRef src(,) As Double, ByRef dst(,) As Double)
        fir_lineSolverClear(vFIR_)
        Dim n As Integer = src.GetLength(0) - 1
        Dim nc As Integer = src.Length \ (n + 1)
        For i As Integer = 0 To n
            fir_addSample(vFIR_, src(i, 0), dst(i, 0), nc)
        Next
    End Sub
    Public Function LineSolve(filterN As Integer, tp As Integer) As Double
        ' Cleared first so that a result of 1.0E+200 or more leaves the data marked as not owned.
        vIsOwnData_ = False
        Call fir_setFilterOrder(vFIR_, filterN)
        LineSolve = fir_solveByLineFIRSolver(vFIR_, tp)
        ' Only results below 1.0E+200 count as owned data; vIsFir_ is set either way.
        If LineSolve < 1.0E+200 Then vIsOwnData_ = True
        vIsFir_ = True
    End Function
    Public Sub SetFilterOrder(n As Integer)
        Call fir_setFilterOrder(vFIR_, n)
    End Sub
    ''' <summary>
    ''' Sets the order, runs the window design and marks the data as an owned FIR result; it returns
    ''' True whatever the native call did.
    ''' </summary>
    Public Function SolveByWindow(n As Integer) As Boolean
        Call fir_setFilterOrder(vFIR_, n)
        Call fir_solveByWindow(vFIR_)
        vIsOwnData_ = True
        vIsFir_ = True
        Return True
    End Function
    Public Function Filter(ByRef x(,) As Double, ByRef y(,) As Double) As Boolean
        ' y is reshaped only when its total size differs: x of 50 by 2 with an empty y gives y(49,
        ' 1). A y of equal size but another shape is kept and filled in storage order.
        If y.Length <> x.Length Then
            ReDim y(x.GetLength(0) - 1, x.Length \ x.GetLength(0) - 1)
        End If
        Return fir_filter(vFIR_, x(0, 0), y(0, 0), x.Length)
    End Function
    Public Function Filter(ByRef x() As Double, ByRef y() As Double) As Boolean
        If y.Length <> x.Length Then ReDim y(x.Length - 1)
        Return fir_filter(vFIR_, x(0), y(0), x.Length)
    End Function
    Public Function JudgeCoefficient() As Boolean
        Return fir_judgeCoefficient(vFIR_)
    End Function
    ''' <summary>
    ''' Passes True as the byte 1 and False as 0.
    ''' </summary>
    Public Sub SetMethod(ByVal isFir As Boolean)
        Dim vn As Byte = 0
        If isFir Then vn = 1
        fir_setMethod(vFIR_, vn)
    End Sub
    Public Sub solveByIIR(ByVal tp As IIRType_E, ByVal gain As Double, ByVal param1 As Double, ByVal param2 As Double)
        ' The native call takes gain before the type, then both parameters and a constant 0.
        fir_solveByIIR(vFIR_, gain, tp, param1, param2, 0)
        vIsOwnData_ = True
        vIsFir_ = False
    End Sub
    Public Sub SetIIRCoefficient(ByRef a(,) As Double, ByRef b(,) As Double)
        ' Each array goes with its own total length, so a and b may differ in size.
        fir_setIIRCoefficient(vFIR_, a(0, 0), b(0, 0), a.Length, b.Length)
    End Sub
    Public Sub SetIIRCoefficient(ByRef a() As Double, ByRef b() As Double)
        fir_setIIRCoefficient(vFIR_, a(0), b(0), a.Length, b.Length)
    End Sub
    Public Sub NewIIRFilter()
        fir_createIIR(vFIR_)
    End Sub
    Public Function GetIIRParam(ByRef x() As Double, ByRef y() As Double) As Boolean
        ' The buffers are sized from the coefficient count. A count of 4 gives n2 = 12, so each
        ' array has 13 slots, and the native call reports in nx and ny how many it filled.
        Dim n2 As Integer = (GetCoefficientSize() + 2) * 2
        ReDim x(n2)
        ReDim y(n2)
        Dim nx As Integer, ny As Integer
        fir_getIIRCoefficient(vFIR_, x(0), y(0), nx, ny)
        ' If either count is zero, this returns False and both arrays keep their full temporary
        ' size.
        If nx = 0 Or ny = 0 Then
            Return False
        End If
        ' The counts become upper bounds, so nx = 5 trims x to x(0) through x(4).
        nx -= 1 : ny -= 1
        ReDim Preserve x(nx)
        ReDim Preserve y(ny)
        Return True
    End Function
End Class

Public Class ClassFitPeak_c ' C语言对应的结构体
    Public data(,) As Double = {{0.0}}
    Public minVarNum As Integer = 2
    Public maxVarNum As Integer = 10
    Public seedCount As Integer = 18
    Public threadNum As Integer = 6
    Public limitError As Double = 0.0
    Public limitR As Double = 1.0
    ''' <summary>
    ''' Holds one FitPeak_s per split tried; Run rebuilds it each time.
    ''' </summary>
    Private var_ As List(Of FitPeak_s)
    ''' <summary>
    ''' Runs one fit with the split gn, ln and appends the result, with the returned error in er, to
    ''' var_.
    ''' </summary>
    Private Sub Solve(gn As Integer, ln As Integer)
        Dim vS As New FitPeak_s
        vS.er = nlinFitPeakByGaussLorentz(data, gn, ln, limitError, threadNum, seedCount, vS.y0, vS.varGauss, vS.varLorentz)
        var_.Add(vS)
    End Sub
    Public Sub Run()
        var_ = New List(Of FitPeak_s)
        For i As Integer = minVarNum To maxVarNum
            ' Keeps only totals of the form 3n + 1 from 4 upward; with the defaults 2 to 10 these
            ' are 4, 7 and 10, giving n = 1, 2 and 3.
            If i < 4 Or i Mod 3 <> 1 Then Continue For
            ' i - 1 is a multiple of 3 here, so the division is exact before conversion to
            ' Integer.
            Dim n As Integer = (i - 1) / 3
            ' Tries every split of n between the two counts, so n = 2 runs (0, 2), (1, 1) and (2,
            ' 0); the defaults produce 2 + 3 + 4 = 9 fits.
            For j As Integer = 0 To n
                Solve(j, n - j)
            Next
        Next
    End Sub
End Class

Public Class ClassFormDataLine
    Public a As Double '系数
    Public b As Double
    Public IsY1 As Boolean
    Public Pens As System.Drawing.Pen
    Public IsShow As Boolean
End Class
Public Class ClassFun
    Public fun As System.Func(Of Double(), Double) = Nothing
    Public fun2 As Func(Of Double, Double) = Nothing
    Public ode As ODEFunPtr2 = Nothing ' 传入nss的ode函数类型，用于传文本表达式
    Public var(0) As Double
    Public odeY(0) As Double
    Public odeDY(0) As Double
    Public index As Integer
    ''' <summary>
    ''' Writes x into slot index of var and evaluates fun on the whole vector, so one coordinate
    ''' varies while the others keep their current values; index must lie within var.
    ''' </summary>
    Public Function calcExpress(ByRef x As Double) As Double ' 因为要进行赋值加state，封装一层。
        var(index) = x
        Return fun(var)
    End Function
    Public Function calcExpress2(ByRef x As Double) As Double ' 因为要进行赋值加state，封装一层。
        Return fun2(x)
    End Function
    ''' <summary>
    ''' Copies odeY.Length values starting at y into odeY, calls ode, then copies odeDY.Length
    ''' values back starting at dy. odeY and odeDY must already be sized to the system, and y and dy
    ''' must start buffers at least that long.
    ''' </summary>
    Public Sub ODEFunCall(x As Double, ByRef y As Double, ByRef dy As Double)
        api_copy(y, odeY(0), odeY.Length)
        ode(x, odeY, odeDY)
        api_copy(odeDY(0), dy, odeDY.Length)
    End Sub
End Class
Public Class ClassKDE
    ''' <summary>
    ''' Stays IntPtr.Zero until Init; each method below checks it and falls back to 0.0, zero-filled
    ''' arrays or an empty string.
    ''' </summary>
    Private vHande_ As IntPtr
    Public Sub New()
        vHande_ = IntPtr.Zero
    End Sub
    Public Sub Init(ByVal tp As KDEType_E)
        vHande_ = pdfManger_createKDEFun(tp)
    End Sub
    Public Sub Init(ByRef x As Matrix, ByRef cdf As Matrix)
        ' The automatic kernel on the points x; the error call against their CDF values sets them.
        Init(KDEType_E.Auto_E)
        CalcCDFSumError(x.K1, cdf.K1)
    End Sub

    Public Sub Dispose()
        If vHande_ <> IntPtr.Zero Then
            api_FreeHandle(vHande_)
            vHande_ = IntPtr.Zero
        End If
    End Sub

    Public Function IsNothing() As Boolean
        Return IntPtr.Zero = vHande_
    End Function
    Public Sub SetWidthBySame(ByVal w As Double)
        If vHande_ <> IntPtr.Zero Then pdfManger_KDESetWidth(vHande_, w)
    End Sub
    Public Sub SetWidthByZoom(ByVal r As Double)
        If vHande_ <> IntPtr.Zero Then pdfManger_KDESetWidthByR(vHande_, r)
    End Sub
    Public Sub SetParam(ByRef param() As Double)
        If vHande_ <> IntPtr.Zero Then pdfManger_KDESetParam(vHande_, param(0))
    End Sub
    Public Sub SetParam(ByRef param(,) As Double)
        If vHande_ <> IntPtr.Zero Then pdfManger_KDESetParam(vHande_, param(0, 0))
    End Sub
    Public Function CalcCDFSumError(ByVal x As Double, ByVal cdf As Double) As Double
        Dim n As Integer = 1
        If vHande_ <> IntPtr.Zero Then Return pdfManger_KDECalcCDFSumError(vHande_, x, cdf, n)
        Return 0.0
    End Function
    Public Function CalcCDFSumError(ByRef x() As Double, ByRef cdf() As Double) As Double
        ' Returns 0.0 both without a handle and when the arrays differ in length, so 0.0 alone
        ' does not show that the native error was zero.
        If vHande_ <> IntPtr.Zero And x.Length = cdf.Length Then Return pdfManger_KDECalcCDFSumError(vHande_, x(0), cdf(0), x.Length)
        Return 0.0
    End Function
    Public Function CalcCDFSumError(ByRef x(,) As Double, ByRef cdf(,) As Double) As Double
        If vHande_ <> IntPtr.Zero And x.Length = cdf.Length Then Return pdfManger_KDECalcCDFSumError(vHande_, x(0, 0), cdf(0, 0), x.Length)
        Return 0.0
    End Function
    Public Function CalcPDFSumError(ByVal x As Double, ByVal pdf As Double) As Double
        Dim n As Integer = 1
        If vHande_ <> IntPtr.Zero Then Return pdfManger_KDECalcPDFSumError(vHande_, x, pdf, n)
        Return 0.0
    End Function
    Public Function CalcPDFSumError(ByRef x() As Double, ByRef pdf() As Double) As Double
        If vHande_ <> IntPtr.Zero And x.Length = pdf.Length Then Return pdfManger_KDECalcPDFSumError(vHande_, x(0), pdf(0), x.Length)
        Return 0.0
    End Function
    Public Function CalcPDFSumError(ByRef x(,) As Double, ByRef pdf(,) As Double) As Double
        If vHande_ <> IntPtr.Zero And x.Length = pdf.Length Then Return pdfManger_KDECalcPDFSumError(vHande_, x(0, 0), pdf(0, 0), x.Length)
        Return 0.0
    End Function

    Public Sub SetParam(ByVal param As Double)
        If vHande_ <> IntPtr.Zero Then pdfManger_KDESetParam(vHande_, param)
    End Sub
    Public Function GetParamSize() As Integer
        If vHande_ <> IntPtr.Zero Then Return pdfManger_KDEGetParamSize(vHande_)
        Return 0
    End Function
    Public Function CaclPDF(ByVal x As Double) As Double
        Dim y As Double
        If vHande_ <> IntPtr.Zero Then
            pdfManger_KDECalcPDF(vHande_, x, y, 1)
            Return y
        End If
        Return 0.0
    End Function
    ''' <summary>
    ''' y is sized like x; without a handle it comes back full of zeros.
    ''' </summary>
    Public Function CaclPDF(ByRef x() As Double) As Double()
        Dim y(0) As Double
        ReDim y(x.Length - 1)
        If vHande_ <> IntPtr.Zero Then
            pdfManger_KDECalcPDF(vHande_, x(0), y(0), x.Length)
            Return y
        End If
        Return y
    End Function
    Public Function CaclPDF(ByRef x(,) As Double) As Double(,)
        Dim y(0, 0) As Double
        Dim n1 As Integer = x.GetLength(0)
        ' The column count comes from the total size: x of 10 by 3 gives n2 = 3 and y(9, 2).
        Dim n2 As Integer = x.Length / n1
        ReDim y(n1 - 1, n2 - 1)
        If vHande_ <> IntPtr.Zero Then
            pdfManger_KDECalcPDF(vHande_, x(0, 0), y(0, 0), x.Length)
            Return y
        End If
        Return y
    End Function
    Public Function CaclCDF(ByVal x As Double) As Double
        Dim y As Double
        If vHande_ <> IntPtr.Zero Then
            pdfManger_KDECalcCDF(vHande_, x, y, 1)
            Return y
        End If
        Return 0.0
    End Function
    Public Function CaclCDF(ByRef x() As Double) As Double()
        Dim y(0) As Double
        ReDim y(x.Length - 1)
        If vHande_ <> IntPtr.Zero Then
            pdfManger_KDECalcCDF(vHande_, x(0), y(0), x.Length)
            Return y
        End If
        Return y
    End Function
    Public Function CaclCDF(ByRef x(,) As Double) As Double(,)
        Dim y(0, 0) As Double
        Dim n1 As Integer = x.GetLength(0)
        Dim n2 As Integer = x.Length / n1
        ReDim y(n1 - 1, n2 - 1)
        If vHande_ <> IntPtr.Zero Then
            pdfManger_KDECalcCDF(vHande_, x(0, 0), y(0, 0), x.Length)
            Return y
        End If
        Return y
    End Function
    Public Function GetExpress() As String
        If vHande_ = IntPtr.Zero Then Return ""
        ' Reads the returned native pointer as an ANSI string.
        Return Marshal.PtrToStringAnsi(pdfManger_KDEGetFunExpress(vHande_))
    End Function
End Class

Public Class ClassKdTree
    ''' <summary>
    ''' True for an inner node whose points went to leftNode and rightNode; False for a leaf that
    ''' scans its own index list.
    ''' </summary>
    Public isOwnNodes As Boolean
    ''' <summary>
    ''' Row numbers into the data matrix, used from slot 1; slot 0 is unused.
    ''' </summary>
    Public index(0) As Integer
    Public depth As Byte
    Public dimension As Integer
    Public median As Double
    ''' <summary>
    ''' max and min hold the extent of this node's points along its own dimension; the parent's
    ''' BuildNode sets them through GetMaxMin.
    ''' </summary>
    Public max As Double
    Public min As Double
    Public leftNode As ClassKdTree
    Public rightNode As ClassKdTree
    ''' <summary>
    ''' Reads fields in the order WriteData writes them, then for each child a presence flag
    ''' followed by that child's subtree, depth first and left before right.
    ''' </summary>
    Public Sub ReadData(ByRef fr As System.IO.FileStream)
        isOwnNodes = ReadBoolean(fr)
        index = Read1D_Integer(fr)
        depth = fr.ReadByte
        dimension = ReadInteger(fr)
        median = ReadDouble(fr)
        max = ReadDouble(fr)
        min = ReadDouble(fr)
        If ReadBoolean(fr) Then
            leftNode = New ClassKdTree
            leftNode.ReadData(fr)
        End If
        If ReadBoolean(fr) Then
            rightNode = New ClassKdTree
            rightNode.ReadData(fr)
        End If
    End Sub
    Public Sub WriteData(ByRef fw As System.IO.FileStream)
        WriteBoolean(isOwnNodes, fw)
        Write1D_Integer(index, fw)
        fw.WriteByte(depth)
        WriteInteger(dimension, fw)
        WriteDouble(median, fw)
        WriteDouble(max, fw)
        WriteDouble(min, fw)
        WriteBoolean(leftNode IsNot Nothing, fw)
        If leftNode IsNot Nothing Then leftNode.WriteData(fw)
        WriteBoolean(rightNode IsNot Nothing, fw)
        If rightNode IsNot Nothing Then rightNode.WriteData(fw)
    End Sub
    Public Sub GetMaxMin(ByRef data(,) As Double)
        Dim n = index.Length - 1
        ' With no points, max and min stay as they were.
        If n < 1 Then Exit Sub
        max = data(index(1), dimension)
        min = max
        For i As Integer = 2 To n
            If data(index(i), dimension) > max Then
                max = data(index(i), dimension)
            ElseIf data(index(i), dimension) < min Then
                min = data(index(i), dimension)
            End If
        Next
    End Sub
    Public Sub BuildNode(ByRef data(,) As Double, ByRef maxDimension As Integer, ByRef maxDepth As Byte, ByRef maxCount As Integer, ByRef medianCount As Integer)
        Dim i As Integer, li As Integer, ri As Integer, u As Integer

        leftNode = New ClassKdTree
        rightNode = New ClassKdTree


        ' Children split on the next column and wrap to 0 after maxDimension, so maxDimension is
        ' the last column index.
        leftNode.dimension = dimension + 1
        If leftNode.dimension > maxDimension Then leftNode.dimension = 0
        rightNode.dimension = leftNode.dimension

        leftNode.depth = depth + 1
        rightNode.depth = depth + 1

        ' Estimates the median: it starts from the first point and, among the first min(n,
        ' medianCount) points, moves to any value not below the current one until cn reaches mn =
        ' i \ 2. For values 5, 3, 8, 9, 7 with medianCount 5, mn = 2 and the walk stops at 8.
        median = data(index(1), dimension)
        Dim n As Integer = index.Length - 1
        Dim mn As Integer = 0 ' 中间个数
        Dim cn As Integer = 1 ' 前几个找中间值
        If n < medianCount Then
            i = n
        Else
            i = medianCount
        End If

        mn = i \ 2

        For u = 2 To i
            If data(index(u), dimension) >= median Then
                If cn < mn Then
                    median = data(index(u), dimension)
                    cn += 1
                End If

            End If
        Next
        ' The second pass counts points below the median (cn, left side) and takes the rest as mn
        ' (right side); in the example 5, 3 and 7 go left and 8 and 9 go right.
        cn = 0
        mn = 0
        For u = 1 To n
            If data(index(u), dimension) < median Then cn += 1
        Next
        mn = n - cn
        ' Each child's index array gets a spare slot 0 to keep the 1-based layout.
        ReDim leftNode.index(cn)
        ReDim rightNode.index(mn)
        li = 0 : ri = 0
        For u = 1 To n
            If data(index(u), dimension) < median Then
                li += 1
                leftNode.index(li) = index(u)
            Else
                ri += 1
                rightNode.index(ri) = index(u)
            End If
        Next
        ' After the split this node keeps no points of its own.
        isOwnNodes = True
        ReDim index(0)
        leftNode.GetMaxMin(data)
        rightNode.GetMaxMin(data)
        ' A child splits further only while below maxDepth and holding more than maxCount points;
        ' otherwise it stays a leaf. If every value equals the median, all points go right, and
        ' the depth limit is what ends that recursion.
        If leftNode.depth < maxDepth Then
            If cn <= maxCount Then ' 不需要自身节点了，因为在上一层有data
                leftNode.isOwnNodes = False
            Else
                leftNode.BuildNode(data, maxDimension, maxDepth, maxCount, medianCount)
            End If

            If mn <= maxCount Then
                rightNode.isOwnNodes = False
            Else
                rightNode.BuildNode(data, maxDimension, maxDepth, maxCount, medianCount)
            End If

        Else
            leftNode.isOwnNodes = False
            rightNode.isOwnNodes = False
        End If
    End Sub
    ''' <summary>
    ''' d2 carries the best squared distance so far and di its row. d2 must start above any real
    ''' distance or nothing is recorded, and xn is the last coordinate index, e.g. 2 for 3D points.
    ''' </summary>
    Public Sub SearchNearestNeighbor(ByRef data(,) As Double, ByRef x() As Double, ByRef xn As Integer, ByRef d2 As Double, ByRef di As Integer)
        Dim d As Double
        If isOwnNodes Then
            ' Outside the node's extent, the squared gap to the nearest edge is a lower bound, and
            ' the whole node is skipped unless it is below d2. Example: x = 1, min = 3 and d2 = 9
            ' give d = 4, so the node is searched.
            If x(dimension) < min Then
                d = (min - x(dimension)) * (min - x(dimension))
                If d < d2 Then
FL_min:
                    ' The nearer side goes first so d2 can shrink before the far side is tested
                    ' against the squared gap to the median.
                    leftNode.SearchNearestNeighbor(data, x, xn, d2, di)
                    d = (median - x(dimension)) * (median - x(dimension))
                    If d < d2 Then
                        rightNode.SearchNearestNeighbor(data, x, xn, d2, di)
                    End If
                End If
            ElseIf x(dimension) > max Then
                d = (x(dimension) - max) * (x(dimension) - max)
                If d < d2 Then
FL_max:
                    rightNode.SearchNearestNeighbor(data, x, xn, d2, di)
                    d = (x(dimension) - median) * (x(dimension) - median)
                    If d < d2 Then
                        leftNode.SearchNearestNeighbor(data, x, xn, d2, di)
                    End If
                End If
            ElseIf x(dimension) < median Then
                ' Inside the extent the bound is zero, so the jump enters the search block
                ' directly and skips the edge test.
                GoTo FL_min
            Else
                GoTo FL_max
            End If
        Else
            Dim n As Integer = index.Length - 1
            For i As Integer = 1 To n
                Dim v As Double = 0
                For u As Integer = 0 To xn
                    v += (x(u) - data(index(i), u)) * (x(u) - data(index(i), u))
                Next
                ' Strict less-than keeps the first row found among equal distances.
                If v < d2 Then
                    di = index(i)
                    d2 = v
                End If
            Next i
        End If
    End Sub
    ''' <summary> 
    ''' 搜索
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="x">给定的点</param>
    ''' <param name="xn">从0开始数，最后一位</param>
    ''' <param name="radius">半径</param>
    ''' <param name="matchIndex">匹配到的点</param>
    ''' <param name="matchDist">匹配到的距离平方</param>
    Public Sub SearchByRadius(ByRef data(,) As Double, ByRef x() As Double, ByRef xn As Integer, ByRef radius As Double, ByRef matchIndex() As Integer, ByRef matchDist() As Double, ByRef currentSize As Integer, ByRef currentIndex As Integer)
        ' radius is compared with squared distances, so it is a squared radius, and every test
        ' uses <= so points exactly on the boundary are kept.
        Dim d As Double
        If isOwnNodes Then
            If x(dimension) < min Then
                d = (min - x(dimension)) * (min - x(dimension))
                If d <= radius Then
FL_min:
                    leftNode.SearchByRadius(data, x, xn, radius, matchIndex, matchDist, currentSize, currentIndex)
                    d = (median - x(dimension)) * (median - x(dimension))
                    If d <= radius Then
                        rightNode.SearchByRadius(data, x, xn, radius, matchIndex, matchDist, currentSize, currentIndex)
                    End If
                End If
            ElseIf x(dimension) > max Then
                d = (x(dimension) - max) * (x(dimension) - max)
                If d <= radius Then
FL_max:
                    rightNode.SearchByRadius(data, x, xn, radius, matchIndex, matchDist, currentSize, currentIndex)
                    d = (x(dimension) - median) * (x(dimension) - median)
                    If d <= radius Then
                        leftNode.SearchByRadius(data, x, xn, radius, matchIndex, matchDist, currentSize, currentIndex)
                    End If
                End If
            ElseIf x(dimension) < median Then
                GoTo FL_min
            Else
                GoTo FL_max
            End If
        Else
            Dim n As Integer = index.Length - 1
            For i As Integer = 1 To n
                Dim v As Double = 0
                For u As Integer = 0 To xn
                    v += (x(u) - data(index(i), u)) * (x(u) - data(index(i), u))
                Next
                If v <= radius Then
                    ' Grows both arrays by 128 slots once currentIndex passes the upper bound
                    ' currentSize; from size 0, the second match raises currentSize to 128.
                    ' Callers must pass arrays with upper bound at least currentSize, and on
                    ' return currentIndex is the match count.
                    If currentIndex > currentSize Then
                        currentSize += 128
                        ReDim Preserve matchDist(currentSize)
                        ReDim Preserve matchIndex(currentSize)
                    End If
                    matchIndex(currentIndex) = index(i)
                    matchDist(currentIndex) = v
                    currentIndex += 1
                End If

            Next i
        End If
    End Sub

End Class
