' Exposes a flat library of script-callable functions: real and Plural (a value with Real and Imag
' parts and a bad flag) mathematics, statistics and signal processing over arrays, matrix
' decompositions, equation and optimisation solvers, coordinate conversions, neural-network
' helpers, and access to variables and displays of a host FormNumber window. Many members are thin
' adapters: they check array shapes, size output arrays from the input's dimensions, and pass the
' first element of each array plus an element count to external routines such as the data_, math_,
' slam_ and matrix functions. Plural wrappers often turn a bad input straight into a bad result
' before delegating to Plural's own methods. Members that read or write script variables, show
' matrices, run code or call Run_Function go through the module-level objForm_, so SetObjForm has
' to run before them. Calls that may arrive on a worker thread reach the window's ShowMatrix
' through Invoke.
Imports System.Net
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Public Module ModuleExportFun
    ''' <summary>
    ''' Host window shared by every member that touches script variables, matrix display, code
    ''' execution or Run_Function. It stays Nothing until SetObjForm runs, and those members then
    ''' throw NullReferenceException on their first use of it.
    ''' </summary>
    Private objForm_ As FormNumber = Nothing

    ''' <summary>
    ''' Hands the callee the first element by reference together with data.Length, which counts
    ''' every element across both dimensions, so a 3 x 4 array is described as 12 values with no row
    ''' or column count. An empty array throws IndexOutOfRangeException at data(0, 0) before any
    ''' call is made.
    ''' </summary>
    Public Function DataMean(ByRef data(,) As Double) As Double
        Return data_calcDataMean(data(0, 0), data.Length)
    End Function

    ''' <summary>
    ''' One-dimensional form of the same call: the count is the array length, and an empty array
    ''' fails at data(0).
    ''' </summary>
    Public Function DataMean(ByRef data() As Double) As Double
        Return data_calcDataMean(data(0), data.Length)
    End Function

    ''' <summary>
    ''' Median over the same flattened view as DataMean: a 2 x 5 array goes out as one run of 10
    ''' values.
    ''' </summary>
    Public Function DataMedian(ByRef data(,) As Double) As Double
        Return data_calcDataMedian(data(0, 0), data.Length)
    End Function

    Public Function DataMedian(ByRef data() As Double) As Double
        Return data_calcDataMedian(data(0), data.Length)
    End Function

    ''' <summary>
    ''' Skewness follows the same pattern; the two-dimensional overload passes no shape information,
    ''' only the total count.
    ''' </summary>
    Public Function DataSkewness(ByRef data(,) As Double) As Double
        Return data_calcDataSkewness(data(0, 0), data.Length)
    End Function

    ''' <summary>
    ''' The mean angle is computed from the flattened values; both overloads differ only in how the
    ''' first element is addressed.
    ''' </summary>
    Public Function DataMeanAngle(ByRef data(,) As Double) As Double
        Return data_calcMeanAngle(data(0, 0), data.Length)
    End Function

    Public Function DataMeanAngle(ByRef data() As Double) As Double
        Return data_calcMeanAngle(data(0), data.Length)
    End Function

    Public Function DataSkewness(ByRef data() As Double) As Double
        Return data_calcDataSkewness(data(0), data.Length)
    End Function

    ''' <summary>
    ''' Kurtosis over all elements, with the same empty-array failure at the first index.
    ''' </summary>
    Public Function DataKurtosis(ByRef data(,) As Double) As Double
        Return data_calcDataKurtosis(data(0, 0), data.Length)
    End Function

    Public Function DataKurtosis(ByRef data() As Double) As Double
        Return data_calcDataKurtosis(data(0), data.Length)
    End Function

    ''' <summary>
    ''' Standard deviation from data_calcDataStd; DataVar below reuses the same routine.
    ''' </summary>
    Public Function DataStdDev(ByRef data(,) As Double) As Double
        Return data_calcDataStd(data(0, 0), data.Length)
    End Function

    Public Function DataStdDev(ByRef data() As Double) As Double
        Return data_calcDataStd(data(0), data.Length)
    End Function

    ''' <summary>
    ''' Squares the standard deviation returned for the flattened data, so a standard deviation of 2
    ''' gives a variance of 4. Whatever normalisation data_calcDataStd uses carries over unchanged
    ''' into the variance.
    ''' </summary>
    Public Function DataVar(ByRef data(,) As Double) As Double
        Return Math.Pow(data_calcDataStd(data(0, 0), data.Length), 2)
    End Function

    Public Function DataVar(ByRef data() As Double) As Double
        Return Math.Pow(data_calcDataStd(data(0), data.Length), 2)
    End Function

    ''' <summary>
    ''' 使用内部函数，必须设置窗口，由主窗口调用
    ''' </summary>
    ''' <param name="obj"></param>
    Public Sub SetObjForm(ByRef obj As FormNumber)
        ' Only stores the reference; nothing is checked, so passing Nothing returns the module to
        ' the state where the objForm_-dependent members throw.
        objForm_ = obj
    End Sub

    Public Function GetObjForm() As FormNumber
        Return objForm_
    End Function

#Region "-------------------调用外部库-----------------"
    ''' <summary>
    ''' APILoadLibrary and API_LoadLibrary, and the three pairs that follow, are two spellings of
    ''' the same four entry points and forward straight through; a handle from either load function
    ''' can be given to either free function, since both call the same FreeLibrary.
    ''' </summary>
    Public Function APILoadLibrary(s As String) As IntPtr
        Return ModuleFun.ApiLoadLibrary(s)
    End Function

    Public Function APIFreeLibrary(h As IntPtr) As Boolean
        Return FreeLibrary(h)
    End Function

    Public Function APIGetProcAddress(h As IntPtr, funName As String) As IntPtr
        Return GetProcAddress(h, funName)
    End Function

    ''' <summary>
    ''' Marshal.GetDelegateForFunctionPointer needs a non-generic delegate type in t and a non-zero
    ''' pointer; it throws ArgumentException or ArgumentNullException otherwise, and nothing here
    ''' catches that.
    ''' </summary>
    Public Function APIGetDelegateForFunctionPointer(h As IntPtr, t As Type) As [Delegate]
        Return Marshal.GetDelegateForFunctionPointer(h, t)
    End Function

    Public Function API_LoadLibrary(s As String) As IntPtr
        Return ModuleFun.ApiLoadLibrary(s)
    End Function

    Public Function API_FreeLibrary(h As IntPtr) As Boolean
        Return FreeLibrary(h)
    End Function

    Public Function API_GetProcAddress(h As IntPtr, funName As String) As IntPtr
        Return GetProcAddress(h, funName)
    End Function

    Public Function API_GetDelegateForFunctionPointer(h As IntPtr, t As Type) As [Delegate]
        Return Marshal.GetDelegateForFunctionPointer(h, t)
    End Function
#End Region

    ''' <summary>
    ''' Uses the ^ operator defined for Plural; no bad-value check happens here, so any handling of
    ''' bad operands belongs to that operator.
    ''' </summary>
    Public Function pPow(ByRef x As Plural, ByRef y As Plural) As Plural
        Return x ^ y
    End Function

    ''' <summary>
    ''' Passes t and the output res by reference with a count of 1, so the callee writes one value
    ''' straight into the local res.
    ''' </summary>
    Public Function UnsymSin(t As Double, A As Double, s As Double, wl As Double, wr As Double) As Double
        Dim res As Double
        math_calcUnsymSin(A, s, wl, wr, t, res, 1)
        Return res
    End Function

    ''' <summary>
    ''' The result array is allocated to t's length before the call and its first element is handed
    ''' over as the output buffer, with t.Length telling the callee how many values to fill.
    ''' </summary>
    Public Function UnsymSin(ByRef t() As Double, A As Double, s As Double, wl As Double, wr As Double) As Double()
        Dim res(t.Length - 1) As Double
        math_calcUnsymSin(A, s, wl, wr, t(0), res(0), t.Length)
        Return res
    End Function

    ''' <summary>
    ''' Builds an output with the same shape as t: m is the row count and n the last column index.
    ''' For a 3 x 4 t, m = 3 and n = 12 / 3 - 1 = 3, so res is dimensioned (2, 3), which is 3 x 4.
    ''' </summary>
    Public Function UnsymSin(ByRef t(,) As Double, A As Double, s As Double, wl As Double, wr As Double) As Double(,)
        Dim m, n As Integer
        m = t.GetLength(0)
        ' The / division produces a Double that is converted back to Integer; it is exact because
        ' Length is rows times columns.
        n = t.Length / m - 1
        Dim res(m - 1, n) As Double
        math_calcUnsymSin(A, s, wl, wr, t(0, 0), res(0, 0), t.Length)
        Return res
    End Function

    ''' <summary>
    ''' Returns x scaled to modulus 1. A bad input stays bad. An infinite real part gives plus or
    ''' minus 1 (or bad if the imaginary part is infinite too), an infinite imaginary part alone
    ''' gives plus or minus i, and otherwise both parts are divided by the modulus: (3, 4) has
    ''' modulus 5, so m = 0.2 and the result is (0.6, 0.8).
    ''' </summary>
    Public Function pSign(ByRef x As Plural) As Plural
        Dim res As New Plural
        If x.isBad Then
            res.SetBad()
            Return res
        End If
        ' The infinity branches come first because dividing by an infinite modulus would turn the
        ' finite part into 0 and the infinite part into NaN.
        If Double.IsInfinity(x.Real) Then
            If Double.IsInfinity(x.Imag) Then
                res.SetBad()
            ElseIf x.Real > 0 Then
                res.Real = 1
                res.Imag = 0
            Else
                res.Real = -1
                res.Imag = 0
            End If
            Return res
        End If
        If Double.IsInfinity(x.Imag) Then
            res.Real = 0
            If x.Imag > 0 Then
                res.Imag = 1
            Else
                res.Imag = -1
            End If
            Return res
        End If
        ' A zero input reaches this line with modulus 0, so m becomes +Infinity and 0 times
        ' Infinity makes both parts NaN; there is no separate zero branch.
        Dim m As Double = 1 / Math.Sqrt(x.Real ^ 2 + x.Imag ^ 2)
        res.Real = x.Real * m
        res.Imag = x.Imag * m
        Return res
    End Function

    ''' <summary>
    ''' Rounds each part independently with Math.Round's default mode, which sends halves to the
    ''' even neighbour: (2.5, 3.5) becomes (2, 4). Bad or infinite inputs give a bad result instead
    ''' of passing infinity through.
    ''' </summary>
    Public Function pRound(ByRef x As Plural) As Plural
        Dim res As New Plural
        ' Or rather than OrElse evaluates all three tests; none has side effects, so the outcome
        ' is the same either way.
        If x.isBad() Or Double.IsInfinity(x.Real) Or Double.IsInfinity(x.Imag) Then
            res.SetBad()
            Return res
        End If
        res.Imag = Math.Round(x.Imag)
        res.Real = Math.Round(x.Real)
        Return res
    End Function

    ''' <summary>
    ''' Ceiling per part: (1.2, -1.2) becomes (2, -1). The bad and infinity guard matches pRound.
    ''' </summary>
    Public Function pRoundUp(ByRef x As Plural) As Plural
        Dim res As New Plural
        If x.isBad() Or Double.IsInfinity(x.Real) Or Double.IsInfinity(x.Imag) Then
            res.SetBad()
            Return res
        End If
        res.Imag = Math.Ceiling(x.Imag)
        res.Real = Math.Ceiling(x.Real)
        Return res
    End Function

    ''' <summary>
    ''' Floor per part: (1.2, -1.2) becomes (1, -2), again with the same guard.
    ''' </summary>
    Public Function pRoundDown(ByRef x As Plural) As Plural
        Dim res As New Plural
        If x.isBad() Or Double.IsInfinity(x.Real) Or Double.IsInfinity(x.Imag) Then
            res.SetBad()
            Return res
        End If
        res.Imag = Math.Floor(x.Imag)
        res.Real = Math.Floor(x.Real)
        Return res
    End Function

    ''' <summary>
    ''' pLn and pLog10 are pure aliases for pLog and pLg.
    ''' </summary>
    Public Function pLn(ByRef x As Plural) As Plural
        Return pLog(x)
    End Function

    Public Function pLog10(ByRef x As Plural) As Plural
        Return pLg(x)
    End Function

    ''' <summary>
    ''' Takes the natural logarithm through PluralLog and then multiplies both the real and the
    ''' imaginary part by one fixed factor. A bad log result is returned without scaling.
    ''' </summary>
    Public Function pLg(ByRef x As Plural) As Plural
        Dim res As Plural = x.PluralLog(x)
        If res.isBad Then Return res
        res.Real *= 0.434294481903252
        res.Imag *= 0.434294481903252
        Return res
    End Function

    ''' <summary>
    ''' Inverse secant as the inverse cosine of the reciprocal. The bad check runs before 1 / x, so
    ''' a bad x is never divided; the division itself uses Plural's operator, which also decides
    ''' what 1 / 0 gives.
    ''' </summary>
    Public Function pASec(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return pACos(1 / x)
    End Function

    ''' <summary>
    ''' The ...2 inverse variants differ from the unsuffixed ones only by calling the ...2 function,
    ''' which passes False instead of True to the Plural method.
    ''' </summary>
    Public Function pASec2(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return pACos2(1 / x)
    End Function

    ''' <summary>
    ''' Inverse cosecant through pASin of the reciprocal, guarded the same way as pASec.
    ''' </summary>
    Public Function pACsc(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return pASin(1 / x)
    End Function

    Public Function pACsc2(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return pASin2(1 / x)
    End Function

    ''' <summary>
    ''' Inverse hyperbolic secant through pACosh(1 / x); pASech2 uses pACosh2 instead.
    ''' </summary>
    Public Function pASech(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return pACosh(1 / x)
    End Function

    Public Function pASech2(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return pACosh2(1 / x)
    End Function

    ''' <summary>
    ''' Inverse hyperbolic cosecant through pASinh(1 / x); pACsch2 uses pASinh2.
    ''' </summary>
    Public Function pACsch(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return pASinh(1 / x)
    End Function

    Public Function pACsch2(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return pASinh2(1 / x)
    End Function

    ''' <summary>
    ''' Reciprocal of PluralSin; a bad sine result goes straight into Plural's division operator.
    ''' </summary>
    Public Function pCsc(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return 1 / x.PluralSin(x)
    End Function

    ''' <summary>
    ''' Reciprocal of PluralSinh, with the same bad-input guard as pCsc.
    ''' </summary>
    Public Function pCsch(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return 1 / x.PluralSinh(x)
    End Function

    ''' <summary>
    ''' Reciprocal of PluralCos; where the cosine is zero the outcome is whatever Plural division
    ''' gives for 1 / 0.
    ''' </summary>
    Public Function pSec(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return 1 / x.PluralCos(x)
    End Function

    ''' <summary>
    ''' Reciprocal of PluralCosh, guarded for a bad input only.
    ''' </summary>
    Public Function pSech(ByRef x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return 1 / x.PluralCosh(x)
    End Function

    ''' <summary>
    ''' Real shortcut: a positive x takes Math.Log and leaves Imag as New Plural set it. Zero and
    ''' negative values are placed in a Plural and sent through PluralLog, so they get that method's
    ''' handling instead of the NaN or -Infinity Math.Log would return. NaN in gives a bad result.
    ''' </summary>
    Public Function pLog(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            If x > 0 Then
                res.Real = Math.Log(x)
            Else
                res.Real = x
                res = res.PluralLog(res)
            End If
        End If
        Return res
    End Function

    Public Function pLog(x As Plural) As Plural
        Return x.PluralLog(x)
    End Function

    Public Function pAbs(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) Then
            res.SetBad()
        Else
            res.Real = Math.Abs(x)
        End If
        Return res
    End Function

    ''' <summary>
    ''' Modulus sqrt(Real^2 + Imag^2) stored in the real part: (3, 4) gives 5.
    ''' </summary>
    Public Function pAbs(x As Plural) As Plural
        Dim res As New Plural
        If x.isBad Then
            res.SetBad()
        Else
            ' Squaring each part overflows to Infinity once a part exceeds about 1.3e154, even
            ' where the modulus itself would still fit in a Double.
            res.Real = Math.Sqrt(x.Real ^ 2 + x.Imag ^ 2)
        End If
        Return res
    End Function

    ''' <summary>
    ''' A negative input is answered directly as a purely imaginary result, so -4 gives (0, 2); zero
    ''' and positive values go to the real part. NaN gives bad.
    ''' </summary>
    Public Function pSqrt(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            If x >= 0 Then
                res.Real = Math.Sqrt(x)
            Else
                res.Imag = Math.Sqrt(-x)
            End If
        End If
        Return res
    End Function

    Public Function pSqrt(x As Plural) As Plural
        Return x.PluralSqrt(x)
    End Function

    ''' <summary>
    ''' Real shortcut for exp: NaN becomes bad, otherwise only the real part is set. The Plural
    ''' overload below delegates to PluralExp.
    ''' </summary>
    Public Function pExp(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = Math.Exp(x)
        End If
        Return res
    End Function

    Public Function pExp(x As Plural) As Plural
        Return x.PluralExp(x)
    End Function

    ''' <summary>
    ''' The real sine, cosine and tangent shortcuts call math_sin, math_cos and math_tan rather than
    ''' System.Math; the Plural overloads use Plural's own methods.
    ''' </summary>
    Public Function pSin(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = math_sin(x)
        End If
        Return res
    End Function

    Public Function pSin(x As Plural) As Plural
        Return x.PluralSin(x)
    End Function

    Public Function pCos(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = math_cos(x)
        End If
        Return res
    End Function

    Public Function pCos(x As Plural) As Plural
        Return x.PluralCos(x)
    End Function

    Public Function pTan(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = math_tan(x)
        End If
        Return res
    End Function

    Public Function pTan(x As Plural) As Plural
        Return x.PluralTan(x)
    End Function

    ''' <summary>
    ''' Computed as 1 / math_tan(x); where the tangent is exactly 0 the division gives an infinite
    ''' real part rather than a bad Plural.
    ''' </summary>
    Public Function pCot(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = 1 / math_tan(x)
        End If
        Return res
    End Function

    ''' <summary>
    ''' A bad tangent is returned as it is; otherwise the reciprocal goes through Plural division.
    ''' </summary>
    Public Function pCot(x As Plural) As Plural
        Dim res As Plural = x.PluralTan(x)
        If res.isBad Then
            Return res
        Else
            Return 1 / res
        End If
    End Function

    Public Function pSinh(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = Math.Sinh(x)
        End If
        Return res
    End Function

    Public Function pSinh(x As Plural) As Plural
        Return x.PluralSinh(x)
    End Function

    Public Function pCosh(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = Math.Cosh(x)
        End If
        Return res
    End Function

    Public Function pCosh(x As Plural) As Plural
        Return x.PluralCosh(x)
    End Function

    Public Function pTanh(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = Math.Tanh(x)
        End If
        Return res
    End Function

    Public Function pTanh(x As Plural) As Plural
        Return x.PluralTanh(x)
    End Function

    ''' <summary>
    ''' Uses 1 / Math.Tanh(x), so x = 0 gives Tanh = 0 and an infinite real part, not a bad result.
    ''' </summary>
    Public Function pCoth(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = 1 / Math.Tanh(x)
        End If
        Return res
    End Function

    Public Function pCoth(x As Plural) As Plural
        Dim res As Plural = x.PluralTanh(x)
        If res.isBad Then
            Return res
        Else
            Return 1 / res
        End If
    End Function

    ''' <summary>
    ''' Inside [-1, 1] the real Math.Asin answer is used. Outside that range Math.Asin would return
    ''' NaN, so the value is lifted into a Plural and PluralAsin (with True) produces the result
    ''' instead; x = 2 takes this second path.
    ''' </summary>
    Public Function pASin(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            If Math.Abs(x) <= 1 Then
                res.Real = Math.Asin(x)
            Else
                res.Real = x
                res = res.PluralAsin(res, True)
            End If
        End If
        Return res
    End Function

    Public Function pASin(x As Plural) As Plural
        Return x.PluralAsin(x, True)
    End Function

    ''' <summary>
    ''' Same range split as pASin, using Math.Acos inside [-1, 1] and PluralAcos outside.
    ''' </summary>
    Public Function pACos(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            If Math.Abs(x) <= 1 Then
                res.Real = Math.Acos(x)
            Else
                res.Real = x
                res = res.PluralAcos(res, True)
            End If
        End If
        Return res
    End Function

    Public Function pACos(x As Plural) As Plural
        Return x.PluralAcos(x, True)
    End Function

    ''' <summary>
    ''' No range split is needed, since Math.Atan accepts every real value including infinities.
    ''' </summary>
    Public Function pATan(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = Math.Atan(x)
        End If
        Return res
    End Function

    Public Function pATan(x As Plural) As Plural
        Return x.PluralAtan(x, True)
    End Function

    ''' <summary>
    ''' Uses Atan(1 / x). For x = 0 the division gives +Infinity and Math.Atan(+Infinity) is pi/2,
    ''' while -0.0 gives -Infinity and -pi/2.
    ''' </summary>
    Public Function pACot(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = Math.Atan(1 / x)
        End If
        Return res
    End Function

    ''' <summary>
    ''' The reciprocal is taken first and passed as the argument; x only serves as the instance
    ''' through which PluralAtan is reached.
    ''' </summary>
    Public Function pACot(x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return x.PluralAtan(1 / x, True)
    End Function

    ''' <summary>
    ''' Same range split as pASin, but the out-of-range path passes False to PluralAsin.
    ''' </summary>
    Public Function pASin2(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            If Math.Abs(x) <= 1 Then
                res.Real = Math.Asin(x)
            Else
                res.Real = x
                res = res.PluralAsin(res, False)
            End If
        End If
        Return res
    End Function

    Public Function pASin2(x As Plural) As Plural
        Return x.PluralAsin(x, False)
    End Function

    ''' <summary>
    ''' Same as pACos except that False is passed to PluralAcos outside [-1, 1].
    ''' </summary>
    Public Function pACos2(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            If Math.Abs(x) <= 1 Then
                res.Real = Math.Acos(x)
            Else
                res.Real = x
                res = res.PluralAcos(res, False)
            End If
        End If
        Return res
    End Function

    Public Function pACos2(x As Plural) As Plural
        Return x.PluralAcos(x, False)
    End Function

    ''' <summary>
    ''' Despite the name this is a single-argument arctangent, identical to pATan for reals; only
    ''' the Plural overload differs, passing False.
    ''' </summary>
    Public Function pATan2(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = Math.Atan(x)
        End If
        Return res
    End Function

    Public Function pATan2(x As Plural) As Plural
        Return x.PluralAtan(x, False)
    End Function

    ''' <summary>
    ''' Real form matches pACot; the Plural overload below passes False to PluralAtan.
    ''' </summary>
    Public Function pACot2(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = Math.Atan(1 / x)
        End If
        Return res
    End Function

    Public Function pACot2(x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return x.PluralAtan(1 / x, False)
    End Function

    ''' <summary>
    ''' Every non-NaN real is wrapped in a Plural and sent through the Plural overload, so real and
    ''' Plural callers share one path; only NaN is stopped here.
    ''' </summary>
    Public Function pASinh(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = x
            res = pASinh(res)
        End If
        Return res
    End Function

    Public Function pASinh(x As Plural) As Plural
        Return x.PluralAsinh(x, True)
    End Function

    ''' <summary>
    ''' Same wrapping as pASinh, so real inputs below 1 reach PluralAcosh rather than a real-only
    ''' routine.
    ''' </summary>
    Public Function pACosh(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = x
            res = pACosh(res)
        End If
        Return res
    End Function

    Public Function pACosh(x As Plural) As Plural
        Return x.PluralAcosh(x, True)
    End Function

    ''' <summary>
    ''' Same wrapping as pASinh; real inputs outside (-1, 1) are left to PluralAtanh.
    ''' </summary>
    Public Function pATanh(ByRef x As Double) As Plural
        Dim res As New Plural
        If Double.IsNaN(x) = True Then
            res.SetBad()
        Else
            res.Real = x
            res = pATanh(res)
        End If
        Return res
    End Function

    Public Function pATanh(x As Plural) As Plural
        Return x.PluralAtanh(x, True)
    End Function

    ''' <summary>
    ''' Computes 1 / x as a Double and calls the Double overload of pATanh; x = 0 sends +Infinity
    ''' there.
    ''' </summary>
    Public Function pACoth(ByRef x As Double) As Plural
        If Double.IsNaN(x) = True Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        End If
        Return pATanh(1 / x)
    End Function

    ''' <summary>
    ''' Reciprocal through Plural division, then PluralAtanh with True; pACoth2 below is identical
    ''' except for False.
    ''' </summary>
    Public Function pACoth(x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        Else
            Return x.PluralAtanh(1 / x, True)
        End If
    End Function

    ''' <summary>
    ''' Plural-only ...2 variants: the same calls as pASinh, pACosh and pATanh with False in place
    ''' of True.
    ''' </summary>
    Public Function pASinh2(x As Plural) As Plural
        Return x.PluralAsinh(x, False)
    End Function

    Public Function pACosh2(x As Plural) As Plural
        Return x.PluralAcosh(x, False)
    End Function

    Public Function pATanh2(x As Plural) As Plural
        Return x.PluralAtanh(x, False)
    End Function

    Public Function pACoth2(x As Plural) As Plural
        If x.isBad Then
            Dim resE As New Plural
            resE.SetBad()
            Return resE
        Else
            Return x.PluralAtanh(1 / x, False)
        End If
    End Function

    ''' <summary>
    ''' Special-function forwarders from here on call the Plural method with the same value as
    ''' instance and argument, and add no bad check of their own.
    ''' </summary>
    Public Function pGamma(ByRef x As Plural) As Plural
        Return x.PluralGamma(x)
    End Function

    Public Function pDiGamma(ByRef x As Plural) As Plural
        Return x.PluralDiffGamma(x)
    End Function

    Public Function pEi(ByRef x As Plural) As Plural
        Return x.PluralEi(x)
    End Function

    ''' <summary>
    ''' The Bessel and Hankel wrappers pass Nothing as the final argument, so callers cannot supply
    ''' it; the two Hankel kinds share PluralHankel, selected by the Boolean.
    ''' </summary>
    Public Function pBesselJ(n As Plural, x As Plural) As Plural
        Return x.PluralBesselJ(n, x, Nothing)
    End Function

    Public Function pBesselK(n As Plural, x As Plural) As Plural
        Return x.PluralBesselK(n, x, Nothing)
    End Function

    Public Function pBesselY(n As Plural, x As Plural) As Plural
        Return x.PluralBesselY(n, x, Nothing)
    End Function

    Public Function pHankel1(n As Plural, x As Plural) As Plural
        Return x.PluralHankel(n, x, True, Nothing)
    End Function

    Public Function pHankel2(n As Plural, x As Plural) As Plural
        Return x.PluralHankel(n, x, False, Nothing)
    End Function

    Public Function pBesselI(n As Plural, x As Plural) As Plural
        Return x.PluralBesselI(n, x, Nothing)
    End Function

    Public Function pAiryAi(ByRef x As Plural) As Plural
        Return x.PluralAiryAi(x)
    End Function

    Public Function pAiryBi(ByRef x As Plural) As Plural
        Return x.PluralAiryBi(x)
    End Function

    Public Function pErf(ByRef x As Plural) As Plural
        Return x.PluralErf(x)
    End Function

    Public Function pLnGamma(ByRef x As Plural) As Plural
        Return x.PluralGammln(x)
    End Function

    ''' <summary>
    ''' beta函数
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pBeta(x As Plural, y As Plural) As Plural
        ' Computes Gamma(x) Gamma(y) / Gamma(x + y) from three pGamma calls and Plural operators:
        ' x = 2, y = 3 gives 1 * 2 / 24 = 1/12.
        If x.isBad() Or y.isBad Then
            Dim re As New Plural
            re.SetBad()
            Return re
        End If
        ' Only the inputs are checked for bad; a bad or overflowing Gamma value travels on through
        ' the multiplication and division.
        Return pGamma(x) * pGamma(y) / pGamma(x + y)
    End Function

    ''' <summary>
    ''' Kei and Ker share PluralKelvin_KerOrKei, with the final Boolean set to True for Ker and
    ''' False for Kei.
    ''' </summary>
    Public Function pKelvinBei(x As Plural, y As Plural) As Plural
        Return x.PluralKelvinBei(x, y, Nothing)
    End Function

    Public Function pKelvinBer(x As Plural, y As Plural) As Plural
        Return x.PluralKelvinBer(x, y, Nothing)
    End Function

    Public Function pKelvinKei(x As Plural, y As Plural) As Plural
        Return x.PluralKelvin_KerOrKei(x, y, Nothing, False)
    End Function

    Public Function pKelvinKer(x As Plural, y As Plural) As Plural
        Return x.PluralKelvin_KerOrKei(x, y, Nothing, True)
    End Function

    ''' <summary>
    ''' The four spherical wrappers call one Plural method and differ only in the selector 1, 2, 31
    ''' or 32.
    ''' </summary>
    Public Function pSphericalBesselJ(n As Plural, x As Plural) As Plural
        Return x.PluralSphericalBesselJorY(n, x, 1, Nothing)
    End Function

    Public Function pSphericalBesselY(n As Plural, x As Plural) As Plural
        Return x.PluralSphericalBesselJorY(n, x, 2, Nothing)
    End Function

    Public Function pSphericalHankel1(n As Plural, x As Plural) As Plural
        Return x.PluralSphericalBesselJorY(n, x, 31, Nothing)
    End Function

    Public Function pSphericalHankel2(n As Plural, x As Plural) As Plural
        Return x.PluralSphericalBesselJorY(n, x, 32, Nothing)
    End Function

    Public Function pCosIntegral(x As Plural) As Plural
        Return x.PluralCi(x)
    End Function

    Public Function pSinIntegral(x As Plural) As Plural
        Return x.PluralSi(x)
    End Function

    Public Function pHyperbolicCosineIntegral(x As Plural) As Plural
        Return x.PluralChi(x)
    End Function

    Public Function pHyperbolicSineIntegral(x As Plural) As Plural
        Return x.PluralShi(x)
    End Function

    ''' <summary>
    ''' Passes the fixed arguments 1000 and 1.0E-16; callers cannot change them.
    ''' </summary>
    Public Function pMulLog(x As Plural) As Plural
        Return x.PluralMulLog(x, 1000, 1.0E-16)
    End Function

    ''' <summary>
    ''' Calls PluralLogSine and halves both parts of its result. A bad input or a bad intermediate
    ''' is returned without halving.
    ''' </summary>
    Public Function pLogCosine(x As Plural) As Plural
        If x.isBad Then
            Dim re As New Plural
            re.SetBad()
            Return re
        End If
        Dim res As Plural = x.PluralLogSine(x, Nothing)
        If res.isBad Then Return res
        res.Real /= 2
        res.Imag /= 2
        Return res
    End Function

    Public Function pLogSine(x As Plural) As Plural
        Return x.PluralLogSine(x, Nothing)
    End Function

    Public Function pBinomial(m As Plural, n As Plural) As Plural
        Return m.PluralBinomial(m, n)
    End Function

    Public Function pFresnelCosineIntegral(x As Plural) As Plural
        Return x.PluralFresnelCosineIntegral(x)
    End Function

    Public Function pFresnelSineIntegral(x As Plural) As Plural
        Return x.PluralFresnelSineIntegral(x)
    End Function

    ''' <summary>
    ''' Chains PluralExp and PluralAtan (with True), then doubles both parts of the arctangent and
    ''' subtracts a fixed offset from the real part. A bad input short-circuits to bad before any of
    ''' this.
    ''' </summary>
    Public Function pGudermannian(x As Plural) As Plural
        If x.isBad Then
            Dim re As New Plural
            re.SetBad()
            Return re
        End If
        Dim res As Plural = x.PluralExp(x)
        res = res.PluralAtan(res, True)
        ' The compound assignments read the field they update, so res.Imag += res.Imag is exactly
        ' twice Imag and the next line yields twice Real minus the offset.
        res.Imag += res.Imag
        res.Real += res.Real - 1.5707963267948966
        Return res
    End Function

    Public Function pRiemannZeta(x As Plural) As Plural
        Return x.PluralZeta(x)
    End Function

    ''' <summary>
    ''' M and W share PluralWhittaker, with True selecting M and False selecting W; the fourth
    ''' argument is always Nothing here.
    ''' </summary>
    Public Function pWhittakerM(a As Plural, b As Plural, z As Plural) As Plural
        Return a.PluralWhittaker(a, b, z, Nothing, True)
    End Function

    Public Function pWhittakerW(a As Plural, b As Plural, z As Plural) As Plural
        Return a.PluralWhittaker(a, b, z, Nothing, False)
    End Function

    ''' <summary>
    ''' Only the real parts of a and b are used, a fresh ClassMatrix is created per call, and the
    ''' fixed 16 is passed as its last argument. Unlike the real MittagLeffler with an n argument
    ''' further down, this path does not need objForm_.
    ''' </summary>
    Public Function pMittagLeffler(a As Plural, b As Plural, z As Plural) As Plural
        Dim m As New ClassMatrix
        Return m.MittagLeffler(a.Real, b.Real, z, 16)
    End Function

    ''' <summary>
    ''' Sn, Cn and Dn share PluralJacobiSnCnDn with selector 1, 2 or 3.
    ''' </summary>
    Public Function pJacobiSn(u As Plural, k As Plural) As Plural
        Return u.PluralJacobiSnCnDn(u, k, 1)
    End Function

    Public Function pJacobiCn(u As Plural, k As Plural) As Plural
        Return u.PluralJacobiSnCnDn(u, k, 2)
    End Function

    Public Function pJacobiDn(u As Plural, k As Plural) As Plural
        Return u.PluralJacobiSnCnDn(u, k, 3)
    End Function

    Public Function pJacobiZeta(m As Plural, k As Plural) As Plural
        Return m.PluralJacobiZeta(m, k)
    End Function

    ''' <summary>
    ''' Called on z with no argument, unlike most wrappers here, which pass the value explicitly.
    ''' </summary>
    Public Function pDilogarithmIntegral(z As Plural) As Plural
        Return z.PluralDilogarithmIntegral()
    End Function

    Public Function pEllipticRC(x As Plural, y As Plural) As Plural
        Return x.PluralEllipticRC(x, y)
    End Function

    ''' <summary>
    ''' Evaluated as RJ with the fourth argument equal to z, reusing PluralEllipticRJ instead of a
    ''' separate RD routine.
    ''' </summary>
    Public Function pEllipticRD(x As Plural, y As Plural, z As Plural) As Plural
        Return x.PluralEllipticRJ(x, y, z, z)
    End Function

    Public Function pEllipticRF(x As Plural, y As Plural, z As Plural) As Plural
        Return x.PluralEllipticRF(x, y, z)
    End Function

    Public Function pEllipticRG(x As Plural, y As Plural, z As Plural) As Plural
        Return x.PluralEllipticRG(x, y, z)
    End Function

    Public Function pEllipticRJ(x As Plural, y As Plural, z As Plural, w As Plural) As Plural
        Return x.PluralEllipticRJ(x, y, z, w)
    End Function

    ''' <summary>
    ''' Angle from Math.Atan2(Imag, Real), placed in the real part, in the range -pi to pi: (-1, 0)
    ''' gives pi and (0, -1) gives -pi/2. The bad flag of x is not consulted.
    ''' </summary>
    Public Function pArg(x As Plural) As Plural
        Return New Plural With {.Real = Math.Atan2(x.Imag, x.Real)}
    End Function

    Public Function pImag(x As Plural) As Double
        Return x.Imag
    End Function

    Public Function pReal(x As Plural) As Double
        Return x.Real
    End Function

    ''' <summary>
    ''' Negates the imaginary part; a bad input gives a bad result.
    ''' </summary>
    Public Function pConj(ByRef x As Plural) As Plural
        Dim res As New Plural
        If x.isBad Then
            res.SetBad()
            Return res
        End If
        res.Real = x.Real
        res.Imag = -x.Imag
        Return res
    End Function

    ''' <summary>
    ''' 求解复数矩阵方程A*x=b，A是n1行n2列的复数矩阵，b是n1行的复数列矩阵,x是n2行复数列矩阵
    ''' </summary>
    ''' <param name="A"></param>
    ''' <param name="b"></param>
    ''' <returns></returns>
    ''' <remarks>成功求解条件：n2 x n2的矩阵abT的秩与其增广矩阵的秩相等。abT=A^T * conj(A)，其中conj(A)是A的每个元素取共轭
    ''' 所转化的线性方程AT*conj(A) *x= AT*conj(b)的最小二乘解（若有唯一可行解也是最小二乘解），所以求得最小二乘可行解即可
    '''</remarks>
    Public Function pSolveEquation(ByRef A(,) As Plural, ByRef b() As Plural) As Plural()
        ' Turns the complex system into a real one of twice the size: each entry a + bi becomes
        ' the 2 x 2 block [[a, -b], [b, a]] and each right-hand value becomes the pair (Re, Im),
        ' so real unknowns alternate Re, Im. For A = [1 + 2i] and b = [3 + 4i] the real system is
        ' [[1, -2], [2, 1]] times [xr, xi] = [3, 4], giving xr = 2.2, xi = -0.4, i.e. x = 2.2 -
        ' 0.4i. The unknown count n2 is A.Length \ b.Length.
        Dim n1, n2, n11, n22 As Integer
        n1 = b.Length
        n2 = A.Length \ n1
        ' n22 and n11 are the last indices of the doubled real matrix: twice the columns minus 1
        ' and twice the rows minus 1.
        n22 = n2 + n2 - 1
        n11 = n1 + n1 - 1
        n1 = n1 - 1
        n2 = n2 - 1
        ' 第二行放置虚部
        Dim Ar(,) As Double = New Double(0, 0) {}
        Dim br(,) As Double = New Double(0, 0) {}
        Redim Ar(n11, n22)
        Redim br(n11, 0)
        Dim xCount, yCount, j, i As Integer
        ' xCount walks the real rows two at a time (the Re row, then the Im row) while yCount
        ' walks the real columns two at a time for each complex column.
        xCount = 0
        ' 初始化
        For i = 0 To n1
            yCount = 0
            For j = 0 To n2
                Ar(xCount, yCount) = A(i, j).Real
                Ar(xCount + 1, yCount) = A(i, j).Imag
                yCount += 1
                ' Ar starts at zero, so -= stores -Imag; this fills the top-right cell of the 2 x
                ' 2 block.
                Ar(xCount, yCount) -= A(i, j).Imag
                Ar(xCount + 1, yCount) = A(i, j).Real
                yCount += 1
            Next
            br(xCount, 0) = b(i).Real
            xCount += 1
            br(xCount, 0) = b(i).Imag
            xCount += 1
        Next
        ' 求解实数列矩阵
        Dim cm As New ClassMatrix
        Dim isOk As Boolean = False
        Dim x(,) As Double = cm.Math_Matrix_Div_Gauss(Ar, br, isOk)
        Dim resPlural() As Plural = New Plural(0) {}
        Redim resPlural(n2)
        ' The real solution is a column with Re and Im interleaved; this loop regroups each
        ' consecutive pair into one Plural.
        xCount = 0
        For i = 0 To n2
            resPlural(i) = New Plural With {.Real = x(xCount, 0), .Imag = x(xCount + 1, 0)}
            xCount += 2
        Next
        Return resPlural
    End Function

    Public Function API_Matrix2DTo1D(ByRef a(,) As Double) As Double()
        Return CopyArry2DTo1D(a)
    End Function

    ''' <summary>
    ''' Returns column j as a new array with one entry per row. The guard j * m &gt;= a.Length
    ''' rejects a j at or past the column count: for a 3 x 4 array, j = 4 gives 12 &gt;= 12 and
    ''' Nothing comes back; negative j is rejected directly.
    ''' </summary>
    Public Function API_GetMatrixCol(ByRef a(,) As Double, j As Integer) As Double()
        Dim m As Integer = a.GetLength(0)
        If j < 0 Or j * m >= a.Length Then
            Return Nothing
        End If

        Dim res(0) As Double
        m -= 1
        Redim res(m)
        For i As Integer = 0 To m
            res(i) = a(i, j)
        Next

        Return res
    End Function

    Public Function API_GetObject([var] As String) As Object
        ' Names are lower-cased and stripped of spaces before lookup, so "My Var" and "myvar" find
        ' the same entry; an unknown name gives Nothing.
        [var] = [var].ToLower.Replace(" ", "")
        Dim inx As Integer = objForm_.GetObjIndex([var])
        If inx = -1 Then
            Return Nothing
        End If
        Return objForm_.ObjVar_(inx).Value
    End Function

    ''' <summary>
    ''' Here the name goes to NameIsApply without the lower-case and space normalisation the other
    ''' accessors apply, and the slot written is the one objForm_.ObjIndex returns for obj.
    ''' </summary>
    Public Function API_SetObject([var] As String, ByRef obj As Object) As Boolean
        If objForm_.NameIsApply([var]) = False Then
            Return False
        End If

        Dim index As Integer = objForm_.ObjIndex(obj)
        objForm_.ObjVar_(index).Value = obj
        Return True
    End Function

    ''' <summary>
    ''' Looks the normalised name up in objForm_.Math1 and returns that entry's K1; -1 from
    ''' GetMathIndex yields Nothing.
    ''' </summary>
    Public Function API_GetMatrix([var] As String) As Double(,)
        [var] = [var].ToLower.Replace(" ", "")
        Dim ind As Integer = objForm_.GetMathIndex([var])
        If ind <> -1 Then
            Return objForm_.Math1(ind).K1
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Normalises the name and, if NameIsApply accepts it, stores it in objForm_.Names(0) and then
    ''' shows k through ShowMatrix(k, 0). A rejected name returns False without touching the form.
    ''' </summary>
    Public Function API_SetMatrix([var] As String, ByVal k(,) As Integer) As Boolean
        [var] = [var].ToLower.Replace(" ", "")
        If objForm_.NameIsApply([var]) = True Then
            objForm_.Names(0) = [var]
            ' Window controls belong to the UI thread, so a call from a worker thread is
            ' marshalled with Invoke, which blocks until ShowMatrix has run there; on the UI
            ' thread ShowMatrix is called directly.
            If objForm_.InvokeRequired Then
                objForm_.Invoke(New Action(Of Integer(,))(
                    Sub(v As Integer(,))
                        objForm_.ShowMatrix(v, 0)
                    End Sub), k)
            Else
                objForm_.ShowMatrix(k, 0)
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same flow as the Integer(,) overload, for a Double matrix.
    ''' </summary>
    Public Function API_SetMatrix([var] As String, ByVal k(,) As Double) As Boolean
        [var] = [var].ToLower.Replace(" ", "")
        If objForm_.NameIsApply([var]) = True Then
            objForm_.Names(0) = [var]
            If objForm_.InvokeRequired Then
                objForm_.Invoke(New Action(Of Double(,))(
                    Sub(v As Double(,))
                        objForm_.ShowMatrix(v, 0)
                    End Sub), k)
            Else
                objForm_.ShowMatrix(k, 0)
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same flow for a Double vector.
    ''' </summary>
    Public Function API_SetMatrix([var] As String, ByVal k() As Double) As Boolean
        [var] = [var].ToLower.Replace(" ", "")
        If objForm_.NameIsApply([var]) = True Then
            objForm_.Names(0) = [var]
            If objForm_.InvokeRequired Then
                objForm_.Invoke(New Action(Of Double())(
                    Sub(v() As Double)
                        objForm_.ShowMatrix(v, 0)
                    End Sub), k)
            Else
                objForm_.ShowMatrix(k, 0)
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same flow for an Integer vector.
    ''' </summary>
    Public Function API_SetMatrix([var] As String, ByVal k() As Integer) As Boolean
        [var] = [var].ToLower.Replace(" ", "")
        If objForm_.NameIsApply([var]) = True Then
            objForm_.Names(0) = [var]
            If objForm_.InvokeRequired Then
                objForm_.Invoke(New Action(Of Integer())(
                    Sub(v As Integer())
                        objForm_.ShowMatrix(v, 0)
                    End Sub), k)
            Else
                objForm_.ShowMatrix(k, 0)
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same flow for a single Double value.
    ''' </summary>
    Public Function API_SetMatrix([var] As String, ByVal k As Double) As Boolean
        [var] = [var].ToLower.Replace(" ", "")
        If objForm_.NameIsApply([var]) = True Then
            objForm_.Names(0) = [var]
            If objForm_.InvokeRequired Then
                objForm_.Invoke(New Action(Of Double)(
                    Sub(v As Double)
                        objForm_.ShowMatrix(v, 0)
                    End Sub), k)
            Else
                objForm_.ShowMatrix(k, 0)
            End If
            Return True
        End If
        Return False
    End Function

    Public Function API_ReadData(ByRef f As String, ByRef data(,) As Double) As Boolean
        Return ReadData(f, data)
    End Function

    ''' <summary>
    ''' 将值写入文件或者保存窗口中
    ''' </summary>
    ''' <param name="f"></param>
    ''' <param name="var"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function API_WriteData(ByRef f As String, ByRef var() As Object) As Boolean
        ' Forwards the file name and value array to WriteData unchanged.
        Return WriteData(f, var)
    End Function

    ''' <summary>
    ''' 将值写入文件或者保存窗口中
    ''' </summary>
    ''' <param name="var"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function API_WriteData(ByRef var() As Object) As Boolean
        ' Overloads without a file argument pass an empty string as f.
        Dim s As String = ""
        Return WriteData(s, var)
    End Function

    ''' <summary>
    ''' 将值写入文件或者保存窗口中
    ''' </summary>
    ''' <param name="f"></param>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function API_WriteData(ByRef f As String, ByRef x As Object) As Boolean
        ' A single value is wrapped in a one-element Object array, so every overload ends in the
        ' same WriteData(f, var).
        Dim var() As Object = New Object() {x}
        Return WriteData(f, var)
    End Function

    ''' <summary>
    ''' 将值写入文件或者保存窗口中
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function API_WriteData(ByRef x As Object) As Boolean
        Dim var() As Object = New Object() {x}
        Dim s As String = ""
        Return WriteData(s, var)
    End Function

    Public Function API_LineInterpolation1D(ByRef x() As Double, ByRef y(,) As Double, ByRef x1() As Double, ByRef y1(,) As Double) As Boolean
        Return LineInterpolation(x, y, x1, y1)
    End Function

    ''' <summary>
    ''' Rows come from b and columns from the total element count: a 4 x 3 a with a 4-element b
    ''' gives row 4 and col 3, with a right-hand-side count of 1. x has to be allocated already,
    ''' since only x(0) is passed and nothing here resizes it.
    ''' </summary>
    Public Sub API_SolveEqu(ByRef a(,) As Double, ByRef b() As Double, ByRef x() As Double)
        Dim row, col As Integer
        row = b.Length
        col = a.Length \ row
        api_solveLineEquation(a(0, 0), b(0), row, col, 1, x(0))
    End Sub

    ''' <summary>
    ''' Matrix form: p is the column count of a and q the column count of b, both derived from a's
    ''' row count. A 5 x 3 a with a 5 x 2 b gives p = 3 and q = 2; x is not resized here either.
    ''' </summary>
    Public Sub API_SolveEqu(ByRef a(,) As Double, ByRef b(,) As Double, ByRef x(,) As Double)
        Dim row, p, q As Integer
        row = a.GetLength(0)
        p = a.Length \ row
        q = b.Length \ row
        api_solveLineEquation(a(0, 0), b(0, 0), row, p, q, x(0, 0))
    End Sub

    Public Function Erfi(x As Double) As Double
        Return math_erfi(x)
    End Function

    Public Function LnErfi(x As Double) As Double
        Return math_lnErfi(x)
    End Function

    Public Function Dawson(x As Double) As Double
        Return math_dawson(x)
    End Function

    Public Function PolyLogarithm2(x As Double) As Double
        Return math_polyLogarithm2(x)
    End Function

    ''' <summary>
    ''' Evaluates the polynomial with coefficients a at each x, writing into a result of x's length;
    ''' a.Length is passed as the coefficient count.
    ''' </summary>
    Public Function PolyValue(ByRef a() As Double, ByRef x() As Double) As Double()
        Dim b(0) As Double
        Redim b(x.Length - 1)
        math_polyValue(a(0), x(0), b(0), a.Length, x.Length)
        Return b
    End Function

    ''' <summary>
    ''' The result mirrors x's shape: m is the row count and n the last column index, so a 2 x 3 x
    ''' gives b dimensioned (1, 2).
    ''' </summary>
    Public Function PolyValue(ByRef a() As Double, ByRef x(,) As Double) As Double(,)
        Dim m, n As Integer
        Dim b(0, 0) As Double
        m = x.GetLength(0)
        n = x.Length \ m - 1
        Redim b(m - 1, n)
        math_polyValue(a(0), x(0, 0), b(0, 0), a.Length, x.Length)
        Return b
    End Function

    ''' <summary>
    ''' Scalar form: x and the output b are passed by reference with a count of 1.
    ''' </summary>
    Public Function PolyValue(ByRef a() As Double, x As Double) As Double
        Dim b As Double
        math_polyValue(a(0), x, b, a.Length, 1)
        Return b
    End Function

    ''' <summary>
    ''' Returns Nothing for a negative degree, a degree above 10000, mismatched lengths or fewer
    ''' than two points.
    ''' </summary>
    Public Function PolyFit(ByRef x() As Double, ByRef y() As Double, n As Integer) As Double()
        If n < 0 Or n > 10000 Or x.Length <> y.Length Or x.Length < 2 Then
            Return Nothing
        End If
        ' Dim a(n) holds n + 1 coefficients, so n = 2 returns three values, and a.Length rather
        ' than n is what the fitter receives.
        Dim a(n) As Double
        math_polyFit(x(0), y(0), a(0), x.Length, a.Length)
        Return a
    End Function

    ''' <summary>
    ''' Rows of data are points and columns their coordinates; there must be at least as many rows
    ''' as columns or False is returned.
    ''' </summary>
    Public Function SuperSphereFit(ByRef data(,) As Double, ByRef c() As Double, ByRef r As Double) As Boolean
        Dim m, n As Integer
        m = data.GetLength(0)
        n = data.Length \ m
        If m < n Then Return False
        ' c is reallocated to n + 1 entries, so 10 points in 3 columns give a c of length 4;
        ' success is reported when the returned r is above -0.1.
        Redim c(n)
        r = math_supersphereFit(data(0, 0), m, n, c(0))
        Return r > -0.1
    End Function

    ''' <summary>
    ''' The real-valued forwarders from here on add no checks, so domain errors and NaN handling are
    ''' entirely up to the math_ routine called.
    ''' </summary>
    Public Function Csc(x As Double) As Double
        Return math_csc(x)
    End Function

    Public Function Acsc(x As Double) As Double
        Return math_acsc(x)
    End Function

    Public Function Csch(x As Double) As Double
        Return math_csch(x)
    End Function

    Public Function Acsch(x As Double) As Double
        Return math_acsch(x)
    End Function

    Public Function Sec(x As Double) As Double
        Return math_sec(x)
    End Function

    Public Function Asec(x As Double) As Double
        Return math_asec(x)
    End Function

    Public Function Sech(x As Double) As Double
        Return math_sech(x)
    End Function

    Public Function Asech(x As Double) As Double
        Return math_asech(x)
    End Function

    Public Function Cot(x As Double) As Double
        Return math_cot(x)
    End Function

    Public Function Acot(x As Double) As Double
        Return math_acot(x)
    End Function

    Public Function Coth(x As Double) As Double
        Return math_coth(x)
    End Function

    Public Function Acoth(x As Double) As Double
        Return math_acoth(x)
    End Function

    Public Function Erf(x As Double) As Double
        Return math_erf(x)
    End Function

    Public Function Erfc(x As Double) As Double
        Return math_erfc(x)
    End Function

    ''' <summary>
    ''' The two-argument Gamma calls math_igamma, while the one-argument Gamma below calls
    ''' math_gamma; the argument count decides which runs.
    ''' </summary>
    Public Function Gamma(s As Double, x As Double) As Double
        Return math_igamma(s, x)
    End Function

    Public Function Gamma(x As Double) As Double
        Return math_gamma(x)
    End Function

    ''' <summary>
    ''' The lower and upper incomplete gamma share math_incompleteGamma, chosen by the Boolean, with
    ''' the value written back through res.
    ''' </summary>
    Public Function IncompleteGammaLower(a As Double, x As Double) As Double
        Dim res As Double
        math_incompleteGamma(a, x, True, res)
        Return res
    End Function

    Public Function IncompleteGammaUpper(a As Double, x As Double) As Double
        Dim res As Double
        math_incompleteGamma(a, x, False, res)
        Return res
    End Function

    Public Function LnGamma(x As Double) As Double
        Return math_lngamma(x)
    End Function

    Public Function Zeta(x As Double) As Double
        Return math_zeta(x)
    End Function

    Public Function HurwitzZeta(s As Double, a As Double) As Double
        Return math_hurwitzZeta(s, a)
    End Function

    Public Function JacobiZeta(phi As Double, k As Double) As Double
        Return math_jacobiZeta(phi, k)
    End Function

    Public Function DirichletEta(x As Double) As Double
        Return math_dirichletEta(x)
    End Function

    Public Function DirichletBeta(x As Double) As Double
        Return math_dirichletBeta(x)
    End Function

    Public Function MittagLeffler(alpha As Double, beta As Double, z As Double) As Double
        Return math_mittagLeffler(alpha, beta, z)
    End Function

    Public Function Log10(x As Double) As Double
        Return math_log10(x)
    End Function

    Public Function Log2(x As Double) As Double
        Return math_log2(x)
    End Function

    Public Function Asinh(x As Double) As Double
        Return math_asinh(x)
    End Function

    Public Function Acosh(x As Double) As Double
        Return math_acosh(x)
    End Function

    Public Function Atanh(x As Double) As Double
        Return math_atanh(x)
    End Function

    Public Function DiGamma(x As Double) As Double
        Return math_digamma(x)
    End Function

    Public Function WrightOmega(x As Double) As Double
        Return math_wrightOmega(x)
    End Function

    Public Function WrightBessel(a As Double, b As Double, x As Double) As Double
        Return math_wrightBessel(a, b, x)
    End Function

    Public Function LambertW(x As Double) As Double
        Return math_lambertW(x)
    End Function

    Public Function InverseLambertW(x As Double) As Double
        Return math_invLambertW(x)
    End Function

    Public Function ExpSign(x As Double) As Double
        Return math_expSign(x)
    End Function

    Public Function LogSign(x As Double) As Double
        Return math_logSign(x)
    End Function

    Public Function AngerJ(v As Double, z As Double) As Double
        Return math_angerJ(v, z)
    End Function

    Public Function WeberE(v As Double, z As Double) As Double
        Return math_weberE(v, z)
    End Function

    Public Function SinIntegral(x As Double) As Double
        Return math_sineIntegral(x)
    End Function

    Public Function SinhIntegral(x As Double) As Double
        Return math_sinhIntegral(x)
    End Function

    Public Function CoshIntegral(x As Double) As Double
        Return math_coshIntegral(x)
    End Function

    Public Function CosIntegral(x As Double) As Double
        Return math_cosineIntegral(x)
    End Function

    Public Function LogIntegral(x As Double) As Double
        Return math_logIntegral(x)
    End Function

    Public Function EllipticRF(x As Double, y As Double, z As Double) As Double
        Return math_ellipticRF(x, y, z)
    End Function

    Public Function EllipticRC(x As Double, y As Double) As Double
        Return math_ellipticRC(x, y)
    End Function

    Public Function EllipticRJ(x As Double, y As Double, z As Double, rho As Double) As Double
        Return math_ellipticRJ(x, y, z, rho)
    End Function

    Public Function EllipticRD(x As Double, y As Double, z As Double) As Double
        Return math_ellipticRD(x, y, z)
    End Function

    Public Function JacobianAmp(u As Double, k As Double) As Double
        Return math_jacobiEllipticAm(u, k)
    End Function

    Public Function JacobianSn(u As Double, k As Double) As Double
        Return math_jacobiEllipticSn(u, k)
    End Function

    Public Function JacobianCn(u As Double, k As Double) As Double
        Return math_jacobiEllipticCn(u, k)
    End Function

    Public Function JacobianDn(u As Double, k As Double) As Double
        Return math_jacobiEllipticDn(u, k)
    End Function

    Public Function EllipticF(phi As Double, m As Double) As Double
        Return math_ellipticF(phi, m)
    End Function

    ''' <summary>
    ''' One-argument EllipticF calls math_ellipticK, the same routine as EllipticK further down, so
    ''' EllipticF(m) and EllipticK(m) agree.
    ''' </summary>
    Public Function EllipticF(m As Double) As Double
        Return math_ellipticK(m)
    End Function

    ''' <summary>
    ''' EllipticE(m) and EllipticE(phi, m) go to two different routines, math_ellipticE and
    ''' math_ellipticE2.
    ''' </summary>
    Public Function EllipticE(m As Double) As Double
        Return math_ellipticE(m)
    End Function

    Public Function EllipticE(phi As Double, m As Double) As Double
        Return math_ellipticE2(phi, m)
    End Function

    ''' <summary>
    ''' EllipticPI with three arguments uses math_ellipticPI; the two-argument form uses
    ''' math_ellipticPI2.
    ''' </summary>
    Public Function EllipticPI(n As Double, phi As Double, m As Double) As Double
        Return math_ellipticPI(n, phi, m)
    End Function

    Public Function EllipticPI(n As Double, m As Double) As Double
        Return math_ellipticPI2(n, m)
    End Function

    Public Function EllipticRG(x As Double, y As Double, z As Double) As Double
        Return math_ellipticRG(x, y, z)
    End Function

    Public Function EllipticRE(x As Double, y As Double) As Double
        Return math_ellipticRE(x, y)
    End Function

    Public Function EllipticRK(x As Double, y As Double) As Double
        Return math_ellipticRK(x, y)
    End Function

    Public Function EllipticBulirschCel(kc As Double, p As Double, a As Double, b As Double) As Double
        Return math_bulirschCel(kc, p, a, b)
    End Function

    Public Function EllipticBulirschEl1(x As Double, kc As Double) As Double
        Return math_bulirschEl1(x, kc)
    End Function

    Public Function EllipticBulirschEl2(x As Double, kc As Double, a As Double, b As Double) As Double
        Return math_bulirschEl2(x, kc, a, b)
    End Function

    Public Function EllipticBulirschEl3(x As Double, kc As Double, p As Double) As Double
        Return math_bulirschEl3(x, kc, p)
    End Function

    Public Function EllipticRM(x As Double, y As Double, z As Double) As Double
        Return math_ellipticRM(x, y, z)
    End Function

    Public Function HeumannLambda(phi As Double, k As Double) As Double
        Return math_heumannLambda(phi, k)
    End Function

    Public Function EllipticK(m As Double) As Double
        Return math_ellipticK(m)
    End Function

    Public Function ExpIntegral(x As Double) As Double
        Return math_expIntegral(x)
    End Function

    ''' <summary>
    ''' The two-argument ExpIntegral goes to math_expIntegralP, the one-argument form to
    ''' math_expIntegral.
    ''' </summary>
    Public Function ExpIntegral(p As Double, x As Double) As Double
        Return math_expIntegralP(p, x)
    End Function

    Public Function PolyGamma(n As Double, x As Double) As Double
        Return math_polyGamma(n, x)
    End Function

    Public Function normalDF(x As Double) As Double
        Return math_normalDF(x)
    End Function

    Public Function Beta(x As Double, y As Double) As Double
        Return math_beta(x, y)
    End Function

    Public Function IncompleteBeta(z As Double, a As Double, b As Double) As Double
        Return math_ibeta(z, a, b)
    End Function

    ''' <summary>
    ''' Math.Round's default mode rounds halves to even: 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Public Function Round(x As Double) As Double
        Return Math.Round(x)
    End Function

    Public Function Pow(x As Double, y As Double) As Double
        Return math_pow(x, y)
    End Function

    ''' <summary>
    ''' Argument order differs from the three-argument MittagLeffler above: z comes first here. z is
    ''' wrapped in a Plural with only its real part set, evaluated through objForm_.Run_Function
    ''' with n terms passed on, and only the real part of the answer is returned, so SetObjForm must
    ''' have run.
    ''' </summary>
    Public Function MittagLeffler(z As Double, alpha As Double, beta As Double, Optional n As Integer = 16) As Double
        Dim pz As New Plural
        pz.Real = z
        Return objForm_.Run_Function.MittagLeffler(alpha, beta, pz, n).Real
    End Function

    ''' <summary>
    ''' Optional arguments come through the ParamArray in fixed positions: var(0) weights, var(1)
    ''' factor (default -1), var(2) power (default 2) and var(3) order (default 1). A weights array
    ''' must have one entry per row, and any argument that fails to convert ends the call with
    ''' Nothing. y is cloned, and the clone res is the buffer passed on and returned.
    ''' </summary>
    Public Function DataSmooth(ByRef y(,) As Double, ParamArray [var]() As Object) As Double(,)
        ' With no ParamArray arguments weights stays this one-element zero array; a Nothing first
        ' argument instead puts the fixed large value into its single slot.
        Dim weights(0) As Double
        Dim factor, power As Double
        Dim order As Integer = 1
        Dim w() As Double
        If [var].Length <> 0 Then
            If [var](0) Is Nothing Then
                weights(0) = 2.0E+300
            Else
                Try
                    weights = CType([var](0), Double())
                    If weights.Length <> y.GetLength(0) Then
                        Return Nothing
                    End If
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
        End If
        factor = -1
        If [var].Length > 1 Then
            Try
                factor = CDbl([var](1))
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        power = 2
        If [var].Length > 2 Then
            Try
                power = CDbl([var](2))
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        order = 1
        If [var].Length > 3 Then
            Try
                order = CInt([var](3))
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        Dim res(,) As Double = CType(y.Clone(), Double(,))
        w = CType(weights.Clone(), Double())
        ' The last two counts are the row count and y.Length \ weights.Length: a 5 x 3 y with 5
        ' weights passes 5 and 3, while the one-element default weights make the second count the
        ' full element count 15.
        api_DataSmooth(res(0, 0), w(0), factor, power, order, y.GetLength(0), y.Length \ weights.Length)
        Return res
    End Function

    ''' <summary>
    ''' Vector form with the same argument rules; weights must match y.Length.
    ''' </summary>
    Public Function DataSmooth(ByRef y() As Double, ParamArray [var]() As Object) As Double()
        Dim weights(0) As Double
        Dim factor, power As Double
        Dim order As Integer = 1
        Dim w() As Double
        If [var].Length <> 0 Then
            If [var](0) Is Nothing Then
                weights(0) = 2.0E+300
            Else
                Try
                    weights = CType([var](0), Double())
                    If weights.Length <> y.Length Then
                        Return Nothing
                    End If
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
        End If
        factor = -1
        If [var].Length > 1 Then
            Try
                factor = CDbl([var](1))
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        power = 2
        If [var].Length > 2 Then
            Try
                power = CDbl([var](2))
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        order = 1
        If [var].Length > 3 Then
            Try
                order = CInt([var](3))
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        Dim res() As Double = CType(y.Clone(), Double())
        w = CType(weights.Clone(), Double())
        ' For a vector y.GetLength(0) equals y.Length, so n weights give a last count of 1, and
        ' the one-element default weights give y.Length.
        api_DataSmooth(res(0), w(0), factor, power, order, y.GetLength(0), y.Length \ weights.Length)
        Return res
    End Function

    ''' <summary>
    ''' Arguments must come in x, y pairs of Double arrays of equal length, e.g. API_Plot(x1, y1,
    ''' x2, y2). An odd count, no arguments, a value that is not a Double() or a length mismatch
    ''' returns Nothing before PlotFun sees the original ParamArray.
    ''' </summary>
    Public Function API_Plot(ParamArray xy() As Object) As 二维绘图
        If xy.Length Mod 2 <> 0 Or xy.Length = 0 Then
            Return Nothing
        End If
        Dim xArr(0) As Double
        Dim yArr(0) As Double
        For i As Integer = 0 To xy.Length - 2 Step 2
            Try
                xArr = CType(xy(i), Double())
                yArr = CType(xy(i + 1), Double())
                If xArr.Length <> yArr.Length Then
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        Next
        Return PlotFun(False, xy)
    End Function

    ''' <summary>
    ''' ServicePointManager.SecurityProtocol is process-wide, so allowing TLS 1.0, 1.1 and 1.2 here
    ''' also applies to every later connection made in the process.
    ''' </summary>
    Public Function API_DownLoadFile(ByRef url As String, ByRef f As String) As Boolean
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
        Return DownLoadFile(url, f)
    End Function

    ''' <summary>
    ''' Real-only transform: x(0) is passed again in the imaginary position with a length of 0, and
    ''' rReal and rImag are reallocated to x's length before the call.
    ''' </summary>
    Public Sub FFT(ByRef x() As Double, ByRef rReal() As Double, ByRef rImag() As Double)
        Dim n As Integer = x.Length - 1
        ReDim rReal(n)
        ReDim rImag(n)
        data_FFT(x(0), x.Length, x(0), 0, rReal(0), rImag(0))
    End Sub

    ''' <summary>
    ''' Accepts an n x 1 array (real) or an n x 2 array (real in column 0, imaginary in column 1);
    ''' the test rejects anything else and leaves rReal and rImag untouched. A 4 x 2 input has
    ''' Length 8 = 4 + 4 and passes. The columns are copied into separate re and im arrays because
    ''' the callee receives them as two buffers.
    ''' </summary>
    Public Sub FFT(ByRef x(,) As Double, ByRef rReal() As Double, ByRef rImag() As Double)
        Dim n As Integer = x.GetLength(0)
        If n + n <> x.Length And n <> x.Length Then
            Exit Sub
        End If
        n -= 1
        ReDim rReal(n)
        ReDim rImag(n)
        ' In the one-column case im keeps its single placeholder element and is passed with a
        ' count of 0.
        Dim re(0) As Double
        Dim im(0) As Double
        ReDim re(n)
        If n + 1 = x.Length Then
            For i As Integer = 0 To n
                re(i) = x(i, 0)
            Next
            data_FFT(re(0), re.Length, im(0), 0, rReal(0), rImag(0))
            Exit Sub
        End If
        ReDim im(n)
        For i As Integer = 0 To n
            re(i) = x(i, 0)
            im(i) = x(i, 1)
        Next
        data_FFT(re(0), re.Length, im(0), im.Length, rReal(0), rImag(0))
    End Sub

    ''' <summary>
    ''' Same input rules as the previous overload, but the spectrum comes back as one n x 2 array
    ''' with the real part in column 0 and the imaginary part in column 1. A rejected shape leaves r
    ''' untouched.
    ''' </summary>
    Public Sub FFT(ByRef x(,) As Double, ByRef r(,) As Double)
        Dim n As Integer = x.GetLength(0)
        If n + n <> x.Length And n <> x.Length Then
            Exit Sub
        End If
        n -= 1
        Dim re(0) As Double
        Dim im(0) As Double
        Dim outRe(0) As Double
        Dim outIm(0) As Double
        ReDim re(n)
        ReDim outRe(n)
        ReDim outIm(n)
        If n + 1 = x.Length Then
            For i As Integer = 0 To n
                re(i) = x(i, 0)
            Next
            data_FFT(re(0), re.Length, im(0), 0, outRe(0), outIm(0))
        Else
            ReDim im(n)
            For i As Integer = 0 To n
                re(i) = x(i, 0)
                im(i) = x(i, 1)
            Next
            data_FFT(re(0), re.Length, im(0), im.Length, outRe(0), outIm(0))
        End If
        ' r is reallocated only after the transform, so it is replaced by a fresh n x 2 array even
        ' if the caller passed one already sized.
        ReDim r(n, 1)
        For i As Integer = 0 To n
            r(i, 0) = outRe(i)
            r(i, 1) = outIm(i)
        Next
    End Sub

    ''' <summary>
    ''' Separate real and imaginary vectors; when their lengths differ nothing is computed and the
    ''' outputs keep their previous contents.
    ''' </summary>
    Public Sub FFT(ByRef x() As Double, ByRef y() As Double, ByRef rReal() As Double, ByRef rImag() As Double)
        If x.Length = y.Length Then
            Dim n As Integer = x.Length - 1
            ReDim rReal(n)
            ReDim rImag(n)
            data_FFT(x(0), x.Length, y(0), y.Length, rReal(0), rImag(0))
        End If
    End Sub

    ''' <summary>
    ''' Inverse transform of a real vector, built the same way as the real-only FFT.
    ''' </summary>
    Public Sub InvFFT(ByRef x() As Double, ByRef rReal() As Double, ByRef rImag() As Double)
        Dim n As Integer = x.Length - 1
        ReDim rReal(n)
        ReDim rImag(n)
        data_InvFFT(x(0), x.Length, x(0), 0, rReal(0), rImag(0))
    End Sub

    ''' <summary>
    ''' The output keeps x's shape (n and m here are last indices); the callee gets the flat element
    ''' count and alpha, which defaults to 1.
    ''' </summary>
    Public Function DataSmoothWhittaker1D(ByRef x(,) As Double, Optional alpha As Double = 1) As Double(,)
        Dim n, m As Integer
        n = x.GetLength(0)
        m = x.Length \ n - 1
        n -= 1
        Dim res(0, 0) As Double
        ReDim res(n, m)
        data_SmoothWhittaker1D(x(0, 0), x.Length, alpha, res(0, 0))
        Return res
    End Function

    ''' <summary>
    ''' Vector form: the result has x's length and is filled by the same routine.
    ''' </summary>
    Public Function DataSmoothWhittaker1D(ByRef x() As Double, Optional alpha As Double = 1) As Double()
        Dim n As Integer = x.GetLength(0)
        Dim res(0) As Double
        ReDim res(n - 1)
        data_SmoothWhittaker1D(x(0), x.Length, alpha, res(0))
        Return res
    End Function

    ''' <summary>
    ''' Inverse counterpart of the n x 1 or n x 2 FFT overload, with the same shape check and
    ''' placeholder handling.
    ''' </summary>
    Public Sub InvFFT(ByRef x(,) As Double, ByRef rReal() As Double, ByRef rImag() As Double)
        Dim n As Integer = x.GetLength(0)
        If n + n <> x.Length And n <> x.Length Then
            Exit Sub
        End If
        n -= 1
        ReDim rReal(n)
        ReDim rImag(n)
        Dim re(0) As Double
        Dim im(0) As Double
        ReDim re(n)
        If n + 1 = x.Length Then
            For i As Integer = 0 To n
                re(i) = x(i, 0)
            Next
            data_InvFFT(re(0), re.Length, im(0), 0, rReal(0), rImag(0))
            Exit Sub
        End If
        ReDim im(n)
        For i As Integer = 0 To n
            re(i) = x(i, 0)
            im(i) = x(i, 1)
        Next
        data_InvFFT(re(0), re.Length, im(0), im.Length, rReal(0), rImag(0))
    End Sub

    ''' <summary>
    ''' Inverse counterpart of the FFT overload that returns an n x 2 array.
    ''' </summary>
    Public Sub InvFFT(ByRef x(,) As Double, ByRef r(,) As Double)
        Dim n As Integer = x.GetLength(0)
        If n + n <> x.Length And n <> x.Length Then
            Exit Sub
        End If
        n -= 1
        Dim re(0) As Double
        Dim im(0) As Double
        Dim outRe(0) As Double
        Dim outIm(0) As Double
        ReDim re(n)
        ReDim outRe(n)
        ReDim outIm(n)
        If n + 1 = x.Length Then
            For i As Integer = 0 To n
                re(i) = x(i, 0)
            Next
            data_InvFFT(re(0), re.Length, im(0), 0, outRe(0), outIm(0))
        Else
            ReDim im(n)
            For i As Integer = 0 To n
                re(i) = x(i, 0)
                im(i) = x(i, 1)
            Next
            data_InvFFT(re(0), re.Length, im(0), im.Length, outRe(0), outIm(0))
        End If
        ReDim r(n, 1)
        For i As Integer = 0 To n
            r(i, 0) = outRe(i)
            r(i, 1) = outIm(i)
        Next
    End Sub

    ''' <summary>
    ''' Inverse transform from separate real and imaginary vectors; unequal lengths leave the
    ''' outputs unchanged.
    ''' </summary>
    Public Sub InvFFT(ByRef x() As Double, ByRef y() As Double, ByRef rReal() As Double, ByRef rImag() As Double)
        If x.Length = y.Length Then
            Dim n As Integer = x.Length - 1
            ReDim rReal(n)
            ReDim rImag(n)
            data_InvFFT(x(0), x.Length, y(0), y.Length, rReal(0), rImag(0))
        End If
    End Sub

    Public Function BesselJ(n As Double, x As Double) As Double
        Return math_BesselJ(n, x)
    End Function

    Public Function BesselI(n As Double, x As Double) As Double
        Return math_BesselI(n, x)
    End Function

    Public Function BesselK(n As Double, x As Double) As Double
        Return math_BesselK(n, x)
    End Function

    Public Function SphericalBesselJ(n As Double, x As Double) As Double
        Return math_SphericalBesselJ(n, x)
    End Function

    Public Function SphericalBesselY(n As Double, x As Double) As Double
        Return math_SphericalBesselY(n, x)
    End Function

    Public Function Hypergeometric0F1(a As Double, z As Double) As Double
        Return math_Hypergeometric0F1(a, z)
    End Function

    Public Function Hypergeometric1F1(a As Double, b As Double, z As Double) As Double
        Return math_Hypergeometric1F1(a, b, z)
    End Function

    Public Function Hypergeometric2F1(a As Double, b As Double, c As Double, z As Double) As Double
        Return math_Hypergeometric2F1(a, b, c, z)
    End Function

    Public Function HypergeometricU(a As Double, b As Double, z As Double) As Double
        Return math_hypergeometricU(a, b, z)
    End Function

    Public Function WhittakerM(a As Double, b As Double, z As Double) As Double
        Return math_whittakerM(a, b, z)
    End Function

    Public Function WhittakerW(a As Double, b As Double, z As Double) As Double
        Return math_whittakerW(a, b, z)
    End Function

    Public Function StruveH(v As Double, z As Double) As Double
        Return math_StruveH(v, z)
    End Function

    Public Function StruveL(v As Double, z As Double) As Double
        Return math_StruveL(v, z)
    End Function

    Public Function Clausen(n As Long, z As Double) As Double
        Return math_Clausen(n, z)
    End Function

    Public Function ClausenC(n As Long, z As Double) As Double
        Return math_ClausenC(n, z)
    End Function

    Public Function ClausenS(n As Long, z As Double) As Double
        Return math_ClausenS(n, z)
    End Function

    ''' <summary>
    ''' A Nothing a or b is sent as a zero value with count 0, so a missing list is treated as an
    ''' empty one; passing both as Nothing gives two empty lists. A zero-length array, unlike
    ''' Nothing, throws at a(0) or b(0).
    ''' </summary>
    Public Function Hypergeometric1_mFn(a() As Double, b() As Double, z As Double) As Double
        Dim res As Double
        If a Is Nothing Then
            If b Is Nothing Then
                res = math_Hypergeometric_mFn(0, 0, 0, 0, z)
            Else
                res = math_Hypergeometric_mFn(0, 0, b(0), b.Length, z)
            End If
        ElseIf b Is Nothing Then
            res = math_Hypergeometric_mFn(a(0), a.Length, 0, 0, z)
        Else
            res = math_Hypergeometric_mFn(a(0), a.Length, b(0), b.Length, z)
        End If
        Return res
    End Function

    Public Function BesselY(n As Double, x As Double) As Double
        Return math_BesselY(n, x)
    End Function

    ''' <summary>
    ''' Scans VB source for variables named pi or e, case-insensitively, and returns a message
    ''' naming the first hit, or an empty string. Pass one matches names declared after Dim,
    ''' Private, Public, ByRef or ByVal up to the keyword As; pass two matches the loop variable of
    ''' For Each. "Dim e As Double" matches " e " in pass one, and "For Each pi In xs" is caught in
    ''' pass two.
    ''' </summary>
    Private Function CheckIsConstant(ByRef s As String) As String
        Dim reg As New Regex("(?i)(?<=(dim|private|public|byref|byval)) [a-z\d_, ]+(?=\bas\b)")
        Dim k As Byte = 0
        ' k counts passes: 0 runs the declaration pattern, 1 the For Each pattern set below, and 2
        ' ends the loop.
        While k < 2
            For Each m As Match In reg.Matches(s)
                ' The match is trimmed as a whole and then split on commas; each piece is compared
                ' exactly as it stands after the split.
                For Each name As String In Trim(m.Value).Split(","c)
                    Dim lowName As String = name.ToLower
                    If lowName = "pi" Or lowName = "e" Then
                        Return name & "不能用作变量,此名称被用为常量使用"
                    End If
                Next
            Next
            k += 1
            If k = 1 Then
                reg = New Regex("(?i)(?<=\bfor +each +)[a-z\d_]+\b")
            End If
        End While
        Return ""
    End Function

    ''' <summary>
    ''' Compiles srcCode together with a generated Main that runs inFun and writes the outcome at
    ''' the top of res. Nothing happens when inFun is empty. When inFun names a function before its
    ''' parenthesis, that name becomes sk_name in the call and, by whole-word match, throughout
    ''' srcCode: "f(2)" gives code "f" and the call "sk_f(2)", and every word f in the source
    ''' becomes sk_f.
    ''' </summary>
    Public Sub RunVBNetCode(ByRef srcCode As String, inFun As String, Optional res As RichTextBox = Nothing)
        Dim funStr As String = inFun
        If funStr <> "" Then
            Dim inx As Integer
            Dim code As String
            ' A pi or e declaration stops everything before compilation, and its message is the
            ' text written to res.
            Dim msg As String = CheckIsConstant(srcCode)
            If msg = "" Then
                inx = funStr.IndexOf("(")
                ' inx > 0 needs at least one character before the parenthesis; a call with no
                ' parenthesis, or one starting with it, compiles the source unchanged.
                If inx > 0 Then
                    code = Mid(funStr, 1, inx)
                    msg = "sk_" & code
                    funStr = msg & Mid(funStr, inx + 1, funStr.Length - inx)
                    code = objForm_.RegReplace(srcCode, "(?i)\b" & code & "\b", msg)
                Else
                    code = srcCode
                End If
                msg = Now.ToString() & vbCrLf & "新测试……" & vbCrLf
                ' Main is appended after the user code as plain text; the lookup below expects the
                ' compiled assembly to expose type RunC.Test with a Main method.
                Dim fullCode As String = code & vbCrLf & "Public Sub Main()" & vbCrLf & funStr & vbCrLf & "End Sub"
                Dim asm As Assembly = Nothing
                Dim errMsg As String = RunVBCode(fullCode, asm, "")
                If errMsg = "" Then
                    Try
                        ' If RunC.Test or Main is not found, GetType or GetMethod returns Nothing
                        ' and the NullReferenceException is caught and reported like a runtime
                        ' error. Exceptions raised inside the user's code reach here wrapped in
                        ' TargetInvocationException, so ex.Message is the wrapper's text.
                        asm.GetType("RunC.Test").GetMethod("Main").Invoke(Nothing, Nothing)
                        msg &= "执行成功"
                    Catch ex As Exception
                        msg = msg & "测试出错:" & ex.Message
                    End Try
                Else
                    msg = msg & "测试出错:" & errMsg
                End If
            End If
            If res IsNot Nothing Then
                ' New output is prepended, so the latest run appears first, separated from earlier
                ' text by a blank line.
                res.Text = msg & vbCrLf & vbCrLf & res.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwards the text to objForm_.RunProgromCode with Nothing as the second argument.
    ''' </summary>
    Public Sub RunCommand(ByRef s As String)
        objForm_.RunProgromCode(s, Nothing)
    End Sub

    ''' <summary>
    ''' 求取一维数组对应的一次差分近似值。t,y一维数组
    ''' </summary>
    ''' <param name="t"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalFirstOrderDiff(ByRef t() As Double, ByRef y() As Double) As Double()
        ' t and y must have the same length, otherwise Nothing. The result has one value per
        ' point, and the callee is told there is one curve of m points.
        Dim m As Integer = t.Length
        If m <> y.Length Then
            Return Nothing
        End If
        Dim res(m - 1) As Double
        ModuleFun2.calFirstOrderDiff(t(0), y(0), res(0), 1, m)
        Return res
    End Function

    ''' <summary>
    ''' 求取二维数组对应的一次差分近似值，y第一行放置横坐标，t行向量,y列行对应一条曲线上的点
    ''' </summary>
    ''' <param name="t"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalFirstOrderDiff(ByRef t() As Double, ByRef y(,) As Double) As Double(,)
        ' y must have exactly t.Length columns (rows times t.Length equals y.Length); a 3 x 10 y
        ' with 10 values in t yields a 3 x 10 result, with the row count passed as the number of
        ' curves.
        Dim m As Integer = t.Length
        If m * y.GetLength(0) <> y.Length Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(y.GetLength(0) - 1, m - 1)
        ModuleFun2.calFirstOrderDiff(t(0), y(0, 0), res(0, 0), y.GetLength(0), m)
        Return res
    End Function

    ''' <summary>
    ''' Math.Abs(a) is passed, so a and -a give the same result; the output matches x's shape and
    ''' SQNL_E selects the function applied.
    ''' </summary>
    Public Function NetFunBySQNL(ByRef x(,) As Double, a As Double) As Double(,)
        Dim res(0, 0) As Double
        Redim res(x.GetLength(0) - 1, x.GetLength(1) - 1)
        math_netFunByTwoVar(Math.Abs(a), x(0, 0), x.Length, res(0, 0), LayerFunType_E.SQNL_E)
        Return res
    End Function

    Public Function NetFunBySQNL(ByRef x() As Double, a As Double) As Double()
        Dim res(0) As Double
        Redim res(x.Length - 1)
        math_netFunByTwoVar(Math.Abs(a), x(0), x.Length, res(0), LayerFunType_E.SQNL_E)
        Return res
    End Function

    ''' <summary>
    ''' Scalar form: x and res are passed by reference with a count of 1.
    ''' </summary>
    Public Function NetFunBySQNL(ByRef x As Double, a As Double) As Double
        Dim res As Double
        math_netFunByTwoVar(Math.Abs(a), x, 1, res, LayerFunType_E.SQNL_E)
        Return res
    End Function

    ''' <summary>
    ''' 设置权值
    ''' </summary>
    ''' <param name="net"></param>
    ''' <param name="var"></param>
    ''' <remarks></remarks>
    Public Sub NetWorkSetVar(ByRef net As NetWork_c, ByRef [var] As Double)
        ' The NetWorkSetVar overloads for NetWork_c and NetSetAction_c with scalar, vector or
        ' matrix values all forward to the object's own SetVar; the static types of both arguments
        ' pick the overload.
        net.SetVar([var])
    End Sub

    Public Sub NetWorkSetVar(ByRef net As NetWork_c, ByRef [var]() As Double)
        net.SetVar([var])
    End Sub

    Public Sub NetWorkSetVar(ByRef net As NetWork_c, ByRef [var](,) As Double)
        net.SetVar([var])
    End Sub

    Public Sub NetWorkSetVar(ByRef net As NetSetAction_c, ByRef [var] As Double)
        net.SetVar([var])
    End Sub

    Public Sub NetWorkSetVar(ByRef net As NetSetAction_c, ByRef [var]() As Double)
        net.SetVar([var])
    End Sub

    Public Sub NetWorkSetVar(ByRef net As NetSetAction_c, ByRef [var](,) As Double)
        net.SetVar([var])
    End Sub

    Public Function NetWorkGetVarSize(ByRef net As NetWork_c) As Integer
        Return net.GetVarSize
    End Function

    Public Function NetWorkGetVarSize(ByRef net As NetSetAction_c) As Integer
        Return net.GetVarSize
    End Function

    ''' <summary>
    ''' 通过神经网络获取输出向量
    ''' </summary>
    ''' <param name="net"></param>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NetWorkPredict(ByRef net As NetWork_c, ByRef x() As Double) As Double()
        ' The output buffer is sized from GetOutputSize and handed to api_RunWork with net.ptr; x
        ' goes in by its first element only, so its length is not compared with the network's
        ' input size here.
        Dim y(net.GetOutputSize - 1) As Double
        api_RunWork(net.ptr, x(0), y(0))
        Return y
    End Function

    Public Function NetWorkGetDiffInput(ByRef net As NetWork_c) As Double(,)
        Return net.GetDiffInput()
    End Function

    ''' <summary>
    ''' 通过神经网络获取输出向量
    ''' </summary>
    ''' <param name="net"></param>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NetWorkPredict(ByRef net As NetSetAction_c, ByRef x() As Double) As Double()
        ' NetSetAction_c form: both whole arrays go to the object's Predict, which fills y in
        ' place.
        Dim y(net.GetOutputSize - 1) As Double
        net.Predict(x, y)
        Return y
    End Function

    ''' <summary>
    ''' 通过神经网络获取输出向量
    ''' </summary>
    ''' <param name="net"></param>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NetWorkPredict(ByRef net As NetWork_c, ByRef x As Double) As Double()
        ' Scalar input: the output array has exactly one element, whatever GetOutputSize reports.
        Dim y(0) As Double
        api_RunWork(net.ptr, x, y(0))
        Return y
    End Function

    ''' <summary>
    ''' 通过神经网络获取输出向量
    ''' </summary>
    ''' <param name="net"></param>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NetWorkPredict(ByRef net As NetSetAction_c, ByRef x As Double) As Double()
        ' Scalar input for NetSetAction_c, again returning a one-element array.
        Dim y(0) As Double
        net.Predict(x, y)
        Return y
    End Function

    ''' <summary>
    ''' 通过神经网络获取输出向量
    ''' </summary>
    ''' <param name="net"></param>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NetWorkPredict(ByRef net As NetWork_c, ByRef x(,) As Double) As Double()
        ' The matrix is passed by its first element, i.e. as one contiguous row-major block, with
        ' the output sized from GetOutputSize.
        Dim y(net.GetOutputSize - 1) As Double
        api_RunWork(net.ptr, x(0, 0), y(0))
        Return y
    End Function

    ''' <summary>
    ''' 通过神经网络获取输出向量
    ''' </summary>
    ''' <param name="net"></param>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NetWorkPredict(ByRef net As NetSetAction_c, ByRef x(,) As Double) As Double()
        ' Matrix input for NetSetAction_c goes to Predict as the whole array.
        Dim y(net.GetOutputSize - 1) As Double
        net.Predict(x, y)
        Return y
    End Function

    ''' <summary>
    ''' Allocates exactly GetVarSize entries and lets GetVar fill them; a size of 0 makes ReDim
    ''' create an empty array.
    ''' </summary>
    Public Function NetWorkGetVar(ByRef net As NetWork_c) As Double()
        Dim v As Integer = net.GetVarSize
        Dim [var](0) As Double
        ReDim [var](v - 1)
        net.GetVar([var])
        Return [var]
    End Function

    Public Function NetWorkGetVar(ByRef net As NetSetAction_c) As Double()
        Dim v As Integer = net.GetVarSize
        Dim [var](0) As Double
        ReDim [var](v - 1)
        net.GetVar([var])
        Return [var]
    End Function

    ''' <summary>
    ''' Looks the network up by name on objForm_ with the fixed arguments 1 and False and returns
    ''' the result typed as Object.
    ''' </summary>
    Public Function NetWorkGetFromName(s As String) As Object
        Return objForm_.GetNetObject(s, 1, False)
    End Function

    Public Function AiryAi(x As Double) As Double
        Return math_AiryAi(x)
    End Function

    Public Function AiryAiDiff(x As Double) As Double
        Return math_DiffAiryAi(x)
    End Function

    Public Function AiryBi(x As Double) As Double
        Return math_AiryBi(x)
    End Function

    Public Function AiryBiDiff(x As Double) As Double
        Return math_DiffAiryBi(x)
    End Function

    Public Function AiryGi(x As Double) As Double
        Return math_AiryGi(x)
    End Function

    Public Function BarnesG(x As Double) As Double
        Return math_barnesG(x)
    End Function

    Public Function Hyperfactorial(x As Double) As Double
        Return math_hyperfactorial(x)
    End Function

    Public Function AiryHi(x As Double) As Double
        Return math_AiryHi(x)
    End Function

    Public Function AiryHiDiff(x As Double) As Double
        Return math_DiffAiryHi(x)
    End Function

    Public Function AiryGiDiff(x As Double) As Double
        Return math_DiffAiryGi(x)
    End Function

    Public Function AiryAiZero(x As Double) As Double
        Return math_AiryAiZero(x)
    End Function

    Public Function AiryBiZero(x As Double) As Double
        Return math_AiryBiZero(x)
    End Function

    Public Function AiryAiZeroDiff(x As Double) As Double
        Return math_DiffAiryAiZero(x)
    End Function

    Public Function AiryBiZeroDiff(x As Double) As Double
        Return math_DiffAiryBiZero(x)
    End Function

    ''' <summary>
    ''' 求实数的绝对值
    ''' </summary>
    ''' <param name="x">实数</param>
    ''' <returns>实数x的绝对值</returns>
    Public Function Abs(x As Double) As Double
        Return Math.Abs(x)
    End Function

    Public Function JacobiTheta1(z As Double, q As Double) As Double
        Return math_jacobiTheta1(z, q)
    End Function
    Public Function JacobiTheta2(z As Double, q As Double) As Double
        Return math_jacobiTheta2(z, q)
    End Function

    Public Function JacobiTheta3(z As Double, q As Double) As Double
        Return math_jacobiTheta3(z, q)
    End Function

    Public Function JacobiTheta4(z As Double, q As Double) As Double
        Return math_jacobiTheta4(z, q)
    End Function

    Public Function AGM(a As Double, b As Double) As Double
        Return math_AGM(a, b)
    End Function

    Public Function ParabolicCylinderD(a As Double, x As Double) As Double
        Return math_ParabolicCylinderD(a, x)
    End Function

    Public Function ParabolicCylinderU(a As Double, x As Double) As Double
        Return math_ParabolicCylinderU(a, x)
    End Function

    Public Function ParabolicCylinderV(a As Double, x As Double) As Double
        Return math_ParabolicCylinderV(a, x)
    End Function

    ''' <summary>
    ''' Sin, Cos and Tan go through the math_ routines, while aSin, aCos, aTan and the hyperbolic
    ''' functions below call System.Math directly.
    ''' </summary>
    Public Function Sin(x As Double) As Double
        Return math_sin(x)
    End Function

    Public Function Cos(x As Double) As Double
        Return math_cos(x)
    End Function

    Public Function Tan(x As Double) As Double
        Return math_tan(x)
    End Function

    ''' <summary>
    ''' Math.Asin and Math.Acos return NaN outside [-1, 1]; the complex-capable pASin and pACos
    ''' handle that range instead.
    ''' </summary>
    Public Function aSin(x As Double) As Double
        Return Math.Asin(x)
    End Function

    Public Function aCos(x As Double) As Double
        Return Math.Acos(x)
    End Function

    Public Function aTan(x As Double) As Double
        Return Math.Atan(x)
    End Function

    Public Function Sinh(x As Double) As Double
        Return Math.Sinh(x)
    End Function

    Public Function Cosh(x As Double) As Double
        Return Math.Cosh(x)
    End Function

    ''' <summary>
    ''' Zero and NaN both return 0, since NaN fails both comparisons.
    ''' </summary>
    Public Function Sign(v As Double) As Integer
        If v < 0 Then
            Return -1
        ElseIf v > 0 Then
            Return 1
        End If
        Return 0
    End Function

    Public Function Tanh(x As Double) As Double
        Return Math.Tanh(x)
    End Function

    Public Function Exp(x As Double) As Double
        Return Math.Exp(x)
    End Function

    ''' <summary>
    ''' Log and Ln are both the natural logarithm from Math.Log.
    ''' </summary>
    Public Function Log(x As Double) As Double
        Return Math.Log(x)
    End Function

    Public Function Ln(x As Double) As Double
        Return Math.Log(x)
    End Function

    Public Function Sqrt(x As Double) As Double
        Return Math.Sqrt(x)
    End Function

    ''' <summary>
    ''' 根据|dx>求取转换矩阵, newX内存存储3x1向量,x:cam2Origin的对应坐标
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="dx"></param>
    ''' <param name="newX"></param>
    ''' <remarks></remarks>
    Public Sub Slam_UpdateLeftDx(ByRef x() As Double, ByRef dx() As Double, ByRef newX() As Double)
        ' All three arrays are passed by first element only; newX must already be allocated,
        ' because nothing here sizes it.
        ModuleFun2.slam_UpdateLeftDx(x(0), dx(0), newX(0))
    End Sub

    ''' <summary>
    ''' 经纬度坐标转换为地心直角坐标，x为n行3列的二维数组，关注参数a,e
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="a"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoorLLAtoECEF(ByRef x(,) As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double(,)
        ' Input must be n x 3; any other column count returns Nothing. The result is a fresh n x 3
        ' array, and the callee receives n along with a and e.
        Dim n As Integer = x.GetLength(0)
        If x.Length <> n * 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorLLAtoECEF(x(0, 0), res(0, 0), n, a, e)
        Return res
    End Function

    Public Function RLowerIncompleteGamma(a As Double, x As Double) As Double
        Return math_RLowerIncompleteGamma(a, x)
    End Function

    Public Function RUpperIncompleteGamma(a As Double, x As Double) As Double
        Return math_RUpperIncompleteGamma(a, x)
    End Function

    ''' <summary>
    ''' The output keeps x's shape; the callee receives only the flat count x.Length and winSize,
    ''' with no row or column count.
    ''' </summary>
    Public Function Data1DSmoothByWindowMean(ByRef x(,) As Double, winSize As Integer) As Double(,)
        Dim n, m As Integer
        n = x.GetLength(0)
        m = x.Length \ n - 1
        n -= 1
        Dim res(0, 0) As Double
        Redim res(n, m)
        data_smoothByWindowMean(x(0, 0), x.Length, winSize, res(0, 0))
        Return res
    End Function

    Public Function Data1DSmoothByWindowMean(ByRef x() As Double, winSize As Integer) As Double()
        Dim res(0) As Double
        Redim res(x.Length - 1)
        data_smoothByWindowMean(x(0), x.Length, winSize, res(0))
        Return res
    End Function

    ''' <summary>
    ''' Median counterpart of the window mean, with the same shape handling.
    ''' </summary>
    Public Function Data1DSmoothByWindowMedian(ByRef x(,) As Double, winSize As Integer) As Double(,)
        Dim n, m As Integer
        n = x.GetLength(0)
        m = x.Length \ n - 1
        n -= 1
        Dim res(0, 0) As Double
        Redim res(n, m)
        data_smoothByWindowMedian(x(0, 0), x.Length, winSize, res(0, 0))
        Return res
    End Function

    Public Function Data1DSmoothByWindowMedian(ByRef x() As Double, winSize As Integer) As Double()
        Dim res(0) As Double
        Redim res(x.Length - 1)
        data_smoothByWindowMedian(x(0), x.Length, winSize, res(0))
        Return res
    End Function

    Public Function InverseGamma(x As Double) As Double
        Return math_invGamma(x)
    End Function

    Public Function InverseZeta(x As Double) As Double
        Return math_invZeta(x)
    End Function

    Public Function InverseBeta(p As Double, a As Double, b As Double) As Double
        Return math_InverseBeta(p, a, b)
    End Function

    Public Function InverseErf(x As Double) As Double
        Return math_invErf(x)
    End Function

    Public Function InverseErfc(x As Double) As Double
        Return math_invErfc(x)
    End Function

    Public Function InverseErfi(x As Double) As Double
        Return math_invErfi(x)
    End Function

    Public Function InverseLnErfi(x As Double) As Double
        Return math_invLnErfi(x)
    End Function

    Public Function InverseSinhIntegral(x As Double) As Double
        Return math_invSinhIntegral(x)
    End Function

    Public Function InverseCoshIntegral(x As Double) As Double
        Return math_invCoshIntegral(x)
    End Function

    ''' <summary>
    ''' 基于经纬坐标的两点之间的距离
    ''' </summary>
    ''' <param name="pa"></param>
    ''' <param name="pb"></param>
    ''' <param name="a"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoorDistForLLA(ByRef pa() As Double, ByRef pb() As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double
        ' Both points need exactly three components; otherwise NaN is returned, since the result
        ' type is Double.
        If pa.Length = 3 And pb.Length = 3 Then
            Return slam_coorDistByLLA(pa(0), pb(0), a, e)
        Else
            Return Double.NaN
        End If
    End Function

    ''' <summary>
    ''' 百度坐标转火星坐标系，百度坐标系xy单位°,z单位m
    ''' </summary>
    ''' <param name="bd">n x 3的二维数组</param>
    ''' <returns>火星坐标系n x 3的二维数组</returns>
    ''' <remarks></remarks>
    Public Function CoorBD09ToGCJ02(ByRef bd(,) As Double) As Double(,)
        ' Same n x 3 guard and freshly allocated n x 3 result; only the point count is passed,
        ' with no ellipsoid parameters.
        Dim n As Integer = bd.GetLength(0)
        If bd.Length <> n * 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorBD09ToGCJ02(bd(0, 0), res(0, 0), n)
        Return res
    End Function

    ''' <summary>
    ''' 火星坐标系转百度坐标系，百度坐标系xy单位°,z单位m
    ''' </summary>
    ''' <param name="gcj">n x 3的二维数组</param>
    ''' <returns>百度坐标系n x 3的二维数组</returns>
    ''' <remarks></remarks>
    Public Function CoorGCJ02ToBD09(ByRef gcj(,) As Double) As Double(,)
        ' Reverse of CoorBD09ToGCJ02 with the same shape rules.
        Dim n As Integer = gcj.GetLength(0)
        If gcj.Length <> n * 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorGCJ02ToBD09(gcj(0, 0), res(0, 0), n)
        Return res
    End Function

    ''' <summary>
    ''' 将WGS84坐标转火星坐标系，火星坐标系用中央子午线和纬线作为参考点
    ''' </summary>
    ''' <param name="lla">输入WGS84坐标系，纬度,经度,高程，n个点需要n x 3的数组</param>
    ''' <param name="refLon">参考经度，如果不设置默认为105.0</param>
    ''' <param name="refLat">参考纬度，如果不设置默认为35.0</param>
    ''' <param name="a">长半轴</param>
    ''' <param name="e">第一偏心率</param>
    ''' <returns>百度坐标系，经度,纬度,高程，n x 3的数组，失败返回Nothing</returns>
    ''' <remarks></remarks>
    Public Function CoorWGS84ToBD09(ByRef lla(,) As Double, Optional ByVal refLon As Double = 105.0, Optional ByVal refLat As Double = 35.0, Optional ByVal a As Double = 6378137, Optional ByVal e As Double = 0.0818191908426215) As Double(,)
        ' Two-stage conversion through a flat buffer: slam_coorLLAtoGCJ02 writes gcj, which
        ' slam_coorGCJ02ToBD09 then reads. gcj has upper bound n * 3, so it holds n * 3 + 1
        ' values. refLon, refLat, a and e are used only by the first stage.
        Dim n As Integer = lla.GetLength(0)
        If lla.Length <> n * 3 Then
            Return Nothing
        End If
        Dim gcj(0) As Double
        Dim res(0, 0) As Double
        Redim gcj(n * 3)
        Redim res(n - 1, 2)
        slam_coorLLAtoGCJ02(lla(0, 0), gcj(0), n, refLon, refLat, a, e)
        slam_coorGCJ02ToBD09(gcj(0), res(0, 0), n)
        Return res
    End Function

    ''' <summary>
    ''' 将火星坐标或者百度坐标转WGS84坐标系，火星对应值应该与参考点匹配
    ''' </summary>
    ''' <param name="bd">输入百度坐标，经度,纬度,高程，n个点需要n x 3的数组</param>
    ''' <param name="refLon">参考经度，如果不设置默认为105.0</param>
    ''' <param name="refLat">参考纬度，如果不设置默认为35.0</param>
    ''' <param name="a">长半轴</param>
    ''' <param name="e">第一偏心率</param>
    ''' <returns>WGS84坐标系，纬度,经度,高程，n x 3的数组，失败返回Nothing</returns>
    ''' <remarks></remarks>
    Public Function CoorBD09ToWGS84(ByRef bd(,) As Double, Optional ByVal refLon As Double = 105.0, Optional ByVal refLat As Double = 35.0, Optional ByVal a As Double = 6378137, Optional ByVal e As Double = 0.0818191908426215) As Double(,)
        ' Reverse chain: slam_coorBD09ToGCJ02 fills the intermediate gcj buffer, then
        ' slam_coorGCJ02toLLA uses the reference point and ellipsoid parameters to produce the n x
        ' 3 result.
        Dim n As Integer = bd.GetLength(0)
        If bd.Length <> n * 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Dim gcj(0) As Double
        Redim res(n - 1, 2)
        Redim gcj(n * 3)
        slam_coorBD09ToGCJ02(bd(0, 0), gcj(0), n)
        slam_coorGCJ02toLLA(gcj(0), res(0, 0), n, refLon, refLat, a, e)
        Return res
    End Function

    ''' <summary>
    ''' 经纬度坐标转换为地心直角坐标，x为n行3列的二维数组，关注参数a,e
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="a"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoorLLAtoECEF(ByRef x() As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double()
        ' Single-point form: exactly three values in, a new three-element array out, with a count
        ' of 1.
        If x.Length <> 3 Then
            Return Nothing
        End If
        Dim res(2) As Double
        slam_coorLLAtoECEF(x(0), res(0), 1, a, e)
        Return res
    End Function

    ''' <summary>
    ''' 经纬度坐标转换为面向地理坐标，x为n行3列的二维数组
    ''' </summary>
    ''' <param name="anchor">锚点经，维和高度</param>
    ''' <param name="x"></param>
    ''' <param name="a"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoorLLAtoENU(ByRef anchor() As Double, ByRef x(,) As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double(,)
        ' anchor must have three values and x must be n x 3; both are checked before anything is
        ' allocated.
        Dim n As Integer = x.GetLength(0)
        If x.Length <> n * 3 Or anchor.Length <> 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorLLAtoENU(anchor(0), x(0, 0), res(0, 0), n, a, e)
        Return res
    End Function

    ''' <summary>
    ''' 单个点
    ''' </summary>
    ''' <param name="anchor"></param>
    ''' <param name="x"></param>
    ''' <param name="a"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoorLLAtoENU(ByRef anchor() As Double, ByRef x() As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double()
        ' Single-point form with the same anchor check.
        If x.Length <> 3 Or anchor.Length <> 3 Then
            Return Nothing
        End If
        Dim res(2) As Double
        slam_coorLLAtoENU(anchor(0), x(0), res(0), 1, a, e)
        Return res
    End Function

    ''' <summary>
    ''' ECEF points relative to a three-value anchor; same n x 3 rules as the LLA version.
    ''' </summary>
    Public Function CoorECEFtoENU(ByRef anchor() As Double, ByRef x(,) As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double(,)
        Dim n As Integer = x.GetLength(0)
        If x.Length <> n * 3 Or anchor.Length <> 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorECEFtoENU(anchor(0), x(0, 0), res(0, 0), n, a, e)
        Return res
    End Function

    ''' <summary>
    ''' WGS84坐标系转国测局加密坐标系
    ''' </summary>
    ''' <param name="lla">经度，纬度，海拔高度坐标</param>
    ''' <param name="a">长半轴</param>
    ''' <param name="e">第一偏心率</param>
    ''' <returns>失败返回nothing，否则返回国测局坐标系，只有经纬度信息</returns>
    ''' <remarks></remarks>
    Public Function CoorWGS84ToGCJ02(ByRef lla(,) As Double, Optional refLon As Double = 105, Optional refLat As Double = 35, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double(,)
        ' The result is n x 3 and is filled in one call with the reference longitude, latitude and
        ' ellipsoid parameters.
        Dim n As Integer = lla.GetLength(0)
        If lla.Length <> n * 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorLLAtoGCJ02(lla(0, 0), res(0, 0), n, refLon, refLat, a, e)
        Return res
    End Function

    ''' <summary>
    ''' 国测局加密坐标系转WGS84坐标系
    ''' </summary>
    ''' <param name="gcj02">传入GCJ02坐标</param>
    ''' <param name="refLon"></param>
    ''' <param name="refLat"></param>
    ''' <param name="a"></param>
    ''' <param name="e"></param>
    ''' <returns>返回坐标未保留海拔高度信息</returns>
    ''' <remarks></remarks>
    Public Function CoorGCJ02ToWGS84(ByRef gcj02(,) As Double, Optional refLon As Double = 105, Optional refLat As Double = 35, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double(,)
        ' The result is n x 3 and is filled by slam_coorGCJ02toLLA from the same reference point.
        Dim n As Integer = gcj02.GetLength(0)
        If gcj02.Length <> n * 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorGCJ02toLLA(gcj02(0, 0), res(0, 0), n, refLon, refLat, a, e)
        Return res
    End Function

    ''' <summary>
    ''' Single-point ECEF to ENU, checking both x and anchor lengths.
    ''' </summary>
    Public Function CoorECEFtoENU(ByRef anchor() As Double, ByRef x() As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double()
        If x.Length <> 3 Or anchor.Length <> 3 Then
            Return Nothing
        End If
        Dim res(2) As Double
        slam_coorECEFtoENU(anchor(0), x(0), res(0), 1, a, e)
        Return res
    End Function

    ''' <summary>
    ''' 地心直角坐标转换为经纬度坐标，x为n行3列的二维数组，关注参数a,e
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="a"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CoorECEFtoLLA(ByRef x(,) As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double(,)
        ' Reverse of CoorLLAtoECEF with the same n x 3 guard.
        Dim n As Integer = x.GetLength(0)
        If x.Length <> n * 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorECEFtoLLA(x(0, 0), res(0, 0), n, a, e)
        Return res
    End Function

    ''' <summary>
    ''' Single-point form of the ECEF to LLA conversion.
    ''' </summary>
    Public Function CoorECEFtoLLA(ByRef x() As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double()
        If x.Length <> 3 Then
            Return Nothing
        End If
        Dim res(2) As Double
        slam_coorECEFtoLLA(x(0), res(0), 1, a, e)
        Return res
    End Function

    ''' <summary>
    ''' n x 3 ENU points converted back with the three-value anchor.
    ''' </summary>
    Public Function CoorENUtoLLA(ByRef anchor() As Double, ByRef x(,) As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double(,)
        Dim n As Integer = x.GetLength(0)
        If x.Length <> n * 3 Or anchor.Length <> 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorENUtoLLA(anchor(0), x(0, 0), res(0, 0), n, a, e)
        Return res
    End Function

    ''' <summary>
    ''' Single-point form of ENU to LLA, checking both lengths.
    ''' </summary>
    Public Function CoorENUtoLLA(ByRef anchor() As Double, ByRef x() As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double()
        If x.Length <> 3 Or anchor.Length <> 3 Then
            Return Nothing
        End If
        Dim res(2) As Double
        slam_coorENUtoLLA(anchor(0), x(0), res(0), 1, a, e)
        Return res
    End Function

    ''' <summary>
    ''' n x 3 ENU points to ECEF; x and anchor are checked.
    ''' </summary>
    Public Function CoorENUtoECEF(ByRef anchor() As Double, ByRef x(,) As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double(,)
        Dim n As Integer = x.GetLength(0)
        If x.Length <> 3 * n Or anchor.Length <> 3 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n - 1, 2)
        slam_coorENUtoECEF(anchor(0), x(0, 0), res(0, 0), n, a, e)
        Return res
    End Function

    ''' <summary>
    ''' Single-point form; here only the length of x is checked before the call.
    ''' </summary>
    Public Function CoorENUtoECEF(ByRef anchor() As Double, ByRef x() As Double, Optional a As Double = 6378137, Optional e As Double = 0.0818191908426215) As Double()
        If x.Length <> 3 Then
            Return Nothing
        End If
        Dim res(2) As Double
        slam_coorENUtoECEF(anchor(0), x(0), res(0), 1, a, e)
        Return res
    End Function

    ''' <summary>
    ''' Turns a ClassLossFun whose IsNothing reports True into a plain Nothing, so callers only need
    ''' a Nothing check.
    ''' </summary>
    Public Function InitLossFun(lossType As String) As ClassLossFun
        Dim r As ClassLossFun = New ClassLossFun(lossType)
        If r.IsNothing Then
            Return Nothing
        End If
        Return r
    End Function

    Public Function FresnelS(x As Double) As Double
        Return math_fresnelS(x)
    End Function

    Public Function FresnelC(x As Double) As Double
        Return math_fresnelC(x)
    End Function

    ''' <summary>
    ''' 根据IIR滤波求准确值集合和滤波之后的值之间的误差
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="var">IIR滤波参数对应abcd</param>
    ''' <param name="aSize">a长度</param>
    ''' <param name="bSize">b长度</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcErrorByIIR(ByRef data() As Double, ByRef [var]() As Double, aSize As Integer, bSize As Integer) As Double
        ' Vector form: the whole series and the parameter array go in with data.Length and the two
        ' size arguments.
        Return filter_calcErrorByIIR(data(0), [var](0), data.Length, aSize, bSize)
    End Function

    ''' <summary>
    ''' 根据IIR滤波求准确值集合和滤波之后的值之间的误差
    ''' </summary>
    ''' <param name="data">输入数据，二维数组data[i,i]第i维的准确数据集合，如果是第1维k则data长度为k x n,n为n个点，n的i列对应第i个点的准确值</param>
    ''' <param name="var">滤波参数</param>
    ''' <param name="aSize">a系数长度</param>
    ''' <param name="bSize">b系数长度a,b都按次序排列，即a1$x^{aSize-1} + a2$*x^{aSize-2}+c，b同理</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcErrorByIIR(ByRef data(,) As Double, ByRef [var]() As Double, aSize As Integer, bSize As Integer) As Double
        ' Treats each column of data as one sample: column i is copied into tmp (k + 1 values) and
        ' its error is added to the total. A 3 x 5 data array gives five calls, each with three
        ' values, and returns the sum of the five errors.
        Dim k As Integer = data.GetLength(0) - 1        '带求值维度最大值
        Dim err As Double = 0
        Dim n As Integer = data.Length \ (k + 1) - 1
        Dim tmp(0) As Double
        Redim tmp(k)
        For i As Integer = 0 To n Step 1
            For j As Integer = 0 To k Step 1
                tmp(j) = data(j, i)
            Next
            err += filter_calcErrorByIIR(tmp(0), [var](0), tmp.Length, aSize, bSize)
        Next
        Return err
    End Function

    ''' <summary>
    ''' 传入的文件是否是TXT文件
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks>通过监测文件前5000个字节是否有\0（最后一个不监测，因为有时\0在最后）来判断</remarks>
    Public Function FileIsTXT(filePath As String) As Boolean
        ' Returns False for a missing path before any unmanaged work. The path is copied to an
        ' unmanaged ANSI string for file_fileIsTXT and released with FreeHGlobal right after the
        ' call.
        If My.Computer.FileSystem.FileExists(filePath) = False Then
            Return False
        End If
        Dim fn As IntPtr = Marshal.StringToHGlobalAnsi(filePath)
        Dim res As Boolean = file_fileIsTXT(fn)
        Marshal.FreeHGlobal(fn)
        Return res
    End Function

    ''' <summary>
    ''' 文本文件从Linux格式转Win格式
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TxtLinuxToWin(filePath As String) As Integer
        ' False selects the Linux-to-Windows direction and True (in TxtWinToLinux) the opposite
        ' one; the Integer from TextTransLinusAndWin is returned unchanged.
        Return TextTransLinusAndWin(filePath, False)
    End Function

    ''' <summary>
    ''' 文本文件从Win格式转Linux格式
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TxtWinToLinux(filePath As String) As Integer
        Return TextTransLinusAndWin(filePath, True)
    End Function

    ''' <summary>
    ''' When the values are equal, or the comparison is False because of NaN, x is returned:
    ''' Max(NaN, 1) is NaN but Max(1, NaN) is 1. Min behaves the same way.
    ''' </summary>
    Public Function Max(x As Double, y As Double) As Double
        If x < y Then Return y
        Return x
    End Function

    Public Function Min(x As Double, y As Double) As Double
        If x > y Then Return y
        Return x
    End Function

    ''' <summary>
    ''' 0.5 maps to 1 and 0.49 to 0; NaN maps to 1 because the comparison is False.
    ''' </summary>
    Public Function BinFun(x As Double) As Double
        If x < 0.5 Then Return 0
        Return 1
    End Function

    ''' <summary>
    ''' Solves on a fresh ClassLingProgShortPath each call. On Success_E or PossibleSuccess_E the
    ''' best path is copied into outPathIndex, reallocated only when its length differs, and the
    ''' minimum distance is returned; otherwise 1.0E+300 comes back and outPathIndex is left as it
    ''' was. outPathIndex cannot be Nothing, because its Length is read first.
    ''' </summary>
    Public Function LineProgSP(ByRef w(,) As Double, startIndex As Integer, endIndex As Integer, ByRef outPathIndex() As Integer) As Double
        Dim obj As New ClassLingProgShortPath
        obj.Solve(w, startIndex, endIndex)
        If obj.state = SolutionState_E.Success_E Or
            obj.state = SolutionState_E.PossibleSuccess_E Then
            If outPathIndex.Length <> obj.bestPath.Length Then
                ReDim outPathIndex(obj.bestPath.Length - 1)
            End If
            For i As Integer = 0 To obj.bestPath.Length - 1 Step 1
                outPathIndex(i) = obj.bestPath(i)
            Next
            Return obj.minDist
        Else
            Return 1.0E+300
        End If
    End Function

    ''' <summary>
    ''' Identical to LineProgSP except that Solve2 receives abw.
    ''' </summary>
    Public Function LineProgSP2(ByRef abw(,) As Double, startIndex As Integer, endIndex As Integer, ByRef outPathIndex() As Integer) As Double
        Dim obj As New ClassLingProgShortPath
        obj.Solve2(abw, startIndex, endIndex)
        If obj.state = SolutionState_E.Success_E Or
            obj.state = SolutionState_E.PossibleSuccess_E Then
            If outPathIndex.Length <> obj.bestPath.Length Then
                ReDim outPathIndex(obj.bestPath.Length - 1)
            End If
            For i As Integer = 0 To obj.bestPath.Length - 1 Step 1
                outPathIndex(i) = obj.bestPath(i)
            Next
            Return obj.minDist
        Else
            Return 1.0E+300
        End If
    End Function

    ''' <summary>
    ''' Each DisplayData overload shows its value in a modal MessageBox.
    ''' </summary>
    Public Sub DisplayData(ByRef s As String)
        MessageBox.Show(s)
    End Sub

    Public Sub DisplayData(v As Double)
        MessageBox.Show(v.ToString())
    End Sub

    Public Sub DisplayData(v() As Double)
        Dim s As StringBuilder = New StringBuilder()
        For Each t As Double In v
            s.AppendLine(t.ToString)
        Next
        MessageBox.Show(s.ToString)
    End Sub

    ''' <summary>
    ''' Each row becomes one line with values separated by ", ": [[1, 2], [3, 4]] shows "1, 2" and
    ''' "3, 4" on separate lines.
    ''' </summary>
    Public Sub DisplayData(v(,) As Double)
        Dim m, n As Integer
        m = v.GetLength(0)
        n = v.Length \ m - 1
        m -= 1
        Dim s As StringBuilder = New StringBuilder()
        For i As Integer = 0 To m Step 1
            For j As Integer = 0 To n Step 1
                s.Append(v(i, j).ToString)
                If j <> n Then
                    s.Append(", ")
                Else
                    s.AppendLine("")
                End If
            Next
        Next
        MessageBox.Show(s.ToString)
    End Sub

    ''' <summary>
    ''' The Integers are widened to Double in the loop; whole numbers print the same either way.
    ''' </summary>
    Public Sub DisplayData(v() As Integer)
        Dim s As StringBuilder = New StringBuilder()
        For Each t As Double In v
            s.AppendLine(t.ToString)
        Next
        MessageBox.Show(s.ToString)
    End Sub

    Public Sub DisplayData(v(,) As Integer)
        Dim m, n As Integer
        m = v.GetLength(0)
        n = v.Length \ m - 1
        m -= 1
        Dim s As StringBuilder = New StringBuilder()
        For i As Integer = 0 To m Step 1
            For j As Integer = 0 To n Step 1
                s.Append(v(i, j).ToString)
                If j <> n Then
                    s.Append(", ")
                Else
                    s.AppendLine("")
                End If
            Next
        Next
        MessageBox.Show(s.ToString)
    End Sub

    ''' <summary>
    ''' 通过反射调用.net 函数，只需要传入函数所在的exe或者dll文件的路径就可以调用函数
    ''' </summary>
    ''' <param name="exePath">exe或者dll文件路径</param>
    ''' <param name="className">类名称与命名空间一起，如果没有命名空间，直接使用类名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReflectionNET(exePath As String, className As String) As Object
        ' Loads the assembly at exePath and creates className through its public parameterless
        ' constructor. A class name that is not found makes GetType return Nothing and
        ' CreateInstance throw, which is caught and turned into Nothing; exceptions from LoadFile
        ' itself, such as for a relative or missing path, are outside the Try and propagate.
        Dim asem As Assembly = System.Reflection.Assembly.LoadFile(exePath)
        If asem Is Nothing Then
            Return Nothing
        Else
            ' 实例化实体类
            Try
                Return Activator.CreateInstance(asem.GetType(className))
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Builds an HTML fragment with the code between $$ delimiters, prefixes ConstLatexLink, and
    ''' shows it in a modal, topmost 600 x 400 window. The form is disposed explicitly after
    ''' ShowDialog returns, because closing a modally shown form does not dispose it.
    ''' </summary>
    Public Sub ShowLatex(ByRef code As String, Optional title As String = "")
        Dim symShow As Form = New Form()
        symShow.Icon = FormNumber.Icon
        symShow.Text = ""
        symShow.StartPosition = FormStartPosition.CenterScreen
        symShow.Width = 600
        symShow.Height = 400
        Dim webBrowser As WebBrowser = New WebBrowser()
        webBrowser.Dock = DockStyle.Fill
        symShow.Controls.Add(webBrowser)
        Dim htmlContent As String = "<div style="""
        htmlContent += "MARGIN:0cm 0cm 0pt;"
        htmlContent += "FONT-FAMILY:" + FormNumber.Font.Name + ";"
        htmlContent += "FONT-SIZE:14.2pt;"
        htmlContent += """>"
        htmlContent += "<meta http-equiv=""content-type"" content=""text/html;charset=gbk""/>"
        htmlContent += "<P>$$" + code + "$$</div>"
        webBrowser.DocumentText = ConstLatexLink + htmlContent
        webBrowser.Refresh()

        symShow.Text = title
        symShow.TopMost = True
        ' The handler finds the browser as Controls(0), which holds because it is the only control
        ' added.
        AddHandler symShow.Resize, AddressOf SymShow_Resize
        symShow.ShowDialog()
        symShow.Dispose()
    End Sub

    ''' <summary>
    ''' Refreshes the browser after each resize; the sender is typed Form, which relaxed delegate
    ''' conversion accepts for the Resize event.
    ''' </summary>
    Private Sub SymShow_Resize(sender As Form, e As EventArgs)
        Dim webBrowser As WebBrowser = CType(sender.Controls(0), WebBrowser)
        webBrowser.Refresh()
    End Sub

    ''' <summary>
    ''' 计算矩阵方程AX+XB=C的解X，利用Sylvester算法
    ''' </summary>
    ''' <param name="A">n1 x n1的方阵</param>
    ''' <param name="B">n2 x n2的方阵</param>
    ''' <param name="C">A*X+X*B=C中的C是n1 x n2 的矩阵</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SolveEquationBySylvester(ByRef A(,) As Double, ByRef B(,) As Double, ByRef C(,) As Double) As Double(,)
        ' A must be square n1 x n1, B square n2 x n2 and C n1 x n2, or Nothing is returned. A 3 x
        ' 3 A with a 2 x 2 B requires a 3 x 2 C and returns a 3 x 2 X.
        Dim n1 As Integer = A.GetLength(0)
        Dim n2 As Integer = B.GetLength(0)
        If n1 * n1 <> A.Length Or n2 * n2 <> B.Length Then
            Return Nothing
        End If
        If C.GetLength(0) <> n1 Or C.Length <> n1 * n2 Then
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(n1 - 1, n2 - 1)
        lineEqu_solveEquBySylvester(A(0, 0), B(0, 0), C(0, 0), n1, n2, res(0, 0))
        Return res
    End Function

    ''' <summary>
    ''' 计算舒尔分解
    ''' </summary>
    ''' <param name="src">传入的矩阵，A=U*T*U^T</param>
    ''' <param name="outT">输出矩阵</param>
    ''' <param name="outU">输出矩阵</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Schur(ByRef src(,) As Double, ByRef outT(,) As Double, ByRef outU(,) As Double) As Boolean
        ' A non-square input returns False; otherwise outT and outU are reallocated to n x n and
        ' True is returned, with no status read from matrixSchur.
        Dim n As Integer = src.GetLength(0)
        If n * n <> src.Length Then
            Return False
        End If
        Redim outT(n - 1, n - 1)
        Redim outU(n - 1, n - 1)
        matrixSchur(src(0, 0), outT(0, 0), outU(0, 0), n)
        Return True
    End Function

    ''' <summary>
    ''' 与MATLAB的circshift函数的作用等价，数组循环右移1
    ''' </summary>
    ''' <param name="x">源数组</param>
    ''' <returns>移位之后的数组</returns>
    ''' <remarks></remarks>
    Public Function DataShift(ByRef x() As Double) As Double()
        ' The result has x's length and is filled by data_Shift; x is passed only as the source.
        Dim r() As Double = New Double(0) {}
        Redim r(x.Length - 1)
        data_Shift(x(0), r(0), x.Length)
        Return r
    End Function

    ''' <summary>
    ''' 与MATLAB的circshift函数的作用等价，数组循环右移1
    ''' </summary>
    ''' <param name="x">源数组</param>
    ''' <returns>移位之后的数组</returns>
    ''' <remarks></remarks>
    Public Function DataShift(ByRef x(,) As Double) As Double(,)
        ' The result keeps x's shape; x.Length is the only size given to data_Shift.
        Dim r(0, 0) As Double
        Redim r(x.GetLength(0) - 1, x.Length \ x.GetLength(0) - 1)
        data_Shift(x(0, 0), r(0, 0), x.Length)
        Return r
    End Function

    ''' <summary>
    ''' 自编的一个特殊函数，将序列先右移1再计算x(i)-x(i-1)+x(i-2)
    ''' </summary>
    ''' <param name="x">源数组，为整数array，如果存在小数则小数会被截取</param>
    ''' <returns>返回的结果序列</returns>
    ''' <remarks></remarks>
    Public Function DataInvShift(ByRef x() As Double) As Double()
        ' The result has x's length and is filled by data_InvShift.
        Dim r() As Double = New Double(0) {}
        Redim r(x.Length - 1)
        data_InvShift(x(0), r(0), x.Length)
        Return r
    End Function

    ''' <summary>
    ''' 自编的一个特殊函数，将序列先右移1再计算x(i,j)-x(i-1,j)+x(i-2,j)
    ''' </summary>
    ''' <param name="x">源数组，为整数array，如果存在小数则小数会被截取</param>
    ''' <returns>返回的结果序列</returns>
    ''' <remarks></remarks>
    Public Function DataInvShift(ByRef x(,) As Double) As Double(,)
        ' Same shape handling as the matrix DataShift: only the element count is passed.
        Dim r(0, 0) As Double
        Redim r(x.GetLength(0) - 1, x.Length \ x.GetLength(0) - 1)
        data_InvShift(x(0, 0), r(0, 0), x.Length)
        Return r
    End Function

    ''' <summary>
    ''' 将值-（[1,1,...1]*x(i-1,j)+[1,1...1]*x(i-2,j)+...+[1,1...1]*x(i-m,j)+[1,1...1]）
    ''' </summary>
    ''' <param name="x">源数组</param>
    ''' <param name="n">默认为1</param>
    ''' <returns>返回求和上面的内容</returns>
    ''' <remarks></remarks>
    Public Function DataDetrend(ByRef x() As Double, Optional n As Integer = 1) As Double()
        ' A negative n returns Nothing; n = 0 is accepted and passed on.
        If n < 0 Then
            Return Nothing
        End If
        Dim r() As Double = New Double(0) {}
        Redim r(x.Length - 1)
        data_Detrend(x(0), r(0), x.Length, n)
        Return r
    End Function

    ''' <summary>
    ''' 将值-（[1,1,...1]*x(i-1,j)+[1,1...1]*x(i-2,j)+...+[1,1...1]*x(i-m,j)+[1,1...1]）
    ''' </summary>
    ''' <param name="x">源数组</param>
    ''' <param name="n">默认为1</param>
    ''' <returns>返回求和上面的内容</returns>
    ''' <remarks></remarks>
    Public Function DataDetrend(ByRef x(,) As Double, Optional n As Integer = 1) As Double(,)
        ' Matrix form with the same n check; the result keeps x's shape.
        If n < 0 Then
            Return Nothing
        End If
        Dim r(0, 0) As Double
        Redim r(x.GetLength(0) - 1, x.Length \ x.GetLength(0) - 1)
        data_Detrend(x(0, 0), r(0, 0), x.Length, n)
        Return r
    End Function

    ''' <summary>
    ''' 自编特殊的积分函数，x(i)' = (x(i) + x(i-1) + ... + [1-mod(n,2)]*x(i-n) + 2 * (x(i-mod(n,2) + x(i-mod(n,2)-2)+...x(1)))*w/2
    ''' </summary>
    ''' <param name="x">原始数组</param>
    ''' <param name="w">步长</param>
    ''' <param name="n">Simpson公式使用的阶数</param>
    ''' <returns>数组</returns>
    ''' <remarks></remarks>
    Public Function DataIntegral(ByRef x() As Double, w As Double, Optional n As Integer = 1) As Double()
        ' n must be at least 1; w goes straight to data_Integral as the step.
        If n < 1 Then
            Return Nothing
        End If
        Dim r() As Double = New Double(0) {}
        Redim r(x.Length - 1)
        data_Integral(x(0), r(0), w, x.Length, n)
        Return r
    End Function

    ''' <summary>
    ''' 自编特殊的积分函数，x(i)' = (x(i) + x(i-1) + ... + [1-mod(n,2)]*x(i-n) + 2 * (x(i-mod(n,2) + x(i-mod(n,2)-2)+...x(1)))*w/2
    ''' </summary>
    ''' <param name="x">原始数组</param>
    ''' <param name="w">步长</param>
    ''' <param name="n">Simpson公式使用的阶数</param>
    ''' <returns>数组</returns>
    ''' <remarks></remarks>
    Public Function DataIntegral(ByRef x(,) As Double, w As Double, Optional n As Integer = 1) As Double(,)
        ' Matrix form with the same n check and a result shaped like x.
        If n < 1 Then
            Return Nothing
        End If
        Dim r(0, 0) As Double
        Redim r(x.GetLength(0) - 1, x.Length \ x.GetLength(0) - 1)
        data_Integral(x(0, 0), r(0, 0), w, x.Length, n)
        Return r
    End Function

    ''' <summary>
    ''' 构造一个数列，从起始数到终止数，等间隔生成n个点
    ''' </summary>
    ''' <param name="s">起始数</param>
    ''' <param name="e">终止数</param>
    ''' <param name="n">点的个数</param>
    ''' <param name="isNeedEnd">需要包含终止数吗？</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LineSpace(s As Double, e As Double, n As Integer, Optional isNeedEnd As Boolean = True) As Double(,)
        ' Returns a 1 x n row, dimensioned r(0, n - 1): LineSpace(0, 1, 5) yields a 1 x 5 array.
        ' With n = 0 the upper bound is -1, the row is empty, and r(0, 0) then throws
        ' IndexOutOfRangeException.
        Dim r(0, 0) As Double
        Redim r(0, n - 1)
        data_lineSpace(r(0, 0), s, e, n, isNeedEnd)
        Return r
    End Function

    ''' <summary>
    ''' 拟合二维点集到椭圆q参数，!!!使用S=0而非1，
    ''' </summary>
    ''' <param name="x">横坐标，x与y一一对应，每组对应一个点</param>
    ''' <param name="y">纵坐标，x与y一一对应，每组对应一个点</param>
    ''' <param name="outS">sum(S(i) * oneArry(x^2,x*y,y^2,x,y,1)) = 0</param>
    ''' <returns>获取各个点集到椭圆的距离平方</returns>
    ''' <remarks></remarks>
    Public Function EllipseFit(ByRef x() As Double, ByRef y() As Double, ByRef outS() As Double) As Double
        ' Mismatched lengths return Double.MaxValue instead of a fit. outS is passed by its first
        ' element and not resized here, so it needs room for the coefficients beforehand;
        ' EllipseNorm expects six.
        If x.Length <> y.Length Then
            Return Double.MaxValue
        End If
        EllipseFit = data_fitEllipse(x(0), y(0), x.Length, outS(0))
    End Function

    ''' <summary>
    ''' 拟合三维点集到椭球q参数，!!!使用S=0而非1，
    ''' </summary>
    ''' <param name="x">横坐标，x与y一一对应，每组对应一个点</param>
    ''' <param name="y">纵坐标，x与y一一对应，每组对应一个点</param>
    ''' <param name="z">竖坐标，x与y一一对应，每组对应一个点</param>
    ''' <param name="outS">sum(S(i) * oneArry(x^2,y^2,z^2,2xy,2xz,2yz,2x,2y,2z,1)) = 0</param>
    ''' <returns>获取各个点集到椭圆的距离平方</returns>
    ''' <remarks></remarks>
    Public Function EllipsoidFit(ByRef x() As Double, ByRef y() As Double, ByRef z() As Double, ByRef outS() As Double) As Double
        ' Returns Double.MaxValue unless x, y and z have equal lengths; outS is not resized, and
        ' EllipsoidNorm expects ten coefficients.
        If x.Length <> y.Length Or x.Length <> z.Length Then
            Return Double.MaxValue
        End If
        EllipsoidFit = data_fitEllipsoid(x(0), y(0), z(0), x.Length, outS(0))
    End Function

    ''' <summary>
    ''' 规范化椭圆到标准形式，x'sumS*x=0到abs(x[1]/a^2+x[2]/b^2)=1
    ''' </summary>
    ''' <param name="inS">椭圆函数系数</param>
    ''' <param name="outR">2行2列旋转矩阵，MathSword矩阵是从1开始</param>
    ''' <param name="outT">2行的平移向量</param>
    ''' <param name="outW">1x[a,b],w^2为特征值</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EllipseNorm(ByRef inS() As Double, ByRef outR(,) As Double, ByRef outT() As Double, ByRef outW() As Double) As Boolean
        ' Needs exactly six coefficients. outR, outT and outW are reallocated to 2 x 2, 2 and 2
        ' before the call, so the caller's arrays are replaced even when data_normEllipse then
        ' returns 0 and False comes back.
        If inS.Length <> 6 Then
            Return False
        End If
        ReDim outR(1, 1), outT(1), outW(1)
        If data_normEllipse(inS(0), outR(0, 0), outT(0), outW(0)) = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 规范化椭球到标准形式，x'sumS*x=0到abs(x[1]/a^2+x[2]/b^2+x[3]/c^2)=1
    ''' </summary>
    ''' <param name="inS">椭球函数系数</param>
    ''' <param name="outR">3行3列旋转矩阵，MathSword矩阵是从1开始</param>
    ''' <param name="outT">3行的平移向量</param>
    ''' <param name="outW">1x[a,b,c],w^2为特征值</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EllipsoidNorm(ByRef inS() As Double, ByRef outR(,) As Double, ByRef outT() As Double, ByRef outW() As Double) As Boolean
        ' Needs exactly ten coefficients; the outputs are reallocated to 3 x 3, 3 and 3 before the
        ' call, whatever its result.
        If inS.Length <> 10 Then
            Return False
        End If
        ReDim outR(2, 2), outT(2), outW(2)
        If data_normEllipsoid(inS(0), outR(0, 0), outT(0), outW(0)) = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 求椭圆的面积和周长
    ''' </summary>
    ''' <param name="a">第一轴</param>
    ''' <param name="b">第二轴</param>
    ''' <param name="outS">面积</param>
    ''' <param name="outC">周长</param>
    ''' <remarks></remarks>
    Public Sub EllipseParam(a As Double, b As Double, ByRef outS As Double, ByRef outC As Double)
        ' Forwards the two axes and both outputs in the order they are declared.
        data_calcEllipseParam(a, b, outS, outC)
    End Sub

    ''' <summary>
    ''' The callee receives outS before outV, the reverse of this method's parameter order.
    ''' </summary>
    Public Sub EllipsoidParam(a As Double, b As Double, c As Double, ByRef outV As Double, ByRef outS As Double)
        data_calcEllipsoidParam(a, b, c, outS, outV)
    End Sub

    ''' <summary>
    ''' 矩阵A进行svd分解A=U*D*V'
    ''' </summary>
    ''' <param name="A">源矩阵</param>
    ''' <param name="outU">输出左奇异矩阵</param>
    ''' <param name="outD">输出奇异值矩阵D，对角线</param>
    ''' <param name="outV">输出右奇异矩阵</param>
    ''' <remarks></remarks>
    Public Sub Svd(ByRef A(,) As Double, ByRef outU(,) As Double, ByRef outD(,) As Double, ByRef outV(,) As Double)
        ' Full-size outputs: a 3 x 2 A gets a 3 x 3 outU, a 3 x 2 outD and a 2 x 2 outV. m and n
        ' are last indices here, so m + 1 and n + 1 are the dimensions passed on.
        Dim m, n As Integer
        m = A.GetLength(0)
        n = A.Length \ m - 1
        m -= 1
        ReDim outU(m, m), outD(m, n), outV(n, n)
        matrixSVD(A(0, 0), m + 1, n + 1, outU(0, 0), outD(0, 0), outV(0, 0))
    End Sub

    ''' <summary>
    ''' 矩阵A进行svd分解A=U*D*V^T
    ''' </summary>
    ''' <param name="A">源矩阵</param>
    ''' <param name="outU">输出左奇异矩阵</param>
    ''' <param name="outD">输出奇异值矩阵D，对角线</param>
    ''' <param name="outV">输出右奇异矩阵</param>
    ''' <remarks></remarks>
    Public Sub Svd2(ByRef A(,) As Double, ByRef outU(,) As Double, ByRef outD(,) As Double, ByRef outV(,) As Double)
        ' Reduced-size outputs chosen by shape: a 5 x 3 A (m = 4, n = 2) gets outU 5 x 3, outD 3 x
        ' 3 and outV 3 x 3, while a 3 x 5 A gets outU 3 x 3, outD 3 x 3 and outV 3 x 5. A square
        ' matrix takes the second branch.
        Dim m, n As Integer
        m = A.GetLength(0)
        n = A.Length \ m - 1
        m -= 1
        If m > n Then
            ' U维度为mxn,D维度为nxn,V维度为nxn
            ReDim outU(m, n), outD(n, n), outV(n, n)
        Else
            ' U维度为mxm,D维度为mxm,V维度为mxn
            ReDim outU(m, m), outD(m, m), outV(m, n)
        End If
        matrixSVD2(A(0, 0), m + 1, n + 1, outU(0, 0), outD(0, 0), outV(0, 0))
    End Sub

    ''' <summary>
    ''' A non-square input returns False. outU and outD are reused when already n x n and
    ''' reallocated otherwise, including when Nothing; success means matrixEVD returned nonzero.
    ''' </summary>
    Public Function Evd(ByRef A(,) As Double, ByRef outU(,) As Double, ByRef outD(,) As Double) As Boolean
        Dim n As Integer = A.GetLength(0)
        If A.Length <> n * n Then
            Return False
        End If
        If outU Is Nothing OrElse outU.Length <> A.Length OrElse outU.GetLength(0) <> n Then
            ReDim outU(n - 1, n - 1)
        End If
        If outD Is Nothing OrElse outD.Length <> A.Length OrElse outD.GetLength(0) <> n Then
            ReDim outD(n - 1, n - 1)
        End If
        Return matrixEVD(A(0, 0), n, outU(0, 0), outD(0, 0)) <> 0
    End Function

    ''' <summary>
    ''' 计算Voigt函数K的值
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VoigtFunK(x As Double, y As Double) As Double
        Return math_voigtFunK(x, y)
    End Function

    ''' <summary>
    ''' 计算Voigt函数L的值
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VoigtFunL(x As Double, y As Double) As Double
        Return math_voigtFunL(x, y)
    End Function

    Public Function VoigtDiffKX(x As Double, y As Double) As Double
        Return math_voigtDiffKX(x, y)
    End Function

    Public Function VoigtDiffKY(x As Double, y As Double) As Double
        Return math_voigtDiffKY(x, y)
    End Function

    Public Function VoigtDiffLX(x As Double, y As Double) As Double
        Return math_voigtDiffLX(x, y)
    End Function

    Public Function VoigtDiffLY(x As Double, y As Double) As Double
        Return math_voigtDiffLY(x, y)
    End Function

    Public Function GoodwinStaton(x As Double) As Double
        Return math_goodwinStaton(x)
    End Function

    ''' <summary>
    ''' Works for any shape; rows come from the first dimension and columns from the total length
    ''' divided by rows.
    ''' </summary>
    Public Function Rank(ByRef A(,) As Double) As Integer
        Dim m, n As Integer
        m = A.GetLength(0)
        n = A.Length \ m
        Return matrixRank(A(0, 0), m, n)
    End Function

    ''' <summary>
    ''' A non-square matrix returns NaN instead of calling matrixDet.
    ''' </summary>
    Public Function Det(ByRef A(,) As Double) As Double
        Dim n As Integer = A.GetLength(0)
        If n * n <> A.Length Then
            Return Double.NaN
        End If
        Return matrixDet(A(0, 0), n)
    End Function

    Public Function PolyHermite(n As Integer, x As Double) As Double
        Return math_polyHermite(n, x)
    End Function

    Public Function PolyLaguerre(n As Integer, x As Double) As Double
        Return math_polyLaguerre(n, x)
    End Function

    Public Function PolyLegendre(n As Integer, x As Double) As Double
        Return math_polyLegendre(n, x)
    End Function

    ''' <summary>
    ''' 传入二次型计算最小值，x的阶数默认为H的阶数，x默认为长度n的实数向量
    ''' </summary>
    ''' <param name="H">传入n阶实数方阵，二次型函数f(x) = 1/2*x^T*H*x+g*x + c，x为n阶列向量，G为1行n列[g1,g2,...,gn]，或者列向量，求minf(x),s.t. Ax<=b,Cx=d</param>
    ''' <param name="g">如果g为Nothing则设置为0向量</param>
    ''' <param name="A">不等式方程m x n阶矩阵，m为方程个数，n与H一样</param>
    ''' <param name="b">m阶列向量</param>
    ''' <param name="C">等式方程p x n阶矩阵，p与m并非一定相等，p为方程个数，n与H一样</param>
    ''' <param name="d">p阶列向量</param>
    ''' <param name="x">返回的结果为n阶列向量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function QuadProg(ByRef H(,) As Double, ByRef g() As Double, ByRef A(,) As Double, ByRef b() As Double,
                             ByRef C(,) As Double, ByRef d() As Double, ByRef x() As Double) As Double
        ' Two modes. Without H, g must also be Nothing, and the solver gets Nothing for both with
        ' only the constraint blocks: equality-only when A and b are absent, inequality-only when
        ' C and d are absent, or both. With H, H must be square, g defaults to a zero vector, and
        ' each constraint pair must be given together or not at all. Every shape mismatch returns
        ' NaN. x cannot be Nothing; it is resized to n when its length differs.
        Dim n As Integer = 0
        If H Is Nothing Then
            If Not g Is Nothing Then
                Return Double.NaN
            End If
            If A Is Nothing Then
                If b Is Nothing Then
                    If C Is Nothing Or d Is Nothing Then
                        Return Double.NaN
                    End If
                    ' n is C's column count, and d must have one value per row: a 2 x 4 C with a
                    ' 2-element d gives n = 4.
                    n = C.Length \ C.GetLength(0)
                    If n * d.Length <> C.Length Then
                        Return Double.NaN
                    End If
                    If x.Length <> n Then
                        ReDim x(n - 1)
                    End If
                    Return quadProg_solve(Nothing, Nothing, Nothing, Nothing, C(0, 0), d(0), n, 0, d.Length, x(0))
                Else
                    Return Double.NaN
                End If
            Else
                If b Is Nothing Then
                    '传入的是系数和值,Ax=b
                    Return Double.NaN
                End If
                ' n is A's column count, with one b value per row of A.
                n = A.Length \ A.GetLength(0)
                If A.Length <> n * b.Length Then
                    Return Double.NaN
                End If
                If C Is Nothing Then
                    If Not (d Is Nothing) Then
                        Return Double.NaN
                    End If
                    If x.Length <> n Then
                        ReDim x(n - 1)
                    End If
                    Return quadProg_solve(Nothing, Nothing, A(0, 0), b(0), Nothing, Nothing, n, b.Length, 0, x(0))
                End If
                If d Is Nothing Then
                    Return Double.NaN
                End If
                ' 传入的是系数和值，有不等式和等式
                If C.GetLength(0) <> d.Length Or d.Length * n <> C.Length Then
                    ' Reached when C's row count differs from d.Length or C does not have n
                    ' columns: a 4 x 2 C with n = 4 and a 2-element d passes the product test (8 =
                    ' 8) but fails the row test.
                    Return Double.NaN
                End If
                If x.Length <> n Then
                    ReDim x(n - 1)
                End If
                Return quadProg_solve(Nothing, Nothing, A(0, 0), b(0), C(0, 0), d(0), n, b.Length, d.Length, x(0))
            End If
        End If

        n = H.GetLength(0)
        If n * n <> H.Length Then
            Return Double.NaN
        End If
        ' g is ByRef, so a Nothing g is replaced in the caller by the zero vector as well.
        If g Is Nothing Then
            ReDim g(n - 1)
        ElseIf g.Length <> n Then
            Return Double.NaN
        End If
        Dim rn, cn As Integer
        rn = 0
        cn = 0
        If Not (A Is Nothing) Then
            If b Is Nothing Then
                Return Double.NaN
            End If
            rn = A.GetLength(0)
            If n * rn <> A.Length Or rn <> b.Length Then
                Return Double.NaN
            End If
        Else
            If Not (b Is Nothing) Then
                Return Double.NaN
            End If
            ' A missing inequality block becomes a 1 x 1 A and one-element b, so A(0, 0) and b(0)
            ' can still be passed while rn = 0 tells the solver there are no rows. Being ByRef,
            ' the caller's variables receive these placeholders.
            ReDim A(0, 0), b(0)
        End If

        If Not (C Is Nothing) Then
            If d Is Nothing Then
                Return Double.NaN
            End If
            cn = C.GetLength(0)
            If n * cn <> C.Length Or cn <> d.Length Then
                Return Double.NaN
            End If
        Else
            If Not (d Is Nothing) Then
                Return Double.NaN
            End If
            ' The same placeholders for a missing equality block, with cn left at 0.
            ReDim C(0, 0), d(0)
        End If
        If x.Length <> n Then
            ReDim x(n - 1)
        End If
        Return quadProg_solve(H(0, 0), g(0), A(0, 0), b(0), C(0, 0), d(0), n, rn, cn, x(0))
    End Function

    ''' <summary>
    ''' 0 maps to 1, and NaN also maps to 1 since NaN &lt; 0 is False; unlike Sign there is no zero
    ''' output.
    ''' </summary>
    Public Function StepFun(x As Double) As Double
        If x < 0 Then
            Return -1
        End If
        Return 1
    End Function

    ''' <summary>
    ''' 求解多项式的根，k第一行是实数部分，第二行是虚数部分
    ''' </summary>
    ''' <param name="k">求解的多项式参数</param>
    ''' <returns>多项式的根</returns>
    ''' <remarks></remarks>
    Public Function SolvePolyRoot(ByRef k(,) As Double) As Double(,)
        ' a0*x^n+a1*x^{n-1}+...+an
        Dim n As Integer = k.Length - 1
        ' The root buffers a (real parts) and b (imaginary parts) get k.Length entries, one more
        ' than the degree; the callee returns how many roots it wrote, and 0 gives Nothing.
        Dim a(0) As Double
        Dim b(0) As Double
        Redim a(n)
        Redim b(n)
        n = math_solvePolyRoot(k(0, 0), k.Length, a(0), b(0))

        If n = 0 Then
            SolvePolyRoot = Nothing
        Else
            n -= 1
            Dim isReal As Boolean = True
            For i As Integer = 0 To n Step 1
                ' If every imaginary part is within 1e-15 of zero, the roots come back as an r x 1
                ' real column; otherwise as r x 2 with real and imaginary columns. For
                ' coefficients [1, 0, -1] the roots 1 and -1 are real, giving a 2 x 1 result.
                If Math.Abs(b(i)) > 0.000000000000001 Then
                    isReal = False
                    Exit For
                End If
            Next

            Dim res(0, 0) As Double
            If isReal = True Then
                Redim res(n, 0)
                For i As Integer = 0 To n Step 1
                    res(i, 0) = a(i)
                Next
            Else
                Redim res(n, 1)
                For i As Integer = 0 To n Step 1
                    res(i, 0) = a(i)
                    res(i, 1) = b(i)
                Next
            End If
            Return res
        End If
    End Function

    ''' <summary>
    ''' 求解多项式的根
    ''' </summary>
    ''' <param name="k">求解的多项式参数</param>
    ''' <returns>多项式的根</returns>
    ''' <remarks></remarks>
    Public Function SolvePolyRoot(ByRef k() As Double) As Double(,)
        ' Vector form with the same buffer sizing and the same choice between a real column and a
        ' two-column result.
        Dim n As Integer = k.Length - 1
        Dim a(0) As Double
        Dim b(0) As Double
        Redim a(n)
        Redim b(n)
        n = math_solvePolyRoot(k(0), k.Length, a(0), b(0))

        If n = 0 Then
            SolvePolyRoot = Nothing
        Else
            n -= 1
            Dim isReal As Boolean = True
            For i As Integer = 0 To n Step 1
                If Math.Abs(b(i)) > 0.000000000000001 Then
                    isReal = False
                    Exit For
                End If
            Next

            Dim res(0, 0) As Double
            If isReal = True Then
                Redim res(n, 0)
                For i As Integer = 0 To n Step 1
                    res(i, 0) = a(i)
                Next
            Else
                Redim res(n, 1)
                For i As Integer = 0 To n Step 1
                    res(i, 0) = a(i)
                    res(i, 1) = b(i)
                Next
            End If
            Return res
        End If
    End Function

    ''' <summary>
    ''' 求解贷款利率转折率问题。已知第1到n年每年存入ai钱，存款顺序按照年度1，2...，n是整数序列，到n年年末能够获得的最终金额是sum钱，求每年的年利利率net。
    ''' </summary>
    ''' <param name="sum">第n+1年年初的总金额</param>
    ''' <param name="nMoney">nMoney第一列是存入的年度[1,n]，第二列是存入的金额，n行2列</param>
    ''' <param name="outNData">outNData输出变量，第一列是存入的年度，第二列是存入的金额折算到第1年初的值，outNData为二维数组，行数与nMoney一致，2列.</param>
    ''' <returns>第0到第n-1年之间的年均折算利率。当异常数据时返回NaN,异常数据有：年度小于1，年度非整数</returns>
    ''' <remarks></remarks>
    Public Function LendingRate(sum As Double, ByRef nMoney(,) As Double, ByRef outNData(,) As Double) As Double
        ' Two input layouts. An n x 2 array (2 times rowCount equals Length) is read as (year,
        ' amount) rows, with years that must be whole numbers of at least 1 or NaN is returned.
        ' Any other shape is read as amounts only, in storage order, for years 1, 2, 3 and so on:
        ' a 1 x 3 array [a, b, c] puts a in year 1, b in year 2, c in year 3. A 1 x 2 array counts
        ' as one (year, amount) row.
        Dim rowCount As Integer = nMoney.GetLength(0)
        Dim i As Integer
        Dim res As Double
        Dim indexYearArry() As Integer = New Integer(0) {}
        If rowCount + rowCount = nMoney.Length Then
            Dim indexYearMax As Integer = 0
            rowCount -= 1
            Dim indexMoneyArry(0) As Double
            Redim indexYearArry(rowCount)
            Redim indexMoneyArry(rowCount)
            For i = 0 To rowCount Step 1
                indexYearArry(i) = CInt(nMoney(i, 0))
                ' CInt rounds to the nearest integer, halves to even, so the 1e-14 comparison
                ' catches any fractional year: 2.5 becomes 2, the difference 0.5 exceeds the
                ' tolerance, and NaN is returned.
                If Math.Abs(indexYearArry(i) - nMoney(i, 0)) > 0.00000000000001 Or indexYearArry(i) < 1 Then
                    Return Double.NaN
                End If
                If indexYearArry(i) > indexYearMax Then
                    indexYearMax = indexYearArry(i)
                End If
                indexMoneyArry(i) = nMoney(i, 1)
            Next
            ' The largest year is passed as the horizon: rows (1, 100) and (3, 50) give 3.
            res = math_lendingRate(indexYearArry(0), indexMoneyArry(0), sum, indexMoneyArry.Length, indexYearMax)
            If Double.IsNaN(res) = False Then
                Redim outNData(indexMoneyArry.Length - 1, 1)
                For i = 0 To indexMoneyArry.Length - 1 Step 1
                    outNData(i, 0) = indexYearArry(i)
                    ' Each amount is discounted to the first year: year 2, amount 121 and a rate
                    ' of 0.1 give 121 / 1.21 = 100. outNData is written only when the rate is not
                    ' NaN.
                    outNData(i, 1) = indexMoneyArry(i) / ((1 + res) ^ indexYearArry(i))
                Next
            End If
        Else
            ' In this layout the year count equals the total element count, and the amounts are
            ' passed straight from nMoney(0, 0).
            rowCount = nMoney.Length
            ReDim indexYearArry(rowCount - 1)
            For i = 1 To rowCount Step 1
                indexYearArry(i - 1) = i
            Next
            res = math_lendingRate(indexYearArry(0), nMoney(0, 0), sum, rowCount, rowCount)
            If Double.IsNaN(res) = False Then
                Redim outNData(indexYearArry.Length - 1, 1)
                rowCount = 0
                ' For Each over a 2-D array walks storage order with the last index fastest, which
                ' matches the years 1, 2, 3 assigned above.
                For Each t As Double In nMoney
                    outNData(rowCount, 0) = indexYearArry(rowCount)
                    outNData(rowCount, 1) = t / ((1 + res) ^ indexYearArry(rowCount))
                    rowCount += 1
                Next
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' 任意矩阵A的函数计算，可计算e^(A), sin(A), cos(A), log(A), tan(A), cot(A), ln(A)等
    ''' </summary>
    ''' <param name="A">二维方阵，传入的矩阵按行排列</param>
    ''' <param name="outReal">输出复数矩阵的实数矩阵</param>
    ''' <param name="outImag">输出复数矩阵的虚数矩阵</param>
    ''' <param name="tp">计算函数类型</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MatrixFunCall(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double, tp As APIFunType_E) As Boolean
        ' Shared body of the ...M matrix functions: checks that A is square, reallocates both
        ' outputs to n x n, and reports success when matrixFunByPlural returns nonzero; tp selects
        ' the function. A non-square A leaves outReal and outImag untouched.
        Dim n As Integer = A.GetLength(0)
        If n * n <> A.Length Then
            Return False
        End If
        Redim outReal(n - 1, n - 1)
        Redim outImag(n - 1, n - 1)
        MatrixFunCall = matrixFunByPlural(A(0, 0), n, outReal(0, 0), outImag(0, 0), tp) <> 0
    End Function

    ''' <summary>
    ''' n阶实数方阵A求sqrt(A)=rA+iB
    ''' </summary>
    ''' <param name="A">实数方形矩阵</param>
    ''' <param name="outReal">实部矩阵</param>
    ''' <param name="outImag">虚部矩阵</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SqrtM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        ' SqrtM and the wrappers that follow differ only in the APIFunType_E value passed to
        ' MatrixFunCall.
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Sqrt_E)
    End Function

    Public Function SinM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Sin_E)
    End Function

    Public Function CosM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Cos_E)
    End Function

    Public Function ASinM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.ASin_E)
    End Function

    Public Function ACosM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.ACos_E)
    End Function

    Public Function SinhM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Sinh_E)
    End Function

    Public Function CoshM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Cosh_E)
    End Function

    Public Function ASinhM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.ASinh_E)
    End Function

    Public Function ACoshM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.ACosh_E)
    End Function

    Public Function TanM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Tan_E)
    End Function

    Public Function CotM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Cot_E)
    End Function

    Public Function ATanM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.ATan_E)
    End Function

    Public Function ACotM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.ACot_E)
    End Function

    Public Function TanhM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Tanh_E)
    End Function

    Public Function CothM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Coth_E)
    End Function

    Public Function ATanhM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.ATanh_E)
    End Function

    Public Function ACothM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.ACoth_E)
    End Function

    Public Function ExpM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Exp_E)
    End Function

    Public Function LogM(ByRef A(,) As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        Return MatrixFunCall(A, outReal, outImag, APIFunType_E.Log_E)
    End Function

    ''' <summary>
    ''' 实数矩阵，求取A^v
    ''' </summary>
    ''' <param name="A">n阶实数方阵</param>
    ''' <param name="v">指数</param>
    ''' <param name="outReal">实部输出矩阵</param>
    ''' <param name="outImag">虚部输出矩阵</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PowM(ByRef A(,) As Double, v As Double, ByRef outReal(,) As Double, ByRef outImag(,) As Double) As Boolean
        ' Same square check and output allocation as MatrixFunCall, but with the exponent v going
        ' to matrixFunForPow.
        Dim n As Integer = A.GetLength(0)
        If n * n <> A.Length Then
            Return False
        End If
        Redim outReal(n - 1, n - 1)
        Redim outImag(n - 1, n - 1)
        PowM = matrixFunForPow(A(0, 0), n, outReal(0, 0), outImag(0, 0), v) <> 0
    End Function

    ''' <summary>
    ''' 根据输入的数据获取平滑曲线
    ''' </summary>
    ''' <param name="xy">输入点集</param>
    ''' <param name="dist">平滑曲线的取值间隔，默认为1</param>
    ''' <returns>平滑曲线上的点集</returns>
    ''' <remarks></remarks>
    Public Function SmoothLine(ByRef xy(,) As Double, Optional dist As Double = 1) As Double(,)
        ' Works through an unmanaged handle in two passes: the first api_SmoothLine_GetRes call,
        ' with capacity 0 and dist in the buffer position, supplies the row count sn; the second
        ' fills res, which has sn rows and the input's column count. The handle is freed on both
        ' paths, and a count of 0 returns Nothing.
        Dim n, m As Integer
        n = xy.GetLength(0)
        m = xy.Length \ n
        Dim smooth As IntPtr = api_SmoothLine_Create(xy(0, 0), n, m, dist)
        Dim sn As Integer = api_SmoothLine_GetRes(smooth, dist, 0)
        If sn = 0 Then
            api_FreeHandle(smooth)
            Return Nothing
        End If
        Dim res(0, 0) As Double
        Redim res(sn - 1, m - 1)
        api_SmoothLine_GetRes(smooth, res(0, 0), sn)
        api_FreeHandle(smooth)
        Return res
    End Function

    ''' <summary>
    ''' Passes the column count n and then the row count m to geo_calcLineLength.
    ''' </summary>
    Public Function GeoLineLength(ByRef points(,) As Double) As Double
        Dim m, n As Integer
        m = points.GetLength(0)
        n = points.Length \ m
        Return geo_calcLineLength(points(0, 0), n, m)
    End Function

    ''' <summary>
    ''' 寻找凸点集合
    ''' </summary>
    ''' <param name="data">n x 2二维数组，有n个点</param>
    ''' <returns>凸点集合的二维数组</returns>
    ''' <remarks></remarks>
    Public Function GeoConvexHull(ByRef data(,) As Double) As Double(,)
        ' Inputs with fewer than 3 rows or fewer than 2 columns come back as the same array
        ' object, unchanged. Otherwise geo_calcConvexHull writes row indices into indexArry (m + 1
        ' slots) and returns their count cn; the result copies those rows of data in that order,
        ' so cn = 4 gives a 4-row array of original points.
        Dim m, n, cn As Integer
        m = data.GetLength(0)
        n = data.Length \ m
        If n < 2 Or m < 3 Then
            Return data
        End If
        ' 开辟新的内存，用于保存凸点集函数
        Dim indexArry(m) As UInt32
        ' The returned count sets the result size, so cn = 0 would give an upper bound of -1 and
        ' an empty result.
        cn = geo_calcConvexHull(data(0, 0), m, n, indexArry(0))
        n -= 1
        Dim res(cn - 1, n) As Double
        For i As Integer = 0 To cn - 1 Step 1
            m = indexArry(i)
            For j As Integer = 0 To n Step 1
                res(i, j) = data(m, j)
            Next
        Next
        Return res
    End Function

End Module
