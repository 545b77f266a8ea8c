' Provides numeric and image helpers. Canny-style edge detection runs as ImageEdgeByCanny calling
' ImageToGray, then ImageEdgeDetectionByCanny, which uses ImageFilter and ImageTrace, and the
' result is drawn black on white. Other routines wrap user delegates in ClassFun objects so the
' math_ integration and ODE routines can call them. The rest cover finite differences, linear
' interpolation, a damped LDLᵀ solve, text input and output of numeric arrays, and small matrix
' utilities. The private EulerSum keeps its running state in caller-owned arguments, so it must be
' called with jterm counting up from 1.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Windows.Forms.Form

Imports fMath = MathSwordDraw.MathSwordDraw
Imports ComplexNum = System.Numerics.Complex


Partial Public Module ModuleFun

    ''' <summary>
    ''' Smooths src into out, then takes Sobel magnitude and quantized direction, and writes
    ''' non-maximum-suppressed magnitudes back into src, so src is overwritten. It then zeroes a
    ''' two-pixel frame and copies the result to out. Hysteresis comes last: pixels at or above
    ''' th_High seed ImageTrace with th_Low, and pixels below th_Low are cleared in out. Pixels
    ''' between the thresholds keep their copied value unless ImageTrace changes them.
    ''' </summary>
    Private Sub ImageEdgeDetectionByCanny(ByRef src As Integer(,), ByRef out As Integer(,), _
                                          Optional gaussPar As Double = 1.5, _
                                          Optional th_High As Integer = 60, _
                                          Optional th_Low As Integer = 20)
        ' Integer approximation of sqrt(x²+y²) without Math.Sqrt. Example: x=3, y=4, i=25. r
        ' starts at 7, and stepping down gives |r²−25| = 24, 11, 0, then 9 at r=4. The loop exits
        ' there and returns 4+1=5.
        Dim SobelModuleFast = Function(x As Integer, y As Integer) As Integer
                                  x = Math.Abs(x)
                                  y = Math.Abs(y)
                                  Dim i = x * x + y * y
                                  ' The first loop raises r in steps of 3 until r² ≥ i, so the
                                  ' downward search always starts above the root.
                                  Dim r = Math.Max(x, y) + 3
                                  Dim po = r * r
                                  While po < i
                                      r = r + 3
                                      po = r * r
                                  End While
                                  Dim d1 = po - i
                                  Dim d2 = 0 : Dim lastr = 0
                                  ' lastr is set to r and r is then decremented, so this condition
                                  ' stays true. The loop ends only when the error starts growing,
                                  ' which leaves r one below the best value; hence r+1 is
                                  ' returned.
                                  While lastr <> r
                                      lastr = r
                                      d2 = Math.Abs(r * r - i)
                                      If d2 > d1 Then Exit While
                                      d1 = d2
                                      r = r - 1
                                  End While
                                  Return r + 1
                              End Function
        ' row and col are the last interior indices of each dimension. For a 10×8 array, row=8 and
        ' col=6, so every i±1 and j±1 access stays in bounds.
        Dim row = src.GetLength(0) - 2
        Dim col = src.Length \ src.GetLength(0) - 2
        ' out is reallocated only when its element count differs from src; otherwise its existing
        ' shape is reused.
        If out.Length <> src.Length Then ReDim out(row + 1, col + 1)
        Dim imgTemplate(4, 4) As Double
        ' The 5×5 Gaussian template replaces the placeholder array; gaussPar is passed as its
        ' spread parameter.
        imgTemplate = FormNumber.Run_Function.ImageTemplateGauss(5, gaussPar)

        ' The gradient below is computed from out, so it works on whatever ImageFilter leaves
        ' there.
        ImageFilter(src, out, imgTemplate)

        Dim dstIntensity(0, 0) As Integer
        Dim dx, dy, tx As Integer
        Dim src2(0, 0) As Byte
        ReDim dstIntensity(row + 1, col + 1), src2(row + 1, col + 1)
        For i As Integer = 1 To row
            For j As Integer = 1 To col
                ' The 1,2,1 weights come from adding the centre neighbour twice. dx differences
                ' along the first index (row i+1 minus row i−1) and dy along the second.
                dx = out(i + 1, j - 1) + out(i + 1, j) + out(i + 1, j) + out(i + 1, j + 1) _
                    - (out(i - 1, j - 1) + out(i - 1, j) + out(i - 1, j) + out(i - 1, j + 1))
                dy = out(i - 1, j + 1) + out(i, j + 1) + out(i, j + 1) + out(i + 1, j + 1) _
                    - (out(i - 1, j - 1) + out(i, j - 1) + out(i, j - 1) + out(i + 1, j - 1))
                dstIntensity(i, j) = SobelModuleFast(dx, dy)
                ' CInt rounds the angle to whole degrees. The ranges fold opposite directions onto
                ' one code: 45° and −135° both give 1, ±90° gives 2, and angles near 0° or ±180°
                ' give 0.
                tx = CInt(Math.Atan2(dy, dx) * (180 / Math.PI))
                If tx < 0 Then
                    If tx > -22.5 Then
                        src2(i, j) = 0
                    ElseIf tx > -67.5 Then
                        src2(i, j) = 3
                    ElseIf tx > -112.5 Then
                        src2(i, j) = 2
                    ElseIf tx > -157.5 Then
                        src2(i, j) = 1
                    Else
                        src2(i, j) = 0
                    End If
                Else
                    If tx < 22.5 Then
                        src2(i, j) = 0
                    ElseIf tx < 67.5 Then
                        src2(i, j) = 1
                    ElseIf tx < 112.5 Then
                        src2(i, j) = 2
                    ElseIf tx < 157.5 Then
                        src2(i, j) = 3
                    Else
                        src2(i, j) = 0
                    End If
                End If
            Next
        Next

        ' Narrowing the range to 2..row−1 keeps the neighbour reads inside indices 1..row, where
        ' dstIntensity was filled.
        row = row - 1 : col = col - 1
        Dim g1 As Integer, g2 As Integer
        For i As Integer = 2 To row
            For j As Integer = 2 To col
                ' Each case picks the two neighbours along the quantized gradient. Code 0 looks
                ' along the first index, matching dx, and code 2 looks along the second.
                Select Case src2(i, j)
                    Case 0
                        g1 = dstIntensity(i - 1, j) : g2 = dstIntensity(i + 1, j)
                    Case 1
                        g1 = dstIntensity(i - 1, j - 1) : g2 = dstIntensity(i + 1, j + 1)
                    Case 2
                        g1 = dstIntensity(i, j + 1) : g2 = dstIntensity(i, j - 1)
                    Case Else
                        g1 = dstIntensity(i + 1, j - 1) : g2 = dstIntensity(i - 1, j + 1)
                End Select
                ' A pixel survives only if it is not smaller than both neighbours; ties are kept,
                ' so flat ridges stay more than one pixel wide.
                If (dstIntensity(i, j) < g1) Or (dstIntensity(i, j) < g2) Then
                    src(i, j) = 0
                Else
                    src(i, j) = dstIntensity(i, j)
                End If
            Next
        Next
        ' row+1 and col+1 are now the last valid indices. The next two loops clear indices 0, 1
        ' and the last two in each dimension, where no suppression was computed.
        row = row + 1 : col = col + 1
        For i As Integer = 0 To row + 1
            src(i, col) = 0 : src(i, col + 1) = 0 : src(i, 0) = 0 : src(i, 1) = 0
        Next
        For i As Integer = 0 To col + 1
            src(0, i) = 0 : src(1, i) = 0 : src(row, i) = 0 : src(row + 1, i) = 0
        Next
        ' out starts as a full copy of the suppressed magnitudes, and the hysteresis pass edits
        ' out while reading src.
        For i As Integer = 0 To row + 1
            For j As Integer = 0 To col + 1
                out(i, j) = src(i, j)
            Next
        Next
        For i As Integer = 1 To row
            For j As Integer = 1 To col
                If src(i, j) >= th_High Then
                    ImageTrace(src, out, i, j, th_Low)
                ElseIf src(i, j) < th_Low Then
                    out(i, j) = 0
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The array is indexed (x, y), so its first dimension is the width, as ImageEdgeByCanny
    ''' expects. Luma weights 0.299/0.587/0.114 give a pure white pixel 255. The implicit
    ''' Double-to-Integer assignment rounds.
    ''' </summary>
    Private Sub ImageToGray(ByRef img As Bitmap, ByRef out As Integer(,))
        Dim row = img.Width - 1
        Dim col = img.Height - 1
        ReDim out(row, col)
        For i As Integer = 0 To row
            For j As Integer = 0 To col
                Dim tc = img.GetPixel(i, j)
                out(i, j) = tc.R * 0.299 + tc.G * 0.587 + tc.B * 0.114
            Next
        Next
    End Sub

    ''' <summary>
    ''' dst is replaced by a new bitmap of img's size, cleared to white; every nonzero pixel of the
    ''' edge map becomes black.
    ''' </summary>
    Public Sub ImageEdgeByCanny(ByRef img As Bitmap, ByRef dst As Bitmap, _
                                Optional gaussPar As Double = 1.5, _
                                Optional th_High As Integer = 60, _
                                Optional th_Low As Integer = 20)
        Dim src(0, 0) As Integer, out(0, 0) As Integer
        ImageToGray(img, src)
        ImageEdgeDetectionByCanny(src, out, gaussPar, th_High, th_Low)
        dst = New Bitmap(img.Width, img.Height)
        Using g As Graphics = Graphics.FromImage(dst)
            g.Clear(Color.White)
        End Using
        For i As Integer = 0 To img.Width - 1
            For j As Integer = 0 To img.Height - 1
                If out(i, j) <> 0 Then dst.SetPixel(i, j, Color.Black)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The fields are not zero-padded, so strings from different times may not sort in time order
    ''' as text. WriteData uses this as the default file name.
    ''' </summary>
    Public Function GetTimeString() As String
        Return Now.Year.ToString & "_" & Now.Month.ToString & "_" & _
            Now.Day.ToString & "_" & Now.Hour.ToString & "_" & _
            Now.Minute.ToString & "_" & Now.Second.ToString
    End Function

    ''' <summary>
    ''' Returns True as soon as Explorer is started, whether or not FilePath exists. It returns
    ''' False only if starting the process throws.
    ''' </summary>
    Public Function GotoFileAndSelectFile(ByVal FilePath As String) As Boolean     ' 打开文件夹并选择指定文件
        Try
            Dim nProcess As New Process  '创建一个新进程
            With nProcess.StartInfo
                .FileName = "explorer.exe"                     '应用程序名称，可以应用绝对路径
                ' The Chr(34) quotes keep a path with spaces or commas as one argument.
                .Arguments = "/n,/select," + Chr(34) + FilePath + Chr(34)  '启动参数：用/select参数使Windows自动打开文件所在文件夹，并选择指定的文件
            End With
            nProcess.Start()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' cf bundles fun, var and index i into the FunPtr that math_Integral1D calls between down and
    ''' up. The other entries of var are whatever the caller left in them.
    ''' </summary>
    Public Function IntegralFun1D(ByVal fun As Func(Of Double(), Double), ByVal down As Double, ByVal up As Double, _
                                  ByRef var As Double(), ByVal i As Integer) As Double
        Dim cf As New ClassFun With {.fun = fun, .var = var, .index = i}
        Return math_Integral1D(New ModuleFun2.FunPtr(AddressOf cf.calcExpress), down, up, -1)
    End Function

    ''' <summary>
    ''' This is the single-variable form: cf carries only fun2, and calcExpress2 is the callback
    ''' handed to math_Integral1D.
    ''' </summary>
    Public Function IntegralFun1D2(ByVal fun As Func(Of Double, Double), ByVal down As Double, ByVal up As Double) As Double
        Dim cf As New ClassFun With {.fun2 = fun}
        Return math_Integral1D(New ModuleFun2.FunPtr(AddressOf cf.calcExpress2), down, up, -1)
    End Function

    ''' <summary>
    ''' odeObj holds the user callback plus scratch arrays sized to the state length.
    ''' math_SolveODE45 gets the first elements of y0, x and y along with y0.Length and x.Length,
    ''' which is the number of output points.
    ''' </summary>
    Public Sub ODE45Solve(ByVal fun As ModuleFun2.ODEFunPtr2, ByVal x0 As Double, ByRef y0 As Double(), _
                          ByRef x As Double(), ByRef y As Double(,), Optional ByVal minStep As Double = 0.001)
        Dim odeObj As New ClassFun
        ' The delegate binds the object, not its fields, so assigning ode and the scratch arrays
        ' afterwards still takes effect before the solver runs.
        Dim odeFun As New ModuleFun2.ODEFunPtr(AddressOf odeObj.ODEFunCall)
        odeObj.ode = fun
        odeObj.odeY = New Double(y0.Length - 1) {}
        odeObj.odeDY = New Double(y0.Length - 1) {}
        math_SolveODE45(odeFun, x0, y0(0), y0.Length, x(0), y(0, 0), x.Length, minStep)
    End Sub

    ''' <summary>
    ''' Central difference with step h=1e-8 in component i only. Example: f=v(0)² at 3 gives
    ''' (9.00000006−8.99999994)/2e-8 ≈ 6. v(i) is changed in place during the two calls and restored
    ''' before returning; if fun throws, the restore is not reached.
    ''' </summary>
    Public Function DiffFun1D(ByRef fun As Func(Of Double(), Double), ByRef v As Double(), ByVal i As Integer) As Double
        Dim x0 As Double = v(i)
        Dim h As Double = 0.00000001
        v(i) = x0 + h
        Dim f1 As Double = fun(v)
        v(i) = x0 - h
        Dim f2 As Double = fun(v)
        Dim d As Double = (f1 - f2) / (h + h)
        v(i) = x0
        Return d
    End Function

    ''' <summary>
    ''' Strict less-than; the Sort lambda calls it both ways to produce −1, 1 or 0 for equal keys.
    ''' </summary>
    Private Function TmpDataCompare(ByVal a As TmpData_S, ByVal b As TmpData_S) As Boolean
        Return a.key < b.key
    End Function

    ''' <summary>
    ''' Pairs each x(i) with row i of y and sorts the pairs by key. Each column of y is then
    ''' linearly interpolated at every x1 point into the matching row of y1. Queries outside the key
    ''' range are extrapolated from the first or last segment. Example: keys 0,2,4 with values
    ''' 10,20,40 give 30 at t=3.
    ''' </summary>
    Public Function LineInterpolation(ByRef x As Double(), ByRef y As Double(,), ByRef x1 As Double(), ByRef y1 As Double(,)) As Boolean
        If x.Length <> y.GetLength(0) Then Return False
        Dim dataList As New List(Of TmpData_S)
        Dim n As Integer = x.Length - 1
        ' m is the last column index of y.
        Dim m As Integer = y.Length \ x.Length - 1
        For i As Integer = 0 To n
            Dim td As New TmpData_S
            td.v = New Double(m) {}
            td.key = x(i)
            For j As Integer = 0 To m
                td.v(j) = y(i, j)
            Next
            dataList.Add(td)
        Next
        dataList.Sort(Function(a0 As TmpData_S, a1 As TmpData_S) _
                          If(TmpDataCompare(a0, a1), -1, If(TmpDataCompare(a1, a0), 1, 0)))
        ' At least two points are needed to form a segment.
        If dataList.Count < 2 Then Return False

        Dim last As Integer = dataList.Count - 1
        Dim seg As Integer = 0
        ' locate writes the shared seg that interp reads, so it must run before interp for each
        ' query. Its Boolean in-range result is not used below.
        Dim locate = Function(t As Double) As Boolean
                         seg = 0
                         While seg < last - 1 AndAlso t > dataList(seg + 1).key
                             seg = seg + 1
                         End While
                         Return t >= dataList(0).key AndAlso t <= dataList(last).key
                     End Function
        Dim interp = Function(c As Integer, t As Double) As Double
                         Dim p0 = dataList(seg)
                         Dim p1 = dataList(seg + 1)
                         ' Duplicate keys give a zero-width segment, so the left point's value is
                         ' returned instead of dividing by zero.
                         If p1.key = p0.key Then Return p0.v(c)
                         Return p0.v(c) + (p1.v(c) - p0.v(c)) * (t - p0.key) / (p1.key - p0.key)
                     End Function

        n = x1.Length
        ' y1 is reallocated unless it already has n rows and m+1 columns.
        If Not (y1.GetLength(0) = n) Or Not (y1.Length = n * (m + 1)) Then
            ReDim y1(n - 1, m)
        End If
        n = n - 1
        For i As Integer = 0 To n
            locate(x1(i))
            For j As Integer = 0 To m
                y1(i, j) = interp(j, x1(i))
            Next
        Next
        Return True
    End Function

    Public Sub SolveLLT(ByRef A As Double(,), ByRef L As Double(,), ByRef b As Double(), ByRef damp As Double, ByRef x As Double())
        Dim sum, s2 As Double
        Dim n As Integer = b.Length - 1
        Dim i As Integer = 0
        While i <= n
            sum = 0
            For j As Integer = 0 To i - 1
                s2 = 0
                For k As Integer = 0 To j - 1
                    s2 += L(k, k) * L(i, k) * L(j, k)
                Next
                L(i, j) = (A(i, j) - s2) / L(j, j)
                sum += L(j, j) * L(i, j) ^ 2
            Next
            L(i, i) = A(i, i) + damp - sum
            ' A pivot under 0.001 restarts the factorization from row 0 with more damping.
            ' Starting from 0, damp goes 1, 2, 4, 8… until every pivot passes.
            If L(i, i) < 0.001 Then
                If damp < 0.1 Then
                    damp = 1
                Else
                    damp = damp + damp
                End If
                i = 0
            Else
                i = i + 1
            End If
        End While
        ' Solves the unit lower system in place: b becomes L⁻¹b.
        For i = 0 To n
            sum = 0
            For k As Integer = 0 To i - 1
                sum += L(i, k) * b(k)
            Next
            b(i) -= sum
        Next
        For i = n To 0 Step -1
            sum = 0
            For k As Integer = i + 1 To n
                sum += L(k, i) * x(k)
            Next
            ' Solves D·Lᵀx = L⁻¹b backwards: dividing by the pivot applies D⁻¹, and the sum
            ' removes the already-known later unknowns.
            x(i) = b(i) / L(i, i) - sum
        Next
    End Sub

    ''' <summary>
    ''' An empty f opens a file dialog and returns the chosen path through f. Values may be
    ''' separated by commas, tabs or spaces, and ';' starts a new row within a line. Every row must
    ''' have as many columns as the first non-empty one, and every value must parse as Double. Any
    ''' failure returns False and leaves data unchanged.
    ''' </summary>
    Public Function ReadData(ByRef f As String, ByRef data As Double(,)) As Boolean
        Dim sr As StreamReader
        Dim line As String
        Dim reg As Regex
        Dim h As Integer
        If f = "" Then
            Dim ofd As New OpenFileDialog
            ofd.Filter = "*.txt|*.txt|*.*|*.*"
            If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                f = ofd.FileName
            Else
                Return False
            End If
        ElseIf Not My.Computer.FileSystem.FileExists(f) Then
            Return False
        End If
        Try
            sr = New StreamReader(f)
        Catch ex As Exception
            Return False
        End Try
        Dim rows As New ArrayList
        Dim colCount As Integer = 0
        Dim parseRow = Function(rowText As String) As Boolean
                           ' Empty segments, such as a blank line or one holding only spaces, are
                           ' skipped without fixing the column count.
                           If rowText = "" Then Return True
                           Dim items = rowText.Split(","c)
                           If colCount = 0 Then
                               colCount = items.Length
                           ElseIf colCount <> items.Length Then
                               Return False
                           End If
                           Dim vals(items.Length - 1) As Double
                           For k As Integer = 0 To items.Length - 1
                               If Not Double.TryParse(items(k), vals(k)) Then Return False
                           Next
                           rows.Add(vals)
                           Return True
                       End Function
        reg = New Regex(",{2,}")
        While Not sr.EndOfStream
            line = sr.ReadLine()
            ' Example: "1 2;3\t4" becomes "1,2;3,4" and yields rows [1,2] and [3,4]. Comma runs
            ' are collapsed first, so trimming one leading and one trailing comma is enough.
            line = line.Replace(vbTab, ",").Replace(" ", ",")
            line = reg.Replace(line, ",")
            line = line.Replace(",;", ";")
            line = line.Replace(";,", ";")
            If line.EndsWith(",") Then line = Mid(line, 1, line.Length - 1)
            If line.StartsWith(",") Then line = Mid(line, 2, line.Length - 1)
            For Each part As String In line.Split(";"c)
                If Not parseRow(part) Then
                    sr.Close()
                    Return False
                End If
            Next
        End While
        sr.Close()
        If rows.Count = 0 Then Return False
        h = rows.Count - 1
        colCount = colCount - 1
        ReDim data(h, colCount)
        For p As Integer = 0 To h
            Dim rowObj As Object = rows(p)
            For q As Integer = 0 To colCount
                ' rowObj is late-bound, so indexing it reaches the Double() stored by parseRow.
                data(p, q) = CDbl(rowObj(q))
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes each item of var by the rank read from its type-name suffix. Scalars are written with
    ''' ToString, a 1-D array one element per line, and a 2-D array one row per line with ", "
    ''' between values. Every item ends with two CRLFs. An empty f opens a save dialog named with
    ''' GetTimeString, and FileMode.Create overwrites an existing file.
    ''' </summary>
    Public Function WriteData(ByRef f As String, ByRef var As Object()) As Boolean
        Dim fs As FileStream
        Dim typeName As String
        Dim rank As Byte
        Dim buf As Byte(), sep As Byte(), nl As Byte()
        Dim sfd As SaveFileDialog
        If f = "" Then
            sfd = New SaveFileDialog
            sfd.Filter = "*.txt|*.txt"
            sfd.FileName = GetTimeString()
            If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                f = sfd.FileName
            Else
                Return False
            End If
        End If
        Try
            fs = New FileStream(f, FileMode.Create)
        Catch ex As Exception
            Return False
        End Try
        typeName = ""
        rank = 0
        buf = New Byte(0) {}
        sep = System.Text.Encoding.UTF8.GetBytes(", ")
        nl = System.Text.Encoding.UTF8.GetBytes(vbCrLf)
        For Each item As Object In var
            typeName = item.GetType().ToString()
            If typeName.EndsWith("[]") Then
                rank = 1
                typeName = Mid(typeName, 1, typeName.Length - 2)
            ElseIf typeName.EndsWith("[,]") Then
                rank = 2
                typeName = Mid(typeName, 1, typeName.Length - 3)
            Else
                rank = 0
            End If
            If rank = 2 Then
                Dim rowN As Integer = item.GetLength(0)
                ' colN is two less than the column count, so the inner loop writes all but the
                ' last column with a separator and the last is written bare. With 3 columns, c0
                ' and c1 get ", " and c2 ends the row.
                Dim colN As Integer = item.Length \ rowN - 2
                rowN = rowN - 1
                For r As Integer = 0 To rowN
                    For c As Integer = 0 To colN
                        buf = System.Text.Encoding.UTF8.GetBytes(item(r, c).ToString())
                        fs.Write(buf, 0, buf.Length)
                        fs.Write(sep, 0, sep.Length)
                    Next
                    buf = System.Text.Encoding.UTF8.GetBytes(item(r, colN + 1).ToString())
                    fs.Write(buf, 0, buf.Length)
                    If r < rowN Then fs.Write(nl, 0, nl.Length)
                Next
            ElseIf rank = 1 Then
                Dim lastIdx As Integer = item.Length - 1
                For r As Integer = 0 To lastIdx
                    buf = System.Text.Encoding.UTF8.GetBytes(item(r).ToString())
                    fs.Write(buf, 0, buf.Length)
                    If r < lastIdx Then fs.Write(nl, 0, nl.Length)
                Next
            Else
                buf = System.Text.Encoding.UTF8.GetBytes(item.ToString())
                fs.Write(buf, 0, buf.Length)
            End If
            fs.WriteByte(13)
            fs.WriteByte(10)
            fs.WriteByte(13)
            fs.WriteByte(10)
        Next
        fs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Graphics.FromImage throws for indexed pixel formats. In that case the image is redrawn onto
    ''' a new default-format bitmap of the same size; otherwise the same instance is returned.
    ''' </summary>
    Public Function BitNorm(ByRef bit As Bitmap) As Bitmap
        Try
            Graphics.FromImage(bit).Dispose()
            Return bit
        Catch ex As Exception
            Dim nb As New Bitmap(bit.Width, bit.Height)
            Using g As Graphics = Graphics.FromImage(nb)
                g.DrawImage(bit, 0, 0)
            End Using
            Return nb
        End Try
    End Function

    ''' <summary>
    ''' Treats x as a path of 1-based node numbers and sums data(from−1, to−1) over consecutive
    ''' pairs; no edge back to the start is added. Example: x={1,3,2} gives data(0,2)+data(2,1). NaN
    ''' is returned for fewer than two nodes or any out-of-range index.
    ''' </summary>
    Public Function ContiIndexSum(ByRef data As Double(,), ByRef x As Double()) As Double
        Dim sum As Double = 0
        Dim rowN As Integer = data.GetLength(0)
        Dim colN As Integer = data.Length \ rowN
        rowN = rowN - 1
        colN = colN - 1
        Dim n As Integer = x.Length - 1
        Dim cur As Integer = CInt(x(0) - 1)
        If n = 0 Then Return Double.NaN
        Dim nxt As Integer
        For i As Integer = 1 To n
            If cur < 0 Or cur > rowN Then Return Double.NaN
            nxt = CInt(x(i) - 1)
            If nxt < 0 Or nxt > colN Then Return Double.NaN
            sum += data(cur, nxt)
            cur = nxt
        Next
        Return sum
    End Function

    ''' <summary>
    ''' Rows of x are points and columns are coordinates. The result is the symmetric Euclidean
    ''' distance matrix; for example, (0,0) and (3,4) are 5 apart. The diagonal is Double.MaxValue,
    ''' so a point is never its own cheapest neighbour.
    ''' </summary>
    Public Function GetTSPMatrix(ByRef x As Double(,)) As Double(,)
        Dim n As Integer = x.GetLength(0) - 1
        Dim dist(0, 0) As Double
        ReDim dist(n, n)
        Dim m As Integer = x.Length \ (n + 1) - 1
        Dim d As Double
        For i As Integer = 0 To n
            dist(i, i) = Double.MaxValue
            For j As Integer = i + 1 To n
                d = 0
                For k As Integer = 0 To m
                    d += (x(i, k) - x(j, k)) ^ 2
                Next
                d = Math.Sqrt(d)
                dist(i, j) = d
                dist(j, i) = d
            Next
        Next
        Return dist
    End Function

    ''' <summary>
    ''' One incremental step of the Euler transformation for an alternating series. wksp is 1-based
    ''' and holds the latest row of averaged differences, and nterm counts the orders in use.
    ''' jterm=1 resets the state and sets sum to half the term. When the newest average is no larger
    ''' than the previous one, the order grows and half of it is added; otherwise the newest average
    ''' is added whole.
    ''' </summary>
    Private Sub EulerSum(ByRef sum As Double, ByVal term As Double, ByVal jterm As Integer, ByRef wksp As Double(), ByRef nterm As Integer)
        If jterm = 1 Then
            nterm = 1
            wksp(1) = term
            sum = 0.5 * term
            Return
        End If
        Dim j As Integer
        Dim tmp As Double = wksp(1)
        wksp(1) = term
        For j = 1 To nterm - 1
            Dim dum As Double = wksp(j + 1)
            wksp(j + 1) = 0.5 * (wksp(j) + tmp)
            tmp = dum
        Next
        wksp(nterm + 1) = 0.5 * (wksp(nterm) + tmp)
        ' The size test picks whether to widen the table (convergence still improving) or keep its
        ' order and add the full newest value.
        If Math.Abs(wksp(nterm + 1)) <= Math.Abs(wksp(nterm)) Then
            nterm = nterm + 1
            sum = sum + 0.5 * wksp(nterm)
            Return
        End If
        sum = sum + wksp(nterm + 1)
    End Sub

    ''' <summary>
    ''' m must be the row count of arry. Terms are fed row by row, so a 2×3 array supplies
    ''' (0,0),(0,1),(0,2),(1,0)…, with cnt starting at 1 as the private step requires. wksp gets
    ''' Length+2 slots, enough for index nterm+1.
    ''' </summary>
    Public Function EulerSum(ByVal arry As Double(,), ByVal m As Integer) As Double
        Dim n As Integer = arry.Length \ m - 1
        m = m - 1
        Dim i, j As Integer
        Dim cnt As Integer = arry.Length
        Dim nterm As Integer
        Dim wksp(cnt + 1) As Double
        cnt = 0
        Dim sum As Double
        For i = 0 To m
            For j = 0 To n
                cnt = cnt + 1
                EulerSum(sum, arry(i, j), cnt, wksp, nterm)
            Next
        Next
        Return sum
    End Function

    ''' <summary>
    ''' Turns the flattened terms into an alternating series, w(i) = ±(a(i)+2a(2i)+4a(4i)+…), with
    ''' signs +,−,+,…. The result is summed with the Euler step. For 5 terms, w(1)=a1+2a2+4a4 and
    ''' w(2)=−(a2+2a4).
    ''' </summary>
    Public Function EulerSum2(ByVal arry As Double(,), ByVal m As Integer) As Double
        Dim n As Integer = arry.Length \ m - 1
        m = m - 1
        Dim i, j, cnt As Integer
        Dim neg As Boolean = False
        cnt = arry.Length
        Dim a(cnt + 1) As Double
        Dim w(cnt) As Double
        cnt = 1
        Dim s, p As Double
        For i = 0 To m
            For j = 0 To n
                a(cnt) = arry(i, j)
                cnt = cnt + 1
            Next
        Next
        cnt = arry.Length
        For i = 1 To cnt
            s = a(i)
            p = 2
            j = i + i
            While j <= cnt
                s += p * a(j)
                p += p
                j = j + j
            End While
            If neg Then s = -s
            neg = Not neg
            w(i) = s
        Next
        s = 0
        For i = 1 To cnt
            ' Every w(i) is already computed, so a can be reused as the Euler workspace and j as
            ' its term counter.
            EulerSum(s, w(i), i, a, j)
        Next
        Return s
    End Function

    ''' <summary>
    ''' m is the row count of k. The elements of k are read column by column into ret's first
    ''' column, and each later column shifts the previous one up by one, so entry (i,j) is element
    ''' i+j or 0 past the end. Example: 1,2,3 gives rows [1,2,3], [2,3,0], [3,0,0]. Columns are
    ''' filled left to right, so column j−1 is complete before j reads it.
    ''' </summary>
    Public Sub Hankel(ByVal k As Double(,), ByVal m As Integer, ByRef ret As Double(,))
        Dim cols As Integer = k.Length \ m - 1
        m = m - 1
        Dim n As Integer = k.Length - 1
        ReDim ret(n, n)
        n = 0
        Dim i, j As Integer
        For j = 0 To cols
            For i = 0 To m
                ret(n, 0) = k(i, j)
                n = n + 1
            Next
        Next
        n = n - 1
        For j = 1 To n
            For i = 0 To n - 1
                ret(i, j) = ret(i + 1, j - 1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Truncates toward zero: 2.7 gives 2 and −2.7 gives −2. out is reused only when its row count
    ''' and size already match a.
    ''' </summary>
    Public Sub RoundZero(ByRef a As Double(,), ByRef out As Double(,))
        Dim rowN As Integer = a.GetLength(0)
        Dim colN As Integer = a.Length \ rowN - 1
        rowN = rowN - 1
        If Not (out.GetLength(0) = rowN + 1) Or Not (out.Length = a.Length) Then
            ReDim out(rowN, colN)
        End If
        For i As Integer = 0 To rowN
            For j As Integer = 0 To colN
                If a(i, j) > 0 Then
                    out(i, j) = Math.Floor(a(i, j))
                Else
                    out(i, j) = Math.Ceiling(a(i, j))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' out is filled in row-major order taking flat from its last element backwards, keeping a's
    ''' shape.
    ''' </summary>
    Public Sub Reverse(ByRef a As Double(,), ByRef out As Double(,))
        Dim rowN As Integer = a.GetLength(0)
        Dim colN As Integer = a.Length \ rowN - 1
        rowN = rowN - 1
        If Not (out.Length = a.Length) Or Not (out.GetLength(0) = rowN + 1) Then
            ReDim out(rowN, colN)
        End If
        Dim flat As Double() = CopyArry2DTo1D(a)
        Dim idx As Integer = flat.Length
        For i As Integer = 0 To rowN
            For j As Integer = 0 To colN
                idx = idx - 1
                out(i, j) = flat(idx)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reverses the order of the rows while keeping each row's column order; with three rows, out's
    ''' first row is a's last.
    ''' </summary>
    Public Sub ReverseCol(ByRef a As Double(,), ByRef out As Double(,))
        Dim rowN As Integer = a.GetLength(0)
        Dim colN As Integer = a.Length \ rowN - 1
        rowN = rowN - 1
        If Not (out.Length = a.Length) Or Not (out.GetLength(0) = rowN + 1) Then
            ReDim out(rowN, colN)
        End If
        Dim srcRow As Integer
        For i As Integer = 0 To rowN
            srcRow = rowN - i
            For j As Integer = 0 To colN
                out(i, j) = a(srcRow, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Running sum down each column: out(i,j) is the sum of a(0..i, j), so a column 1,2,3 becomes
    ''' 1,3,6. prev always equals i−1.
    ''' </summary>
    Public Sub SumAddCol(ByRef a As Double(,), ByRef out As Double(,))
        Dim rowN As Integer = a.GetLength(0)
        Dim colN As Integer = a.Length \ rowN - 1
        rowN = rowN - 1
        If Not (out.Length = a.Length) Or Not (out.GetLength(0) = rowN + 1) Then
            ReDim out(rowN, colN)
        End If
        Dim prev As Integer
        For j As Integer = 0 To colN
            out(0, j) = a(0, j)
        Next
        prev = 0
        For i As Integer = 1 To rowN
            For j As Integer = 0 To colN
                out(i, j) = a(i, j) + out(prev, j)
            Next
            prev = i
        Next
    End Sub

    ''' <summary>
    ''' Sample covariance over all elements of two same-shaped arrays, with a divisor of count−1.
    ''' Example: x=1,2,3 and y=2,4,6 give means 2 and 4, s=2+0+2=4, result 2. A single element
    ''' returns 0 to avoid dividing by zero.
    ''' </summary>
    Public Function DataCov(ByVal x As Double(,), ByVal y As Double(,)) As Double
        If x.Length = 1 Then Return 0
        Dim meanX As Double = 0
        Dim meanY As Double = 0
        Dim rowN As Integer = x.GetLength(0)
        Dim colN As Integer = x.Length \ rowN - 1
        rowN = rowN - 1
        Dim s As Double
        For i As Integer = 0 To rowN
            For j As Integer = 0 To colN
                meanX += x(i, j)
                meanY += y(i, j)
            Next
        Next
        meanX /= x.Length
        meanY /= y.Length
        s = 0
        For i As Integer = 0 To rowN
            For j As Integer = 0 To colN
                s += (x(i, j) - meanX) * (y(i, j) - meanY)
            Next
        Next
        Return s / (x.Length - 1)
    End Function

    ''' <summary>
    ''' Largest absolute value, or 0 for an empty array. NaN entries never replace the maximum
    ''' because the comparison is false for them.
    ''' </summary>
    Public Function GetAbsMax(ByRef a As Double(,)) As Double
        Dim maxVal As Double = 0
        For Each v As Double In a
            If Math.Abs(v) > maxVal Then maxVal = Math.Abs(v)
        Next
        Return maxVal
    End Function

End Module
