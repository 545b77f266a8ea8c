' Wraps a statistics object that the stat_ routines reach through an IntPtr handle. SetSrcData
' releases any previous object, records the shape of the sample and creates a new object from it.
' The CalcFun overloads that take one array read results back in that recorded shape. Most other
' calls create an empty object on demand when no handle exists, and the goodness-of-fit tests
' return a Double from the routine. GetFunType turns a free-form distribution name into a
' StatFun_E value for these calls.
Imports System.Runtime.InteropServices

Public Class ClassStatistics
    ''' <summary>
    ''' Zero means no object exists. Dispose resets it to Zero, so calling Dispose twice does
    ''' nothing the second time.
    ''' </summary>
    Private vHandle_ As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Row count of the last 2-D source. 0 marks a 1-D source, and CalcFun uses this to shape its
    ''' output.
    ''' </summary>
    Private vRow_ As Integer = 0
    ''' <summary>
    ''' Total element count of the source. It stays 0 until SetSrcData runs, and while it is 0 the
    ''' data-returning CalcFun overloads exit early.
    ''' </summary>
    Private vLength_ As Integer = 0

    ''' <summary>
    ''' Also called at the start of each SetSrcData, so replacing the source releases the previous
    ''' object.
    ''' </summary>
    Public Sub Dispose()
        If vHandle_ = IntPtr.Zero Then
            Exit Sub
        End If
        stat_Free(vHandle_)
        vHandle_ = IntPtr.Zero
    End Sub
    ''' <summary>
    ''' Hands over the first element and the total length. For example, a 3×4 array gives vRow_ 3
    ''' and vLength_ 12. An empty array fails at the first-element access.
    ''' </summary>
    Public Sub SetSrcData(ByRef data(,) As Double)
        Dispose()
        vRow_ = data.GetLength(0)
        vLength_ = data.Length
        vHandle_ = stat_CreateSBD(data(0, 0), vLength_)
    End Sub
    ''' <summary>
    ''' A vector source records vRow_ as 0, so later reads shape results as a single column.
    ''' </summary>
    Public Sub SetSrcData(ByRef data() As Double)
        Dispose()
        vRow_ = 0
        vLength_ = data.Length
        vHandle_ = stat_CreateSBD(data(0), vLength_)
    End Sub
    ''' <summary>
    ''' Returns the descriptive text up to the first '&amp;' through retInfo, plus a count. If that
    ''' text has exactly two lines, the second line is stripped of spaces and CR and split on ';',
    ''' and the count is the number of pieces minus 1. For example, "name" LF " a; b; c;" gives
    ''' "a;b;c;", which splits into 4 pieces and returns 3. Any other line count returns 1. If there
    ''' is no '&amp;', the result is "" and -1.
    ''' </summary>
    Public Function GetParamInfo(tp As StatFun_E, ByRef retInfo As String) As Integer
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        ' The routine writes into this unmanaged ANSI copy of 512 spaces; the text is read back
        ' and the memory freed before parsing.
        Dim s As String = StrDup(512, " ")
        Dim sPTR As IntPtr = Marshal.StringToHGlobalAnsi(s)
        stat_GetFunInfo(vHandle_, tp, sPTR)
        s = Marshal.PtrToStringAnsi(sPTR)
        Marshal.FreeHGlobal(sPTR)
        Dim n As Integer = s.IndexOf("&")
        Dim retN As Integer
        If n <> -1 Then
            ' Mid takes n characters from position 1, which keeps everything before the '&' and
            ' drops the '&' itself.
            s = Mid(s, 1, n)
            retInfo = s
            Dim data() As String = s.Split(Chr(10))
            If data.Length = 2 Then
                s = data(1).Replace(" ", "").Replace(vbCr, "")
                data = s.Split(";")
                retN = data.Length - 1
            Else
                retN = 1
            End If
        Else
            retInfo = ""
            retN = -1
        End If
        Return retN
    End Function
    ''' <summary>
    ''' Creates an empty object if needed, then passes the parameter values and their count. An
    ''' empty array fails at param(0).
    ''' </summary>
    Public Sub SetParam(tp As StatFun_E, ByRef param() As Double)
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        stat_SetParam(vHandle_, param(0), param.Length)
    End Sub
    ''' <summary>
    ''' Unlike CalcFun, this does nothing without an existing handle. When y's size differs from
    ''' x's, y is replaced by an array of x's shape, e.g. x 2×3 and y 1×1 make y 2×3. Because y is
    ''' ByRef, the caller sees the new array.
    ''' </summary>
    Public Sub InvCDFFun(fun As StatFun_E, ByRef x(,) As Double, ByRef y(,) As Double)
        If vHandle_ = IntPtr.Zero Then
            Exit Sub
        End If
        If y.Length <> x.Length Then
            ' x.Length \ x.GetLength(0) is the column count of x.
            ReDim y(0 To x.GetLength(0) - 1, 0 To x.Length \ x.GetLength(0) - 1)
        End If
        stat_calcInvCDFFun(vHandle_, fun, x(0, 0), x.Length, y(0, 0))
    End Sub
    ''' <summary>
    ''' Same reshaping as InvCDFFun, but an empty object is created first if there is no handle.
    ''' </summary>
    Public Sub CalcFun(fun As StatFun_E, ByRef x(,) As Double, ByRef y(,) As Double)
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        If x.Length <> y.Length Then
            ReDim y(0 To x.GetLength(0) - 1, 0 To x.Length \ x.GetLength(0) - 1)
        End If
        stat_calcFun(vHandle_, fun, x(0, 0), x.Length, y(0, 0))
    End Sub
    ''' <summary>
    ''' Reads the results for the stored source into data. data is reshaped only when its total
    ''' length differs from vLength_. A 1-D source gives vLength_×1, and a 2-D source gives
    ''' vRow_×(vLength_\vRow_); for example, a 3×4 source turns a 1×1 data into 3×4. A 4×3 array of
    ''' the same total length is kept as it is.
    ''' </summary>
    Public Sub CalcFun(fun As StatFun_E, ByRef data(,) As Double)
        If vLength_ = 0 Or vHandle_ = IntPtr.Zero Then
            Exit Sub
        End If
        If data.Length <> vLength_ Then
            If vRow_ = 0 Then
                ReDim data(0 To vLength_ - 1, 0)
            Else
                ReDim data(0 To vRow_ - 1, 0 To vLength_ \ vRow_ - 1)
            End If
        End If
        stat_GetData(vHandle_, fun, data(0, 0))
    End Sub
    ''' <summary>
    ''' The vector form resizes data to vLength_ elements when the length differs.
    ''' </summary>
    Public Sub CalcFun(fun As StatFun_E, ByRef data() As Double)
        If vLength_ = 0 Or vHandle_ = IntPtr.Zero Then
            Exit Sub
        End If
        If data.Length <> vLength_ Then
            ReDim data(0 To vLength_ - 1)
        End If
        stat_GetData(vHandle_, fun, data(0))
    End Sub
    ''' <summary>
    ''' The function form tests the distribution chosen by tp; the array overloads pass the raw
    ''' sample and its length.
    ''' </summary>
    Public Function testByAndersonDarling(tp As StatFun_E) As Double
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        Return stat_testByADForFun(vHandle_, tp)
    End Function
    Public Function testByAndersonDarling(ByRef data(,) As Double) As Double
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        Return stat_testByADForData(vHandle_, data(0, 0), data.Length)
    End Function
    Public Function testByAndersonDarling(ByRef data() As Double) As Double
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        Return stat_testByADForData(vHandle_, data(0), data.Length)
    End Function
    ''' <summary>
    ''' Unlike the other test overloads, this returns 0 without creating an object when no handle
    ''' exists.
    ''' </summary>
    Public Function testByKolmogorovSmirnov(tp As StatFun_E) As Double
        If vHandle_ <> IntPtr.Zero Then
            Return stat_testByKSForFun(vHandle_, tp)
        End If
        Return 0
    End Function
    Public Function testByKolmogorovSmirnov(ByRef data(,) As Double) As Double
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        Return stat_testByKSForData(vHandle_, data(0, 0), data.Length)
    End Function
    Public Function testByKolmogorovSmirnov(ByRef data() As Double) As Double
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        Return stat_testByKSForData(vHandle_, data(0), data.Length)
    End Function
    ''' <summary>
    ''' Matching ignores case and all spaces. For example, " PDF By Normal " becomes "pdfbynormal"
    ''' and maps to PDFByNormal_E. Unknown names return Nothing_E. The dictionary is rebuilt on
    ''' every call.
    ''' </summary>
    Public Function GetFunType(funName As String) As StatFun_E
        Dim dic As Dictionary(Of String, StatFun_E) = New Dictionary(Of String, StatFun_E) From {
    {"pdfbybeta", StatFun_E.PDFByBeta_E},
    {"cdfbybeta", StatFun_E.CDFByBeta_E},
    {"pdfbyburrtypexii", StatFun_E.PDFByBurrTypeXII_E},
    {"cdfbyburrtypexii", StatFun_E.CDFByBurrTypeXII_E},
    {"pdfbycauchy", StatFun_E.PDFByCauchy_E},
    {"cdfbycauchy", StatFun_E.CDFByCauchy_E},
    {"pdfbychisquared", StatFun_E.PDFByChiSquared_E},
    {"cdfbychisquared", StatFun_E.CDFByChiSquared_E},
    {"pdfbyexponential", StatFun_E.PDFByExponential_E},
    {"cdfbyexponential", StatFun_E.CDFByExponential_E},
    {"pdfbyfoldednormal", StatFun_E.PDFByFoldedNormal_E},
    {"cdfbyfoldednormal", StatFun_E.CDFByFoldedNormal_E},
    {"pdfbyfrechet", StatFun_E.PDFByFrechet_E},
    {"cdfbyfrechet", StatFun_E.CDFByFrechet_E},
    {"pdfbygamma", StatFun_E.PDFByGamma_E},
    {"cdfbygamma", StatFun_E.CDFByGamma_E},
    {"pdfbygompertz", StatFun_E.PDFByGompertz_E},
    {"cdfbygompertz", StatFun_E.CDFByGompertz_E},
    {"pdfbygumbel", StatFun_E.PDFByGumbel_E},
    {"cdfbygumbel", StatFun_E.CDFByGumbel_E},
    {"pdfbyhalfnormal", StatFun_E.PDFByHalfNormal_E},
    {"cdfbyhalfnormal", StatFun_E.CDFByHalfNormal_E},
    {"pdfbyinversechisquared", StatFun_E.PDFByInverseChiSquared_E},
    {"cdfbyinversechisquared", StatFun_E.CDFByInverseChiSquared_E},
    {"pdfbyinversegamma", StatFun_E.PDFByInverseGamma_E},
    {"cdfbyinversegamma", StatFun_E.CDFByInverseGamma_E},
    {"pdfbyinversegaussian", StatFun_E.PDFByInverseGaussian_E},
    {"cdfbyinversegaussian", StatFun_E.CDFByInverseGaussian_E},
    {"pdfbyinverseuniform", StatFun_E.PDFByInverseUniform_E},
    {"cdfbyinverseuniform", StatFun_E.CDFByInverseUniform_E},
    {"pdfbylaplace", StatFun_E.PDFByLaplace_E},
    {"cdfbylaplace", StatFun_E.CDFByLaplace_E},
    {"pdfbylevy", StatFun_E.PDFByLevy_E},
    {"cdfbylevy", StatFun_E.CDFByLevy_E},
    {"pdfbylogcauchy", StatFun_E.PDFByLogCauchy_E},
    {"cdfbylogcauchy", StatFun_E.CDFByLogCauchy_E},
    {"pdfbylogistic", StatFun_E.PDFByLogistic_E},
    {"cdfbylogistic", StatFun_E.CDFByLogistic_E},
    {"pdfbyloglogistic", StatFun_E.PDFByLogLogistic_E},
    {"cdfbyloglogistic", StatFun_E.CDFByLogLogistic_E},
    {"pdfbylognormal", StatFun_E.PDFByLogNormal_E},
    {"cdfbylognormal", StatFun_E.CDFByLogNormal_E},
    {"pdfbylomax", StatFun_E.PDFByLomax_E},
    {"cdfbylomax", StatFun_E.CDFByLomax_E},
    {"pdfbymaxwellboltzmann", StatFun_E.PDFByMaxwellBoltzmann_E},
    {"cdfbymaxwellboltzmann", StatFun_E.CDFByMaxwellBoltzmann_E},
    {"pdfbynormal", StatFun_E.PDFByNormal_E},
    {"cdfbynormal", StatFun_E.CDFByNormal_E},
    {"pdfbypareto", StatFun_E.PDFByPareto_E},
    {"cdfbypareto", StatFun_E.CDFByPareto_E},
    {"pdfbyqexp", StatFun_E.PDFByQExp_E},
    {"cdfbyqexp", StatFun_E.CDFByQExp_E},
    {"pdfbyqweibull", StatFun_E.PDFByQWeibull_E},
    {"cdfbyqweibull", StatFun_E.CDFByQWeibull_E},
    {"pdfbyrayleigh", StatFun_E.PDFByRayleigh_E},
    {"cdfbyrayleigh", StatFun_E.CDFByRayleigh_E},
    {"pdfbyshiftedloglogistic", StatFun_E.PDFByShiftedLogLogistic_E},
    {"cdfbyshiftedloglogistic", StatFun_E.CDFByShiftedLogLogistic_E},
    {"pdfbytruncatednormal", StatFun_E.PDFByTruncatedNormal_E},
    {"cdfbytruncatednormal", StatFun_E.CDFByTruncatedNormal_E},
    {"pdfbyuniform", StatFun_E.PDFByUniform_E},
    {"cdfbyuniform", StatFun_E.CDFByUniform_E},
    {"pdfbyweibull", StatFun_E.PDFByWeibull_E},
    {"cdfbyweibull", StatFun_E.CDFByWeibull_E},
    {"pmfbypoisson", StatFun_E.PMFByPoisson_E},
    {"cdfbypoisson", StatFun_E.CDFByPoisson_E}
}
        Dim name As String = Trim(funName.ToLower).Replace(" ", "")
        If dic.ContainsKey(name) Then
            Return dic(name)
        End If
        Return StatFun_E.Nothing_E
    End Function

End Class
