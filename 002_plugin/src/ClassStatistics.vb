Imports System.Runtime.InteropServices

''' <summary>
''' Holds a native handle that only Dispose releases.
''' </summary>
Public Class ClassStatistics
    Private vHandle_ As IntPtr = IntPtr.Zero
    Private vRow_ As Integer = 0
    Private vLength_ As Integer = 0

    Public Sub Dispose()
        ' A second call after release does nothing.
        If vHandle_ = IntPtr.Zero Then
            Exit Sub
        End If
        stat_Free(vHandle_)
        vHandle_ = IntPtr.Zero
    End Sub
    ''' <summary>
    ''' Only the address of data(0,0) and the total length go to the native side, so data must be
    ''' non-empty. vRow_ keeps the row count so that CalcFun can rebuild the shape.
    ''' </summary>
    Public Sub SetSrcData(ByRef data(,) As Double)
        Dispose()
        vRow_ = data.GetLength(0)
        vLength_ = data.Length
        vHandle_ = stat_CreateSBD(data(0, 0), vLength_)
    End Sub
    Public Sub SetSrcData(ByRef data() As Double)
        Dispose()
        ' A vRow_ of 0 marks 1-D source data, so the 2-D CalcFun returns an N x 1 column.
        vRow_ = 0
        vLength_ = data.Length
        vHandle_ = stat_CreateSBD(data(0), vLength_)
    End Sub
    ''' <summary>
    ''' Returns -1 and an empty retInfo when no "&amp;" is present. If the text before "&amp;" has
    ''' exactly two lines, the result is the count of ';' fields on line two minus one, so "mu;
    ''' sigma;" becomes "mu;sigma;", which gives 3 fields and returns 2. Otherwise it returns 1.
    ''' </summary>
    Public Function GetParamInfo(tp As StatFun_E, ByRef retInfo As String) As Integer
        If vHandle_ = IntPtr.Zero Then
            ' An empty handle lets parameter queries work before any source data is set.
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        ' The native text must fit this 512-character buffer.
        Dim s As String = StrDup(512, " ")
        Dim sPTR As IntPtr = Marshal.StringToHGlobalAnsi(s)
        stat_GetFunInfo(vHandle_, tp, sPTR)
        s = Marshal.PtrToStringAnsi(sPTR)
        Marshal.FreeHGlobal(sPTR)
        Dim n As Integer = s.IndexOf("&")
        Dim retN As Integer
        If n <> -1 Then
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
    Public Sub SetParam(tp As StatFun_E, ByRef param() As Double)
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        ' param must be non-empty, since only param(0)'s address and the length are passed.
        stat_SetParam(vHandle_, param(0), param.Length)
    End Sub
    Public Sub InvCDFFun(fun As StatFun_E, ByRef x(,) As Double, ByRef y(,) As Double)
        If vHandle_ = IntPtr.Zero Then
            ' Unlike CalcFun, this leaves y untouched when no handle exists.
            Exit Sub
        End If
        ' Only the element count is compared. A 3x4 x makes y (0 To 2, 0 To 3), while an existing
        ' 4x3 y is kept as it is.
        If y.Length <> x.Length Then
            ReDim y(0 To x.GetLength(0) - 1, 0 To x.Length \ x.GetLength(0) - 1)
        End If
        stat_calcInvCDFFun(vHandle_, fun, x(0, 0), x.Length, y(0, 0))
    End Sub
    Public Sub CalcFun(fun As StatFun_E, ByRef x(,) As Double, ByRef y(,) As Double)
        If vHandle_ = IntPtr.Zero Then
            vHandle_ = stat_CreateSBD(0, 0)
        End If
        If x.Length <> y.Length Then
            ReDim y(0 To x.GetLength(0) - 1, 0 To x.Length \ x.GetLength(0) - 1)
        End If
        stat_calcFun(vHandle_, fun, x(0, 0), x.Length, y(0, 0))
    End Sub
    Public Sub CalcFun(fun As StatFun_E, ByRef data(,) As Double)
        If vLength_ = 0 Or vHandle_ = IntPtr.Zero Then
            Exit Sub
        End If
        ' A 1-D source of 5 gives a 5x1 result, and a 3x4 source gives (0 To 2, 0 To 3).
        If data.Length <> vLength_ Then
            If vRow_ = 0 Then
                ReDim data(0 To vLength_ - 1, 0)
            Else
                ReDim data(0 To vRow_ - 1, 0 To vLength_ \ vRow_ - 1)
            End If
        End If
        stat_GetData(vHandle_, fun, data(0, 0))
    End Sub
    Public Sub CalcFun(fun As StatFun_E, ByRef data() As Double)
        If vLength_ = 0 Or vHandle_ = IntPtr.Zero Then
            Exit Sub
        End If
        If data.Length <> vLength_ Then
            ReDim data(0 To vLength_ - 1)
        End If
        stat_GetData(vHandle_, fun, data(0))
    End Sub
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
    Public Function testByKolmogorovSmirnov(tp As StatFun_E) As Double
        ' Returns 0 without a handle, whereas the Anderson-Darling form creates one.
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
    Public Function GetFunType(funName As String) As StatFun_E
        Dim dic As Dictionary(Of String, StatFun_E) = New Dictionary(Of String, StatFun_E) From {
    {"pdfbybeta", StatFun_E.PDF_beta},
    {"cdfbybeta", StatFun_E.CDF_beta},
    {"pdfbyburrtypexii", StatFun_E.PDF_burrTypeXII},
    {"cdfbyburrtypexii", StatFun_E.CDF_burrTypeXII},
    {"pdfbycauchy", StatFun_E.PDF_cauchy},
    {"cdfbycauchy", StatFun_E.CDF_cauchy},
    {"pdfbychisquared", StatFun_E.PDF_chiSquared},
    {"cdfbychisquared", StatFun_E.CDF_chiSquared},
    {"pdfbyexponential", StatFun_E.PDF_exponential},
    {"cdfbyexponential", StatFun_E.CDF_exponential},
    {"pdfbyfoldednormal", StatFun_E.PDF_foldedNormal},
    {"cdfbyfoldednormal", StatFun_E.CDF_foldedNormal},
    {"pdfbyfrechet", StatFun_E.PDF_frechet},
    {"cdfbyfrechet", StatFun_E.CDF_frechet},
    {"pdfbygamma", StatFun_E.PDF_gamma},
    {"cdfbygamma", StatFun_E.CDF_gamma},
    {"pdfbygompertz", StatFun_E.PDF_gompertz},
    {"cdfbygompertz", StatFun_E.CDF_gompertz},
    {"pdfbygumbel", StatFun_E.PDF_gumbel},
    {"cdfbygumbel", StatFun_E.CDF_gumbel},
    {"pdfbyhalfnormal", StatFun_E.PDF_halfNormal},
    {"cdfbyhalfnormal", StatFun_E.CDF_halfNormal},
    {"pdfbyinversechisquared", StatFun_E.PDF_inverseChiSquared},
    {"cdfbyinversechisquared", StatFun_E.CDF_inverseChiSquared},
    {"pdfbyinversegamma", StatFun_E.PDF_inverseGamma},
    {"cdfbyinversegamma", StatFun_E.CDF_inverseGamma},
    {"pdfbyinversegaussian", StatFun_E.PDF_inverseGaussian},
    {"cdfbyinversegaussian", StatFun_E.CDF_inverseGaussian},
    {"pdfbyinverseuniform", StatFun_E.PDF_inverseUniform},
    {"cdfbyinverseuniform", StatFun_E.CDF_inverseuniform},
    {"pdfbylaplace", StatFun_E.PDF_laplace},
    {"cdfbylaplace", StatFun_E.CDF_laplace},
    {"pdfbylevy", StatFun_E.PDF_lévy},
    {"cdfbylevy", StatFun_E.CDF_lévy},
    {"pdfbylogcauchy", StatFun_E.PDF_logCauchy},
    {"cdfbylogcauchy", StatFun_E.CDF_logCauchy},
    {"pdfbylogistic", StatFun_E.PDF_logistic},
    {"cdfbylogistic", StatFun_E.CDF_logistic},
    {"pdfbyloglogistic", StatFun_E.PDF_logLogistic},
    {"cdfbyloglogistic", StatFun_E.CDF_logLogistic},
    {"pdfbylognormal", StatFun_E.PDF_logNormal},
    {"cdfbylognormal", StatFun_E.CDF_logNormal},
    {"pdfbylomax", StatFun_E.PDF_lomax},
    {"cdfbylomax", StatFun_E.CDF_lomax},
    {"pdfbymaxwellboltzmann", StatFun_E.PDF_maxwellBoltzmann},
    {"cdfbymaxwellboltzmann", StatFun_E.CDF_maxwellBoltzmann},
    {"pdfbynormal", StatFun_E.PDF_normal},
    {"cdfbynormal", StatFun_E.CDF_normal},
    {"pdfbypareto", StatFun_E.PDF_pareto},
    {"cdfbypareto", StatFun_E.CDF_pareto},
    {"pdfbyqexp", StatFun_E.PDF_qexponential},
    {"cdfbyqexp", StatFun_E.CDF_qexponential},
    {"pdfbyqweibull", StatFun_E.PMF_qweibull},
    {"cdfbyqweibull", StatFun_E.CDF_qweibull},
    {"pdfbyrayleigh", StatFun_E.PDF_rayleigh},
    {"cdfbyrayleigh", StatFun_E.CDF_rayleigh},
    {"pdfbyshiftedloglogistic", StatFun_E.PDF_shiftedLogLogistic},
    {"cdfbyshiftedloglogistic", StatFun_E.CDF_shiftedLogLogistic},
    {"pdfbytruncatednormal", StatFun_E.PDF_truncatedNormal},
    {"cdfbytruncatednormal", StatFun_E.CDF_truncatedNormal},
    {"pdfbyuniform", StatFun_E.PDF_uniform},
    {"cdfbyuniform", StatFun_E.CDF_uniform},
    {"pdfbyweibull", StatFun_E.PMF_weibull},
    {"cdfbyweibull", StatFun_E.CDF_weibull},
    {"pmfbypoisson", StatFun_E.PMF_poisson},
    {"cdfbypoisson", StatFun_E.CDF_poisson}
}
        ' Case, outer spaces and inner spaces are ignored, so "PDF By Normal" matches. Keys are
        ' ASCII, so "lévy" spelt with the accent does not match. Unknown names give Nothing_E.
        Dim name As String = Trim(funName.ToLower).Replace(" ", "")
        If dic.ContainsKey(name) Then
            Return dic(name)
        End If
        Return StatFun_E.Nothing_E
    End Function

End Class
