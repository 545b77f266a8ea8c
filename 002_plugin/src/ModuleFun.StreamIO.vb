' Holds numeric helpers for signal processing and the binary stream format used to save and load
' workspace variables. The numeric part supplies fixed filter tables, fits and removes or restores
' a straight-line trend, applies a centred template whose window narrows at the edges, and finds
' medians by partial partitioning of an index array. In the stream part, writers and their
' matching readers use BitConverter for scalars, and put a 4-byte length in front of arrays and
' strings. Counted readers call EnsureAvailable before allocating, so a bad count throws
' InvalidDataException rather than allocating a huge array. SaveDataToStream writes a header, a
' symbol block, then a tag byte, name and payload per variable; the ReadXxxForStream readers and
' ReadObj expect the tag already consumed and read the name first.
Imports System.IO

Partial Public Module ModuleFun
    ''' <summary>
    ''' Returns a 12-row table with one row per filter tap and four columns. Column 2 is column 0 in
    ''' reverse row order, column 3 is column 0 with the sign flipped on odd rows, and column 1 is
    ''' column 2 with the sign flipped on even rows.
    ''' </summary>
    Private Function Wavelet_FilterFun_Sym6() As Double(,)
        Dim wv As Double(,) = {
        {0.015404109327027, 0.007800708325034, -0.007800708325034, 0.015404109327027},
        {0.003490712084217, 0.001767711864243, 0.001767711864243, -0.003490712084217},
        {-0.117990111148191, -0.044724901770666, 0.044724901770666, -0.117990111148191},
        {-0.048311742585633, -0.021060292512301, -0.021060292512301, 0.048311742585633},
        {0.491055941926747, 0.072637522786463, -0.072637522786463, 0.491055941926747},
        {0.787641141030194, 0.337929421727622, 0.337929421727622, -0.787641141030194},
        {0.337929421727622, -0.787641141030194, 0.787641141030194, 0.337929421727622},
        {-0.072637522786463, 0.491055941926747, 0.491055941926747, 0.072637522786463},
        {-0.021060292512301, 0.048311742585633, -0.048311742585633, -0.021060292512301},
        {0.044724901770666, -0.117990111148191, -0.117990111148191, -0.044724901770666},
        {0.001767711864243, -0.003490712084217, 0.003490712084217, 0.001767711864243},
        {-0.007800708325034, 0.015404109327027, 0.015404109327027, 0.007800708325034}
    }
        Return wv
    End Function
    ''' <summary>
    ''' Same four-column layout and column relations as the Sym6 table, with six taps.
    ''' </summary>
    Private Function Wavelet_FilterFun_Coif1() As Double(,)
        Dim wv As Double(,) = {
            {-0.015655728135465, 0.072732619512854, -0.072732619512854, -0.015655728135465},
            {-0.072732619512854, 0.337897662457809, 0.337897662457809, 0.072732619512854},
            {0.384864846864203, -0.852572020212255, 0.852572020212255, 0.384864846864203},
            {0.852572020212255, 0.384864846864203, 0.384864846864203, -0.852572020212255},
            {0.337897662457809, 0.072732619512854, -0.072732619512854, 0.337897662457809},
            {-0.072732619512854, -0.015655728135465, -0.015655728135465, 0.072732619512854}
        }
        Return wv
    End Function

    ''' <summary>
    ''' Twelve-tap table in the same four-column layout, with the same relations between columns.
    ''' </summary>
    Private Function Wavelet_FilterFun_Coif2() As Double(,)
        Dim wv(,) = {
            {-0.000720549445365, -0.016387336463522, 0.016387336463522, -0.000720549445365},
            {-0.001823208870703, -0.041464936781759, -0.041464936781759, 0.001823208870703},
            {0.005611434819394, 0.067372554721963, -0.067372554721963, 0.005611434819394},
            {0.023680171946334, 0.386110066821162, 0.386110066821162, -0.023680171946334},
            {-0.059434418646457, -0.812723635445542, 0.812723635445542, -0.059434418646457},
            {-0.076488599078306, 0.417005184421693, 0.417005184421693, 0.076488599078306},
            {0.417005184421693, 0.076488599078306, -0.076488599078306, 0.417005184421693},
            {0.812723635445542, -0.059434418646457, -0.059434418646457, -0.812723635445542},
            {0.386110066821162, -0.023680171946334, 0.023680171946334, 0.386110066821162},
            {-0.067372554721963, 0.005611434819394, 0.005611434819394, 0.067372554721963},
            {-0.041464936781759, 0.001823208870703, -0.001823208870703, -0.041464936781759},
            {0.016387336463522, -0.000720549445365, -0.000720549445365, -0.016387336463522}
        }
        Return wv
    End Function

    '*************************************************************
    '** @brief	去趋势项
    '** @param	原始信号
    '** @par Remaks:滤波后趋势项
    '** @return	系数
    '** @date	2010-05-11
    '** @version v1.0


    Public Sub Wavelet_RemoveTrend(ByRef x() As Double, ByRef y() As Double, ByRef a As Double, ByRef b As Double)


        ' Fits x(i) ≈ a + b·i by least squares over i = 0..n−1 using only the two sums, returns a
        ' and b through the ByRef parameters and writes the residuals to y. Example: x = {1, 3, 5}
        ' gives sum_x = 9, sum_ix = 13, a = (90 − 78)/12 = 1, b = (156 − 108)/24 = 2 and y = {0,
        ' 0, 0}.
        Dim sum_x As Double = 0.0
        Dim sum_ix As Double = 0.0
        Dim n As Integer = x.Length
        Dim i As Integer

        For i = 0 To n - 1
            sum_x += x(i)
            sum_ix += i * x(i)
        Next
        ' Working in Double keeps nn³ from overflowing Integer; b is only defined for n ≥ 2, since
        ' nn³ − nn is zero at n = 1.
        Dim nn As Double = n
        a = (2 * sum_x * (2 * nn - 1) - 6 * sum_ix) / ((nn * nn) + nn)
        b = (12 * sum_ix - 6 * sum_x * (nn - 1)) / ((nn * nn * nn) - nn)


        ' y is reallocated only when too short; being ByRef, the caller receives the new array,
        ' and a longer y keeps its extra tail entries untouched.
        If y.Length < x.Length Then
            ReDim y(n - 1)
        End If
        For i = 0 To n - 1
            y(i) = x(i) - (a + b * i)
        Next

    End Sub

    '*************************************************************
    '** @brief	加入趋势项
    '** @details 这个函数是对时间序列加入趋势项
    '** @param	原始信号
    '** @date	2016-09-21
    '** @version v1.0

    Public Sub Wavelet_AddTrend(ByRef x() As Double, ByRef y() As Double, ByRef a As Double, ByRef b As Double)
        ' Inverse of Wavelet_RemoveTrend: adding a + b·i back to each sample restores the original
        ' series from that method's residuals and coefficients. y is reallocated to x's length
        ' whenever the lengths differ.
        Dim i As Integer
        Dim n As Integer = x.Length - 1
        If (y.Length <> x.Length) Then ReDim y(n)
        For i = 0 To n
            y(i) = x(i) + a + b * i
        Next
    End Sub

    ''' <summary>
    ''' Each output sample is the weighted sum of the input samples under templet centred on it.
    ''' Near either end the window is narrowed symmetrically so it stays centred on irow, and only
    ''' the matching middle part of templet is used, starting at index ll. outData is written by
    ''' index, so it must already hold inputData.Length entries; templet is expected to have odd
    ''' length 2·tmpnn + 1.
    ''' </summary>
    Public Sub Wavelet_NoisDataMean(ByRef inputData() As Double, ByRef templet() As Double, ByRef outData() As Double)
        Dim nn As Integer = inputData.Length - 1
        Dim tmpnn As Integer = (templet.Length - 1) / 2
        Dim l, r, ll As Integer
        For irow = 0 To nn
            l = irow - tmpnn
            r = irow + tmpnn
            ll = 0
            ' Left edge: the half-width becomes irow, giving window 0..2·irow and templet start
            ' tmpnn − irow. Example with 10 samples and a 5-point template (tmpnn = 2): irow = 1
            ' uses inputData(0..2) with templet(1..3).
            If l < 0 Then
                l = 0
                ' When the template overhangs both ends, the nearer end sets the half-width; if
                ' irow lies past the middle, control jumps to the right-edge branch.
                If r > nn Then
                    r = nn
                    If irow + irow > r + l Then
                        GoTo lab
                    End If
                End If
                r = irow + irow - l
                ll = tmpnn - irow + l
            ElseIf r > nn Then
' Right edge: the half-width becomes nn − irow. With nn = 9 and tmpnn = 2, irow = 8 gives l = 7, r
' = 9 and templet(1..3).
lab:
                r = nn
                l = irow + irow - nn
                ll = tmpnn - nn + irow
            End If
            Dim vt As Double = 0
            For k = l To r
                vt += inputData(k) * templet(ll)
                ll += 1
            Next
            outData(irow) = vt
        Next
    End Sub
    ''' <summary>
    ''' calMedian passes elements of its index array here, so the permutation is changed in place.
    ''' </summary>
    Private Sub swap(ByRef i As Integer, ByRef j As Integer)
        Dim k As Integer = i
        i = j
        j = k
    End Sub
    '*************************************************************
    '** @brief	递归计算数组中第k最值
    '** @param	vector数据
    '** @par Remaks:中值
    '** @return	系数
    '** @date	2010-05-11
    '** @version v1.0

    Private Function calMedian(ByRef vecData() As Double, ByRef index() As Integer, ByVal beginIndex As Integer,
                               ByVal endIndex As Integer, ByRef n2 As Integer, ByRef n As Integer) As Double
        ' Quickselect over the index permutation, so vecData itself is never reordered. Each call
        ' partitions index(beginIndex..endIndex) around the value at beginIndex, collecting
        ' smaller values up to position i, then moves the pivot to i, so everything left of i is
        ' smaller. Recursion follows the side holding rank n2 = n \ 2 until a pivot lands there.
        Dim i, j As Integer
        Dim v As Double

        i = beginIndex
        v = vecData(index(beginIndex))

        For j = beginIndex + 1 To endIndex
            If vecData(index(j)) < v Then
                i += 1
                swap(index(i), index(j))
            End If
        Next
        swap(index(beginIndex), index(i))
        If i < n2 Then
            Return calMedian(vecData, index, i + 1, endIndex, n2, n)
        ElseIf i > n2 Then
            Return calMedian(vecData, index, beginIndex, i - 1, n2, n)
        Else
            ' For odd n, rank n2 is the median. Even-n example: {4, 1, 3, 2} settles with values
            ' 1, 2, 3 at positions 0..2 and i = 2, giving (3 + 2) / 2 = 2.5.
            If i = 0 Or n Mod 2 = 1 Then
                Return vecData(index(i))
            Else
                ' Entries before position i are unsorted, so take their largest as rank n2 - 1.
                Dim mx As Double = vecData(index(0))
                For j = 1 To i - 1
                    If vecData(index(j)) > mx Then mx = vecData(index(j))
                Next
                Return (vecData(index(i)) + mx) / 2
            End If
        End If
    End Function
    '*************************************************************
    '** @brief	计算中值
    '** @param	vector数据
    '** @par Remaks: 中值
    '** @return	系数
    '** @date	2010-05-11
    '** @version v1.0

    Public Function calMedian(ByRef vecData() As Double) As Double
        ' Needs at least one element. n = 1 and n = 2 are answered directly; larger arrays get the
        ' identity permutation 0..n−1 for the partitioning overload.
        Dim index(0) As Integer
        Dim n As Integer = vecData.Length
        Dim n2 As Integer = n \ 2
        If n = 1 Then
            Return vecData(0)
        ElseIf n = 2 Then
            Return (vecData(0) + vecData(1)) / 2
        Else
            ReDim index(n - 1)
            For i As Integer = 0 To n - 1
                index(i) = i
            Next
            Return calMedian(vecData, index, 0, n - 1, n2, n)
        End If
    End Function
    ''' <summary>
    ''' Returns "" when old lacks the scheme prefix. Otherwise the 10-character prefix is removed,
    ''' the rest is Base64-decoded and turned into text with the named encoding, and two characters
    ''' are trimmed from each end, so 7 decoded characters keep the middle 3. Decoded text shorter
    ''' than 5 characters, or an unknown encoding name, yields "". Invalid Base64 throws
    ''' FormatException to the caller, because FromBase64String runs before the Try.
    ''' </summary>
    Public Function ThunderLinkToDownLink(ByVal old As String, ByVal encodingType As String) As String
        Dim result As String = ""
        If old.StartsWith("thunder://") Then
            result = old.Substring(10)
            Dim textAsBytes() As Byte = System.Convert.FromBase64String(result)
            Try
                result = System.Text.Encoding.GetEncoding(encodingType).GetString(textAsBytes)
                If result.Length < 5 Then Return ""
                result = result.Substring(2, result.Length - 4)
            Catch
                Return ""
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Members are written to files as a byte tag, so their values are part of the file format.
    ''' Implicit members continue from the previous one: Matrix=0, Sym=1, Obj=2, UnkownType=3,
    ''' MathString=4, List=7, Data2D=8, then SVM through ByOptFunForVibration take 9 to 14.
    ''' </summary>
    ''' <summary>Record tags of the variable files (SaveDataToStream): matrix, symbol, object, complex number.</summary>
    Public Enum VariableType As Byte
        Data_Matrix = 0
        Data_ClassSym = 1
        Data_ClassObj = 2
        ''' <summary>
        ''' 255 keeps the complex-number tag apart from the ObjectValueType numbers that
        ''' SaveDataToStream writes into the same tag byte.
        ''' </summary>
        Data_Plural = 255
    End Enum

    ''' <summary>
    ''' Values double as record tags read by ReadObj and written by SaveDataToStream, so renumbering
    ''' changes how saved files decode. A member added before Data_ClassByOptFunForVibration without
    ''' an explicit value shifts every member after it.
    ''' </summary>
    Enum ObjectValueType 'Mathtype
        Data_Matrix
        Data_ClassSym
        Data_ClassObj
        Data_UnkownType
        Data_ClassList = 7
        Data_ClassMathString = 4
        Data_ClassData2D = 8
        Data_ClassSVM
        Data_ClassNetAction
        Data_ClassCARTTree
        Data_ClassByPiecewisePoly
        Data_ClassPDF
        Data_ClassByOptFunForVibration
    End Enum


    ''' <summary>
    ''' Expects the tag byte already read and passed as objType. Reads the name, builds the object
    ''' class for that tag and lets it read its own payload through late-bound ReadData. Tags 3, 5
    ''' and 6 appear as Data_ClassSym plus an offset. An unrecognised tag returns False after the
    ''' name is consumed, leaving the stream at the payload. With no declared return type the result
    ''' is a boxed Boolean.
    ''' </summary>
    Private Function ReadObj(ByRef fr As FileStream, ByRef obj As ClassObj, objType As Byte)
        obj.Name = ReadString(fr)
        Select Case objType
            Case ObjectValueType.Data_ClassSym + 2
                obj.Value = New ClassWavelet1D
                obj.Value.ReadData(fr)
            Case ObjectValueType.Data_ClassSym + 4
                obj.Value = New Class_kdTree
                obj.Value.ReadData(fr)
            Case ObjectValueType.Data_ClassSym + 5
                obj.Value = New NetWork_c
                obj.Value.ReadData(fr)
            Case ObjectValueType.Data_ClassList
                obj.Value = New List(Of Double())
                ReadList1D(fr, obj.Value)
            Case ObjectValueType.Data_ClassData2D
                obj.Value = New ClassData2d
                obj.Value.ReadData(fr)
            Case ObjectValueType.Data_ClassSVM
                obj.Value = New SVMModule.ClassSVM_c
                obj.Value.ReadData(fr)
            Case ObjectValueType.Data_ClassNetAction
                obj.Value = New NetSetAction_c
                obj.Value.ReadData(fr)
                action_NetAction_Check(obj.Value.GetPtr)
            Case ObjectValueType.Data_ClassCARTTree
                obj.Value = New CARTTree
                obj.Value.ReadData(fr)
            Case ObjectValueType.Data_ClassByPiecewisePoly
                obj.Value = New ClassByPiecewisePoly
                obj.Value.ReadData(fr)
            Case ObjectValueType.Data_ClassPDF
                obj.Value = New ClassPDFFun
                obj.Value.ReadData(fr)
            Case ObjectValueType.Data_ClassByOptFunForVibration
                obj.Value = New ClassByOptFunForVibration
                obj.Value.ReadData(fr)
            Case Else
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Writes only the payload through the value's own WriteData; SaveDataToStream writes tag and
    ''' name first, the order ReadObj reads them back.
    ''' </summary>
    Private Function WriteObj(ByRef fw As FileStream, ByRef obj As ClassObj, objType As Byte)
        obj.Value.WriteData(fw)
        Return True
    End Function

    '**************************************************************
    Public Function ReadSymMatrixForStream(ByRef fr As FileStream, ByRef ret As ClassObj) As Object
        ' Reads the name, then one integer ID handed to InitByID. The matching writer stores only
        ' that ID, because SaveDataToStream writes the name.
        Dim s As New ClassSymMatrix

        ret.Name = ReadString(fr)
        s.InitByID(ReadInteger(fr))

        ret.Value = s
        Return True
    End Function
    Public Sub WriteSymMatrixForStream(ByRef fw As FileStream, ByRef ret As ClassObj)
        Dim InID As Integer
        InID = CType(ret.Value, ClassSymMatrix).GetID
        WriteInteger(InID, fw)
    End Sub
    '读取矩阵，文本文件格式相同,返回矩阵集合的下标
    Public Function ReadMatrixForStream(ByRef fr As FileStream, ByRef obj As Matrix) As Boolean
        ' Creates the Matrix when none is given, then reads the name and the 2D block; m is taken
        ' from the row count of the loaded array.
        If obj Is Nothing Then
            obj = New Matrix
        End If

        obj.Name = ReadString(fr)
        obj.K1 = Read2D_Double(fr)
        obj.m = obj.K1.GetLength(0)
        Return True
    End Function
    ''' <summary>
    ''' Writes upper bounds rather than sizes (rows − 1, columns − 1), followed by the elements row
    ''' by row: a 2 × 3 array writes 1, 2 and then six doubles. The column count comes from Length \
    ''' rows, so d needs at least one row.
    ''' </summary>
    Public Sub Write2D_Double(ByRef d(,) As Double, ByRef fw As FileStream)
        Dim t() As Byte = New Byte(7) {}
        Dim tInt(3) As Byte
        Dim m As Integer = d.GetLength(0)
        Dim n As Integer = d.Length \ m
        m -= 1
        n -= 1
        tInt = BitConverter.GetBytes(m)
        fw.Write(tInt, 0, 4)
        tInt = BitConverter.GetBytes(n)
        fw.Write(tInt, 0, 4)

        For i As Integer = 0 To m
            For j = 0 To n
                t = BitConverter.GetBytes(d(i, j))
                fw.Write(t, 0, 8)
            Next
        Next
    End Sub
    Public Function Read2D_Double(ByRef fr As FileStream) As Double(,)
        Dim t() As Byte = New Byte(7) {}
        Dim tInt(3) As Byte
        fr.Read(tInt, 0, 4)
        Dim m As Integer = BitConverter.ToInt32(tInt, 0)
        Dim n As Integer
        fr.Read(tInt, 0, 4)
        n = BitConverter.ToInt32(tInt, 0)
        ' A bound of −1 means an empty dimension; anything lower is rejected. Sizes are widened to
        ' Long before multiplying, so the availability check cannot overflow.
        If m < -1 OrElse n < -1 Then Throw New InvalidDataException()
        EnsureAvailable(fr, (CLng(m) + 1) * (CLng(n) + 1), 8)
        Dim dr As Double(,) = New Double(0, 0) {}
        ReDim dr(m, n)
        For i As Integer = 0 To m
            For j = 0 To n
                fr.Read(t, 0, 8)
                dr(i, j) = BitConverter.ToDouble(t, 0)
            Next
        Next
        Return dr
    End Function


    ''' <summary>
    ''' Unlike Write2D_Double this stores the element count, not the upper bound; WriteDouble1D
    ''' produces the same bytes.
    ''' </summary>
    Public Sub Write1D_Double(ByRef d() As Double, ByRef fw As FileStream)
        Dim t() As Byte = New Byte(7) {}
        Dim tInt(3) As Byte
        tInt = BitConverter.GetBytes(d.Length)
        fw.Write(tInt, 0, 4)
        For Each i As Double In d
            t = BitConverter.GetBytes(i)
            fw.Write(t, 0, 8)
        Next
    End Sub
    Public Sub Write1D_Boolean(ByRef d() As Boolean, ByRef fw As FileStream)
        Dim tInt(3) As Byte
        tInt = BitConverter.GetBytes(d.Length)
        fw.Write(tInt, 0, 4)
        For Each i As Boolean In d
            If i Then
                fw.WriteByte(1)
            Else
                fw.WriteByte(0)
            End If
        Next
    End Sub
    Public Sub Read1D_Boolean(ByRef d() As Boolean, ByRef fr As FileStream)
        Dim tInt(3) As Byte
        fr.Read(tInt, 0, 4)
        ' Each stored byte becomes True when non-zero.
        Dim n = BitConverter.ToInt32(tInt, 0) - 1
        EnsureAvailable(fr, CLng(n) + 1, 1)
        ReDim d(n)
        For i As Integer = 0 To n
            d(i) = fr.ReadByte()
        Next
    End Sub

    Public Function Read1D_Double(ByRef fr As FileStream) As Double()
        Dim t() As Byte = New Byte(7) {}
        Dim tInt(3) As Byte
        fr.Read(tInt, 0, 4)
        ' m is the upper bound: a stored count of 0 gives m = −1 and an empty array, and a
        ' negative count fails the availability check.
        Dim m As Integer = BitConverter.ToInt32(tInt, 0) - 1
        EnsureAvailable(fr, CLng(m) + 1, 8)
        Dim dc(0) As Double
        ReDim dc(m)
        For j = 0 To m
            fr.Read(t, 0, 8)
            dc(j) = BitConverter.ToDouble(t, 0)
        Next
        Return dc
    End Function
    ''' <summary>
    ''' Fills an existing array without resizing or checking the count, so d must already hold at
    ''' least the stored number of elements.
    ''' </summary>
    Public Sub Read1D_Double(ByRef fr As FileStream, ByRef d() As Double)
        Dim t() As Byte = New Byte(7) {}
        Dim tInt(3) As Byte
        fr.Read(tInt, 0, 4)
        Dim m As Integer = BitConverter.ToInt32(tInt, 0) - 1
        For j = 0 To m
            fr.Read(t, 0, 8)
            d(j) = BitConverter.ToDouble(t, 0)
        Next
    End Sub
    Public Sub Write1D_Integer(ByRef d() As Integer, ByRef fw As FileStream)
        Dim tInt(3) As Byte
        tInt = BitConverter.GetBytes(d.Length)
        fw.Write(tInt, 0, 4)
        For Each i As Integer In d
            tInt = BitConverter.GetBytes(i)
            fw.Write(tInt, 0, 4)
        Next
    End Sub
    Public Function Read1D_Integer(ByRef fr As FileStream) As Integer()
        Dim tInt(3) As Byte

        fr.Read(tInt, 0, 4)
        Dim m As Integer = BitConverter.ToInt32(tInt, 0) - 1
        ' Same count handling as Read1D_Double, with 4-byte elements.
        EnsureAvailable(fr, CLng(m) + 1, 4)
        Dim dc(0) As Integer
        ReDim dc(m)
        For j = 0 To m
            fr.Read(tInt, 0, 4)
            dc(j) = BitConverter.ToInt32(tInt, 0)
        Next
        Return dc
    End Function
    Public Sub WriteBoolean(ByVal v As Boolean, ByRef fw As FileStream)
        If v Then
            fw.WriteByte(1)
        Else
            fw.WriteByte(0)
        End If
    End Sub
    Public Function ReadBoolean(ByRef fr As FileStream) As Boolean
        ' Any non-zero byte reads as True, including the −1 that ReadByte returns at end of
        ' stream.
        If fr.ReadByte <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Length-prefixed UTF-8 where the prefix counts bytes, not characters, so "é" writes 2 and
    ''' then two bytes. Nothing compares equal to "" in VB and is also written as a bare zero
    ''' length, which ReadString returns as "".
    ''' </summary>
    Public Sub WriteString(ByVal s As String, ByRef fw As FileStream)
        Dim tInt(3) As Byte
        Dim tByte(0) As Byte
        If s = "" Then
            tInt = BitConverter.GetBytes(0)
            fw.Write(tInt, 0, 4)
            Return
        End If
        tByte = Text.Encoding.UTF8.GetBytes(s)

        tInt = BitConverter.GetBytes(tByte.Length)
        fw.Write(tInt, 0, 4)
        fw.Write(tByte, 0, tByte.Length)
    End Sub
    Public Sub WriteColor(ByRef c As Color, ByRef fw As FileStream)
        fw.WriteByte(c.R)
        fw.WriteByte(c.G)
        fw.WriteByte(c.B)
        fw.WriteByte(c.A)
    End Sub
    Public Function ReadColor(ByRef fr As FileStream) As Color
        ' Reads in the R, G, B, A order that WriteColor uses; FromArgb takes alpha first, so the
        ' fourth byte is the first argument. A read past the end returns −1, which CByte rejects
        ' with an OverflowException.
        Dim r As Byte = CByte(fr.ReadByte)
        Dim g As Byte = CByte(fr.ReadByte)
        Dim b As Byte = CByte(fr.ReadByte)
        Return System.Drawing.Color.FromArgb(CByte(fr.ReadByte), r, g, b)
    End Function

    Public Function ReadString(ByRef fr As FileStream) As String
        Dim tInt(3) As Byte
        Dim tByte(0) As Byte
        fr.Read(tInt, 0, 4)
        Dim n As Integer = BitConverter.ToInt32(tInt, 0)
        If n = 0 Then Return ""
        ' Checks that n bytes remain before allocating; a negative length throws
        ' InvalidDataException.
        EnsureAvailable(fr, n, 1)
        ReDim tByte(n - 1)
        fr.Read(tByte, 0, n)
        Return Text.Encoding.UTF8.GetString(tByte)
    End Function

    Public Sub WriteInteger(ByVal n As Integer, ByRef fw As FileStream)
        Dim tInt() As Byte = New Byte(3) {}
        tInt = BitConverter.GetBytes(n)
        fw.Write(tInt, 0, 4)
    End Sub
    Public Function ReadInteger(ByRef fr As FileStream) As Integer
        Dim tInt() As Byte = New Byte(3) {}
        fr.Read(tInt, 0, 4)
        Return BitConverter.ToInt32(tInt, 0)
    End Function
    ''' <summary>
    ''' Count elements of elementSize bytes must fit in the bytes left. Dividing the remainder,
    ''' rather than multiplying count, avoids overflow: 20 bytes left with elementSize 8 allows 2
    ''' elements, so count 3 throws. For variable-size items, callers pass the 4-byte length prefix
    ''' as a minimum element size.
    ''' </summary>
    Private Sub EnsureAvailable(ByRef fr As FileStream, ByVal count As Long, ByVal elementSize As Integer)
        If count < 0 OrElse count > (fr.Length - fr.Position) \ elementSize Then
            Throw New InvalidDataException()
        End If
    End Sub
    ''' <summary>
    ''' Reverses the four bytes before conversion, so it reads an integer stored in the opposite
    ''' byte order to BitConverter's. On a little-endian machine, bytes 00 00 01 00 become 00 01 00
    ''' 00 and give 256.
    ''' </summary>
    Public Function rReadInteger(ByRef fr As FileStream) As Integer
        Dim tInt() As Byte = New Byte(3) {}
        Dim t As Byte
        fr.Read(tInt, 0, 4)
        t = tInt(0)
        tInt(0) = tInt(3)
        tInt(3) = t
        t = tInt(1)
        tInt(1) = tInt(2)
        tInt(2) = t
        Return BitConverter.ToInt32(tInt, 0)
    End Function

    ''' <summary>
    ''' Same layout as Write1D_Double, so ReadDouble1D and Read1D_Double can read either's output.
    ''' </summary>
    Public Sub WriteDouble1D(ByRef v() As Double, ByRef fw As FileStream)
        WriteInteger(v.Length, fw)
        Dim t() As Byte = New Byte(7) {}
        For Each i As Double In v
            t = BitConverter.GetBytes(i)
            fw.Write(t, 0, 8)
        Next
    End Sub
    Public Sub ReadDouble1D(ByRef v() As Double, ByRef fr As FileStream)
        Dim i = ReadInteger(fr) - 1
        EnsureAvailable(fr, CLng(i) + 1, 8)
        ReDim v(i)
        Dim t() As Byte = New Byte(7) {}
        For k = 0 To i
            fr.Read(t, 0, 8)
            v(k) = BitConverter.ToDouble(t, 0)
        Next
    End Sub


    Public Sub WriteDouble(ByVal v As Double, ByRef fw As FileStream)
        Dim t() As Byte = New Byte(7) {}
        t = BitConverter.GetBytes(v)
        fw.Write(t, 0, 8)
    End Sub
    Public Function ReadDouble(ByRef fr As FileStream) As Double
        Dim t() As Byte = New Byte(7) {}
        fr.Read(t, 0, 8)
        Return BitConverter.ToDouble(t, 0)
    End Function

    '**************************************************************
    Public Sub WriteMatrixForStream(ByRef fw As FileStream, ByRef obj As Matrix)
        ' Writes only the array; SaveDataToStream supplies the name, matching the name-then-array
        ' order in ReadMatrixForStream.
        Write2D_Double(obj.K1, fw)
    End Sub

    '读取对称数，文本文件格式相同,返回对称量集合的下标
    Public Function ReadSymVectorForStream(ByRef fr As FileStream, ByRef obj As ClassSym) As Boolean
        ' Strings are appended to ArryValue, so entries already in a passed-in ClassSym stay in
        ' front of the loaded ones.
        If obj Is Nothing Then obj = New ClassSym

        Dim s As String
        obj.Name = ReadString(fr)
        Dim n = ReadInteger(fr) - 1
        ' Each string occupies at least its 4-byte length prefix, which bounds how many can
        ' remain.
        EnsureAvailable(fr, CLng(n) + 1, 4)
        For i As Integer = 0 To n
            s = ReadString(fr)
            obj.ArryValue.Add(s)
        Next
        Return True
    End Function
    Public Sub WriteSymVectorForStream(ByRef fw As FileStream, ByRef obj As ClassSym)
        Dim i As Integer
        WriteInteger(obj.ArryValue.Count, fw)
        For i = 0 To obj.ArryValue.Count - 1
            WriteString(CStr(obj.ArryValue(i)), fw)
        Next i
    End Sub

    '**************************************************************
    Public Function ReadPluralForStream(ByRef fr As FileStream, ByRef obj As Plural) As Boolean
        Dim t() As Byte = New Byte(7) {}
        ' Reads name, real part and imaginary part; unlike the matrix and symbol readers it does
        ' not create obj, so the caller must pass one.
        obj.Name = ReadString(fr)
        fr.Read(t, 0, 8)
        obj.Real = BitConverter.ToDouble(t, 0)
        fr.Read(t, 0, 8)
        obj.Imag = BitConverter.ToDouble(t, 0)
        Return True
    End Function
    Public Sub WritePluralForStream(ByRef fw As FileStream, ByRef obj As Plural)
        Dim t() As Byte = New Byte(7) {}
        t = BitConverter.GetBytes(obj.Real)
        fw.Write(t, 0, 8)
        t = BitConverter.GetBytes(obj.Imag)
        fw.Write(t, 0, 8)
    End Sub
    ''' <summary>
    ''' Creates or overwrites file f and writes a fixed four-byte header. Next comes a block whose
    ''' length sym_write returns, followed by that many bytes of st after st(0) is passed to
    ''' sym_getDataStr. Each named variable then follows as tag byte, name and payload, with var and
    ''' varType matched by index. Returns True on completion; exceptions propagate.
    ''' </summary>
    Public Function SaveDataToStream(ByVal f As String, ByRef var As ArrayList, ByRef varType As List(Of Byte)) As Boolean


        Dim fs As FileStream
        Dim ID As Integer
        Dim i As Integer

        fs = New FileStream(f, FileMode.Create)
        fs.WriteByte(20)
        fs.WriteByte(20)
        fs.WriteByte(1)
        fs.WriteByte(18)

        ID = sym_write()
        WriteInteger(ID, fs)
        If ID <> 0 Then
            Dim st() As Byte = New Byte(0) {}
            ReDim st(ID - 1)
            sym_getDataStr(st(0))
            fs.Write(st, 0, ID)
        End If


        ' Tags 0, 1, 2, 7 and 255 have dedicated writers and any other tag goes to WriteObj, so
        ' tag 2 stores a ClassSymMatrix ID rather than a WriteData payload. Entries with an empty
        ' name are skipped.
        For i = 0 To var.Count - 1
            With var(i)
                If .Name = "" Then Continue For

                fs.WriteByte(varType(i))
                WriteString(.Name, fs)
                Select Case varType(i)
                    Case VariableType.Data_Matrix
                        WriteMatrixForStream(fs, CType(var(i), Matrix))
                    Case VariableType.Data_ClassSym
                        WriteSymVectorForStream(fs, CType(var(i), ClassSym))
                    Case VariableType.Data_ClassObj
                        WriteSymMatrixForStream(fs, CType(var(i), ClassObj))
                    Case ObjectValueType.Data_ClassList
                        WriteList1D(fs, .Value)
                    Case VariableType.Data_Plural
                        WritePluralForStream(fs, CType(var(i), Plural))
                    Case Else
                        WriteObj(fs, CType(var(i), ClassObj), varType(i))
                End Select
                fs.Flush()
            End With

        Next
        fs.Close()

        Return True
    End Function


    ''' <summary>
    ''' List count followed by each array in Write1D_Double format; ReadList1D reads it back.
    ''' </summary>
    Private Sub WriteList1D(ByRef fw As FileStream, ByRef x As List(Of Double()))
        WriteInteger(x.Count, fw)
        For Each d As Double() In x
            Write1D_Double(d, fw)
        Next
    End Sub
    Private Sub ReadList1D(ByRef fr As FileStream,
                           ByRef x As List(Of Double()))
        Dim nn As Integer
        nn = ReadInteger(fr)
        ' Each array needs at least its 4-byte count, which bounds nn. Arrays are appended to x,
        ' which must already exist; ReadObj creates it before calling.
        EnsureAvailable(fr, nn, 4)
        For i = 1 To nn
            x.Add(Read1D_Double(fr))
        Next
    End Sub

End Module
