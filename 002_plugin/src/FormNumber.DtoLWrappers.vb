''' <summary>
''' Command forms of the d to l commands whose workers take other arguments (DataSmooth, Diag,
''' DialogShow, EulerSum, LendingRate): they read the typed arguments and hand on to the worker.
''' </summary>
Partial Public Class FormNumber

    ''' <summary>
    ''' DataSmooth(x[,weights[,radius[,power[,times]]]]): weighted moving average down each column
    ''' of x. An empty argument keeps the worker's default (no weights, radius -1, power 2, once).
    ''' </summary>
    Private Sub DataSmooth(ByVal x As String, ByVal w As String, ByVal r As String, ByVal p As String, ByVal t As String)
        Dim a(,) As Double = Nothing, wv() As Double = Nothing
        Dim radius As Double = -1, power As Double = 2, times As Double = 1
        If G2Mat(x, 1, a) = False Then Exit Sub
        If w <> "" AndAlso G2Vec(w, 2, wv) = False Then Exit Sub
        If r <> "" AndAlso G2Dbl(r, 3, radius) = False Then Exit Sub
        If p <> "" AndAlso G2Dbl(p, 4, power) = False Then Exit Sub
        If t <> "" AndAlso G2Dbl(t, 5, times) = False Then Exit Sub
        Dim re(,) As Double = ModuleExportFun.DataSmooth(a, wv, radius, power, CInt(times))
        If re Is Nothing Then DispContant("第2个参数的元素个数必须等于第1个参数的行数", False) : Exit Sub
        ShowMatrix(re, 0)
    End Sub

    ''' <summary>
    ''' Diag(K[,row,col]): the worker's diagonal matrix of K; row and col are 1-based, 0 or empty
    ''' for none (see the numeric Diag).
    ''' </summary>
    Private Sub Diag(ByVal s As String, ByVal sm As String, ByVal sn As String)
        Dim a(,) As Double = Nothing, re(,) As Double = Nothing
        Dim cm As Double = 0, cn As Double = 0
        If G2Mat(s, 1, a) = False Then Exit Sub
        If sm <> "" AndAlso G2Dbl(sm, 2, cm) = False Then Exit Sub
        If sn <> "" AndAlso G2Dbl(sn, 3, cn) = False Then Exit Sub
        If Diag(a, a.GetLength(0), CInt(cm), CInt(cn), re) = 0 Then
            DispContant("第2、3个参数超出矩阵的行列范围", False) : Exit Sub
        End If
        ShowMatrix(re, 0)
    End Sub

    ''' <summary>
    ''' DialogShow(title[,text]): shows text (a symbol vector one item a line, or the typed text) in
    ''' the read-only dialog; the Enter that ran it is swallowed and a new line begun.
    ''' </summary>
    Private Sub DialogShow(ByVal title As String, ByVal text As String, ByRef e As KeyEventArgs)
        Dim rich As New RichTextBox
        Dim i As Integer = GetSymIndex(text)
        rich.Text = If(i = -1, text, String.Join(vbCrLf, SymValue_(i).ArryValue.ToArray))
        ModuleFun.DialogShow(GetStringFromVar(title), rich)
        If e IsNot Nothing AndAlso Not IsRunMulComment Then
            e.SuppressKeyPress = True
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
    End Sub

    ''' <summary>
    ''' EulerSum(a) sums the series a (terms row by row) by Euler's transform; EulerSum2 (is2) first
    ''' turns a series of positive terms into an alternating one.
    ''' </summary>
    Private Sub EulerSum(ByVal s As String, ByVal is2 As Boolean)
        Dim a(,) As Double = Nothing
        If G2Mat(s, 1, a) = False Then Exit Sub
        ShowMatrix(If(is2, ModuleFun.EulerSum2(a, a.GetLength(0)), ModuleFun.EulerSum(a, a.GetLength(0))), 0)
    End Sub

    ''' <summary>
    ''' LendingRate(sum, money): the yearly rate at which the deposits money (n×2 rows of year and
    ''' amount, or the amounts of years 1, 2, ...) grow to sum at the end of the last year.
    ''' </summary>
    Private Sub LendingRate(ByVal ss As String, ByVal sm As String)
        Dim sum As Double, a(,) As Double = Nothing, outN(,) As Double = Nothing
        If G2Dbl(ss, 1, sum) = False OrElse G2Mat(sm, 2, a) = False Then Exit Sub
        Dim r As Double = ModuleExportFun.LendingRate(sum, a, outN)
        If Double.IsNaN(r) Then DispContant("第2个参数有误:年度必须是不小于1的整数", False) : Exit Sub
        ShowMatrix(r, 0)
    End Sub

End Class
