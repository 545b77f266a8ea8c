' Collects general helpers: a peak-parameter holder that can be cloned, a builder that stores a
' linear program in sparse form, an appender that writes numeric collections as raw doubles,
' one-hot mapping of index rows into ClassData2d, an HTTP download, string parsing with fallbacks,
' conversion of double arrays into points and integers, GDI+ shape drawing, and routing of Matrix
' or ClassData2d inputs to the api_ data setters. The drawing routines keep no shared state;
' DrawKuoHao and DrawDJSBX both rely on KuoHao_DrawPie, which draws an arc centred at its first
' point, starting toward its second point, with a radius equal to the distance to its third point.
' Every drawing call works in integer pixel coordinates, rounding each computed vertex with CInt
' before it reaches the Graphics object.
Partial Public Module ModuleFun

    ''' <summary>
    ''' Holds a baseline, Gaussian and Lorentzian parameter arrays, and a set of scratch matrices;
    ''' Clone and CopyTo move only the parameters and y0, never the scratch contents.
    ''' </summary>
    Private Class opt_Peak_c

        ''' <summary>
        ''' Clone and CopyTo use this as the number of gauss elements to copy, so gauss must hold at
        ''' least this many values.
        ''' </summary>
        Public gaussNum As Integer   ''''''数量
        Public lorentzNum As Integer ''''''洛仑兹数量

        Public y0 As Double          ''''''基线

        Public gauss(0) As Double        ''''''[pos_center, height, sita]
        Public lorentz(0) As Double

        ''''''''以下是寄存器
        Public ZZ(0, 0) As Double
        ''' <summary>
        ''' Scratch buffers: Clone keeps Zb, Zx and Zindex the same length n, makes ZA n by n and
        ''' gives ZZ n columns while keeping its row count.
        ''' </summary>
        Public ZA(0, 0) As Double
        Public Zb(0) As Double
        Public Zx(0) As Double
        Public Zindex(0) As Integer


        ''' <summary>
        ''' Returns a new instance with its own parameter arrays; the scratch buffers are
        ''' reallocated at the same sizes but start as zeros.
        ''' </summary>
        Public Function Clone() As opt_Peak_c
            Dim s As opt_Peak_c = New opt_Peak_c()
            Dim i As Integer

            s.gaussNum = Me.gaussNum
            s.lorentzNum = Me.lorentzNum
            s.y0 = Me.y0
            ' With a zero count the clone keeps its one-element default array from the field
            ' initializer instead of an empty one.
            If Me.gaussNum <> 0 Then
                i = Me.gaussNum - 1
                ReDim s.gauss(i)
                For m As Integer = 0 To i
                    s.gauss(m) = Me.gauss(m)
                Next
            End If
            If Me.lorentzNum <> 0 Then
                i = Me.lorentzNum - 1
                ReDim s.lorentz(i)
                For m As Integer = 0 To i
                    s.lorentz(m) = Me.lorentz(m)
                Next
            End If

            ' The size n comes from Zb alone, so ZA and Zx are rebuilt at that length whatever
            ' their current sizes are.
            i = Me.Zb.Length - 1
            ReDim s.ZZ(Me.ZZ.GetLength(0) - 1, i)
            ReDim s.ZA(i, i)
            ReDim s.Zb(i)
            ReDim s.Zx(i)
            ReDim s.Zindex(i)

            Return s
        End Function
        ''' <summary>
        ''' Overwrites values in place without resizing, so s must already have gauss and lorentz
        ''' arrays at least as long as these counts (for example one produced by Clone); s keeps its
        ''' own counts and scratch buffers.
        ''' </summary>
        Public Sub CopyTo(ByRef s As opt_Peak_c)


            s.y0 = Me.y0
            If Me.gaussNum <> 0 Then
                For m As Integer = 0 To Me.gaussNum - 1
                    s.gauss(m) = Me.gauss(m)
                Next
            End If
            If Me.lorentzNum <> 0 Then
                For m As Integer = 0 To Me.lorentzNum - 1
                    s.lorentz(m) = Me.lorentz(m)
                Next
            End If



        End Sub

    End Class

    ''' <summary>
    ''' Accumulates a linear program: A_ holds one sparse row per constraint as (column,
    ''' coefficient) pairs, with b_ and equ_ running parallel to it, and minExpress_ holds the
    ''' objective in the same sparse form.
    ''' </summary>
    Private Class ClassLineProgByOpt_c


        ''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''下面四项是约束条件，都是通过AddExpress函数添加的
        ''''''
        Public A_ As New List(Of List(Of KeyValuePair(Of Integer, Double)))
        ''' <summary>
        ''' Right-hand side for the A_ row at the same index; AddExpress appends to A_, b_ and equ_
        ''' together so the three lists always have equal length.
        ''' </summary>
        Public b_ As New List(Of Double)
        ''''''''B_如果是全0，那么是齐次方程组，否则不是
        Public equ_ As New List(Of Boolean)  ''''''True表示=，否则表示<=
        ''''''
        ''''''表达式，StolineProg(minExpress(0 to n-1))
        Public minExpress_ As New List(Of KeyValuePair(Of Integer, Double))  ''''minExpress(0 to ub)
        ''''''这是变量的个数
        Public varSize_ As Integer ''''minExpree.length
        ''''''''''''''''''''''''''''''''''''''''''''''''

        Public Sub New(ByVal n As Integer)
            ' Stores the highest valid variable index, not the count: New(5) gives 4, allowing
            ' columns 0 to 4.
            Me.varSize_ = n - 1
        End Sub
        ''''''''''''''''''系数为0的，不能加到条件里
        Public Function AddExpress(ByRef x() As Double) As Boolean
            ' An objective longer than the variable count is rejected; a shorter one is accepted
            ' and its missing trailing coefficients act as zero.
            If x.Length > Me.varSize_ + 1 Then Return False
            ' Each call replaces the objective instead of adding to it.
            Me.minExpress_.Clear()
            For i As Integer = 0 To x.Length - 1
                ' Coefficients with magnitude under 1e-12 are treated as zero and not stored,
                ' keeping the row sparse.
                If Math.Abs(x(i)) < 0.000000000001 Then Continue For
                Me.minExpress_.Add(New KeyValuePair(Of Integer, Double)(i, x(i)))
            Next
            Return True
        End Function

        ''''''''''''''''''''''''''''''''''
        ''''''equ的值表示是=还是<=
        ''''''
        Public Function AddExpress(ByRef A(,) As Double, ByRef b() As Double, ByVal equ As Boolean) As Boolean
            ' A needs one row per entry of b.
            If b.Length <> A.GetLength(0) Then Return False
            ' A.Length is rows times columns, so this rejects more columns than variables: with
            ' varSize_ = 2, a 2 by 4 A has Length 8, which is over 2 * 3 = 6, so it returns False.
            If A.GetLength(0) * (Me.varSize_ + 1) < A.Length Then Return False
            Dim i As Integer = b.Length - 1
            ' Upper column index, derived from the total element count divided by the row count.
            Dim j As Integer = A.Length \ b.Length - 1


            For m As Integer = 0 To i
                Dim p As New List(Of KeyValuePair(Of Integer, Double))()
                For n As Integer = 0 To j
                    If Math.Abs(A(m, n)) < 0.000000000001 Then Continue For
                    p.Add(New KeyValuePair(Of Integer, Double)(n, A(m, n)))
                Next
                ' A row with no nonzero coefficient reads 0 = b or 0 <= b; a consistent one is
                ' dropped, an impossible one returns False, and rows appended earlier in the same
                ' call stay in the lists.
                If p.Count = 0 Then
                    If equ Then
                        If Math.Abs(b(m)) > 0.000000000001 Then Return False
                    Else
                        If b(m) < 0 Then Return False
                    End If
                    Continue For
                End If
                ' Appending to all three lists at once keeps the row index shared by A_, b_ and
                ' equ_.
                Me.A_.Add(p)
                Me.b_.Add(b(m))
                Me.equ_.Add(equ)
            Next

            Return True
        End Function

        ''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''
        ''''''''''输入x 计算表达式值
        ''
        Public Function CalExpress(ByRef x() As Double) As Double
            ' Sums x(column) * coefficient over the stored nonzero terms only, so x must reach the
            ' largest column index kept in minExpress_.
            Dim s As Double = 0
            For Each it As KeyValuePair(Of Integer, Double) In Me.minExpress_
                s += x(it.Key) * it.Value
            Next
            Return s
        End Function

    End Class


    ''''''''''''''''这个函数的用途是将向量写入到二进制文件
    ''''''其中v可以是下列几种类型
    '''''1. double[,]
    '''''2. List<double>
    '''''3. List<double[]>
    '''''4. double
    '''''其他类型会被跳过
    ''''''
    ''''''返回值是写入数据的行数，0表示不能写入文件
    Public Function WriteBinary(ByRef f As String, ByRef vec As ArrayList) As Integer
        ' Counts top-level items written from vec, whatever their element count; unmatched items
        ' are not counted.
        Dim RowNum As Integer = 0
        Dim file As IO.FileStream
        Dim e As IEnumerator
        Dim v As Object
        Dim y() As Byte

        ''''''''''''''''''''''''''''''''
        '''''''''''''''''''              打开或创建二进制文件，向其中写入字节
        ''''''''''''''''''''''''''''''''
        Try
            ' Append mode creates the file if it is missing and otherwise adds to its end, so
            ' repeated calls build one stream of doubles; an open failure returns 0.
            file = New System.IO.FileStream(f, IO.FileMode.Append)
            If file.CanWrite = False Then
                file.Close()
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try


        ''''''''''''''''''''''''''''''''
        ''''''''''''''''''''开始写入了
        ReDim y(7)
        ' Each item is dispatched on its runtime type name; every double goes out as the 8 bytes
        ' from BitConverter in machine byte order, with no header or sizes, so a reader must
        ' already know the shapes.
        e = vec.GetEnumerator()
        Try
        While e.MoveNext
            v = e.Current
            Dim ty As String = v.GetType().ToString()
            Select Case ty
                ' Enumerating a two-dimensional array walks it row by row, so a 2 by 3 array is
                ' written as (0,0), (0,1), (0,2), (1,0) and so on.
                Case "System.Double[,]"
                    Dim f2 As IEnumerator
                    Dim M As Double
                    f2 = CType(v, Double(,)).GetEnumerator
                    While (f2.MoveNext)
                        M = CDbl(f2.Current)
                        y = BitConverter.GetBytes(M)
                        file.Write(y, 0, 8)
                    End While
                    RowNum += 1
                Case "System.Collections.Generic.List`1[System.Double]"
                    Dim f2 As IEnumerator
                    Dim M As Double
                    f2 = CType(v, System.Collections.IEnumerable).GetEnumerator
                    While (f2.MoveNext)
                        M = CDbl(f2.Current)
                        y = BitConverter.GetBytes(M)
                        file.Write(y, 0, 8)
                    End While
                    RowNum += 1
                ' The inner arrays are written back to back and the whole list still counts as one
                ' item.
                Case "System.Collections.Generic.List`1[System.Double[]]"
                    Dim f2 As IEnumerator
                    Dim a() As Double
                    f2 = CType(v, System.Collections.IEnumerable).GetEnumerator()
                    While f2.MoveNext
                        a = DirectCast(f2.Current, Double())
                        For k As Integer = 0 To a.Length - 1
                            y = BitConverter.GetBytes(a(k))
                            file.Write(y, 0, 8)
                        Next
                    End While
                    RowNum += 1
                Case "System.Double"
                    y = BitConverter.GetBytes(CDbl(v))
                    file.Write(y, 0, 8)
                    RowNum += 1
            End Select
            ' Flushing after each item pushes completed items to disk before the next one is
            ' written.
            file.Flush()
        End While
        Finally
            ' The stream is closed even when a write throws; with no Catch the exception still
            ' reaches the caller.
            file.Close()
        End Try

        Return RowNum
    End Function

    '''''''将列索引矩阵，映射为行，就是m x 1变成m x n
    '''''''colNum是列的数量
    Public Function MapIndex(ByRef obj As List(Of Double()), ByVal colNum As Integer) As ClassData2d
        ' Builds one output row per input array: each value is a 1-based column number and marks
        ' that column with 1.0; with colNum = 4, the row {2, 4, 7} becomes [0, 1, 0, 1], since 7
        ' is out of range and is ignored.
        Dim s As New ClassData2d(obj.Count, colNum)
        Dim v(colNum - 1) As Double
        Dim i As Integer = 0
        Dim j As Integer
        Dim k As List(Of Double()).Enumerator


        k = obj.GetEnumerator()
        While k.MoveNext
            Dim p() As Double = k.Current
            ' v is shared by all rows, so it is cleared before each one to keep marks from leaking
            ' into the next row.
            For l As Integer = 0 To colNum - 1
                v(l) = 0.0
            Next
            For Each m As Double In p
                ' CInt rounds to the nearest integer with ties going to even, so 2.5 selects
                ' column 2 and 2.6 selects column 3; repeated indices just set the same 1.0 again.
                j = CInt(m)
                If j < 1 Or j > colNum Then
                    Continue For
                Else
                    j -= 1   '''''变成从0开始的索引
                    v(j) = 1.0
                End If
            Next
            s.SetRowData(v, i)
            i += 1
        End While
        k.Dispose()
        Return s
    End Function

    Public Function MapIndex(ByRef k(,) As Double, ByVal colNum As Integer) As ClassData2d
        '''''将一行，每个对应一个列向量，变成每个列对应一个行向量
        '''''再变成矩阵
        Dim MaxN As Integer = k.GetLength(0)
        ' Last column index of k; every column of a row is read as a 1-based column number, as in
        ' the list overload, so the row {1, 3} with colNum 3 becomes [1, 0, 1].
        Dim M As Integer = k.Length \ MaxN - 1
        MaxN -= 1
        Dim p(colNum - 1) As Double, n As Integer
        ' One output row per row of k; p is cleared before each row because it is reused.
        Dim s As New ClassData2d(MaxN + 1, colNum)
        For i As Integer = 0 To MaxN
            For j As Integer = 0 To colNum - 1
                p(j) = 0.0
            Next
            For j As Integer = 0 To M
                n = CInt(k(i, j))
                If n < 1 Or n > colNum Then
                    Continue For
                Else
                    n -= 1
                    p(n) = 1
                End If
            Next
            s.SetRowData(p, i)
        Next

        Return s

    End Function


    ''''''''url是下载的网址，f是下载后存放的文件路径
    Public Function DownLoadFile(ByRef url As String, ByRef f As String) As Boolean
        Try
            ' Sends a GET with a fixed browser-style User-Agent header and copies the response
            ' body to f, creating or overwriting it.
            Dim r As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
            If r IsNot Nothing Then
                r.UserAgent = "Mozilla/5.0 (Macintosh; Intel Mac OS X 10_7_0) AppleWebKit/535.11 (KHTML, like Gecko) Chrome/17.0.963.56 Safari/535.11"
                r.Method = "GET"
                Using i As System.Net.HttpWebResponse = CType(r.GetResponse(), System.Net.HttpWebResponse)
                If i IsNot Nothing Then
                    Using IO As System.IO.Stream = i.GetResponseStream()
                    If IO IsNot Nothing Then
                        Using f2 As System.IO.FileStream = New System.IO.FileStream(f, System.IO.FileMode.Create)
                        Dim R2 As Integer = 1
                        Dim p() As Byte = New Byte(4095) {}
                        ' The loop ends when Read returns 0 at end of stream; that last Write of
                        ' zero bytes writes nothing.
                        While R2 <> 0
                            R2 = IO.Read(p, 0, p.Length)
                            f2.Write(p, 0, R2)
                        End While
                        f2.Close()
                        End Using
                        IO.Close()
                        i.Close()
                        ' True only after the whole body is copied; any exception, including the
                        ' WebException GetResponse raises for an error status, falls through to
                        ' return False.
                        Return True
                    End If
                    End Using
                End If
                End Using
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function


    Public Function StrToDouble(ByRef s As String, ByVal defult As Double) As Double
        Dim h As Double
        ' Double.TryParse uses the current culture, so the decimal separator depends on system
        ' settings; unparsable text or Nothing gives defult.
        If Double.TryParse(s, h) Then
            Return h
        End If
        Return defult
    End Function

    Public Function StrToInteger(ByRef s As String, ByVal defult As Long) As Long
        Dim h As Long
        ' Parsing goes through Int32 even though the result is Long, so text beyond the Int32
        ' range, such as "3000000000", returns defult.
        If Int32.TryParse(s, h) Then
            Return h
        End If
        Return defult
    End Function

    Public Function StrToBoolean(ByRef s As String, ByVal defult As Boolean) As Boolean
        ' Lowercasing and removing every space lets inputs such as " TRUE " or "t rue" count as
        ' true.
        Dim h As String = s.ToLower().Replace(" ", "")
        If h = "false" Then Return False
        If h = "true" Then Return True
        Dim bl As Boolean
        ' Boolean.TryParse also trims other whitespace such as tabs, which the explicit checks
        ' above do not.
        If Boolean.TryParse(h, bl) Then
            Return bl
        End If
        Return defult
    End Function


    Public Function DrawKToPoint(ByRef k(,) As Double, ByRef p() As Point) As Boolean
        '''''''k必须是一个n行两列的
        Dim M As Integer = k.GetLength(0)
        ' k must have exactly two columns (rows * 2 = Length), for example 3 by 2 with Length 6; a
        ' single-row array is also rejected.
        If M = 1 Or M + M <> k.Length Then Return False
        M -= 1
        ' p is replaced with a new array of one point per row, which the caller sees because p is
        ' ByRef.
        ReDim p(M)
        Try
            For J As Integer = 0 To M
                ' CInt throws for values outside the Integer range; the Catch turns that into
                ' False, leaving p allocated and partly filled.
                p(J).X = CInt(k(J, 0))
                p(J).Y = CInt(k(J, 1))
            Next
        Catch e As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Flattens k row by row into x, so a 2 by 3 k yields k(0,0), k(0,1), k(0,2), k(1,0), k(1,1),
    ''' k(1,2).
    ''' </summary>
    Public Function DrawKToInt(ByRef k(,) As Double, ByRef x() As Integer) As Boolean
        Dim M As Integer = k.GetLength(0)
        ' Upper column index, from the total element count divided by the row count.
        Dim N As Integer = (k.Length \ M) - 1
        Dim I As Integer
        M -= 1

        I = k.Length - 1
        ReDim x(I)
        I = 0
        Try
            For X1 As Integer = 0 To M
                For X2 As Integer = 0 To N
                    x(I) = CInt(k(X1, X2))
                    I += 1
                Next
            Next
        Catch e As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function DrawToInt(ByRef k() As Double, ByRef x() As Integer, ByVal n As Integer) As Boolean
        ' Only the first n values are converted; asking for more than k holds returns False, and n
        ' = 0 yields an empty x.
        If k.Length < n Then Return False
        Dim j As Integer = n - 1
        ReDim x(j)
        Try
            For j = 0 To n - 1
                x(j) = CInt(k(j))
            Next
        Catch e As Exception
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Draws an arc of angle degrees centred at (x1, y1), starting in the direction of (x2, y2),
    ''' with radius equal to the distance to (x3, y3).
    ''' </summary>
    Private Sub KuoHao_DrawPie(ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef x3 As Integer, ByRef y3 As Integer, ByRef g As Drawing.Graphics, ByVal angle As Double, ByRef pe As Drawing.Pen)
        ' This holds the squared distance first, so (3, 4) gives 25 and the square root below
        ' gives r = 5.
        Dim r As Integer = CInt(System.Math.Pow(CDbl(y3 - y1), 2) + System.Math.Pow(CDbl(x3 - x1), 2))
        ' A zero radius is raised to 1 so the bounding rectangle never has zero size.
        If r = 0 Then
            r = 1
        Else
            r = CInt(Math.Sqrt(r))
        End If
        ' Atan2 gives radians; GDI+ takes degrees measured clockwise in screen coordinates, where
        ' y grows downward, which matches Atan2 applied to screen deltas.
        Dim s As Double = Math.Atan2(CDbl(y2 - y1), CDbl(x2 - x1)) / Math.PI * 180
        g.DrawArc(pe, New RectangleF(x1 - r, y1 - r, r + r, r + r), CSng(s), CSng(angle))
    End Sub

    ''''''''''用画圆弧来画括号
    Public Function DrawKuoHao(ByRef g As Drawing.Graphics, ByRef pe As Drawing.Pen, ByRef r1 As Integer, ByRef r2 As Double, ByRef x1 As Integer, ByRef y1 As Double, ByRef x2 As Integer, ByRef y2 As Double) As Boolean
        Dim dx As Double = x2 - x1
        Dim dy As Double = y2 - y1
        Dim ds As Double = dx * dx + dy * dy
        Dim v As Double = r1 * r1
        ' Returns False when the segment is too short for the hooks and tip, that is when its
        ' squared length is under 3 * r1 squared + 4 * r2 squared.
        If ds < v * 3 + r2 * r2 * 4 Then Return False
        ds = Math.Sqrt(ds)


        Dim zx1(2) As Double, zy1(2) As Double, zx2(2) As Double, zy2(2) As Double
        Dim yx1(2) As Double, yy1(2) As Double, yx2(2) As Double, yy2(2) As Double
        ' The shape is built in a local frame with the segment on the x axis from 0 to ds; each
        ' triple is (arc centre, arc start, arc end) for KuoHao_DrawPie, and the left hook is
        ' centred at (r1 * Sqrt(3) / 2, -r1 / 2), exactly r1 from both the origin and its end
        ' point.
        zx1(0) = r1 * Math.Sqrt(3) / 2 : zy1(0) = -r1 / 2
        zx1(1) = 0 : zy1(1) = 0
        zx1(2) = zx1(0) : zy1(2) = -zy1(0)

        ' Right hook mirrors the left one about x = ds / 2.
        zx2(0) = ds - zx1(0)
        zy2(0) = zy1(0)
        zx2(1) = ds
        zy2(1) = 0
        zx2(2) = zx2(0)
        zy2(2) = zy1(2)

        ' Left half of the centre tip: centre (ds / 2 - r2, r1 / 2 + r2), starting at the tip (ds
        ' / 2, r1 / 2 + r2) and ending on the line y = r1 / 2.
        yx1(1) = ds / 2
        yy1(1) = zy2(2) + r2
        yx1(0) = yx1(1) - r2
        yy1(0) = yy1(1)
        yx1(2) = yx1(0)
        yy1(2) = zy2(2)

        ' Right half of the tip, centred r2 to the right of the tip; its start point (ds / 2 + r2,
        ' r1 / 2) is where the right straight line meets it.
        yx2(0) = yx1(1) + r2
        yy2(0) = yy1(0)
        yx2(1) = yx2(0)
        yy2(1) = zy2(2)
        yx2(2) = yx1(1)
        yy2(2) = yy1(1)

        ' The local points are rotated by the segment's direction using sinx and cosx from the
        ' negated angle, then shifted to (x1, y1).
        Dim angle As Double = -Math.Atan2(dy, dx)
        Dim sinx As Double = math_sin(angle), cosx As Double = math_cos(angle)
        Dim k1(2) As Integer, k2(2) As Integer, k3(2) As Integer, k4(2) As Integer
        Dim k5(2) As Integer, k6(2) As Integer, k7(2) As Integer, k8(2) As Integer
        For i As Integer = 0 To 2
            k1(i) = CInt(zx1(i) * cosx + zy1(i) * sinx + x1)
            k2(i) = CInt(zy1(i) * cosx - zx1(i) * sinx + y1)
            k3(i) = CInt(zx2(i) * cosx + zy2(i) * sinx + x1)
            k4(i) = CInt(zy2(i) * cosx - zx2(i) * sinx + y1)

            k5(i) = CInt(yx1(i) * cosx + yy1(i) * sinx + x1)
            k6(i) = CInt(yy1(i) * cosx - yx1(i) * sinx + y1)
            k7(i) = CInt(yx2(i) * cosx + yy2(i) * sinx + x1)
            k8(i) = CInt(yy2(i) * cosx - yx2(i) * sinx + y1)
        Next

        ''''''开始画
        g.DrawLine(pe, k1(2), k2(2), k5(2), k6(2))
        g.DrawLine(pe, k3(2), k4(2), k7(1), k8(1))

        ' End hooks sweep 60 degrees in opposite senses so they stay mirror images; both tip arcs
        ' sweep -90 degrees.
        KuoHao_DrawPie(k1(0), k2(0), k1(1), k2(1), k1(2), k2(2), g, -60, pe)
        KuoHao_DrawPie(k3(0), k4(0), k3(1), k4(1), k3(2), k4(2), g, 60, pe)

        KuoHao_DrawPie(k5(0), k6(0), k5(1), k6(1), k5(2), k6(2), g, -90, pe)
        KuoHao_DrawPie(k7(0), k8(0), k7(1), k8(1), k7(2), k8(2), g, -90, pe)
        Return True

    End Function

    ''''''''''''''''''''''''
    ''''''''''画平行四边形，已知的四边形一个顶点坐标（x1,y1）,面积的底（x2,y2), 第三个顶点(x3,y2)是计算出来的，
    '''''''''''''''''''''
    Public Sub DrawPXSBX(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, ByRef angle As Double, ByRef g As Drawing.Graphics, ByRef pe As Drawing.Pen)
        ' A vertical or horizontal diagonal can't give a slanted shape, so just the single line is
        ' drawn (nothing at all when both points coincide).
        If x1 = x2 Then
            If y1 <> y2 Then g.DrawLine(pe, x1, y1, x2, y2)
            Return
        End If
        If y1 = y2 Then
            g.DrawLine(pe, x1, y1, x2, y2)
            Return
        End If
        Dim x3 As Integer
        ' x3 is the lower-left corner on y = y2, offset from x1 by the height y1 - y2 divided by
        ' math_tan of the supplementary angle in radians.
        x3 = CInt(x1 + (y1 - y2) / math_tan(Math.PI / 180.0 * (180 - angle)))
        g.DrawLine(pe, x3, y2, x2, y2)
        g.DrawLine(pe, x3, y2, x1, y1)

        ' Mirroring gives the upper edge from x1 to x1 + x2 - x3, the same length as the lower
        ' edge from x3 to x2, so opposite sides stay parallel.
        x3 = x1 + x2 - x3

        g.DrawLine(pe, x3, y1, x2, y2)
        g.DrawLine(pe, x3, y1, x1, y1)

    End Sub


    ''''''''''''划圆角四边形
    Public Sub DrawDJSBX(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByRef r As Integer, ByRef g As Drawing.Graphics, ByRef pe As Drawing.Pen)
        ''''''''如果为直线或者点，那么直接退出
        If x1 = x2 Or y1 = y2 Then
            g.DrawLine(pe, x1, y1, x2, y2)
            Return
        End If

        ' A box narrower or shorter than two radii has no room for round corners and is drawn as a
        ' plain rectangle.
        If Math.Abs(x1 - x2) < r + r Then
            g.DrawLine(pe, x1, y1, x1, y2)
            g.DrawLine(pe, x2, y1, x2, y2)
            g.DrawLine(pe, x2, y1, x1, y1)
            g.DrawLine(pe, x2, y2, x1, y2)
            Return
        End If

        If Math.Abs(y1 - y2) < r + r Then
            g.DrawLine(pe, x1, y1, x1, y2)
            g.DrawLine(pe, x2, y1, x2, y2)
            g.DrawLine(pe, x2, y1, x1, y1)
            g.DrawLine(pe, x2, y2, x1, y2)
            Return
        End If


        Dim i As Integer
        Dim a3 As Integer, a4 As Integer, a1 As Integer, a2 As Integer
        ' Corners are normalised so x1 <= x2 and y1 <= y2; the corner centre offsets below assume
        ' this order.
        If x1 > x2 Then
            i = x1 : x1 = x2 : x2 = i
        End If
        If y1 > y2 Then
            i = y1 : y1 = y2 : y2 = i
        End If

        ' Corner arc centres are inset by r from each edge: x1 = 0, x2 = 100 and r = 10 give a3 =
        ' 10 and a4 = 90.
        a3 = x1 + r : a4 = x2 - r
        a1 = y1 + r : a2 = y2 - r

        ' Each corner is a 90 degree arc about its inset centre, starting on one edge tangent
        ' point and reaching the other; the top-left one runs from the left edge (x1, a1) to the
        ' top edge (a3, y1).
        KuoHao_DrawPie(a3, a1, x1, a1, a3, y1, g, 90, pe)
        KuoHao_DrawPie(a3, a2, a3, y2, x1, a2, g, 90, pe)
        KuoHao_DrawPie(a4, a1, a4, y1, x2, a1, g, 90, pe)
        KuoHao_DrawPie(a4, a2, x2, a2, a4, y2, g, 90, pe)

        ' Straight edges run only between the arc end points.
        g.DrawLine(pe, a3, y1, a4, y1)
        g.DrawLine(pe, a3, y2, a4, y2)
        g.DrawLine(pe, x1, a1, x1, a2)
        g.DrawLine(pe, x2, a1, x2, a2)

    End Sub

    ''' <summary>
    ''' Filled counterpart of DrawDJSBX with the same size rules, except that a degenerate box draws
    ''' nothing.
    ''' </summary>
    Public Sub FillDJSBX(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByRef r As Integer, ByRef g As Drawing.Graphics, ByRef br As Drawing.Brush)
        ''''''''如果为直线或者点，那么直接退出
        If x1 = x2 Or y1 = y2 Then


            Return
        End If

        If Math.Abs(x1 - x2) < r + r Then
            ''''''''填矩形，单了
            g.FillRectangle(br, Math.Min(x1, x2), Math.Min(y1, y2), Math.Abs(x2 - x1), Math.Abs(y2 - y1))
            Return
        End If

        If Math.Abs(y1 - y2) < r + r Then
            g.FillRectangle(br, Math.Min(x1, x2), Math.Min(y1, y2), Math.Abs(x2 - x1), Math.Abs(y2 - y1))
            Return
        End If


        Dim i As Integer
        Dim x3 As Integer, x4 As Integer, y3 As Integer, y4 As Integer
        If x1 > x2 Then
            i = x1 : x1 = x2 : x2 = i
        End If
        If y1 > y2 Then
            i = y1 : y1 = y2 : y2 = i
        End If

        x3 = x1 + r : x4 = x2 - r
        y3 = y1 + r : y4 = y2 - r

        ' The fill is a full-height central band between the corner centres, two side strips r
        ' wide, and four quarter-circle pies in 2r boxes at the corners.
        g.FillRectangle(br, x3, y1, x4 - x3, y2 - y1)
        g.FillRectangle(br, x1, y3, r, y4 - y3)
        g.FillRectangle(br, x4, y3, r, y4 - y3)

        i = r + r
        g.FillPie(br, x1, y1, i, i, 180, 90)
        ' The bottom-left box starts at y4 - r, which is y2 - 2r, so the pie from 90 to 180
        ' degrees ends flush with the bottom edge.
        g.FillPie(br, x1, y4 - r, i, i, 90, 90)
        g.FillPie(br, x4 - r, y1, i, i, -90, 90)
        g.FillPie(br, x4 - r, y4 - r, i, i, 0, 90)

    End Sub


    ''' <summary>
    ''' Draws two arrowhead strokes at (x2, y2), each Arrow_Length long, whose dot product with the
    ''' shaft vector toward (x1, y1) equals dt, and optionally the shaft itself.
    ''' </summary>
    Public Function Draw_Arrow(ByRef g As Drawing.Graphics, ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, _
                       ByRef Arrow_Length As Integer, ByRef Arrow_Angle As Double, ByRef pe As Drawing.Pen, ByVal isDrawLine As Boolean) As Boolean
        Dim dx As Double = CDbl(x1 - x2)
        Dim dy As Double = CDbl(y1 - y2)
        Dim ds As Double = dx * dx + dy * dy
        ' Points less than one pixel apart have no usable direction.
        If ds < 1 Then Return False
        ds = Math.Sqrt(ds)

        ' dt is the required dot product of each stroke with the shaft vector: ds * Arrow_Length *
        ' math_cos(Arrow_Angle).
        Dim dt As Double = math_cos(Arrow_Angle) * ds * CDbl(Arrow_Length)
        Dim tx As Double, K1 As Double, k2 As Double, K3 As Double, x3 As Integer, y3 As Integer
        ' With a vertical shaft the stroke's y offset is dt / dy and its x offset is plus or minus
        ' the rest of the length: from (0, 10) to (0, 0) with length 5 and math_cos giving 0.8,
        ' the strokes end at (3, 4) and (-3, 4).
        If dx = 0 Then
            ds = dt / dy
            tx = ds + y2
            y3 = CInt(tx)
            dt = (Arrow_Length - ds) * (Arrow_Length + ds)
            ' When the y offset already exceeds the stroke length no point fits, so one stroke
            ' straight along the axis is drawn.
            If dt < 0 Then
                x3 = x2
                g.DrawLine(pe, x3, y3, x2, y2)
            Else
                dt = Math.Sqrt(dt)
                x3 = CInt(x2 + dt)
                g.DrawLine(pe, x3, y3, x2, y2)
                x3 = CInt(x2 - dt)
                g.DrawLine(pe, x3, y3, x2, y2)
            End If

        Else
            ' Otherwise the x offset is dt - dy * w after dividing by dx, and substituting into u
            ' squared + w squared = length squared gives (dy squared + 1) w squared - 2 dt dy w +
            ' dt squared - length squared = 0, solved for w below.
            dt /= dx
            dy /= dx
            K1 = dy * dy + 1
            k2 = -2 * dt * dy
            K3 = (dt - Arrow_Length) * (dt + Arrow_Length)

            ' K1 is doubled to 2a, so (K1 + K1) is 4a in the discriminant and the roots are (-k2
            ' plus or minus ds) / K1.
            K1 += K1
            ds = k2 * k2 - (K1 + K1) * K3
            ' A negative discriminant is clamped to zero, making both strokes the same line
            ' instead of failing.
            If ds <= 0 Then
                ds = 0
            Else
                ds = Math.Sqrt(ds)
            End If
            tx = (-k2 + ds) / K1 + y2
            x3 = CInt(dt - dy * (tx - y2) + x2)
            y3 = CInt(tx)
            g.DrawLine(pe, x3, y3, x2, y2)

            tx = (-k2 - ds) / K1 + y2
            x3 = CInt(dt - dy * (tx - y2) + x2)
            y3 = CInt(tx)
            g.DrawLine(pe, x3, y3, x2, y2)
        End If

        ' The shaft is optional so callers can add just a head to a line they have already drawn.
        If isDrawLine Then
            g.DrawLine(pe, x1, y1, x2, y2)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds a star of n points: tips on the circle through (x0, y0) around (cx, cy) and inner
    ''' vertices at ratio times that radius, alternating every Pi / n radians.
    ''' </summary>
    Public Function Draw_Star(ByRef g As Drawing.Graphics, ByRef br As Drawing.SolidBrush, ByRef pe As Drawing.Pen, ByRef isFill As Boolean, ByRef cx As Integer, ByRef cy As Integer, ByRef x0 As Integer, ByRef y0 As Integer, ByVal n As Integer, ByVal ratio As Double) As Boolean
        If n < 3 Or ratio < 0 Then Return False
        ' Large n is capped at 720 tips, that is 1440 vertices.
        If n > 720 Then n = 720
        Dim r1 As Double = Math.Sqrt(Math.Pow(CDbl(cx - x0), 2) + Math.Pow(CDbl(cy - y0), 2))
        Dim r2 As Double = r1 * ratio
        Dim angle As Double = Math.PI / CDbl(n)
        Dim t As Double = Math.Atan2(CDbl(y0 - cy), CDbl(x0 - cx))
        Dim pp(0) As Point
        ReDim pp(n + n - 1)
        Dim i As Integer
        Dim j As Integer = 0
        For i = 1 To n
            ' The first tip reuses (x0, y0) exactly instead of a rounded recomputation; for n = 5
            ' the tips are 72 degrees apart with inner vertices halfway between.
            If i = 1 Then
                pp(0).X = x0
                pp(0).Y = y0
            Else
                pp(j).X = CInt(r1 * math_cos(t) + cx)
                pp(j).Y = CInt(r1 * math_sin(t) + cy)
            End If
            t += angle
            j += 1
            pp(j).X = CInt(r2 * math_cos(t) + cx)
            pp(j).Y = CInt(r2 * math_sin(t) + cy)
            t += angle
            j += 1
        Next
        If isFill Then
            g.FillPolygon(br, pp)
        Else
            g.DrawPolygon(pe, pp)
        End If
        Return True

    End Function

    ''' <summary>
    ''' Places n vertices on the circle of radius r about (x, y), starting from the direction set by
    ''' angle, and either fills or outlines the polygon.
    ''' </summary>
    Public Sub DrawNRegularPolygon(ByVal n As Integer, ByVal x As Integer, ByVal y As Integer, ByVal r As Integer, ByVal angle As Double, ByVal isFill As Boolean, ByRef g As Drawing.Graphics, ByRef pen_ As Drawing.Pen, ByRef br_ As Drawing.Brush)
        ' n is capped at 999 vertices.
        If n > 999 Then n = 999
        Dim da As Double = 2.0 * Math.PI / CDbl(n)
        Dim am As Double = math_sin(da), am2 As Double = math_cos(da)
        Dim cx As Double = math_sin(angle), cy As Double = math_cos(angle), t1 As Double, t2 As Double
        Dim pp(n - 1) As Drawing.Point

        For i As Integer = 0 To n - 1
            pp(i).X = CInt(x + r * cx)
            pp(i).Y = CInt(y + r * cy)
            t1 = cx
            t2 = cy
            ' Each step rotates the unit vector (cx, cy) by da with the fixed values am and am2
            ' instead of recomputing trig per vertex, so rounding error builds up slowly around
            ' the polygon.
            cx = am * t2 + am2 * t1
            cy = am2 * t2 - am * t1
        Next
        If isFill Then
            g.FillPolygon(br_, pp)
        Else
            g.DrawPolygon(pen_, pp)
        End If

    End Sub


    ''' <summary>
    ''' Sends x and y data to the optimizer behind ptr: a Matrix is passed as its first element plus
    ''' the row count m and a column count from K1.Length \ m, and a missing Matrix falls back to
    ''' the matching ClassData2d handle.
    ''' </summary>
    Public Sub NetSetData(ByRef ptr As NetOptimizer_c, ByRef px As Matrix, ByRef py As Matrix, ByRef bx As ClassData2d, ByRef by As ClassData2d, ByVal isTrain As Boolean)
        If Not (px Is Nothing) Then
            If Not (py Is Nothing) Then
                If (isTrain) Then
                    ' With both matrices present a single call sends both; py's column count is
                    ' divided by px.m, so py must have the same row count as px.
                    api_SetTrainData(ptr.ptr, px.K1(0, 0), py.K1(0, 0), px.m, px.K1.Length \ px.m, py.K1.Length \ px.m)
                Else
                    api_SetTestData(ptr.ptr, px.K1(0, 0), py.K1(0, 0), px.m, px.K1.Length \ px.m, py.K1.Length \ px.m)
                End If
            Else
                If (isTrain) Then
                    ' Mixed or handle-only inputs clear the target set first and then send x and y
                    ' separately; in those calls the first Boolean is True for the x side and
                    ' False for the y side, and the last one repeats isTrain.
                    api_ClearData(ptr.ptr, True)
                    api_OptSetData2(ptr.ptr, px.K1(0, 0), px.m, px.K1.Length \ px.m, True, True)
                    api_OptSetData(ptr.ptr, by.ptr, False, True)
                Else
                    api_ClearData(ptr.ptr, False)
                    api_OptSetData2(ptr.ptr, px.K1(0, 0), px.m, px.K1.Length \ px.m, True, False)
                    api_OptSetData(ptr.ptr, by.ptr, False, False)
                End If
            End If
        Else
            If Not (py Is Nothing) Then
                If (isTrain) Then
                    api_ClearData(ptr.ptr, True)
                    api_OptSetData(ptr.ptr, bx.ptr, True, True)
                    api_OptSetData2(ptr.ptr, py.K1(0, 0), py.m, py.K1.Length \ py.m, False, True)
                Else
                    api_ClearData(ptr.ptr, False)
                    api_OptSetData(ptr.ptr, bx.ptr, True, False)
                    api_OptSetData2(ptr.ptr, py.K1(0, 0), py.m, py.K1.Length \ py.m, False, False)
                End If
            Else
                If (isTrain) Then
                    api_ClearData(ptr.ptr, True)
                    api_OptSetData(ptr.ptr, bx.ptr, True, True)
                    api_OptSetData(ptr.ptr, by.ptr, False, True)
                Else
                    api_ClearData(ptr.ptr, False)
                    api_OptSetData(ptr.ptr, bx.ptr, True, False)
                    api_OptSetData(ptr.ptr, by.ptr, False, False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies column j into a new array with one entry per row of k; j outside the column range
    ''' throws.
    ''' </summary>
    Public Function MatrixCol(ByRef k(,) As Double, ByVal j As Integer) As Double()
        Dim M As Integer = k.GetLength(0) - 1
        Dim p(M) As Double
        For i As Integer = 0 To M
            p(i) = k(i, j)
        Next
        Return p
    End Function


End Module
