' Fits a constant baseline plus a chosen number of Gaussian and Lorentzian peaks to x/y samples,
' and also provides helpers that emit a nonlinear-fit script and flip, rotate, pick, count, sort
' or deduplicate 2-D arrays. The fit sorts the samples and rescales both axes to 0–10, then runs
' ClassNonOptimizer with three callbacks: opt_Peak_Fun gives per-point residuals, opt_Peak_Diff
' gives their Jacobian, and opt_Peak_NormVar re-solves baseline and amplitudes by linear least
' squares. Only peak centers and width terms are optimizer variables; baseline, amplitudes and the
' work buffers live in one shared opt_Peak_c object. Results are converted back to the original
' units at the end.
Imports System.Text.RegularExpressions
Imports System.Text
Imports MathSword

Imports MathSwordInterface.MathSwordAPI.Optimize

Partial Public Module ModuleFun
    ''' <summary>
    ''' Returns the residual error in original y units squared, or NaN on bad counts or degenerate
    ''' data. ret_gauss rows hold amplitude, center and sigma; ret_Lorentz rows hold numerator,
    ''' center and half-width γ of A/((x-c)^2+γ^2).
    ''' </summary>
    Public Function nlinFitPeakByGaussLorentz(ByRef data As Double(,), ByVal gaussNum As Integer, ByVal lorentzNum As Integer, ByVal stoperror As Double, ByVal threadNum As Integer, ByVal nbird As Integer, ByRef ret_y0 As Double, ByRef ret_gauss As Double(,), ByRef ret_Lorentz As Double(,)) As Double
        If gaussNum < 0 Or lorentzNum < 0 Or gaussNum + lorentzNum = 0 Or gaussNum + lorentzNum > 1000 Then Return Double.NaN
        Dim result(0, 0) As Double
        Dim zoomY, zoomX, addX, addY As Double
        ' The fit runs on sorted samples scaled to 0..10 on both axes; the zoom and offset values
        ' are kept to undo that scaling at the end.
        If opt_Peak_NormData(data, result, zoomY, zoomX, addX, addY) = False Then Return Double.NaN
        Dim paraCount = gaussNum + lorentzNum
        Dim p As New opt_Peak_c
        p.gaussNum = gaussNum
        p.lorentzNum = lorentzNum
        ' Baseline and amplitudes of 1 are only starting values; opt_Peak_NormVar overwrites them
        ' from the current centers and widths.
        p.y0 = 1
        If gaussNum <> 0 Then
            ReDim p.gauss(gaussNum - 1)
            For i = 0 To gaussNum - 1
                p.gauss(i) = 1
            Next
        End If
        If lorentzNum <> 0 Then
            ReDim p.lorentz(lorentzNum - 1)
            For i = 0 To lorentzNum - 1
                p.lorentz(i) = 1
            Next
        End If
        ' Design matrix has one row per sample and paraCount+1 columns (baseline plus one per
        ' peak), so every normal-equation buffer is indexed 0..paraCount.
        ReDim p.ZZ(data.GetLength(0) - 1, paraCount)
        ReDim p.ZA(paraCount, paraCount)
        ReDim p.Zb(paraCount)
        ReDim p.Zx(paraCount)
        ReDim p.Zindex(paraCount)

        Dim sol As New ClassNonOptimizer
        ' Two variables per peak, all Gaussian (center, k) pairs first and then Lorentzian
        ' (center, w) pairs. The stop error is multiplied by zoomY^2 because residuals are
        ' measured on y values scaled by zoomY.
        sol.Init(0, result, (gaussNum + lorentzNum) * 2, 1, 16, 256, 8, nbird, threadNum, 20200618, 1.0E-16, stoperror * zoomY * zoomY, 16.0, 0, 0, False, True, True, 0.9, 0.99, 6.9, 5.0, p, AddressOf opt_Peak_Fun, AddressOf opt_Peak_Diff, Nothing, AddressOf opt_Peak_NormVar, Nothing)
        sol.Solve()

        Dim retPara(0) As Double
        '计算拟合的系数
        ReDim retPara((gaussNum + lorentzNum) * 2 - 1)
        sol.GetVar(retPara)
        Dim rp As Integer = 0
        ' rx undoes the y scaling and ry undoes the x scaling.
        Dim rx As Double = 1 / zoomY
        Dim ry As Double = 1 / zoomX
        ' Amplitudes and baseline are not optimizer variables, so they come from the best
        ' solution's shared object.
        Dim p2 As opt_Peak_c = sol.GetBestOther()
        ret_y0 = p2.y0 * rx + addY
        If gaussNum <> 0 Then
            ReDim ret_gauss(gaussNum - 1, 2)
            For i = 0 To gaussNum - 1
                ret_gauss(i, 0) = p2.gauss(i) * rx
                ret_gauss(i, 1) = retPara(rp) * ry + addX
                ' exp(-(x-c)^2·k) equals exp(-(x-c)^2/(2σ^2)), so σ = 1/sqrt(2k) in scaled x; e.g.
                ' k=0.5 and zoomX=0.1 give σ = 10/sqrt(1) = 10.
                ret_gauss(i, 2) = ry / Math.Sqrt(retPara(rp + 1) + retPara(rp + 1))
                rp += 2
            Next
        End If
        If lorentzNum <> 0 Then
            ReDim ret_Lorentz(lorentzNum - 1, 2)
            For i = 0 To lorentzNum - 1
                ' (x_s-c_s)^2 is zoomX^2 times (x-c)^2, so the scaled numerator needs ry^2 as well
                ' as rx, and γ = ry·sqrt(w).
                ret_Lorentz(i, 0) = p2.lorentz(i) * rx * ry * ry
                ret_Lorentz(i, 1) = retPara(rp) * ry + addX
                ret_Lorentz(i, 2) = ry * Math.Sqrt(retPara(rp + 1))
                rp += 2
            Next
        End If
        ' Error is a sum of squared scaled residuals, so dividing by zoomY^2 returns it to
        ' original units.
        Return sol.GetBestError / zoomY ^ 2

    End Function
    ''' <summary>
    ''' Returns the samples ordered by ascending x, with x mapped to 0..10 from the smallest x and y
    ''' mapped to 0..10 from the smallest y. Returns False when either range is below 1e-6, which
    ''' also prevents dividing by zero.
    ''' </summary>
    Private Function opt_Peak_NormData(ByRef data As Double(,), ByRef retData As Double(,), ByRef zoomY As Double, ByRef zoomX As Double, ByRef addX As Double, ByRef addY As Double) As Boolean
        Dim rows As Integer = data.GetLength(0) - 1
        ReDim retData(rows, 1)
        Dim x As New List(Of KeyValuePair(Of Double, Double))
        Dim xCount As Integer = 0
        '排序计算最小值
        Dim minY = data(0, 1), maxY = minY
        For i = 0 To rows
            If xCount = 0 Then
                x.Add(New KeyValuePair(Of Double, Double)(data(i, 0), data(i, 1)))
            ElseIf data(i, 0) <= x(0).Key Then
                x.Insert(0, New KeyValuePair(Of Double, Double)(data(i, 0), data(i, 1)))
            ElseIf data(i, 0) >= x(xCount - 1).Key Then
                x.Add(New KeyValuePair(Of Double, Double)(data(i, 0), data(i, 1)))
            Else
                ' Only reached when the new x lies strictly between the first and last keys;
                ' binary search narrows to a window of at most nine entries.
                Dim first = 0, last = xCount - 1
                Dim mid As Integer
                While (first + 8 < last)
                    mid = (first + last) \ 2
                    If (data(i, 0) < x(mid).Key) Then
                        last = mid
                    Else
                        first = mid
                    End If
                End While
                ' x(last).Key is always greater than the new x, so the scan finds an insertion
                ' point; equal keys put the new sample before the existing one.
                For j = first To last
                    If (data(i, 0) <= x(j).Key) Then
                        x.Insert(j, New KeyValuePair(Of Double, Double)(data(i, 0), data(i, 1)))
                        Exit For
                    End If
                Next
            End If
            ' Each sample is compared once for the y range used in scaling.
            If data(i, 1) > maxY Then
                maxY = data(i, 1)
            ElseIf data(i, 1) < minY Then
                minY = data(i, 1)
            End If
            xCount += 1
        Next
        Dim zx = x(xCount - 1).Key - x(0).Key
        Dim zy = maxY - minY
        If zx < 0.000001 Or zy < 0.000001 Then Return False
        addX = x(0).Key
        ' Example: x from 100 to 200 gives zoomX = 0.1 and addX = 100, so x=150 maps to 5.
        zoomX = 10 / (zx)
        addY = minY
        zoomY = 10 / (zy)
        Dim ii As Integer = 0
        For Each i In x
            retData(ii, 0) = (i.Key - addX) * zoomX
            retData(ii, 1) = (i.Value - addY) * zoomY
            ii += 1
        Next
        Return True
    End Function
    ''' <summary>
    ''' Computes one residual for a single sample row (x, y), using the amplitudes and baseline
    ''' currently in the shared object.
    ''' </summary>
    Private Sub opt_Peak_Fun(ByRef var() As Double, ByRef data() As Double, ByRef other As Object, ByRef f() As Double)
        Dim p As opt_Peak_c = other
        Dim gaussL As Integer = p.gaussNum - 1
        Dim lorentzL As Integer = p.lorentzNum - 1
        Dim allY0 As Double = p.y0
        Dim gauss() As Double = p.gauss
        Dim lorentz() As Double = p.lorentz
        Dim retY As Double, x As Double
        x = data(0)
        Dim vp = 0
        retY = allY0
        For i = 0 To gaussL
            ' var(vp) is the center and var(vp+1) is the exponent coefficient k.
            retY += gauss(i) * Math.Exp(-(x - var(vp)) ^ 2 * var(vp + 1))
            vp += 2
        Next
        For i = 0 To lorentzL
            retY += lorentz(i) / ((x - var(vp)) ^ 2 + var(vp + 1))
            vp += 2
        Next
        ' The residual is model minus observation, matching the sign that opt_Peak_Diff
        ' differentiates.
        f(0) = retY - data(1)
    End Sub



    ''' <summary>
    ''' Fills one Jacobian row with derivatives with respect to centers and width terms only;
    ''' amplitudes count as constants because opt_Peak_NormVar re-solves them separately.
    ''' </summary>
    Private Sub opt_Peak_Diff(ByRef var() As Double, ByRef data() As Double, ByRef other As Object, ByRef jacob(,) As Double)
        Dim p As opt_Peak_c = other
        Dim gaussL As Integer = p.gaussNum - 1
        Dim lorentzL As Integer = p.lorentzNum - 1
        Dim allY0 As Double = p.y0
        Dim gauss() As Double = p.gauss
        Dim lorentz() As Double = p.lorentz
        Dim x As Double, ex As Double
        x = data(0)
        Dim vp = 0
        For i = 0 To gaussL
            ' ex = -A·e, giving d/dc = ex·2k(c-x) and d/dk = ex·(c-x)^2.
            ex = -gauss(i) * Math.Exp(-(var(vp) - x) * (var(vp) - x) * var(vp + 1))
            jacob(0, vp) = ex * 2 * var(vp + 1) * (var(vp) - x)
            jacob(0, vp + 1) = ex * (var(vp) - x) * (var(vp) - x)
            vp += 2
        Next
        For i = 0 To lorentzL
            ' With D = (x-c)^2+w, ex = -A/D^2 gives d/dc = ex·2(c-x) and d/dw = ex.
            ex = -lorentz(i) / ((x - var(vp)) ^ 2 + var(vp + 1)) ^ 2
            jacob(0, vp) = ex * 2 * (var(vp) - x)
            jacob(0, vp + 1) = ex
            vp += 2
        Next
    End Sub
    ''' <summary>
    ''' For fixed nonlinear variables, finds the baseline and amplitudes that minimize squared error
    ''' by building the design matrix, forming the normal equations and solving them. It relies on
    ''' the buffers that nlinFitPeakByGaussLorentz preallocated in the shared object.
    ''' </summary>
    Private Sub opt_Peak_NormVar(ByRef x() As Double, ByRef data(,) As Double, ByRef other As Object)
        Dim p As opt_Peak_c = other
        Dim gaussL As Integer = p.gaussNum - 1
        Dim lorentzL As Integer = p.lorentzNum - 1
        Dim gauss() As Double = p.gauss
        Dim lorentz() As Double = p.lorentz
        Dim ZZ(,) As Double = p.ZZ
        Dim ZA(,) As Double = p.ZA
        Dim Zb() As Double = p.Zb
        Dim Zx() As Double = p.Zx
        Dim Zindex() As Integer = p.Zindex
        Dim a As Integer, varP As Integer
        Dim dataL As Integer = data.GetLength(0) - 1
        ' Equals gaussNum+lorentzNum, the last design-matrix column index.
        Dim varL As Integer = gaussL + lorentzL + 2
        '填充ZZ
        For h = 0 To dataL
            ' Column 0 is the constant baseline term; each following column is one peak's shape
            ' with unit amplitude.
            ZZ(h, 0) = 1
            a = 1
            varP = 0
            For j = 0 To gaussL
                ZZ(h, a) = Math.Exp(-(data(h, 0) - x(varP)) ^ 2 * x(varP + 1))
                varP += 2
                a += 1
            Next
            For j = 0 To lorentzL
                ZZ(h, a) = 1 / ((data(h, 0) - x(varP)) ^ 2 + x(varP + 1))
                varP += 2
                a += 1
            Next
        Next


        Dim sum As Double
        '计算ZZ的ZZ^转制
        For i = 0 To varL
            ' ZZ^T·ZZ is symmetric, so only the upper triangle is summed and then mirrored.
            For j = i To varL
                sum = 0
                For h = 0 To dataL
                    sum += ZZ(h, i) * ZZ(h, j)
                Next
                ZA(i, j) = sum
                ZA(j, i) = ZA(i, j)
            Next
            '计算ZZ的ZZ^转制乘出data(,1)
            sum = 0
            For h = 0 To dataL
                sum += ZZ(h, i) * data(h, 1)
            Next
            Zb(i) = sum
        Next
        ' Solution order in Zx matches the design-matrix columns: baseline, Gaussian amplitudes,
        ' then Lorentzian amplitudes.
        My.Forms.FormNumber.Run_Function.Math_Matrix_Div_Gauss2(ZA, Zb, Zindex, Zx)
        p.y0 = Zx(0)
        a = 1
        For i = 0 To gaussL
            ' gauss and lorentz refer to the arrays held by the shared object, so these writes
            ' update it directly.
            gauss(i) = Zx(a)
            a += 1
        Next
        For i = 0 To lorentzL
            lorentz(i) = Zx(a)
            a += 1
        Next
    End Sub
    ''' <summary>
    ''' Rewrites the expression f in place and returns a text block with fit settings and an
    ''' ErrorFun sub in the same form as opt_Peak_Fun. a0, maxa and mina must each hold at least one
    ''' value.
    ''' </summary>
    Public Function getNlinfitCode(ByRef f As String, ByRef var() As String, ByRef x() As String, ByRef data As String, ByRef a0() As Double, ByRef maxa() As Double, ByRef mina() As Double, ByVal stoperror As Double) As String
        Dim regex As Regex
        ' Parameter names become #(i) and input names become &(i+1); these interim markers keep
        ' substituted text from matching a later whole-word, case-insensitive name.
        For i = 0 To var.Length - 1
            regex = New Regex("\b" & var(i) & "\b", RegexOptions.IgnoreCase)
            f = regex.Replace(f, "#(" & i.ToString & ")")
        Next
        For i = 0 To x.Length - 1
            regex = New Regex("\b" & x(i) & "\b", RegexOptions.IgnoreCase)
            f = regex.Replace(f, "&(" + (i + 1).ToString + ")")
        Next

        ' After shortening, markers become a(i) and xy(i), leaving xy(0) free for the observed
        ' value.
        f = GetShortFunctionExpress(f).Replace("#", "a").Replace("&", "xy")
        Dim s As New StringBuilder
        s.Append("Parameter={")
        s.Append(vbNewLine)
        s.Append("data=" & data)
        s.Append(vbNewLine)
        s.Append("varCount=" + var.Count.ToString)
        s.Append(vbNewLine)
        ' Initial, maximum and minimum values are written as comma-separated lists in array order.
        s.Append("varInital=" + a0(0).ToString)
        For i = 1 To a0.Length - 1
            s.Append(",")
            s.Append(a0(i).ToString)
        Next
        s.Append(vbNewLine)
        s.Append("varMax=" + maxa(0).ToString)
        For i = 1 To maxa.Length - 1
            s.Append(",")
            s.Append(maxa(i).ToString)
        Next
        s.Append(vbNewLine)
        s.Append("varMin=" + mina(0).ToString)
        For i = 1 To mina.Length - 1
            s.Append(",")
            s.Append(mina(i).ToString)
        Next
        s.Append(vbNewLine)
        s.Append("solveType=DogLeg")
        s.Append(vbNewLine)
        s.Append("stopError=" + stoperror.ToString)
        s.Append(vbNewLine)
        s.Append("}")
        s.Append(vbNewLine)
        s.Append("Code = {")
        s.Append(vbNewLine)
        s.Append("Public Sub ErrorFun(ByRef a() As Double,ByRef xy() As Double,ByRef other As Object,ByRef f() As Double)")
        s.Append(vbNewLine)
        ' The residual is the expression minus the observed value xy(0).
        s.Append("f(0) = " + f + "-xy(0)")
        s.Append(vbNewLine)
        s.Append("End Sub")
        s.Append(vbNewLine)
        s.Append("}")
        Return s.ToString()
    End Function
    ''' <summary>
    ''' Writes x into y with row order reversed. y is reallocated only when its size or row count
    ''' differs, so a matching buffer is reused.
    ''' </summary>
    Public Sub FilpUpDown(ByRef x(,) As Double, ByRef y(,) As Double)
        Dim rows As Integer = x.GetLength(0)
        Dim cols As Integer = x.Length \ rows - 1
        rows -= 1
        If y.Length <> x.Length Or y.GetLength(0) <> rows + 1 Then
            ReDim y(rows, cols)
        End If

        ' Example: with three rows, x row 0 goes to y row 2.
        Dim ri As Integer = rows
        For i = 0 To rows
            For j = 0 To cols
                y(ri, j) = x(i, j)
            Next
            ri -= 1
        Next
    End Sub
    ''' <summary>
    ''' Writes x into y with column order reversed, reusing y when the shape matches.
    ''' </summary>
    Public Sub FilpLeftRight(ByRef x(,) As Double, ByRef y(,) As Double)
        Dim rows As Integer = x.GetLength(0)
        Dim cols As Integer = x.Length \ rows - 1
        rows -= 1
        If y.Length <> x.Length Or y.GetLength(0) <> rows + 1 Then
            ReDim y(rows, cols)
        End If

        Dim rj As Integer = cols
        For j = 0 To cols
            For i = 0 To rows
                y(i, rj) = x(i, j)
            Next
            rj -= 1
        Next
    End Sub
    ''' <summary>
    ''' Rotates counterclockwise: y has cols+1 rows, and x's last column becomes y's first row, so
    ''' x(0,cols) lands at y(0,0).
    ''' </summary>
    Public Sub AntiRotate90(ByRef x(,) As Double, ByRef y(,) As Double)
        Dim rows As Integer = x.GetLength(0) - 1
        Dim cols As Integer = x.Length \ (rows + 1) - 1

        If y.Length <> x.Length Or y.GetLength(0) <> cols + 1 Then
            ReDim y(cols, rows)
        End If

        Dim rj As Integer = cols
        For j = 0 To cols
            For i = 0 To rows
                y(j, i) = x(i, rj)
            Next
            rj -= 1
        Next
    End Sub
    ''' <summary>
    ''' Rotates clockwise: x's first column, read bottom to top, becomes y's first row, so x(rows,0)
    ''' lands at y(0,0).
    ''' </summary>
    Public Sub Rotate90(ByRef x(,) As Double, ByRef y(,) As Double)
        Dim rows As Integer = x.GetLength(0) - 1
        Dim cols As Integer = x.Length \ (rows + 1) - 1

        If y.Length <> x.Length Or y.GetLength(0) <> cols + 1 Then
            ReDim y(cols, rows)
        End If

        For j = 0 To cols
            Dim rj As Integer = rows
            For i = 0 To rows
                y(j, i) = x(rj, j)
                rj -= 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds y from the x columns named by 1-based indexes, in the given order; repeats are
    ''' allowed. Example: {3,1} puts x column 2 then x column 0 into y.
    ''' </summary>
    Public Function GetColDataByIndex(ByRef x(,) As Double, ByRef index() As Double, ByRef y(,) As Double) As Boolean
        Dim rows As Integer = x.GetLength(0)
        Dim cols As Integer = x.Length \ rows
        Dim l As Integer
        ' All indexes are checked before y is touched, so a False return leaves y unchanged.
        For Each i In index
            l = i
            If l < 1 Or l > cols Then Return False
        Next
        cols = index.Length - 1
        rows -= 1
        If y.GetLength(0) <> rows + 1 Or y.Length <> (rows + 1) * (cols + 1) Then
            ReDim y(rows, cols)
        End If
        For i = 0 To cols
            l = index(i) - 1
            For j = 0 To rows
                y(j, i) = x(j, l)
            Next
        Next
        Return True
    End Function
    '计算二维数组内的各数字出现的次数, 并根据出现的次数排序
    Public Sub DataCountByValue(ByRef a(,) As Double, ByRef ret(,) As Double)
        ' Returns one row per distinct value, holding the value and its count, with higher counts
        ' first. Example: {2,5,2,2,5,7} gives (2,3), (5,2), (7,1).
        Dim xC As New Dictionary(Of Double, UInt32)
        Dim xLi As New Dictionary(Of UInt32, List(Of Double))
        For Each i As Double In a
            If xC.ContainsKey(i) Then
                xC(i) += 1
            Else
                xC.Add(i, 1)
            End If
        Next
        ' Values that share a count are grouped so that a single sort by count orders them all.
        For Each i In xC
            If xLi.ContainsKey(i.Value) Then
                xLi(i.Value).Add(i.Key)
            Else
                Dim li As New List(Of Double)
                li.Add(i.Key)
                xLi.Add(i.Value, li)
            End If
        Next
        Dim rows As Integer = xC.Count - 1
        If ret.Length <> xC.Count * 2 Or ret.GetLength(0) <> xC.Count Then
            ReDim ret(rows, 1)
        End If
        Dim retL As New List(Of KeyValuePair(Of UInt32, List(Of Double)))(xLi)
        ' The comparer swaps x and y to sort counts in descending order.
        retL.Sort(Function(x, y) y.Key.CompareTo(x.Key))
        Dim ir = 0
        For Each i In retL
            For Each j In i.Value
                ret(ir, 0) = j
                ret(ir, 1) = i.Key
                ir += 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' Copies a into ret and sorts each row in ascending order. Passing ret(i,0) with the row
    ''' length works because a rectangular .NET array stores each row contiguously.
    ''' </summary>
    Public Sub SortRow4(ByRef a(,) As Double, ByRef ret(,) As Double)
        Copy(a, ret)
        Dim R = a.GetLength(0)
        Dim C = a.Length \ R - 1
        R -= 1
        For i = 0 To R
            apiFun_SortForValue(ret(i, 0), C + 1, 1)
        Next
    End Sub
    ''' <summary>
    ''' Sorts the elements of p.K1 in ascending order and applies the same reordering to each matrix
    ''' in data. Results are appended to ret: sorted keys first, then one matrix for each data
    ''' entry.
    ''' </summary>
    Public Sub SortData(ByRef p As Matrix, ByRef data As List(Of Matrix), ByRef ret As List(Of Double(,)))
        Dim row As Integer = p.m - 1
        Dim col As Integer = p.K1.Length \ p.m - 1

        If ret Is Nothing Then ret = New List(Of Double(,))
        ' With no companion matrices, only the key matrix is sorted and a single result is added.
        If data Is Nothing Then
            Dim m2(0, 0) As Double
            SortData(p.K1, m2, 1)
            ret.Add(m2)
            Exit Sub
        End If
        ' Each element carries its key and then, after the next loop, the values at the same
        ' position in every companion matrix, read in row-major order.
        Dim xy As New List(Of KeyValuePair(Of Double, List(Of Double)))
        For i = 0 To row
            For j = 0 To col
                Dim l As New List(Of Double)
                l.Add(p.K1(i, j))
                xy.Add(New KeyValuePair(Of Double, List(Of Double))(p.K1(i, j), l))
            Next
        Next
        For Each d In data
            Dim r As Integer = 0
            Dim c As Integer = 0
            For Each kv In xy
                kv.Value.Add(d.K1(r, c))
                c += 1
                If c > col Then
                    c = 0
                    r += 1
                End If
            Next
        Next
        ' List.Sort is not stable, so companions of equal keys may come out in either order.
        xy.Sort(Function(x, y) x.Key.CompareTo(y.Key))
        ' Runs data.Count+1 times because list index 0 holds the key itself; values refill each
        ' matrix in row-major order.
        For i = 0 To data.Count
            Dim m2(0, 0) As Double
            ReDim m2(row, col)
            Dim r As Integer = 0
            Dim c As Integer = 0
            For Each d In xy
                m2(r, c) = d.Value(i)
                c += 1
                If c > col Then
                    c = 0
                    r += 1
                End If
            Next
            ret.Add(m2)
        Next
    End Sub
    '排序 ascend: 0表示 降序 , 1 表示 升序
    Public Sub SortData(ByRef x(,) As Double, ByRef y(,) As Double, Optional ByVal ascend As Byte = 1)
        ' Always reallocates y, then sorts every element as one row-major sequence. Example:
        ' [[4,1],[3,2]] ascending gives [[1,2],[3,4]].
        Dim rows As Integer = x.GetLength(0)
        Dim cols As Integer = x.Length \ rows - 1
        rows -= 1
        ReDim y(rows, cols)
        For i = 0 To rows
            For j = 0 To cols
                y(i, j) = x(i, j)
            Next
        Next
        apiFun_SortForValue(y(0, 0), y.Length, ascend)
    End Sub
    ''' <summary>
    ''' Returns the distinct values of x as one column, in the set's enumeration order; the values
    ''' are not sorted.
    ''' </summary>
    Public Sub DataDup(ByRef x(,) As Double, ByRef y(,) As Double)
        Dim xSet As New HashSet(Of Double)(CopyArry2DTo1D(x))
        Dim Count As Integer = xSet.Count - 1
        ReDim y(Count, 0)
        Dim c As Integer = 0
        For Each i In xSet
            y(c, 0) = i
            c += 1
        Next
    End Sub
    Public Sub SymVectorReverse(ByRef x As ArrayList, ByRef ret As ArrayList)
        If ret Is Nothing Then ret = New ArrayList
        ' Appends to whatever ret already holds rather than replacing it; a new list is created
        ' only when ret is Nothing.
        For i = x.Count - 1 To 0 Step -1
            ret.Add(x(i))
        Next
    End Sub
End Module
