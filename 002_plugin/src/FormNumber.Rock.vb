''' <summary>
''' Case_Rock (FormNumber.CaseQ.vb): a circular opening of radius r0 in Hoek-Brown rock (exponent
''' a = 0.5) under the far-field stress p0 and the support pressure pi, by the closed-form
''' elastic-plastic solution in scaled stresses S = σ/(mb·σci) + s/mb². Parameters, in order, after
''' any leading arguments of the command: p0, pi, σci, mb, s (1), r0 (1), E (10000), ν (0.25);
''' stresses in the units of σci, E likewise.
''' </summary>
Partial Public Class FormNumber

    Private Structure RockHB
        Dim p0, pin, sci, mb, s, r0, E, nu As Double
        ''' <summary>Critical support pressure; plastic radius (r0 when elastic).</summary>
        Dim pcr, rp As Double
    End Structure

    ''' <summary>Reads the parameters from arry(first ...), with defaults for the ones left out.</summary>
    Private Function RockRead(ByVal arry() As String, ByVal first As Integer, ByVal need As Integer, ByRef p As RockHB) As Boolean
        Dim v() As Double = {0, 0, 100, 10, 1, 1, 10000, 0.25}
        For i As Integer = 0 To 7
            If first + i < arry.Length AndAlso arry(first + i) <> "" Then
                If ArgDouble(arry(first + i), first + i + 1, v(i)) = False Then Return False
            ElseIf i < need Then
                DispContant("第" & (first + i + 1).ToString & "个参数缺失", False) : Return False
            End If
        Next
        p.p0 = v(0) : p.pin = v(1) : p.sci = v(2) : p.mb = v(3) : p.s = v(4) : p.r0 = v(5) : p.E = v(6) : p.nu = v(7)
        If p.sci <= 0 OrElse p.mb <= 0 OrElse p.r0 <= 0 Then DispContant("σci, mb, r0 必须大于0", False) : Return False
        Dim S0 As Double = p.p0 / (p.mb * p.sci) + p.s / p.mb ^ 2
        Dim Pcr As Double = (1 - Math.Sqrt(1 + 16 * S0)) ^ 2 / 16
        p.pcr = (Pcr - p.s / p.mb ^ 2) * p.mb * p.sci
        Dim Pi As Double = p.pin / (p.mb * p.sci) + p.s / p.mb ^ 2
        p.rp = If(p.pin < p.pcr, p.r0 * Math.Exp(2 * (Math.Sqrt(Pcr) - Math.Sqrt(Math.Max(Pi, 0)))), p.r0)
        Return True
    End Function

    ''' <summary>Radial stress, tangential stress and radial displacement at radius r.</summary>
    Private Shared Function RockAt(ByRef p As RockHB, ByVal r As Double) As Double()
        Dim G As Double = p.E / (2 * (1 + p.nu)), sr, st, u As Double
        Dim pe As Double = If(p.rp > p.r0, p.pcr, p.pin)
        If r >= p.rp Then
            sr = p.p0 - (p.p0 - pe) * (p.rp / r) ^ 2
            st = p.p0 + (p.p0 - pe) * (p.rp / r) ^ 2
            u = (p.p0 - pe) * p.rp ^ 2 / (2 * G * r)
        Else
            Dim Pcr As Double = pe / (p.mb * p.sci) + p.s / p.mb ^ 2
            Dim Srs As Double = (Math.Sqrt(Pcr) + 0.5 * Math.Log(r / p.rp)) ^ 2
            sr = (Srs - p.s / p.mb ^ 2) * p.mb * p.sci
            st = sr + Math.Sqrt(Math.Max(p.mb * p.sci * sr + p.s * p.sci ^ 2, 0))
            ' The plastic zone is taken without volume change, so u·r stays as at rp.
            u = (p.p0 - pe) * p.rp ^ 2 / (2 * G * r)
        End If
        Return New Double() {r, sr, st, u}
    End Function

    ''' <summary>
    ''' rockaxissymhb(p0, pi, σci, mb[, s, r0, E, ν, n, k]): rows r, σr, σθ, u at n (50) radii from
    ''' r0 to k (5) times the plastic radius; the second answer is [critical pressure, plastic radius].
    ''' </summary>
    Private Sub RockAxisSymHB(ByVal arry() As String)
        Dim p As RockHB
        If RockRead(arry, 0, 4, p) = False Then Return
        Dim n As Double = 50, k As Double = 5
        If arry.Length > 8 AndAlso arry(8) <> "" AndAlso ArgDouble(arry(8), 9, n) = False Then Return
        If arry.Length > 9 AndAlso arry(9) <> "" AndAlso ArgDouble(arry(9), 10, k) = False Then Return
        Dim m As Integer = Math.Max(2, CInt(n)), t(m - 1, 3) As Double
        For i As Integer = 0 To m - 1
            Dim v() As Double = RockAt(p, p.r0 + (k * p.rp - p.r0) * i / (m - 1))
            For j As Integer = 0 To 3 : t(i, j) = v(j) : Next
        Next
        ShowMatrix(t, 0)
        ShowMatrix(New Double(,) {{p.pcr, p.rp}}, 1)
    End Sub

    ''' <summary>rockaxissymhbr(r, p0[, pi, σci, mb, s, r0, E, ν]): rows r, σr, σθ, u at the radii r.</summary>
    Private Sub RockAxisSymHBr(ByVal arry() As String)
        Dim rm As Matrix = Nothing, p As RockHB
        If GetMatrixFromVar(arry(0), 1, rm) = False OrElse RockRead(arry, 1, 1, p) = False Then Return
        Dim r() As Double = CopyArry2DTo1D(rm.K1), t(r.Length - 1, 3) As Double
        For i As Integer = 0 To r.Length - 1
            If r(i) < p.r0 Then DispContant("半径不能小于r0", False) : Return
            Dim v() As Double = RockAt(p, r(i))
            For j As Integer = 0 To 3 : t(i, j) = v(j) : Next
        Next
        ShowMatrix(t, 0)
    End Sub

    ''' <summary>
    ''' rockpressuregfun(params, n[, r0, pmin]): the ground reaction curve, rows pi, wall
    ''' displacement, for n support pressures from p0 down to pmin (0); params is [p0, σci, mb, s,
    ''' E, ν] (the last three may be left out), r0 the opening radius (1).
    ''' </summary>
    Private Sub RockPressureGFun(ByVal sp As String, ByVal sn As String, ByVal sr0 As String, ByVal spmin As String)
        Dim pm As Matrix = Nothing, n, r0, pmin As Double
        If GetMatrixFromVar(sp, 1, pm) = False OrElse ArgDouble(sn, 2, n) = False OrElse ArgDouble(sr0, 3, r0) = False OrElse ArgDouble(spmin, 4, pmin) = False Then Return
        Dim v() As Double = CopyArry2DTo1D(pm.K1)
        If v.Length < 3 Then DispContant("第1个参数至少需要p0, σci, mb", False) : Return
        Dim full() As Double = {v(0), 0, v(1), v(2), If(v.Length > 3, v(3), 1), r0, If(v.Length > 4, v(4), 10000), If(v.Length > 5, v(5), 0.25)}
        Dim m As Integer = Math.Max(2, CInt(n)), t(m - 1, 1) As Double
        For i As Integer = 0 To m - 1
            full(1) = full(0) + (pmin - full(0)) * i / (m - 1)
            Dim p As RockHB
            If RockRead(full.Select(Function(x) x.ToString("R")).ToArray, 0, 4, p) = False Then Return
            t(i, 0) = full(1) : t(i, 1) = RockAt(p, p.r0)(3)
        Next
        ShowMatrix(t, 0)
    End Sub
End Class
