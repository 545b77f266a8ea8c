Partial Public Class FormNumber
    Inherits Form

    ' The sparse-matrix commands of Case_s (FormNumber.CaseS.vb). A sparse matrix variable is the
    ' triplet matrix that ClassSparse.GetValue reads: one row (value, row, col) per element, 1-based.

    Private Function GetSparseArg(ByVal s As String, ByVal k As Integer, ByRef sp As ClassSparse) As Boolean
        Dim m As Matrix = Nothing
        If GetMatrixFromVar(s, k, m) = False Then Return False
        If m.K1.GetLength(1) <> 3 Then DispContant("第" & k.ToString & "个参数不是稀疏矩阵(需3列:值,行,列)", False) : Return False
        sp = New ClassSparse
        Select Case sp.GetValue(m.K1)
            Case 1 : Return True
            Case -2 : DispContant("第" & k.ToString & "个参数有重复的位置", False)
            Case Else : DispContant("第" & k.ToString & "个参数的行列号有误", False)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' solvesparse*: A x = b by the ClassSparse solver of the code (0 CGNR, 1 CGNE, 2 BICG, 3 BICGS,
    ''' 4 CGS, 5 LDL, 6 CG, 7 BICGS2, 8 SOR, 9 RNSD, 10 GPBICG, 11 FOM, 12 TFQMR, 13 NESOR, 14 NRSOR,
    ''' 15 GMRES, 16 GCR, 17 BCG). p5 is the restart size m (FOM, GMRES, GCR) or GPBICG's m; p6 the
    ''' relaxation w (SOR, NESOR, NRSOR) or GPBICG's l; x0 the start vector (empty: zeros).
    ''' </summary>
    Private Sub SparseSolve(ByVal A As String, ByVal b As String, ByVal loop0 As String, ByVal err0 As String, ByVal p50 As String, ByVal p60 As String, ByVal x0 As String, ByVal name As String, ByVal code As Integer)
        Dim sp As ClassSparse = Nothing, bm As Matrix = Nothing
        Dim lp, er, p5, p6 As Double
        If Not GetSparseArg(A, 1, sp) OrElse GetMatrixFromVar(b, 2, bm) = False Then Return
        If Not ArgDouble(loop0, 4, lp) OrElse Not ArgDouble(err0, 5, er) OrElse Not ArgDouble(p50, 6, p5) OrElse Not ArgDouble(p60, 7, p6) Then Return
        Dim bv() As Double = CopyArry2DTo1D(bm.K1)
        If bv.Length <> sp.m + 1 Then DispContant("第2个参数的长度与第1个参数的行数不一致", False) : Return
        Dim x(sp.n) As Double
        If Not Get1DFromVar(x0, 3, 0, x) Then Return
        Dim loopN As Integer = CInt(lp), m0 As Integer = CInt(p5), l0 As Integer = CInt(p6), fi As Integer
        Dim loopD As Double = lp
        Dim r As Object
        Select Case code
            Case 0 : r = sp.SolveLineEquation_CGNR(bv, er, loopN, x, fi)
            Case 1 : r = sp.SolveLineEquation_CGNE(bv, er, loopN, x, fi)
            Case 2 : r = sp.SolveLineEquation_BICG(bv, er, loopN, x, fi)
            Case 3 : r = sp.SolveLineEquation_BICGS(bv, er, loopN, x, fi)
            Case 4 : r = sp.SolveLineEquation_CGS(bv, x, loopD, er, fi)
            Case 5 : r = sp.SolveLineEquationLDL(bv, x, er) : If r = 0 Then DispContant("稀疏矩阵奇异", False) : Return
            Case 6 : r = sp.SolveLineEquation_CG(bv, er, loopN, x, fi) : If r = -1 Then DispContant("第1个参数必须为对称矩阵", False) : Return
            Case 7 : r = sp.SolveLineEquation_BICGS2(bv, x, loopD, er, fi)
            Case 8 : r = sp.SolveLineEquation_SOR(bv, x, p6, loopN, er, fi)
            Case 9 : r = sp.SolveLineEquation_RNSD(bv, x, loopN, er, fi)
            Case 10 : r = sp.SolveLineEquation_GPBICG(bv, x, m0, l0, er, loopN, fi)
            Case 11 : r = sp.SolveLineEquation_FOM(bv, x, m0, loopN, er, fi)
            Case 12 : r = sp.SolveLineEquation_TFQMR(bv, x, er, loopN, fi)
            Case 13 : r = sp.SolveLineEquation_NESOR(bv, x, p6, er, loopN, fi)
            Case 14 : r = sp.SolveLineEquation_NRSOR(bv, x, p6, er, loopN, fi)
            Case 15 : r = sp.SolveLineEquation_GMRES(bv, x, m0, loopN, er, fi)
            Case 16 : r = sp.SolveLineEquation_GCR(bv, x, m0, loopN, er, fi)
            Case Else : r = sp.SolveLineEquation_BCG(bv, x, loopN, er, fi)
        End Select
        If r.Equals(False) OrElse r.Equals(0) OrElse r.Equals(-1) OrElse r.Equals(-2) Then DispContant("第1个参数必须为方阵", False) : Return
        DispContant("迭代次数:" & fi.ToString & "  误差:" & er.ToString, False)
        Dim k(x.Length - 1, 0) As Double
        For i As Integer = 0 To x.Length - 1
            k(i, 0) = x(i)
        Next
        ShowMatrix(k, name)
    End Sub

    ''' <summary>sparsecreate(x[,eps]): the triplets of the elements of x whose size exceeds eps.</summary>
    Private Sub SparseCreate(ByVal x As String, ByVal eps0 As String, ByVal name As String)
        Dim m As Matrix = Nothing, eps As Double
        If GetMatrixFromVar(x, 1, m) = False OrElse Not ArgDouble(eps0, 2, eps) Then Return
        Dim t As New List(Of Double())
        For i As Integer = 0 To m.K1.GetLength(0) - 1
            For j As Integer = 0 To m.K1.GetLength(1) - 1
                If Math.Abs(m.K1(i, j)) > eps Then t.Add(New Double() {m.K1(i, j), i + 1, j + 1})
            Next
        Next
        If t.Count = 0 Then DispContant("矩阵没有非零元素", False) : Return
        ShowMatrix(Triplets(t), name)
    End Sub

    Private Shared Function Triplets(ByVal t As IList(Of Double())) As Double(,)
        Dim k(t.Count - 1, 2) As Double
        For i As Integer = 0 To t.Count - 1
            k(i, 0) = t(i)(0) : k(i, 1) = t(i)(1) : k(i, 2) = t(i)(2)
        Next
        Return k
    End Function

    Private Function GetTripletRows(ByVal x As String, ByRef t As List(Of Double())) As Boolean
        Dim sp As ClassSparse = Nothing
        If Not GetSparseArg(x, 1, sp) Then Return False
        Dim m As Matrix = Nothing
        GetMatrixFromVar(x, 1, m)
        t = New List(Of Double())
        For i As Integer = 0 To m.K1.GetLength(0) - 1
            t.Add(New Double() {m.K1(i, 0), m.K1(i, 1), m.K1(i, 2)})
        Next
        Return True
    End Function

    ''' <summary>sparsemul(A,b) A·b, sparsemult Aᵀ·b (columns), sparsemul2 b·A, sparsemult2 b·Aᵀ (rows).</summary>
    Private Sub SparseMul(ByVal A As String, ByVal b As String, ByVal name As String, ByVal mode As Integer)
        Dim sp As ClassSparse = Nothing, bm As Matrix = Nothing
        If Not GetSparseArg(A, 1, sp) OrElse GetMatrixFromVar(b, 2, bm) = False Then Return
        Dim need As Integer = If(mode = 0 OrElse mode = 4, sp.n + 1, sp.m + 1)
        If bm.K1.Length <> need Then DispContant("第2个参数的长度应为" & need.ToString, False) : Return
        Dim col(need - 1, 0) As Double, row(0, need - 1) As Double
        Dim v() As Double = CopyArry2DTo1D(bm.K1)
        For i As Integer = 0 To need - 1
            col(i, 0) = v(i) : row(0, i) = v(i)
        Next
        Select Case mode
            Case 0 : ShowMatrix(sp.Mul(col), name)
            Case 1 : ShowMatrix(sp.MulT(col), name)
            Case 2 : ShowMatrix(sp.Mul2(row), name)
            Case Else : ShowMatrix(sp.MulT2(row), name)
        End Select
    End Sub

    ''' <summary>sparsesort(A): the triplets ordered by row, then column.</summary>
    Private Sub SparseSort(ByVal x As String, ByVal name As String)
        Dim t As List(Of Double()) = Nothing
        If Not GetTripletRows(x, t) Then Return
        ShowMatrix(Triplets(t.OrderBy(Function(r) r(1)).ThenBy(Function(r) r(2)).ToList), name)
    End Sub

    ''' <summary>mode 0, sparsetranspose: the triplets of Aᵀ; mode 1, sparsereturn: A as a full matrix.</summary>
    Private Sub SparseT(ByVal x As String, ByVal name As String, ByVal mode As Integer)
        Dim t As List(Of Double()) = Nothing
        If Not GetTripletRows(x, t) Then Return
        If mode = 0 Then
            ShowMatrix(Triplets(t.Select(Function(r) New Double() {r(0), r(2), r(1)}).ToList), name)
            Return
        End If
        Dim k(CInt(t.Max(Function(r) r(1))) - 1, CInt(t.Max(Function(r) r(2))) - 1) As Double
        For Each r As Double() In t
            k(CInt(r(1)) - 1, CInt(r(2)) - 1) = r(0)
        Next
        ShowMatrix(k, name)
    End Sub

    ''' <summary>sparseeigmax(A[,loop[,eps]]): the largest eigenvalue (shown) and its eigenvector (into the result).</summary>
    Private Sub SparseMaxEig(ByVal x As String, ByVal loop0 As String, ByVal err0 As String)
        Dim sp As ClassSparse = Nothing, lp, er As Double
        If Not GetSparseArg(x, 1, sp) OrElse Not ArgDouble(loop0, 2, lp) OrElse Not ArgDouble(err0, 3, er) Then Return
        Dim v(0, 0) As Double, ev As Double, loopN As Integer = CInt(lp)
        If Not sp.GetMaxEigtorEigValue(loopN, er, v, ev) Then DispContant("第1个参数必须为方阵", False) : Return
        DispContant("最大特征值:" & ev.ToString, False)
        ShowMatrix(v, 0)
    End Sub
End Class
