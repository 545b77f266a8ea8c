''' <summary>
''' Wraps a native polynomial-fit handle. SetParam builds the handle from matched x and y samples,
''' or from a two-column array, for degree n. CalcError and the two objective functions return the
''' fit error for a parameter theta, while GetResult and SolveDone read back the fitted R, t and
''' coefficients a. TargetFun and LocalDiffFun share minError_ and bestTheta_ to keep the lowest
''' error seen across repeated optimizer calls, which SolveDone then starts from before showing the
''' result in the FormNumber window. Each SetParam calls Dispose first, so an old handle is freed
''' and the tracked best is reset.
''' </summary>
Public Class ClassPolyRFit
    Dim handle_ As IntPtr = IntPtr.Zero
    Dim n_ As Integer = 0
    Dim vMain_ As FormNumber = Nothing
    Dim minError_ As Double = 1.0E+300
    Dim bestTheta_ As Double = 0
    Public Sub New(Optional ByVal obj As FormNumber = Nothing)
        vMain_ = obj
    End Sub
    Public Function SetParam(ByRef x() As Double, ByRef y() As Double, ByVal n As Integer) As Boolean
        ' A degree-n fit needs at least n+1 points, so n=2 requires three samples.
        If x.Length <> y.Length Or n < 0 Or x.Length < n + 1 Then
            Return False
        End If
        Dispose()
        n_ = n
        ' Only the first element is passed ByRef, so the native side receives the start of the
        ' array's contiguous data.
        handle_ = polyRFit_create(x(0), y(0), x.Length, n)
        Return True
    End Function
    Public Function SetParam(ByRef x(,) As Double, ByRef y(,) As Double, ByVal n As Integer) As Boolean
        If x.Length <> y.Length Or n < 0 Or x.Length < n + 1 Then
            Return False
        End If
        Dispose()
        n_ = n
        handle_ = polyRFit_create(x(0, 0), y(0, 0), x.Length, n)
        Return True
    End Function
    Public Function SetParam(ByRef xy(,) As Double, ByVal n As Integer) As Boolean
        Dim row As Integer = xy.GetLength(0)
        ' Requires exactly two columns: a 5x2 array gives row=5 and Length=10, which equals 5+5.
        If row + row <> xy.Length Or n < 0 Or row < n + 1 Then
            Return False
        End If
        Dispose()
        n_ = n
        handle_ = polyRFit_create2(xy(0, 0), row, n)
        Return True
    End Function
    Public Function CalcError(ByVal theta As Double, Optional ByVal needOpt As Boolean = False) As Double
        If handle_ <> System.IntPtr.Zero Then
            If needOpt Then
                Return polyRFit_calcError(handle_, theta, 1)
            Else
                Return polyRFit_calcError(handle_, theta, 0)
            End If
        Else
            Return 1.0E+300
        End If
    End Function
    Public Function GetResult(ByRef R(,) As Double, ByRef t() As Double, ByRef a() As Double) As Boolean
        If handle_ = IntPtr.Zero Then
            Return False
        End If
        ' R becomes 2x2, t gets 2 elements and a gets n+1 coefficients, the sizes getParam fills.
        ReDim a(n_), t(1), R(1, 1)
        polyRFit_getParam(handle_, R(0, 0), t(0), a(0))
        Return True
    End Function
    Public Sub SolveDone()
        If handle_ = IntPtr.Zero Or vMain_ Is Nothing Then
            Exit Sub
        End If
        ' Evaluates from the best theta found so far with the optimization flag set, then reads
        ' back the theta the native side settled on.
        minError_ = polyRFit_calcError(handle_, bestTheta_, 1)
        bestTheta_ = polyRFit_getBestTheta(handle_)
        Dim R(1, 1) As Double, t(1) As Double, a(n_) As Double, x(n_) As Double
        ' Re-evaluates at that theta without optimization so that getParam returns the parameters
        ' of that fit.
        polyRFit_calcError(handle_, bestTheta_, 0)
        polyRFit_getParam(handle_, R(0, 0), t(0), a(0))
        Dim p As ClassSymMatrix, isShowConst As Boolean
        ' Exponents 0 to n pair with a(i), so coefficient a(i) multiplies x to the power i.
        For i As Integer = 0 To n_
            x(i) = i
        Next
        p = New ClassSymMatrix
        p.rowNum = 1
        p.colNum = 1
        p.ptr = sym_createPolyByParam(a(0), x(0), a.Length)
        isShowConst = vMain_.IsDispConstant
        vMain_.BringToFront()
        vMain_.Focus()
        vMain_.RichTextBox_math1.Focus()
        ' Constants are shown while the results are written, and the user's setting saved above is
        ' restored afterwards.
        vMain_.IsDispConstant = True
        vMain_.SaveSymMatrix(p, 0, True)
        vMain_.ShowMatrix(R, 1)
        vMain_.ShowMatrix(t, 2)
        vMain_.IsDispConstant = isShowConst
    End Sub

    '目标函数：用于寻找可能存在的抛物线区域
    Public Function TargetFun(ByRef x As Double) As Double
        If handle_ <> IntPtr.Zero Then
            Dim e As Double = polyRFit_calcError(handle_, x, 0)
            If e < minError_ Then
                minError_ = e
                bestTheta_ = x
            End If
            Return e
        Else
            Return 1.0E+300
        End If
    End Function
    '目标函数：用于局部优化的目标函数
    Public Function LocalDiffFun(ByVal x() As Double) As Double
        If handle_ <> IntPtr.Zero Then
            Dim e As Double = polyRFit_calcError(handle_, x(0), 1)
            ' The refined theta is written back into x(0), so the caller's array carries it.
            x(0) = polyRFit_getBestTheta(handle_)
            If e < minError_ Then
                minError_ = e
                bestTheta_ = x(0)
            End If
            Return e
        Else
            Return 1.0E+300
        End If
    End Function
    Public Sub Dispose()
        If handle_ <> IntPtr.Zero Then
            api_FreeHandle(handle_)
            handle_ = IntPtr.Zero
        End If
        ' Resetting keeps a new fit from being compared against errors from the previous one.
        minError_ = 1.0E+300
        bestTheta_ = 0
    End Sub
End Class
