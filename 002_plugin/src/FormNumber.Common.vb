Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Shared command helpers of the main window that the Case_ handlers of all FormNumber files call:
''' the one-matrix dispatcher OneVarFun1, the n-argument special functions mulVarFun, the special
''' matrices Eye, the displays of symbol/object variables, and the small command routines.
''' </summary>
Partial Public Class FormNumber

#Region "显示"
    ''' <summary>Shows the symbol variable SymValue_(i): "name = value", or every value on its own line.</summary>
    Public Sub DispSyms(ByVal i As Integer)
        If i < 0 OrElse i >= SymValue_.Count Then Exit Sub
        Dim s As ClassSym = SymValue_(i)
        If s.ArryValue.Count = 0 Then
            DispContant(s.Name & " = """"")
        ElseIf s.ArryValue.Count = 1 Then
            DispContant(s.Name & " = " & CStr(s.ArryValue(0)))
        Else
            DispSymVector(i)
        End If
    End Sub

    ''' <summary>Shows every value of the symbol variable SymValue_(i) as a list {v1, v2, ...}.</summary>
    Public Sub DispSymVector(ByVal i As Integer)
        If i < 0 OrElse i >= SymValue_.Count Then Exit Sub
        Dim s As ClassSym = SymValue_(i)
        Dim sb As New StringBuilder
        sb.Append(s.Name).Append(" =").Append(vbCrLf).Append("{")
        For k As Integer = 0 To s.ArryValue.Count - 1
            If k > 0 Then sb.Append(vbCrLf).Append(" ")
            sb.Append(CStr(s.ArryValue(k)))
        Next
        sb.Append("}")
        DispContant(sb.ToString)
    End Sub

    ''' <summary>Shows the object variable ObjVar_(i); showType adds its .NET type.</summary>
    Public Sub DispObj(ByVal i As Integer, ByVal showType As Boolean)
        If i < 0 OrElse i >= ObjVar_.Count Then Exit Sub
        Dim o As ClassObj = ObjVar_(i)
        Dim v As String
        If o.Value Is Nothing Then
            v = "Nothing"
        Else
            Try
                v = o.Value.ToString
            Catch ex As Exception
                v = o.Value.GetType.FullName
            End Try
            If showType OrElse v = o.Value.GetType.FullName Then v = "<" & o.Value.GetType.Name & "> " & v
        End If
        DispContant(o.Name & " = " & v)
    End Sub

    ''' <summary>Lists every matrix variable (the "show all variables" command).</summary>
    Public Sub ShowAllMatrixVar()
        Dim any As Boolean = False
        For i As Integer = 0 To Math1.Length - 1
            If Math1(i) Is Nothing Then Continue For
            显示矩阵(Math1(i).K1, Math1(i).K1.GetLength(0), i)
            any = True
        Next
        ' Item 0 of SymValue_ and ObjVar_ is the unnamed entry Load_Main adds: no variable.
        For i As Integer = 1 To SymValue_.Count - 1
            DispSyms(i) : any = True
        Next
        For i As Integer = 1 To ObjVar_.Count - 1
            DispObj(i, True) : any = True
        Next
        If Not any Then DispContant("系统还没有变量", False)
    End Sub
#End Region

#Region "参数"
    ''' <summary>
    ''' Reads the k-th argument s as a number (literal, matrix element, symbol or inf). An empty s
    ''' gives d0. A bad value shows "第k个参数有误" and returns False.
    ''' </summary>
    Public Function GetDoubleFromStr(ByVal s As String, ByRef d As Double, Optional ByVal d0 As Double = 0.0, Optional ByVal k As Integer = 0) As Boolean
        If s Is Nothing OrElse s.Trim = "" Then
            d = d0
            Return True
        End If
        s = s.Trim
        If GetDoubleFromVar(s, d) Then Return True
        Dim t As String = getSymMatrix(s)
        If Double.TryParse(t, d) Then Return True
        If GetValueFromStr(s, d) Then Return True
        If k > 0 Then
            DispContant("第" & k.ToString & "个参数有误", False)
        Else
            DispContant("参数" & s & "有误", False)
        End If
        Return False
    End Function

    ''' <summary>
    ''' The image named by s: an object variable holding an Image, or an image file path (also
    ''' given by a symbol variable). False and a message when there is none.
    ''' </summary>
    Public Function GetImageFromString(ByVal s As String, ByRef bmp As Bitmap) As Boolean
        Dim i As Integer = GetObjIndex(s)
        If i <> -1 Then
            Dim v As Object = ObjVar_(i).Value
            If TypeOf v Is Bitmap Then bmp = CType(v, Bitmap) : Return True
            If TypeOf v Is Image Then bmp = New Bitmap(CType(v, Image)) : Return True
            If TypeOf v Is PictureBox AndAlso CType(v, PictureBox).Image IsNot Nothing Then
                bmp = New Bitmap(CType(v, PictureBox).Image) : Return True
            End If
        End If
        Dim f As String = getSymMatrix(s)
        If f <> "" AndAlso My.Computer.FileSystem.FileExists(f) Then
            Try
                Using img As Image = Image.FromFile(f)
                    bmp = New Bitmap(img)
                End Using
                Return True
            Catch ex As Exception
                DispContant("无法读取图像:" & f, False)
                Return False
            End Try
        End If
        DispContant("变量" & s & "不是图像", False)
        Return False
    End Function
#End Region

#Region "特殊矩阵"
    ''' <summary>
    ''' Builds a special matrix of size a×b (b empty: a×a) into Names(0). tp: 1 identity, 2 ones,
    ''' 4 Lehmer, 6 Pascal, 7 magic square, 8 zeros, SpecialMatrixType.Hadamard_E,
    ''' SpecialMatrixType.Hilbert_E.
    ''' </summary>
    Public Sub Eye(ByVal a As String, ByVal b As String, ByVal tp As Integer)
        Dim m, n As Integer
        If Not GetIntFromVar(a, m, 1, 1, 100000) Then Exit Sub
        If b = "" Then
            n = m
        ElseIf Not GetIntFromVar(b, n, 2, 1, 100000) Then
            Exit Sub
        End If
        Dim k(,) As Double = Nothing
        Select Case tp
            Case SpecialMatrixType.Eye_E
                ReDim k(m - 1, n - 1)
                For i As Integer = 0 To Math.Min(m, n) - 1
                    k(i, i) = 1
                Next
            Case SpecialMatrixType.Ones_E
                ReDim k(m - 1, n - 1)
                For i As Integer = 0 To m - 1
                    For j As Integer = 0 To n - 1
                        k(i, j) = 1
                    Next
                Next
            Case SpecialMatrixType.Zeros_E
                ReDim k(m - 1, n - 1)
            Case SpecialMatrixType.Lehmer_E
                Lehmer(m, k)
            Case SpecialMatrixType.Pascal_E
                Pascal(m, k)
            Case SpecialMatrixType.Magic_E
                If m < 3 Then DispContant("魔方阵的阶数必须大于2", False) : Exit Sub
                Magic(m, 1, k)
            Case SpecialMatrixType.Hadamard_E
                If Hadamard(m, k) = 0 Then DispContant("阶数" & m & "的Hadamard矩阵不存在(阶数需为2^k,12·2^k或20·2^k)", False) : Exit Sub
            Case SpecialMatrixType.Hilbert_E
                Hilbert(m, k)
            Case Else
                DispContant("未知的矩阵类型", False) : Exit Sub
        End Select
        ShowMatrix(k, 0)
    End Sub
#End Region

#Region "单矩阵函数"
    Private Function OneVarMatrix(ByVal s As String, ByRef k(,) As Double) As Boolean
        Dim p As Matrix = Nothing
        If Not GetMatrixFromVar(s, 1, p) Then Return False
        k = p.K1
        Return True
    End Function

    Private Function IsSquare(ByRef k(,) As Double, ByVal name As String) As Boolean
        If k.GetLength(0) <> k.GetLength(1) Then
            DispContant(name & "只接受方阵", False)
            Return False
        End If
        Return True
    End Function

    ''' <summary>Shows a complex matrix result: real part, and the imaginary part too when nonzero (as Names(1) or name_imag).</summary>
    Private Sub ShowComplexMatrix(ByRef re(,) As Double, ByRef im(,) As Double)
        Dim hasImag As Boolean = False
        If im IsNot Nothing Then
            For Each v As Double In im
                If Math.Abs(v) > 1.0E-14 Then hasImag = True : Exit For
            Next
        End If
        ShowMatrix(re, 0)
        If hasImag Then
            If Names.Length > 1 Then
                ShowMatrix(im, 1)
            Else
                ShowMatrix(im, Names(0) & "_imag")
            End If
        End If
    End Sub

    ''' <summary>
    ''' One-argument matrix commands, picked by code: 0 svd, 1 svdvalue, 2 orth, 3 quadratic,
    ''' 4 null, 5 maxpeakvalue, 6 minpeakvalue, 7 mechi2, 13 datadup, 15 sudoku, 16 jordan, 17 pinv,
    ''' 19 filpleftright, 20 filpupdown, 21 antirotate90, 22 rotate90, 23 datacountbyvalue, 26 schur,
    ''' 27 datashift, 28 datainvshift, 29 det, 30 evd, 31 solvepolyroot, 32 sqrtm, 33 expm, 34 logm,
    ''' 35-50 sinm cosm asinm acosm sinhm coshm asinhm acoshm tanm cotm atanm acotm tanhm cothm
    ''' atanhm acothm, 51 datasmoothline, 54 superspherefit, and the enum codes
    ''' APIFunType_E.MaxIndexInRow_E / GeoConvexHull_E / GeoLineLength_E, CalFunType_E.Hess_E /
    ''' Hamilton_E / Hankel_E.
    ''' </summary>
    Public Sub OneVarFun1(ByVal s As String, ByVal tp As Integer)
        Dim k(,) As Double = Nothing
        If Not OneVarMatrix(s, k) Then Exit Sub
        Dim ret(,) As Double = Nothing
        Dim r As Integer = k.GetLength(0), c As Integer = k.GetLength(1)
        Select Case tp
            Case 0 : SVD(New Matrix With {.K1 = k, .m = r})
            Case 1
                ret = ModuleFun2.SvdValue(k)
                If ret Is Nothing Then DispContant("奇异值计算失败", False) Else ShowMatrix(ret, 0)
            Case 2, 4
                ' orth: columns of U for the nonzero singular values; null: columns of V for the zero ones
                Dim U(r - 1, r - 1) As Double, D(r - 1, c - 1) As Double, V(c - 1, c - 1) As Double
                ModuleFun2.matrixSVD(k(0, 0), r, c, U(0, 0), D(0, 0), V(0, 0))
                Dim smax As Double = 0
                For i As Integer = 0 To Math.Min(r, c) - 1
                    smax = Math.Max(smax, Math.Abs(D(i, i)))
                Next
                Dim tol As Double = Math.Max(r, c) * smax * 2.2E-16
                Dim rank As Integer = 0
                For i As Integer = 0 To Math.Min(r, c) - 1
                    If Math.Abs(D(i, i)) > tol Then rank += 1
                Next
                If tp = 2 Then
                    If rank = 0 Then DispContant("矩阵的秩为0", False) : Exit Sub
                    ReDim ret(r - 1, rank - 1)
                    For i As Integer = 0 To r - 1
                        For j As Integer = 0 To rank - 1
                            ret(i, j) = U(i, j)
                        Next
                    Next
                Else
                    If rank = c Then DispContant("零空间为空(矩阵列满秩)", False) : Exit Sub
                    ReDim ret(c - 1, c - rank - 1)
                    For i As Integer = 0 To c - 1
                        For j As Integer = rank To c - 1
                            ret(i, j - rank) = V(i, j)
                        Next
                    Next
                End If
                ShowMatrix(ret, 0)
            Case 3
                ' quadratic form xᵀAx of a square matrix, as a symbol
                If Not IsSquare(k, "Quadratic") Then Exit Sub
                Dim sb As New StringBuilder
                For i As Integer = 0 To r - 1
                    For j As Integer = i To r - 1
                        Dim a As Double = If(i = j, k(i, i), k(i, j) + k(j, i))
                        If a = 0 Then Continue For
                        Dim term As String = If(i = j, "x" & (i + 1) & "^2", "x" & (i + 1) & "*x" & (j + 1))
                        If sb.Length > 0 Then sb.Append(If(a < 0, "-", "+")) Else If a < 0 Then sb.Append("-")
                        If Math.Abs(a) <> 1 Then sb.Append(Math.Abs(a).ToString).Append("*")
                        sb.Append(term)
                    Next
                Next
                If sb.Length = 0 Then sb.Append("0")
                ShowSym(sb.ToString, 0)
            Case 5, 6 : DataGetPeak(s, tp = 5)
            Case 7
                ' Mechi2: the polar second moment Σ(x²+y²) of a 2×n or n×2 point set about its centroid
                Dim pts As List(Of PointF) = PointsOf(k)
                If pts Is Nothing Then DispContant("Mechi2只接受2行或2列的点集", False) : Exit Sub
                Dim cx, cy As Double
                For Each p As PointF In pts
                    cx += p.X : cy += p.Y
                Next
                cx /= pts.Count : cy /= pts.Count
                Dim Ix, Iy As Double
                For Each p As PointF In pts
                    Ix += (p.Y - cy) ^ 2 : Iy += (p.X - cx) ^ 2
                Next
                ShowMatrix(New Double(0, 2) {{Ix, Iy, Ix + Iy}}, 0)
            Case 13
                ReDim ret(0, 0) : ModuleFun.DataDup(k, ret) : ShowMatrix(ret, 0)
            Case 15 : SolveSudoku(k)
            Case 16
                If Not IsSquare(k, "Jordan") Then Exit Sub
                ReDim ret(r - 1, r - 1)
                Jordan(k, r, ret)
                ShowMatrix(ret, 0)
            Case 17
                ReDim ret(0, 0)
                If Run_Function.Math_Matrix_Pinv(k, ret) Then ShowMatrix(ret, 0) Else DispContant("伪逆计算失败", False)
            Case 19 : ReDim ret(0, 0) : ModuleFun.FilpLeftRight(k, ret) : ShowMatrix(ret, 0)
            Case 20 : ReDim ret(0, 0) : ModuleFun.FilpUpDown(k, ret) : ShowMatrix(ret, 0)
            Case 21 : ReDim ret(0, 0) : ModuleFun.AntiRotate90(k, ret) : ShowMatrix(ret, 0)
            Case 22 : ReDim ret(0, 0) : ModuleFun.Rotate90(k, ret) : ShowMatrix(ret, 0)
            Case 23 : ReDim ret(0, 0) : ModuleFun.DataCountByValue(k, ret) : ShowMatrix(ret, 0)
            Case 26
                If Not IsSquare(k, "Schur") Then Exit Sub
                Dim T(,) As Double = Nothing, U(,) As Double = Nothing
                ModuleExportFun.Schur(k, T, U)
                ShowMatrix(T, 0)
                If Names.Length > 1 Then ShowMatrix(U, 1)
            Case 27 : ShowMatrix(ModuleExportFun.DataShift(k), 0)
            Case 28 : ShowMatrix(ModuleExportFun.DataInvShift(k), 0)
            Case 29
                If Not IsSquare(k, "Det") Then Exit Sub
                ShowMatrix(ModuleFun2.matrixDet(k(0, 0), r), 0)
            Case 30 : EVD(New Matrix With {.K1 = k, .m = r})
            Case 31
                Dim roots(,) As Double = ModuleExportFun.SolvePolyRoot(k)
                If roots Is Nothing Then DispContant("多项式求根失败", False) Else ShowMatrix(roots, 0)
            Case 32 To 50
                If Not IsSquare(k, "矩阵函数") Then Exit Sub
                Dim re(,) As Double = Nothing, im(,) As Double = Nothing
                Dim ok As Boolean
                Select Case tp
                    Case 32 : ok = ModuleExportFun.SqrtM(k, re, im)
                    Case 33 : ok = ModuleExportFun.ExpM(k, re, im)
                    Case 34 : ok = ModuleExportFun.LogM(k, re, im)
                    Case 35 : ok = ModuleExportFun.SinM(k, re, im)
                    Case 36 : ok = ModuleExportFun.CosM(k, re, im)
                    Case 37 : ok = ModuleExportFun.ASinM(k, re, im)
                    Case 38 : ok = ModuleExportFun.ACosM(k, re, im)
                    Case 39 : ok = ModuleExportFun.SinhM(k, re, im)
                    Case 40 : ok = ModuleExportFun.CoshM(k, re, im)
                    Case 41 : ok = ModuleExportFun.ASinhM(k, re, im)
                    Case 42 : ok = ModuleExportFun.ACoshM(k, re, im)
                    Case 43 : ok = ModuleExportFun.TanM(k, re, im)
                    Case 44 : ok = ModuleExportFun.CotM(k, re, im)
                    Case 45 : ok = ModuleExportFun.ATanM(k, re, im)
                    Case 46 : ok = ModuleExportFun.ACotM(k, re, im)
                    Case 47 : ok = ModuleExportFun.TanhM(k, re, im)
                    Case 48 : ok = ModuleExportFun.CothM(k, re, im)
                    Case 49 : ok = ModuleExportFun.ATanhM(k, re, im)
                    Case 50 : ok = ModuleExportFun.ACothM(k, re, im)
                End Select
                If ok Then ShowComplexMatrix(re, im) Else DispContant("矩阵函数计算失败", False)
            Case 51 : ShowMatrix(ModuleExportFun.SmoothLine(k), 0)
            Case 54
                Dim cc() As Double = Nothing, rr As Double
                If ModuleExportFun.SuperSphereFit(k, cc, rr) Then
                    ShowMatrix(cc, 0)
                    If Names.Length > 1 Then ShowMatrix(rr, 1)
                Else
                    DispContant("超球面拟合失败", False)
                End If
            Case APIFunType_E.MaxIndexInRow_E : ShowMatrix(ModuleFun.GetMaxIndexInRow(k), 0)
            Case APIFunType_E.GeoConvexHull_E : ShowMatrix(ModuleExportFun.GeoConvexHull(k), 0)
            Case APIFunType_E.GeoLineLength_E : ShowMatrix(ModuleExportFun.GeoLineLength(k), 0)
            Case CalFunType_E.Hess_E
                If Not IsSquare(k, "Hess") Then Exit Sub
                ShowMatrix(Hessenberg(k), 0)
            Case CalFunType_E.Hamilton_E
                If Not IsSquare(k, "Hamilton") OrElse r Mod 2 <> 0 Then
                    If r Mod 2 <> 0 Then DispContant("Hamilton只接受偶数阶方阵", False)
                    Exit Sub
                End If
                ReDim ret(r - 1, r - 1)
                If Hamiltonian(k, r, ret) <> 0 Then DispContant("Hamilton只接受对称矩阵", False) : Exit Sub
                ShowMatrix(ret, 0)
            Case CalFunType_E.Hankel_E
                ReDim ret(0, 0)
                ModuleFun.Hankel(k, r, ret)
                ShowMatrix(ret, 0)
            Case Else
                DispContant("未知的函数代码:" & tp, False)
        End Select
    End Sub

    Private Shared Function PointsOf(ByRef k(,) As Double) As List(Of PointF)
        Dim r As Integer = k.GetLength(0), c As Integer = k.GetLength(1)
        Dim l As New List(Of PointF)
        If c = 2 Then
            For i As Integer = 0 To r - 1
                l.Add(New PointF(CSng(k(i, 0)), CSng(k(i, 1))))
            Next
        ElseIf r = 2 Then
            For i As Integer = 0 To c - 1
                l.Add(New PointF(CSng(k(0, i)), CSng(k(1, i))))
            Next
        Else
            Return Nothing
        End If
        Return l
    End Function

    ''' <summary>Upper Hessenberg form of a square matrix by Householder reflections.</summary>
    Private Shared Function Hessenberg(ByVal k(,) As Double) As Double(,)
        Dim n As Integer = k.GetLength(0)
        Dim a(,) As Double = CType(k.Clone, Double(,))
        For col As Integer = 0 To n - 3
            Dim alpha As Double = 0
            For i As Integer = col + 1 To n - 1
                alpha += a(i, col) * a(i, col)
            Next
            alpha = Math.Sqrt(alpha)
            If alpha = 0 Then Continue For
            If a(col + 1, col) > 0 Then alpha = -alpha
            Dim v(n - 1) As Double
            v(col + 1) = a(col + 1, col) - alpha
            For i As Integer = col + 2 To n - 1
                v(i) = a(i, col)
            Next
            Dim vv As Double = 0
            For i As Integer = col + 1 To n - 1
                vv += v(i) * v(i)
            Next
            If vv = 0 Then Continue For
            ' A = H A H with H = I - 2vvᵀ/vᵀv
            For j As Integer = 0 To n - 1
                Dim s As Double = 0
                For i As Integer = col + 1 To n - 1
                    s += v(i) * a(i, j)
                Next
                s = 2 * s / vv
                For i As Integer = col + 1 To n - 1
                    a(i, j) -= s * v(i)
                Next
            Next
            For i As Integer = 0 To n - 1
                Dim s As Double = 0
                For j As Integer = col + 1 To n - 1
                    s += a(i, j) * v(j)
                Next
                s = 2 * s / vv
                For j As Integer = col + 1 To n - 1
                    a(i, j) -= s * v(j)
                Next
            Next
            For i As Integer = col + 2 To n - 1
                a(i, col) = 0
            Next
        Next
        Return a
    End Function

    ''' <summary>Solves a 9×9 sudoku (0 for an empty cell) by backtracking.</summary>
    Private Sub SolveSudoku(ByVal k(,) As Double)
        If k.GetLength(0) <> 9 OrElse k.GetLength(1) <> 9 Then DispContant("Sudoku只接受9×9矩阵(空格为0)", False) : Exit Sub
        Dim g(8, 8) As Integer
        For i As Integer = 0 To 8
            For j As Integer = 0 To 8
                Dim v As Double = k(i, j)
                If v < 0 OrElse v > 9 OrElse v <> Math.Floor(v) Then DispContant("Sudoku的元素必须是0-9的整数", False) : Exit Sub
                g(i, j) = CInt(v)
            Next
        Next
        For i As Integer = 0 To 8
            For j As Integer = 0 To 8
                If g(i, j) <> 0 Then
                    Dim v As Integer = g(i, j)
                    g(i, j) = 0
                    If Not SudokuOk(g, i, j, v) Then DispContant("数独的初始数据有冲突", False) : Exit Sub
                    g(i, j) = v
                End If
            Next
        Next
        If Not SudokuFill(g, 0) Then DispContant("数独无解", False) : Exit Sub
        Dim ret(8, 8) As Double
        For i As Integer = 0 To 8
            For j As Integer = 0 To 8
                ret(i, j) = g(i, j)
            Next
        Next
        ShowMatrix(ret, 0)
    End Sub

    Private Shared Function SudokuOk(g(,) As Integer, r As Integer, c As Integer, v As Integer) As Boolean
        For t As Integer = 0 To 8
            If g(r, t) = v OrElse g(t, c) = v Then Return False
        Next
        Dim br As Integer = (r \ 3) * 3, bc As Integer = (c \ 3) * 3
        For i As Integer = br To br + 2
            For j As Integer = bc To bc + 2
                If g(i, j) = v Then Return False
            Next
        Next
        Return True
    End Function

    Private Shared Function SudokuFill(g(,) As Integer, pos As Integer) As Boolean
        While pos < 81 AndAlso g(pos \ 9, pos Mod 9) <> 0
            pos += 1
        End While
        If pos = 81 Then Return True
        Dim r As Integer = pos \ 9, c As Integer = pos Mod 9
        For v As Integer = 1 To 9
            If SudokuOk(g, r, c, v) Then
                g(r, c) = v
                If SudokuFill(g, pos + 1) Then Return True
                g(r, c) = 0
            End If
        Next
        Return False
    End Function
#End Region

#Region "多参数特殊函数"
    ''' <summary>
    ''' A special function of n arguments taken element by element (a scalar argument is used for
    ''' every element), each evaluated here by its worker (elliptic integrals, Jacobi elliptic
    ''' functions, Heumann lambda, regularised incomplete gamma, polygamma, Mittag-Leffler, Bulirsch).
    ''' </summary>
    Public Sub mulVarFun(ByRef arry() As String, ByVal n As Integer, ByVal tp As APIFunType_E)
        If arry.Length <> n Then
            DispContant(tp.ToString.Replace("_E", "") & "只接受" & n & "个参数", False)
            Exit Sub
        End If
        Dim ms() As Matrix = GetAllMatrixData(arry)
        If ms Is Nothing Then Exit Sub
        Dim shape As Matrix = Nothing
        For Each mm As Matrix In ms
            If mm.K1.Length > 1 Then
                If shape Is Nothing Then
                    shape = mm
                ElseIf shape.K1.GetLength(0) <> mm.K1.GetLength(0) OrElse shape.K1.GetLength(1) <> mm.K1.GetLength(1) Then
                    DispContant("参数维度不一致", False) : Exit Sub
                End If
            End If
        Next
        Dim r As Integer = If(shape Is Nothing, 1, shape.K1.GetLength(0))
        Dim c As Integer = If(shape Is Nothing, 1, shape.K1.GetLength(1))
        Dim ret(r - 1, c - 1) As Double
        Dim v(n - 1) As Double
        For i As Integer = 0 To r - 1
            For j As Integer = 0 To c - 1
                For q As Integer = 0 To n - 1
                    v(q) = If(ms(q).K1.Length = 1, ms(q).K1(0, 0), ms(q).K1(i, j))
                Next
                Select Case tp
                    Case APIFunType_E.EllipticRC_E : ret(i, j) = ModuleExportFun.EllipticRC(v(0), v(1))
                    Case APIFunType_E.EllipticRE_E : ret(i, j) = ModuleExportFun.EllipticRE(v(0), v(1))
                    Case APIFunType_E.EllipticRK_E : ret(i, j) = ModuleExportFun.EllipticRK(v(0), v(1))
                    Case APIFunType_E.BulirschEl1_E : ret(i, j) = ModuleExportFun.EllipticBulirschEl1(v(0), v(1))
                    Case APIFunType_E.HeumannLambda_E : ret(i, j) = ModuleExportFun.HeumannLambda(v(0), v(1))
                    Case APIFunType_E.JacobianAmp_E : ret(i, j) = ModuleExportFun.JacobianAmp(v(0), v(1))
                    Case APIFunType_E.JacobianSn_E : ret(i, j) = ModuleExportFun.JacobianSn(v(0), v(1))
                    Case APIFunType_E.JacobianCn_E : ret(i, j) = ModuleExportFun.JacobianCn(v(0), v(1))
                    Case APIFunType_E.JacobianDn_E : ret(i, j) = ModuleExportFun.JacobianDn(v(0), v(1))
                    Case APIFunType_E.RIncompleteGammaLower_E : ret(i, j) = ModuleExportFun.RLowerIncompleteGamma(v(0), v(1))
                    Case APIFunType_E.RIncompleteGammaUpper_E : ret(i, j) = ModuleExportFun.RUpperIncompleteGamma(v(0), v(1))
                    Case APIFunType_E.PolyGamma_E : ret(i, j) = ModuleExportFun.PolyGamma(v(0), v(1))
                    Case APIFunType_E.EllipticPI_E : ret(i, j) = ModuleExportFun.EllipticPI(v(0), v(1), v(2))
                    Case APIFunType_E.EllipticRF_E : ret(i, j) = ModuleExportFun.EllipticRF(v(0), v(1), v(2))
                    Case APIFunType_E.EllipticRJ_E : ret(i, j) = ModuleExportFun.EllipticRJ(v(0), v(1), v(2), v(3))
                    Case APIFunType_E.EllipticRM_E : ret(i, j) = ModuleExportFun.EllipticRM(v(0), v(1), v(2))
                    Case APIFunType_E.EllipticRD_E : ret(i, j) = ModuleExportFun.EllipticRD(v(0), v(1), v(2))
                    Case APIFunType_E.EllipticRG_E : ret(i, j) = ModuleExportFun.EllipticRG(v(0), v(1), v(2))
                    Case APIFunType_E.BulirschEl2_E : ret(i, j) = ModuleExportFun.EllipticBulirschEl2(v(0), v(1), v(2), v(3))
                    Case APIFunType_E.BulirschEl3_E : ret(i, j) = ModuleExportFun.EllipticBulirschEl3(v(0), v(1), v(2))
                    Case APIFunType_E.BulirschCel_E : ret(i, j) = ModuleExportFun.EllipticBulirschCel(v(0), v(1), v(2), v(3))
                    Case APIFunType_E.MittagLeffler_E
                        ret(i, j) = Run_Function.MittagLeffler(v(0), v(1), New Plural(v(2), 0.0), 16).Real
                    Case Else
                        DispContant("不支持的函数:" & tp.ToString, False) : Exit Sub
                End Select
            Next
        Next
        ShowMatrix(ret, 0)
    End Sub
#End Region

#Region "文件与系统"
    ''' <summary>
    ''' File and folder commands, picked by code: 1 set current directory, 2 application path,
    ''' 3 delete file, 4 application directory, 5 file size, 7 file name, 8 parent directory,
    ''' 10 directory name, 16 directory exists, 40 create directory, 41 delete directory,
    ''' 42 folder dialog, 43 drives, 64 file dialog, APIFunType_E.GoToFile_E show in file manager.
    ''' </summary>
    Public Sub API_Function(ByVal s As String, ByVal tp As Integer)
        Dim path As String = getSymMatrix(s)
        Try
            Select Case tp
                Case 1
                    IO.Directory.SetCurrentDirectory(path)
                    ShowSym(IO.Directory.GetCurrentDirectory, 0)
                Case 2 : ShowSym(Application.ExecutablePath, 0)
                Case 3
                    If Not IO.File.Exists(path) Then DispContant("文件不存在:" & path, False) : Exit Sub
                    IO.File.Delete(path)
                    ShowMatrix(True, 0)
                Case 4 : ShowSym(IO.Path.GetDirectoryName(Application.ExecutablePath), 0)
                Case 5
                    If Not IO.File.Exists(path) Then DispContant("文件不存在:" & path, False) : Exit Sub
                    ShowMatrix(CDbl(New IO.FileInfo(path).Length), 0)
                Case 7 : ShowSym(IO.Path.GetFileName(path), 0)
                Case 8
                    Dim p As IO.DirectoryInfo = IO.Directory.GetParent(path.TrimEnd("\"c, "/"c))
                    ShowSym(If(p Is Nothing, "", p.FullName), 0)
                Case 10 : ShowSym(New IO.DirectoryInfo(path.TrimEnd("\"c, "/"c)).Name, 0)
                Case 16 : ShowMatrix(IO.Directory.Exists(path), 0)
                Case 40
                    IO.Directory.CreateDirectory(path)
                    ShowMatrix(IO.Directory.Exists(path), 0)
                Case 41
                    If Not IO.Directory.Exists(path) Then DispContant("目录不存在:" & path, False) : Exit Sub
                    IO.Directory.Delete(path, True)
                    ShowMatrix(True, 0)
                Case 42
                    Using d As New FolderBrowserDialog
                        If path <> "" AndAlso IO.Directory.Exists(path) Then d.SelectedPath = path
                        If d.ShowDialog = DialogResult.OK Then ShowSym(d.SelectedPath, 0) Else DispContant("没有选择目录", False)
                    End Using
                Case 43
                    Dim l As New List(Of String)
                    For Each d As IO.DriveInfo In IO.DriveInfo.GetDrives
                        l.Add(d.Name)
                    Next
                    ShowSym(l, 0)
                Case 64
                    Using d As New OpenFileDialog
                        If path <> "" Then d.Filter = If(path.Contains("|"), path, "文件|" & path)
                        If d.ShowDialog = DialogResult.OK Then ShowSym(d.FileName, 0) Else DispContant("没有选择文件", False)
                    End Using
                Case APIFunType_E.GoToFile_E
                    If Not IO.File.Exists(path) AndAlso Not IO.Directory.Exists(path) Then DispContant("文件不存在:" & path, False) : Exit Sub
                    Dim dir As String = If(IO.Directory.Exists(path), path, IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)))
                    Process.Start(dir)
                Case Else
                    DispContant("未知的函数代码:" & tp, False)
            End Select
        Catch ex As Exception
            DispContant("操作失败:" & ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' save(...) command: "all", "matrix", "sym", "plural" or variable names, optionally followed by
    ''' a file name ending in .txt (text), .sk (binary), .xls/.xlsx (Excel) or .csv; without a file
    ''' name a save dialog asks for one.
    ''' </summary>
    Public Sub SaveData(ByVal arry() As String)
        Dim items As New List(Of String)(arry)
        Dim file As String = ""
        If items.Count > 0 Then
            Dim last As String = getSymMatrix(items(items.Count - 1))
            If Regex.IsMatch(last, "(?i)\.(txt|sk|xls|xlsx|csv)$") Then
                file = last
                items.RemoveAt(items.Count - 1)
            End If
        End If
        If items.Count = 0 OrElse (items.Count = 1 AndAlso items(0) = "") Then items = New List(Of String) From {"all"}
        If file = "" Then
            Using d As New SaveFileDialog
                d.Filter = "文本文件|*.txt|SK文件|*.sk|Excel文件|*.xls|CSV文件|*.csv"
                If d.ShowDialog <> DialogResult.OK Then Exit Sub
                file = d.FileName
            End Using
        End If
        Dim kind As Integer = 0
        Select Case IO.Path.GetExtension(file).ToLower
            Case ".sk" : kind = 1
            Case ".xls", ".xlsx" : kind = 2
            Case ".csv" : kind = 3
        End Select
        If SaveStream(items.ToArray, file, kind) Then
            DispContant("已保存到:" & file, False)
        Else
            DispContant("保存失败:" & file, False)
        End If
    End Sub
#End Region

#Region "数值命令"
    ''' <summary>Bitwise operations on integer matrices: 0 xor, 1 and, 2 or, 3 not.</summary>
    Public Sub BitRun(ByVal a As String, ByVal b As String, ByVal tp As Integer, ByVal name_ As String)
        Dim ma As Matrix = Nothing, mb As Matrix = Nothing
        If Not GetMatrixFromVar(a, 1, ma) Then Exit Sub
        If tp <> 3 AndAlso Not GetMatrixFromVar(b, 2, mb) Then Exit Sub
        Dim A_(,) As Double = ma.K1
        Dim r As Integer = A_.GetLength(0), c As Integer = A_.GetLength(1)
        If mb IsNot Nothing AndAlso mb.K1.Length <> 1 Then
            If A_.Length = 1 Then
                r = mb.K1.GetLength(0) : c = mb.K1.GetLength(1)
            ElseIf mb.K1.GetLength(0) <> r OrElse mb.K1.GetLength(1) <> c Then
                DispContant("两个参数维度不一致", False) : Exit Sub
            End If
        End If
        Dim ret(r - 1, c - 1) As Double
        For i As Integer = 0 To r - 1
            For j As Integer = 0 To c - 1
                Dim x As Double = If(A_.Length = 1, A_(0, 0), A_(i, j))
                If x <> Math.Floor(x) OrElse Math.Abs(x) > Long.MaxValue Then DispContant("位运算只接受整数", False) : Exit Sub
                Dim xa As Long = CLng(x)
                Dim yb As Long = 0
                If tp <> 3 Then
                    Dim y As Double = If(mb.K1.Length = 1, mb.K1(0, 0), mb.K1(i, j))
                    If y <> Math.Floor(y) OrElse Math.Abs(y) > Long.MaxValue Then DispContant("位运算只接受整数", False) : Exit Sub
                    yb = CLng(y)
                End If
                Select Case tp
                    Case 0 : ret(i, j) = xa Xor yb
                    Case 1 : ret(i, j) = xa And yb
                    Case 2 : ret(i, j) = xa Or yb
                    Case Else : ret(i, j) = Not xa
                End Select
            Next
        Next
        ShowMatrix(ret, name_)
    End Sub

    ''' <summary>
    ''' Moments of the data a: tp 1 origin moment E[x^k], tp 2 central moment E[(x-mean)^k]; k is
    ''' the order. With dim "1" (or "2") the moment is taken per column (per row).
    ''' </summary>
    Public Sub Moment(ByVal a As String, ByVal dimS As String, ByVal kS As String, ByVal name_ As String, ByVal tp As Integer)
        Dim ma As Matrix = Nothing
        If Not GetMatrixFromVar(a, 1, ma) Then Exit Sub
        Dim k As Double
        If Not GetDoubleFromStr(kS, k, 1, 2) Then Exit Sub
        Dim d As Integer = 0
        If dimS <> "" Then
            Dim dd As Double
            If Not GetDoubleFromStr(dimS, dd, 0, 3) Then Exit Sub
            d = CInt(dd)
        End If
        Dim X(,) As Double = ma.K1
        Dim r As Integer = X.GetLength(0), c As Integer = X.GetLength(1)
        Dim groups As New List(Of List(Of Double))
        If d = 1 Then
            For j As Integer = 0 To c - 1
                Dim l As New List(Of Double)
                For i As Integer = 0 To r - 1
                    l.Add(X(i, j))
                Next
                groups.Add(l)
            Next
        ElseIf d = 2 Then
            For i As Integer = 0 To r - 1
                Dim l As New List(Of Double)
                For j As Integer = 0 To c - 1
                    l.Add(X(i, j))
                Next
                groups.Add(l)
            Next
        Else
            Dim l As New List(Of Double)
            For Each v As Double In X
                l.Add(v)
            Next
            groups.Add(l)
        End If
        Dim ret(0, groups.Count - 1) As Double
        For g As Integer = 0 To groups.Count - 1
            Dim l As List(Of Double) = groups(g)
            Dim mean As Double = If(tp = 2, l.Average, 0.0)
            Dim s As Double = 0
            For Each v As Double In l
                s += MyPow(v - mean, k)
            Next
            ret(0, g) = s / l.Count
        Next
        ShowMatrix(ret, name_)
    End Sub

    ''' <summary>
    ''' Plane figure of the points (x, y) (a closed polygon): tp 2 (pgcent) its centroid [cx, cy];
    ''' tp 9 (mechmoi) its area moments of inertia [Ix, Iy, Ixy] about the axes through (x0, y0)
    ''' (default the centroid).
    ''' </summary>
    Public Sub Momentofinertia(ByVal xs As String, ByVal ys As String, ByVal x0s As String, ByVal y0s As String, ByVal name_ As String, ByVal tp As Integer)
        Dim mx As Matrix = Nothing, myv As Matrix = Nothing
        If Not GetMatrixFromVar(xs, 1, mx) OrElse Not GetMatrixFromVar(ys, 2, myv) Then Exit Sub
        If mx.K1.Length <> myv.K1.Length OrElse mx.K1.Length < 3 Then DispContant("x与y的长度必须相同且不少于3个点", False) : Exit Sub
        Dim x() As Double = CopyArry2DTo1D(mx.K1), y() As Double = CopyArry2DTo1D(myv.K1)
        Dim n As Integer = x.Length
        Dim A, Cx, Cy, sXX, sYY, sXY As Double
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod n
            Dim cr As Double = x(i) * y(j) - x(j) * y(i)
            A += cr
            Cx += (x(i) + x(j)) * cr
            Cy += (y(i) + y(j)) * cr
            sXX += (y(i) * y(i) + y(i) * y(j) + y(j) * y(j)) * cr
            sYY += (x(i) * x(i) + x(i) * x(j) + x(j) * x(j)) * cr
            sXY += (x(i) * y(j) + 2 * x(i) * y(i) + 2 * x(j) * y(j) + x(j) * y(i)) * cr
        Next
        A /= 2
        If A = 0 Then DispContant("多边形面积为0", False) : Exit Sub
        Cx /= (6 * A) : Cy /= (6 * A)
        If tp = 2 Then
            ShowMatrix(New Double(0, 1) {{Cx, Cy}}, name_)
            Exit Sub
        End If
        sXX /= 12 : sYY /= 12 : sXY /= 24
        Dim sg As Double = Math.Sign(A)
        sXX *= sg : sYY *= sg : sXY *= sg : A = Math.Abs(A)
        Dim px As Double = Cx, py As Double = Cy
        If x0s <> "" AndAlso Not GetDoubleFromStr(x0s, px, Cx, 3) Then Exit Sub
        If y0s <> "" AndAlso Not GetDoubleFromStr(y0s, py, Cy, 4) Then Exit Sub
        ' parallel axis theorem from the origin to (px, py)
        Dim rX As Double = sXX - A * (2 * py * Cy - py * py)
        Dim rY As Double = sYY - A * (2 * px * Cx - px * px)
        Dim rXY As Double = sXY - A * (px * Cy + py * Cx - px * py)
        ShowMatrix(New Double(0, 2) {{rX, rY, rXY}}, name_)
    End Sub

    ''' <summary>tp -1: text → its character codes; tp 1: codes (a matrix) → text.</summary>
    Public Sub StringToASCII(ByVal s As String, ByVal name_ As String, ByVal tp As Integer)
        If tp < 0 Then
            Dim t As String = getSymMatrix(s)
            If t = "" Then DispContant("空字符串", False) : Exit Sub
            Dim ret(0, t.Length - 1) As Double
            For i As Integer = 0 To t.Length - 1
                ret(0, i) = AscW(t(i))
            Next
            ShowMatrix(ret, name_)
        Else
            Dim m As Matrix = Nothing
            If Not GetMatrixFromVar(s, 1, m) Then Exit Sub
            Dim sb As New StringBuilder
            For Each v As Double In m.K1
                If v < 0 OrElse v > 65535 OrElse v <> Math.Floor(v) Then DispContant("错误的字符编码:" & v, False) : Exit Sub
                sb.Append(ChrW(CInt(v)))
            Next
            Dim i As Integer = SymIndex(name_)
            SymValue_(i).ArryValue.Add(sb.ToString)
            DispSyms(i)
        End If
    End Sub

    ''' <summary>
    ''' Tests and sums, picked by tp: 0 two-sample t test, 1 F test of variances, 2 χ² test
    ''' (observed a against expected b), 5 z test, each giving [statistic, p]; 3 running sum of a,
    ''' 4 differences of successive elements of a.
    ''' </summary>
    Public Sub Test(ByVal a As String, ByVal b As String, ByVal tp As Integer, ByVal name_ As String)
        Dim ma As Matrix = Nothing
        If Not GetMatrixFromVar(a, 1, ma) Then Exit Sub
        Dim x() As Double = CopyArry2DTo1D(ma.K1)
        If tp = 3 OrElse tp = 4 Then
            Dim r As Integer = ma.K1.GetLength(0), c As Integer = ma.K1.GetLength(1)
            If tp = 3 Then
                Dim ret(r - 1, c - 1) As Double
                Dim s As Double = 0
                For i As Integer = 0 To r - 1
                    For j As Integer = 0 To c - 1
                        s += ma.K1(i, j) : ret(i, j) = s
                    Next
                Next
                ShowMatrix(ret, name_)
            Else
                If x.Length < 2 Then DispContant("SumSub至少需要2个元素", False) : Exit Sub
                Dim d(x.Length - 2) As Double
                For i As Integer = 0 To x.Length - 2
                    d(i) = x(i + 1) - x(i)
                Next
                If r = 1 Then ShowMatrixByRow(d, 0) Else ShowMatrix(d, 0)
            End If
            Exit Sub
        End If
        Dim mb As Matrix = Nothing
        If Not GetMatrixFromVar(b, 2, mb) Then Exit Sub
        Dim y() As Double = CopyArry2DTo1D(mb.K1)
        If x.Length < 2 OrElse (y.Length < 2 AndAlso tp <> 5) Then DispContant("样本数据太少", False) : Exit Sub
        Dim stat, p As Double
        Select Case tp
            Case 0  ' Welch t test
                Dim mx As Double = x.Average, my_ As Double = y.Average
                Dim vx As Double = SampleVar(x), vy As Double = SampleVar(y)
                Dim se As Double = Math.Sqrt(vx / x.Length + vy / y.Length)
                stat = (mx - my_) / se
                Dim dfn As Double = (vx / x.Length + vy / y.Length) ^ 2 / ((vx / x.Length) ^ 2 / (x.Length - 1) + (vy / y.Length) ^ 2 / (y.Length - 1))
                p = 2 * StudentTUpper(Math.Abs(stat), dfn)
            Case 1  ' F test
                stat = SampleVar(x) / SampleVar(y)
                Dim d1 As Double = x.Length - 1, d2 As Double = y.Length - 1
                Dim cdf As Double = ClassMatrix.RegBeta(d1 / 2, d2 / 2, d1 * stat / (d1 * stat + d2))
                p = 2 * Math.Min(cdf, 1 - cdf)
            Case 2  ' chi-square goodness of fit
                If x.Length <> y.Length Then DispContant("两个参数长度必须相同", False) : Exit Sub
                For i As Integer = 0 To x.Length - 1
                    If y(i) <= 0 Then DispContant("期望频数必须大于0", False) : Exit Sub
                    stat += (x(i) - y(i)) ^ 2 / y(i)
                Next
                p = 1 - ClassMatrix.RegGammaP((x.Length - 1) / 2.0, stat / 2)
            Case 5  ' z test: sample a against mean b(0) with sample std, or two samples
                If y.Length = 1 Then
                    stat = (x.Average - y(0)) / Math.Sqrt(SampleVar(x) / x.Length)
                Else
                    stat = (x.Average - y.Average) / Math.Sqrt(SampleVar(x) / x.Length + SampleVar(y) / y.Length)
                End If
                p = 2 * (1 - NormalCdf(Math.Abs(stat)))
            Case Else
                DispContant("未知的检验类型", False) : Exit Sub
        End Select
        ShowMatrix(New Double(0, 1) {{stat, p}}, name_)
    End Sub

    Private Shared Function SampleVar(x() As Double) As Double
        Dim m As Double = x.Average
        Dim s As Double = 0
        For Each v As Double In x
            s += (v - m) ^ 2
        Next
        Return s / (x.Length - 1)
    End Function

    Private Shared Function NormalCdf(z As Double) As Double
        Return 0.5 * (1 + Math.Sign(z) * ClassMatrix.RegGammaP(0.5, z * z / 2))
    End Function

    ''' <summary>P(T &gt; t) for Student's t with df degrees of freedom.</summary>
    Private Shared Function StudentTUpper(t As Double, df As Double) As Double
        Return 0.5 * ClassMatrix.RegBeta(df / 2, 0.5, df / (df + t * t))
    End Function

    ''' <summary>
    ''' Excel serial day numbers: toNumber True turns a date/time text (or symbol) into its serial
    ''' number (days since 1899-12-30, fraction = time of day); False turns numbers into date text.
    ''' </summary>
    Public Sub XlsFormatTime(ByVal s As String, ByVal toNumber As Boolean)
        If toNumber Then
            Dim t As String = getSymMatrix(s)
            Dim d As DateTime
            If Not DateTime.TryParse(t, d) Then DispContant("错误的时间格式:" & t, False) : Exit Sub
            ShowMatrix(d.ToOADate, 0)
        Else
            Dim m As Matrix = Nothing
            If Not GetMatrixFromVar(s, 1, m) Then Exit Sub
            Dim l As New List(Of String)
            For Each v As Double In m.K1
                Try
                    l.Add(DateTime.FromOADate(v).ToString("yyyy-MM-dd HH:mm:ss"))
                Catch ex As Exception
                    DispContant("超出范围的时间数值:" & v, False) : Exit Sub
                End Try
            Next
            If l.Count = 1 Then ShowSym(l(0), 0) Else ShowSym(l, 0)
        End If
    End Sub
#End Region

#Region "运行代码"
    ''' <summary>
    ''' Runs command code as if each line were typed in the command box and Enter pressed: lines
    ''' are split on line breaks, // comments and blank lines skipped, and a line ending in " _" is
    ''' joined to the next. Runs until the end or until 停止 (stop) is chosen.
    ''' </summary>
    Public Sub RunProgromCode(ByVal code As String, ByRef e As KeyEventArgs)
        If code Is Nothing Then Exit Sub
        code = RunCall(code.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf))
        Dim lines() As String = code.Replace(vbCrLf, vbLf).Split(ChrW(10))
        Dim buf As String = ""
        StopRun_ = False
        For Each raw As String In lines
            If StopRun_ Then Exit For
            Dim ln As String = raw
            If ln.TrimEnd.EndsWith(" _") Then
                buf &= ln.TrimEnd.Substring(0, ln.TrimEnd.Length - 2)
                Continue For
            End If
            ln = buf & ln
            buf = ""
            ln = Regex.Replace(ln, "//.*$", "").Trim
            If ln = "" Then Continue For
            RunCommandLine(ln, e)
            Application.DoEvents()
        Next
        If buf.Trim <> "" AndAlso Not StopRun_ Then RunCommandLine(buf.Trim, e)
    End Sub

    ''' <summary>Set by 停止 (stop) to end a running command file or code.</summary>
    Public StopRun_ As Boolean = False
#End Region

End Class
