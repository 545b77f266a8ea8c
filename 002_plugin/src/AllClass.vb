''' <summary>
''' Holds a linked chain of one-dimensional wavelet layers plus a few small data holders. Each
''' ClassWavelet1D layer owns low and high coefficient arrays and filter pairs. Decomposition
''' filters one selected band and writes the results into nextLayer, while Rebuild sends this
''' layer's bands back through upLayer's rebuild filters and writes the sum into one of upLayer's
''' bands. WriteData and ReadData save a layer and then its successors recursively, so a whole chain
''' travels as one stream. ClassVector_c wraps a double array with norm and copy helpers, and the
''' last two classes only carry values.
''' </summary>
Public Class ClassWavelet1D
    ''' <summary>
    ''' When deep is 0, Rebuild returns without work. isDecompositionLow picks which band
    ''' Decomposition splits, and which band of this layer receives the sum when a lower layer
    ''' rebuilds.
    ''' </summary>
    Public deep As Integer = 0, isDecompositionLow As Boolean = True
    Public lowData(0) As Double, highData(0) As Double, decParameterLow(0) As Double, decParameterHigh(0) As Double
    ''' <summary>
    ''' The field order here must match ReadData exactly. The final flag is True when there is no
    ''' next layer, and upLayer is never written.
    ''' </summary>
    Public Sub WriteData(ByRef fw As IO.Stream)
        WriteInteger(deep, fw)
        WriteBoolean(isDecompositionLow, fw)
        Write1D_Double(lowData, fw)
        Write1D_Double(highData, fw)
        Write1D_Double(decParameterLow, fw)
        Write1D_Double(decParameterHigh, fw)
        Write1D_Double(rebuildParameterLow, fw)
        Write1D_Double(rebuildParameterHigh, fw)
        WriteDouble(noiseHighThreshold, fw)
        WriteDouble(noiseLowThreshold, fw)
        WriteBoolean(nextLayer Is Nothing, fw)
        If Not nextLayer Is Nothing Then
            nextLayer.WriteData(fw)
        End If
    End Sub
    Public Sub ReadData(ByRef fr As IO.Stream)
        deep = ReadInteger(fr)
        isDecompositionLow = ReadBoolean(fr)
        lowData = Read1D_Double(fr)
        highData = Read1D_Double(fr)
        decParameterLow = Read1D_Double(fr)
        decParameterHigh = Read1D_Double(fr)
        rebuildParameterLow = Read1D_Double(fr)
        rebuildParameterHigh = Read1D_Double(fr)
        noiseHighThreshold = ReadDouble(fr)
        noiseLowThreshold = ReadDouble(fr)
        Dim noNext As Boolean
        noNext = ReadBoolean(fr)
        ' A False flag means a next layer was written, so a new layer is created and read from the
        ' current stream position. Its upLayer stays Nothing.
        If Not noNext Then
            nextLayer = New ClassWavelet1D
            nextLayer.ReadData(fr)
        End If
    End Sub
    Public nextLayer As ClassWavelet1D = Nothing
    Public noiseHighThreshold As Double = 0
    Public noiseLowThreshold As Double = 0
    ''' <summary>
    ''' Sets each coefficient in the chosen band whose magnitude is below that band's threshold to
    ''' value. With threshold 0.5 and value 0, {0.2,-0.7,-0.4} becomes {0,-0.7,0}. A threshold of 0
    ''' changes nothing.
    ''' </summary>
    Public Sub NoiseReduction_Hard(value As Double, isHigh As Boolean)
        '谐波阀值滤波
        Dim i As Integer
        If isHigh Then
            For i = 0 To highData.Length - 1
                If Math.Abs(highData(i)) < noiseHighThreshold Then
                    highData(i) = value
                End If
            Next
        Else
            For i = 0 To lowData.Length - 1
                If Math.Abs(lowData(i)) < noiseLowThreshold Then
                    lowData(i) = value
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Computes a full convolution of length a+b-1, swapping the arguments first so that a is the
    ''' longer one.
    ''' </summary>
    Public Sub Wavelet_Convolution(ByRef a() As Double, ByRef b() As Double, ByRef c() As Double)
        If a.Length < b.Length Then
            Wavelet_Convolution(b, a, c)
            Exit Sub
        End If
        Dim i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, len As Integer, s As Double
        len = a.Length + b.Length - 1
        ' c is reallocated only when its length is wrong, so a reused array keeps its old values
        ' at the indices skipped below.
        If Not c.Length = len Then c = New Double(len - 1) {}
        k = b.Length - 1
        l = a.Length - 1
        ' start flips before every output index across all three loops, so only odd indices are
        ' computed. Example: a of length 4 and b of length 2 give c of length 5, with
        ' c(1)=a0*b1+a1*b0 and c(3)=a3*b0+a2*b1. c(0), c(2) and c(4) are not written.
        Dim start As Boolean = True
        ' This loop is the ramp-in, where fewer than b.Length terms overlap.
        For i = 0 To k
            start = Not start
            If start Then
                s = 0
                For j = 0 To i
                    s += a(j) * b(i - j)
                Next
                c(i) = s
            End If
        Next
        ' This loop is the full overlap, using every tap of b.
        For i = b.Length To l
            start = Not start
            If start Then
                s = 0
                j = i
                For m = 0 To k
                    s += b(m) * a(j)
                    j -= 1
                Next
                c(i) = s
            End If
        Next
        m = 1
        len = c.Length - 1
        ' This loop is the ramp-out: m grows by one per index, so each later output skips one more
        ' leading tap of b.
        For i = a.Length To len
            start = Not start
            If start Then
                s = 0
                j = l
                For k = m To b.Length - 1
                    s += a(j) * b(k)
                    j -= 1
                Next
                c(i) = s
            End If
            m += 1
        Next
    End Sub
    Public Sub GetLowData(ByRef K(,) As Double)
        GetK(lowData, K)
    End Sub
    Public Sub GetHighData(ByRef K(,) As Double)
        GetK(highData, K)
    End Sub
    ''' <summary>
    ''' Replaces outK with an n×1 column that holds a copy of a.
    ''' </summary>
    Public Sub GetK(ByRef a() As Double, ByRef outK(,) As Double)
        Dim n As Integer
        n = a.Length - 1
        ReDim outK(n, 0)
        For i = 0 To n
            outK(i, 0) = a(i)
        Next
    End Sub
    Public Sub SetLowData(ByRef K(,) As Double)
        SetK(lowData, K)
    End Sub
    Public Sub SetHighData(ByRef K(,) As Double)
        SetK(highData, K)
    End Sub
    ''' <summary>
    ''' Returns False and leaves a untouched when the element counts differ. Otherwise it copies row
    ''' by row, so a 2×3 inK fills a as inK(0,0), inK(0,1), inK(0,2), inK(1,0) and so on. Both Set
    ''' callers ignore the result.
    ''' </summary>
    Private Function SetK(ByRef a() As Double, ByRef inK(,) As Double) As Boolean
        If Not inK.Length = a.Length Then
            Return False
            '数据不等长
        End If
        Dim n As Integer, m As Integer
        Dim i As Integer, j As Integer
        n = inK.GetLength(0)
        m = inK.Length \ n - 1
        n -= 1
        Dim index As Integer = 0
        For i = 0 To n
            For j = 0 To m
                a(index) = inK(i, j)
                index += 1
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Requires upLayer whenever deep is not 0. Each band goes through Wave_GetUp and is then
    ''' convolved with upLayer's matching rebuild filter. Add writes the sum into the upLayer band
    ''' that upLayer originally decomposed.
    ''' </summary>
    Public Function Rebuild() As Boolean
        If deep = 0 Then
            Return True
        End If
        Dim temp1(0) As Double, temp2(0) As Double, temp3(0) As Double

        '重建
        FormNumber.Run_Function.Wave_GetUp(lowData, temp3)
        FormNumber.Run_Function.Wavelet_Convolution(temp3, upLayer.rebuildParameterLow, temp1)
        '层内重建
        FormNumber.Run_Function.Wave_GetUp(highData, temp3)
        FormNumber.Run_Function.Wavelet_Convolution(temp3, upLayer.rebuildParameterHigh, temp2)
        '层内重建高频
        If upLayer.isDecompositionLow Then
            Add(temp1, temp2, upLayer.lowData)
        Else
            Add(temp1, temp2, upLayer.highData)
        End If
        Return True
    End Function
    ''' <summary>
    ''' x and y are the rebuild filter lengths minus one. They skip that many leading samples of a
    ''' and b, and then c is filled with element-wise sums.
    ''' </summary>
    Private Sub Add(ByRef a() As Double, ByRef b() As Double, ByRef c() As Double)
        '重建函数叠加平均
        Dim x As Integer, y As Integer, v As Integer
        x = upLayer.rebuildParameterLow.Length - 1
        y = upLayer.rebuildParameterHigh.Length - 1
        v = a.Length
        Dim v2 As Integer = b.Length, v3 As Integer = c.Length
        Dim i As Integer
        If v = v2 AndAlso x = y Then
            ' The count is capped so that a(x+i) stays in range. With a of length 10, x=3 and c of
            ' length 8, v3 becomes 7, so c(0)=a3+b3 through c(6)=a9+b9 are written and c(7) is
            ' left unchanged.
            If x + v3 > v Then v3 = v - x
            v3 -= 1
            For i = 0 To v3
                c(i) = a(x) + b(x)
                x += 1
            Next
            Exit Sub
        Else
            ' When lengths or offsets differ, a and b are extended by ReDim Preserve, and this
            ' also resizes the caller's temporary arrays. The appended zeros let every index up to
            ' x+v3 or y+v3 be read.
            If v < x + v3 Then
                ReDim Preserve a(x + v3)
            End If
            If v2 < y + v3 Then
                ReDim Preserve b(y + v3)
            End If
            v3 -= 1
            For i = 0 To v3
                c(i) = a(x) + b(y)
                x += 1
                y += 1
            Next
        End If
    End Sub

    '分解一层，输出是低频和高频数据，分别进去下一个小波进行分解
    Public Function Decomposition() As Boolean
        ' Returns True without work when the selected band has fewer than 2 samples or there is no
        ' nextLayer.
        If isDecompositionLow Then
            If lowData.Length < 2 Then Return True
        Else
            If highData.Length < 2 Then Return True
        End If
        If nextLayer Is Nothing Then
            Return True
        End If
        '要分解的数据足够才分解
        If decParameterHigh.Length = 1 And decParameterHigh(0) = 0 Then
            '高频滤波
            Return False
        End If
        ' Like the high-filter check above, this catches a filter still at its one-element zero
        ' default and reports False.
        If decParameterLow.Length = 1 And decParameterLow(0) = 0 Then
            '低频滤波
            Return False
        End If
        ' Both filters are applied to the same selected band. Each result passes through
        ' Wave_GetDown into nextLayer's low or high array, replacing that array.
        Dim tempD(0) As Double
        If isDecompositionLow Then
            Wavelet_Convolution(lowData, decParameterLow, tempD)
            FormNumber.Run_Function.Wave_GetDown(tempD, nextLayer.lowData)
            Wavelet_Convolution(lowData, decParameterHigh, tempD)
            FormNumber.Run_Function.Wave_GetDown(tempD, nextLayer.highData)
        Else
            Wavelet_Convolution(highData, decParameterLow, tempD)
            FormNumber.Run_Function.Wave_GetDown(tempD, nextLayer.lowData)
            Wavelet_Convolution(highData, decParameterHigh, tempD)
            FormNumber.Run_Function.Wave_GetDown(tempD, nextLayer.highData)
        End If

        Return True
    End Function
    Public rebuildParameterLow(0) As Double, rebuildParameterHigh(0) As Double

    Public upLayer As ClassWavelet1D = Nothing
End Class

''' <summary>
''' x starts with one element unless the sized constructor is used.
''' </summary>
Public Class ClassVector_c
    Public x(0) As Double
    ''' <summary>
    ''' n sets the length, and n = 0 yields an empty array.
    ''' </summary>
    Public Sub New(ByVal n As Integer)
        ReDim x(n - 1)
    End Sub
    Public Sub New()
    End Sub
    Public Sub setConst(ByVal v As Double)
        Dim i As Integer
        For i = 0 To x.Length - 1
            x(i) = v
        Next
    End Sub
    Public Function squaredNorm() As Double
        Dim d As Double
        squaredNorm = 0
        For Each d In x
            squaredNorm = squaredNorm + d * d
        Next
    End Function
    Public Function Norm() As Double
        Dim d As Double
        Norm = 0
        For Each d In x
            Norm = Norm + d * d
        Next
        Norm = Math.Sqrt(Norm)
    End Function
    ''' <summary>
    ''' The maximum starts from Math.Abs(x(0)), so an empty x throws here.
    ''' </summary>
    Public Function maxNorm()
        Dim d, d2 As Double
        Dim maxValue As Double = Math.Abs(x(0))
        For Each d In x
            d2 = Math.Abs(d)
            If d2 > maxValue Then maxValue = d2
        Next
        Return maxValue
    End Function
    ''' <summary>
    ''' Both overloads loop over this vector's length, so the target must be at least as long.
    ''' </summary>
    Public Sub copyToArray(ByRef y As ClassVector_c)
        Dim i As Integer
        For i = 0 To x.Length - 1
            y.x(i) = x(i)
        Next
    End Sub
    Public Sub copyToArray(ByRef y() As Double)
        Dim i As Integer
        For i = 0 To x.Length - 1
            y(i) = x(i)
        Next
    End Sub
    ''' <summary>
    ''' The loop follows the length of x, so y must have at least that many elements.
    ''' </summary>
    Public Sub copyFromArray(ByRef y() As Double)
        Dim i As Integer
        For i = 0 To x.Length - 1
            x(i) = y(i)
        Next
    End Sub

End Class
''' <summary>
''' Holds a name with parallel value and label arrays, each starting with one element.
''' </summary>
Public Class ClassUnit
    Public Name As String
    Public Value(0) As Double
    Public Label(0) As String
End Class
''' <summary>
''' Extends Control with a string list and one integer, double and string slot.
''' </summary>
Public Class ClassVarControl
    Inherits Control
    Public listStr As List(Of String) = New List(Of String)
    Public vIntValue As Integer
    Public vDoubleValue As Double
    Public vStrValue As String

End Class
