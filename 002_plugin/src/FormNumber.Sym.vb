Partial Public Class FormNumber
    ''' <summary>
    ''' Max(x[, dim]) and Min(x[, dim]): the largest (isMax) or smallest value of each column of x,
    ''' or of each row when dim is 2, shown as the answer; the 1-based position of each goes to the
    ''' second answer when one is named.
    ''' </summary>
    Private Sub MaxMin(ByVal x As String, ByVal dimStr As String, ByVal isMax As Boolean)
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(x, 1, p) = False Then Exit Sub
        Dim byRow As Boolean = False
        If dimStr <> "" Then
            If dimStr = "2" Then
                byRow = True
            ElseIf dimStr <> "1" Then
                DispContant("第2个参数只能是1或2", False)
                Exit Sub
            End If
        End If
        Dim row As Integer = p.K1.GetLength(0), col As Integer = p.K1.Length \ p.K1.GetLength(0)
        Dim n As Integer = If(byRow, row, col), len As Integer = If(byRow, col, row)
        Dim r(n - 1) As Double, id(n - 1) As Double
        For k As Integer = 0 To n - 1
            Dim best As Double = If(byRow, p.K1(k, 0), p.K1(0, k)), bi As Integer = 0
            For j As Integer = 1 To len - 1
                Dim v As Double = If(byRow, p.K1(k, j), p.K1(j, k))
                If (isMax AndAlso v > best) OrElse (Not isMax AndAlso v < best) Then
                    best = v
                    bi = j
                End If
            Next
            r(k) = best
            id(k) = bi + 1
        Next
        ShowMatrix(r, 0)
        ShowMatrix(id, 1)
    End Sub

    ''' <summary>
    ''' Mod(a, b): a - floor(a / b) * b element by element, so the result takes the sign of b; b = 0
    ''' leaves a. A number or 1×1 matrix on either side is used for every element. The answer is
    ''' stored under name (the answer name Names(0)).
    ''' </summary>
    Private Sub ModMatrix(ByVal a As String, ByVal b As String, ByVal name As String)
        Dim pa As Matrix = Nothing, pb As Matrix = Nothing
        If GetMatrixFromVar(a, 1, pa) = False Then Exit Sub
        If GetMatrixFromVar(b, 2, pb) = False Then Exit Sub
        Dim big As Double(,) = If(pa.K1.Length >= pb.K1.Length, pa.K1, pb.K1)
        If (pa.K1.Length <> 1 AndAlso pa.K1.Length <> big.Length) OrElse (pb.K1.Length <> 1 AndAlso pb.K1.Length <> big.Length) _
            OrElse (pa.K1.Length = big.Length AndAlso pb.K1.Length = big.Length AndAlso pa.K1.GetLength(0) <> pb.K1.GetLength(0)) Then
            DispContant("Mod函数两个参数的维数不一致", False)
            Exit Sub
        End If
        Dim row As Integer = big.GetLength(0), col As Integer = big.Length \ big.GetLength(0)
        Dim r(row - 1, col - 1) As Double
        For i As Integer = 0 To row - 1
            For j As Integer = 0 To col - 1
                Dim x As Double = If(pa.K1.Length = 1, pa.K1(0, 0), pa.K1(i, j))
                Dim y As Double = If(pb.K1.Length = 1, pb.K1(0, 0), pb.K1(i, j))
                r(i, j) = If(y = 0, x, x - Math.Floor(x / y) * y)
            Next
        Next
        Dim k As Integer = MathIndex(name)
        Math1(k).m = row
        Math1(k).K1 = r
        显示矩阵(Math1(k).K1, row, k)
    End Sub
End Class
