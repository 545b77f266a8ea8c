Partial Public Class FormNumber
    Inherits Form

    ' The symbol-vector and data commands of Case_s (FormNumber.CaseS.vb). A symbol vector is a
    ' symbol variable (SymValue_) holding a list of strings; results go to Names(0).

    ''' <summary>The items of symbol vector s, or s itself as one item when it is no symbol.</summary>
    Private Function SymItems(ByVal s As String) As List(Of String)
        Dim i As Integer = GetSymIndex(s)
        If i = -1 Then Return New List(Of String) From {s}
        Return CType(SymValue_(i), ClassSym).ArryValue.Cast(Of Object).Select(Function(o) CStr(o)).ToList
    End Function

    ''' <summary>symvectorcreate(a,b,...): a symbol vector of the items (symbols are spread out).</summary>
    Private Sub SymVectorCreate(ByRef arry() As String)
        ShowSym(arry.Where(Function(s) s IsNot Nothing).SelectMany(Function(s) SymItems(s)).ToList, 0)
    End Sub

    ''' <summary>symvectorappend(v,a,b,...): v followed by the other items.</summary>
    Private Sub SymVectorAppend(ByRef arry() As String)
        SymVectorCreate(arry)
    End Sub

    ''' <summary>symvectoradd(a,b): item-wise joined strings; a single item pairs with every item of the other.</summary>
    Private Sub SymVectorAdd(ByVal a As String, ByVal b As String)
        Dim x = SymItems(a), y = SymItems(b)
        Dim n As Integer = Math.Max(x.Count, y.Count)
        If x.Count <> y.Count AndAlso x.Count <> 1 AndAlso y.Count <> 1 Then DispContant("两个符号向量长度不一致", False) : Return
        ShowSym(Enumerable.Range(0, n).Select(Function(i) x(If(x.Count = 1, 0, i)) & y(If(y.Count = 1, 0, i))).ToList, 0)
    End Sub

    ''' <summary>symvectorfind(v,s): the 1-based positions of the items equal to s (0 when none).</summary>
    Private Sub SymVectorFind(ByVal v As String, ByVal s As String)
        Dim x = SymItems(v), t As String = ArgText(s)
        Dim idx() As Double = Enumerable.Range(0, x.Count).Where(Function(i) x(i) = t).Select(Function(i) CDbl(i + 1)).ToArray
        If idx.Length = 0 Then idx = New Double() {0}
        ShowMatrix(idx, 0)
    End Sub

    ''' <summary>symvectorgetbyindex(v,i): the items at the 1-based positions i (a number or matrix).</summary>
    Private Sub SymVectorGetByIndex(ByVal v As String, ByVal i0 As String)
        Dim x = SymItems(v), m As Matrix = Nothing
        If GetMatrixFromVar(i0, 2, m) = False Then Return
        Dim ret As New List(Of String)
        For Each d As Double In m.K1
            If d < 1 OrElse d > x.Count Then DispContant("第2个参数超出范围", False) : Return
            ret.Add(x(CInt(d) - 1))
        Next
        ShowSym(ret, 0)
    End Sub

    ''' <summary>symvectormerge(v[,sep]): the items joined into one string.</summary>
    Private Sub SymVectorMerge(ByVal v As String, ByVal sep As String)
        ShowSym(String.Join(ArgText(sep).Replace("\n", vbCrLf), SymItems(v)), 0)
    End Sub

    Private Sub SymVectorRemoveRepeat(ByVal v As String)
        ShowSym(SymItems(v).Distinct.ToList, 0)
    End Sub

    ''' <summary>symvectorreplace(v,old[,new]): old replaced by new (default empty) inside every item.</summary>
    Private Sub SymVectorReplace(ByVal v As String, ByVal o As String, ByVal nw As String)
        Dim a As String = ArgText(o), b As String = ArgText(nw)
        If a = "" Then DispContant("第2个参数不能为空", False) : Return
        ShowSym(SymItems(v).Select(Function(s) s.Replace(a, b)).ToList, 0)
    End Sub

    Private Sub SymVectorSize(ByVal v As String)
        ShowMatrix(CDbl(SymItems(v).Count), 0)
    End Sub

    ''' <summary>size(x): rows and columns of a matrix, or the item count of a symbol vector.</summary>
    Private Sub SymLength(ByVal v As String)
        Dim i As Integer = GetMathIndex(v)
        If i <> -1 Then
            ShowMatrix(New Double(,) {{Math1(i).K1.GetLength(0), Math1(i).K1.GetLength(1)}}, Names(0))
        Else
            SymVectorSize(v)
        End If
    End Sub

    Private Sub SymVectorToUpperOrToLower(ByVal v As String, ByVal upper As Boolean)
        ShowSym(SymItems(v).Select(Function(s) If(upper, s.ToUpper, s.ToLower)).ToList, 0)
    End Sub

    Private Overloads Sub SymVectorReverse(ByVal v As String)
        Dim x = SymItems(v)
        x.Reverse()
        ShowSym(x, 0)
    End Sub

    ''' <summary>symvectorcount(v): the distinct items (ModuleFun.SymVectorCount order) and, as the second result, their counts.</summary>
    Private Overloads Sub SymVectorCount(ByVal v As String)
        Dim ret As ArrayList = Nothing, cnt(0, 0) As Double
        ModuleFun.SymVectorCount(New ArrayList(SymItems(v)), ret, cnt)
        ShowSym(ret, 0)
        If Names.Length > 1 Then ShowMatrix(cnt, Names(1))
    End Sub

    ''' <summary>symvectorfrommatrix(x): the elements of a matrix as strings, row by row.</summary>
    Private Sub SymVectorFromMatrix(ByVal x As String)
        Dim m As Matrix = Nothing
        If GetMatrixFromVar(x, 1, m) = False Then Return
        ShowSym(CopyArry2DTo1D(m.K1).Select(Function(d) d.ToString).ToList, 0)
    End Sub

    ''' <summary>symvectorintersect/union/except(a,b): code 0, 1, 2.</summary>
    Private Sub SymVectorFun2Var(ByVal a As String, ByVal b As String, ByVal code As Integer)
        Dim x = SymItems(a), y = SymItems(b)
        Select Case code
            Case 0 : ShowSym(x.Intersect(y).ToList, 0)
            Case 1 : ShowSym(x.Union(y).ToList, 0)
            Case Else
                Dim r = x.Except(y).ToList
                If r.Count = 0 Then DispContant("结果为空", False) : Return
                ShowSym(r, 0)
        End Select
    End Sub

    ''' <summary>solveequationbysylvester(A,B,C): X with A X + X B = C (ModuleExportFun.SolveEquationBySylvester).</summary>
    Private Sub SolveEquBySylvester(ByVal a As String, ByVal b As String, ByVal c As String)
        Dim A_ As Matrix = Nothing, B_ As Matrix = Nothing, C_ As Matrix = Nothing
        If GetMatrixFromVar(a, 1, A_) = False OrElse GetMatrixFromVar(b, 2, B_) = False OrElse GetMatrixFromVar(c, 3, C_) = False Then Return
        Dim x(,) As Double = SolveEquationBySylvester(A_.K1, B_.K1, C_.K1)
        If x Is Nothing Then DispContant("A,B须为方阵,C的维数须为A的行数×B的列数", False) : Return
        ShowMatrix(x, 0)
    End Sub

    ''' <summary>
    ''' standardnorm (1): x/‖x‖; standardscore (2): (x-mean)/std; standarddeviation (3): x-mean;
    ''' standardone (4): (x-min)/(max-min); over all elements of x.
    ''' </summary>
    Private Sub Standardization(ByVal x As String, ByVal code As Integer)
        Dim m As Matrix = Nothing
        If GetMatrixFromVar(x, 1, m) = False Then Return
        Dim v() As Double = CopyArry2DTo1D(m.K1)
        Dim mean As Double = v.Average, mn As Double = v.Min, mx As Double = v.Max
        Dim sd As Double = If(v.Length > 1, Math.Sqrt(v.Sum(Function(d) (d - mean) ^ 2) / (v.Length - 1)), 0)
        Dim nr As Double = Math.Sqrt(v.Sum(Function(d) d * d))
        Dim k(,) As Double = CType(m.K1.Clone, Double(,))
        For i As Integer = 0 To k.GetLength(0) - 1
            For j As Integer = 0 To k.GetLength(1) - 1
                Select Case code
                    Case 1 : k(i, j) = If(nr = 0, 0, k(i, j) / nr)
                    Case 2 : k(i, j) = If(sd = 0, 0, (k(i, j) - mean) / sd)
                    Case 3 : k(i, j) = k(i, j) - mean
                    Case Else : k(i, j) = If(mx = mn, 0, (k(i, j) - mn) / (mx - mn))
                End Select
            Next
        Next
        ShowMatrix(k, 0)
    End Sub
End Class
