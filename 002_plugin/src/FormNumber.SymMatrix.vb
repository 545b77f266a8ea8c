Imports plugin.ModuleFun2
Partial Public Class FormNumber
    Inherits Form

    ' The symbolic-matrix commands of Case_s (FormNumber.CaseS.vb). A symbolic matrix is an object
    ' variable holding a ClassSymMatrix; an expression (text or symbol) is read as a 1×1 one.
    ' Results are new object variables in Names(0).

    Private Sub ShowSymMatrix(ByVal sm As ClassSymMatrix)
        If sm Is Nothing OrElse sm.ptr = IntPtr.Zero Then DispContant("符号矩阵运算出错", False) : Return
        sm.UpdateData()
        ShowObject(sm, 0)
    End Sub

    Private Shared Function FromPtr(ByVal p As IntPtr) As ClassSymMatrix
        Return New ClassSymMatrix With {.ptr = p}
    End Function

    ''' <summary>symmatrixtrace/det/sum/transpose/inverse/antisym(A).</summary>
    Private Sub SymMatrixOneFun(ByVal a As String, ByVal tp As SymExpressType_E)
        Dim sm = GetSymMatrix2D(a, True)
        If sm Is Nothing Then Return
        ShowSymMatrix(FromPtr(sym_oneFun(sm.ptr, tp)))
    End Sub

    ''' <summary>symmatrixsize(A): rows and columns; symmatrixtostring(A): the expression text.</summary>
    Private Sub SymMatrixOneFun2(ByVal a As String, ByVal tp As SymExpressType_E)
        Dim sm = GetSymMatrix2D(a, True)
        If sm Is Nothing Then Return
        If tp = SymExpressType_E.Size_E Then
            ShowMatrix(New Double(,) {{sm.rowNum, sm.colNum}}, Names(0))
        Else
            ShowSym(sm.GetExpress(True), 0)
        End If
    End Sub

    ''' <summary>symmatrixadd/sub/dot/cross/mul(A,B).</summary>
    Private Sub SymMatrixTwoFun(ByVal a As String, ByVal b As String, ByVal tp As SymExpressType_E)
        Dim x = GetSymMatrix2D(a, True)
        If x Is Nothing Then Return
        Dim y = GetSymMatrix2D(b, True)
        If y Is Nothing Then Return
        ShowSymMatrix(FromPtr(sym_sameTwoFun(x.ptr, y.ptr, tp)))
    End Sub

    ''' <summary>symmatrixtomatrix(A): the numeric matrix of an A without free symbols.</summary>
    Private Sub SymMatrixToMatrix(ByVal a As String, ByVal showErr As Boolean)
        Dim sm = GetSymMatrix2D(a, True)
        If sm Is Nothing Then Return
        Dim k(sm.rowNum - 1, sm.colNum - 1) As Double
        If sym_toMatrix2dDouble(sm.ptr, k(0, 0)) = 0 Then
            If showErr Then DispContant("符号矩阵含有未赋值的符号", False)
            Return
        End If
        ShowMatrix(k, Names(0))
    End Sub

    ''' <summary>symmatrixreplace(A,s1,v1,s2,v2,...): each symbol si replaced by vi (a number, or else an expression).</summary>
    Private Sub SymMatrixReplace(ByRef arry() As String)
        Dim sm = GetSymMatrix2D(arry(0), True)
        If sm Is Nothing Then Return
        Dim n As Integer = (arry.Length - 1) \ 2
        Dim src(n - 1), dst(n - 1) As String, isSym(n - 1) As Byte
        For i As Integer = 0 To n - 1
            src(i) = ArgText(arry(1 + 2 * i)).Trim.ToLower
            dst(i) = ArgText(arry(2 + 2 * i)).Trim.ToLower
            Dim d As Double
            isSym(i) = If(Double.TryParse(dst(i), d), CByte(0), CByte(1))
        Next
        ShowSymMatrix(sm.ReplaceSym(src, dst, isSym))
    End Sub

    ''' <summary>symmatrixdiff(A[,x[,n]]): the n-th derivative (default 1) by x (default x).</summary>
    Private Sub SymMatrixDiff(ByVal a As String, ByVal x As String, ByVal n0 As String)
        Dim sm = GetSymMatrix2D(a, True)
        If sm Is Nothing Then Return
        Dim n As Double = 1
        If n0 <> "" AndAlso Not ArgDouble(n0, 3, n) Then Return
        If n < 1 Then DispContant("第3个参数不能小于1", False) : Return
        ShowSymMatrix(sm.Diff(ArgText(x).Trim.ToLower, CInt(n)))
    End Sub

    ''' <summary>symmatrixdiffvector(f,x): the derivatives of f by each symbol of the vector x (sym_diffVector).</summary>
    Private Sub SymMatrixDiffVector(ByVal a As String, ByVal x As String)
        Dim f = GetSymMatrix2D(a, True)
        If f Is Nothing Then Return
        Dim v = GetSymMatrix2D(x, True)
        If v Is Nothing Then Return
        ShowSymMatrix(FromPtr(sym_diffVector(f.ptr, v.ptr)))
    End Sub

    ''' <summary>symmatrixsetbyindex(A,row,col,v): a copy of A with element (row,col), 1-based, set to v.</summary>
    Private Sub SymMatrixSetByIndex(ByRef arry() As String)
        Dim sm = GetSymMatrix2D(arry(0), True)
        If sm Is Nothing Then Return
        Dim r, c, d As Double
        If Not ArgDouble(arry(1), 2, r) OrElse Not ArgDouble(arry(2), 3, c) Then Return
        If r < 1 OrElse r > sm.rowNum OrElse c < 1 OrElse c > sm.colNum Then DispContant("行列号超出范围", False) : Return
        If GetDoubleFromVar(arry(3), d) Then
            ShowSymMatrix(sm.SetSymMatrixData(CInt(r) - 1, CInt(c) - 1, d))
        Else
            Dim p = GetSymMatrix2D(arry(3), True)
            If p Is Nothing Then Return
            ShowSymMatrix(sm.SetSymMatrixData(CInt(r) - 1, CInt(c) - 1, p))
        End If
    End Sub

    ''' <summary>symmatrixgetrow/getcol(A,i): row or column i (1-based).</summary>
    Private Sub SymMatrixRowCol(ByVal a As String, ByVal i0 As String, ByVal isRow As Boolean)
        Dim sm = GetSymMatrix2D(a, True)
        If sm Is Nothing Then Return
        Dim i As Double
        If Not ArgDouble(i0, 2, i) Then Return
        If i < 1 OrElse i > If(isRow, sm.rowNum, sm.colNum) Then DispContant("第2个参数超出范围", False) : Return
        ShowSymMatrix(sm.GetRowCol(CInt(i) - 1, If(isRow, CByte(1), CByte(0))))
    End Sub

    ''' <summary>symmatrixaxisso3(angle[,axis]): the rotation matrix about axis x, y or z by the symbol angle.</summary>
    Private Sub SymMatrixAxisSO3(ByVal angle As String, ByVal axis As String)
        Dim ax As Integer = "xyz".IndexOf(ArgText(axis).Trim.ToLower) + 1
        If ax < 1 OrElse ArgText(axis).Trim.Length <> 1 Then DispContant("第2个参数应为x,y或z", False) : Return
        Dim sm = (New ClassSymMatrix).CreateSO3ByAxis(ArgText(angle), CByte(ax))
        If sm Is Nothing Then DispContant("第1个参数应为以字母开头的符号", False) : Return
        ShowSymMatrix(sm)
    End Sub

    ''' <summary>symmatrixtaylor(A[,x[,x0[,n]]]): the Taylor polynomial of order n (default 3) at x0 (default 0) in x (default x).</summary>
    Private Sub SymMatrixTaylor(ByVal a As String, ByVal x As String, ByVal x00 As String, ByVal n0 As String)
        Dim sm = GetSymMatrix2D(a, True)
        If sm Is Nothing Then Return
        Dim x0 As Double = 0, n As Double = 3
        If x00 <> "" AndAlso Not ArgDouble(x00, 3, x0) Then Return
        If n0 <> "" AndAlso Not ArgDouble(n0, 4, n) Then Return
        If n < 1 Then DispContant("第4个参数不能小于1", False) : Return
        ShowSymMatrix(sm.Taylor(If(x = "", "x", ArgText(x).Trim.ToLower), x0, CInt(n)))
    End Sub

    Private Sub SymMatrixToLaTeX(ByVal a As String)
        Dim sm = GetSymMatrix2D(a, True)
        If sm Is Nothing Then Return
        ShowSym(sm.GetLatex(), 0)
    End Sub

    Private Sub SymMatrixToShow(ByVal a As String)
        Dim sm = GetSymMatrix2D(a, True)
        If sm Is Nothing Then Return
        DispContant(sm.GetExpress(False), False)
    End Sub
End Class
