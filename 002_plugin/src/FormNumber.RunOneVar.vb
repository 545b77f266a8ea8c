' Runs one named matrix command on a single input matrix. The lowercase command string picks the
' operation, which writes a scalar or matrix into ret and a size into n. Sizes come from arry1 and
' the m field of the Math1 entry at i_Math, or at i_value for the lup and lupq families and
' scatter. Commands that yield several matrices show them with ShowMatrix in slots 0 to 3 and
' return False, as do bad shapes and failed routines, which report through DispContant. A True
' return leaves the result in ret and n, and an unknown command also sets j to -10.
Imports plugin.a
Imports plugin.Draw

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every parameter is ByRef, so n, j, ret and arry2 act as outputs, and a ReDim or reassignment
    ''' of ret here replaces the caller's array instead of filling it.
    ''' </summary>
    Private Function Run_Call_OneVar(ByRef arry1 As Double(,), ByRef arry2 As Double(,), ByRef n As Integer, ByRef j As Integer, ByRef i As Integer, ByRef i_value As Integer, ByRef commant As String, ByRef i_Math As Integer, ByRef ret(,) As Double)
        Dim r As Integer
        ' The default n is the element count divided by m with integer division, e.g. 6 elements
        ' and m of 2 give n of 3; several cases test this value before overwriting it.
        n = arry1.Length \ Math1(i_Math).m

        Select Case commant
            Case "pgarea"
                ' Polygon area needs m exactly 2, matching the two-row rule in the message; the
                ' result is a scalar, so n becomes 1.
                If Math1(i_Math).m = 2 Then
                    ret(0, 0) = Run_Function.POlyArea(arry1)
                    n = 1
                Else
                    DispContant("PgArea函数接收的参数必须是行数为2的矩阵。", False)
                    Return False
                End If
            Case "get"
                n = GetMatrix(arry1, Math1(i_Math).m, 0, 0, ret)
            Case "rank"
                ' The row count comes from GetLength(0) and the column count from total length
                ' over rows, e.g. 12 elements in 3 rows give 4 columns.
                ret(0, 0) = ModuleFun2.matrixRank(arry1(0, 0), arry1.GetLength(0), CInt(arry1.Length / arry1.GetLength(0)))
                n = 1
            Case "llt"
                ' For Cholesky, n is taken as m and the element count must equal n squared, so an
                ' m of 3 needs exactly 9 elements.
                n = Math1(i_Math).m
                If arry1.Length <> n * n Then
                    DispContant("只有方阵才能进行乔累斯基分解.", False)
                    Return False
                End If
                If Run_Function.Math_Matrix_LLt(arry1, ret) = False Then
                    DispContant("此矩阵不能进行乔累斯基分解.", False)
                    Return False
                End If
            Case "lup", "lup2"
                n = Math1(i_value).m
                If n * n <> arry1.Length Then
                    DispContant("只有方阵才能进行列主元三角分解分解.", False)
                    Return False
                End If

                ' VB array sizes are upper bounds, so decrementing first makes each factor n+1
                ' square, e.g. m of 3 gives n of 2 and 3 by 3 arrays for P, L and U; the reduced n
                ' is also what the routine receives.
                n -= 1
                Dim p0 As Double(,) = New Double(n, n) {}
                Dim l0 As Double(,) = New Double(n, n) {}
                Dim u0 As Double(,) = New Double(n, n) {}
                ' lup and lup2 differ only in the final Boolean passed to Math_Matrix_LUP, and
                ' both show U in slot 0, P in 1 and L in 2.
                If commant = "lup" Then
                    If Run_Function.Math_Matrix_LUP(arry1, u0, l0, p0, n, False) = False Then
                        DispContant("执行命令的时候出错,请确认你的矩阵非奇异.", False)
                        Return False
                    End If
                    ShowMatrix(u0, 0)
                    ShowMatrix(p0, 1)
                    ShowMatrix(l0, 2)
                    ' False is returned after a successful display, so False alone does not mean
                    ' failure; the factors are not left in ret.
                    Return False
                Else
                    If Run_Function.Math_Matrix_LUP(arry1, u0, l0, p0, n, True) = False Then
                        DispContant("执行命令的时候出错,请确认你的矩阵非奇异.", False)
                        Return False
                    End If
                    ShowMatrix(u0, 0)
                    ShowMatrix(p0, 1)
                    ShowMatrix(l0, 2)
                    Return False
                End If
            Case "lupq", "lupq2"
                n = Math1(i_value).m
                If n * n <> arry1.Length Then
                    DispContant("只有方阵才能进行全选主元三角分解分解.", False)
                    Return False
                End If

                ' Same sizing as the lup case, but the full-pivot routine fills two permutation
                ' matrices, p_q and p_p.
                n -= 1
                Dim p_p As Double(,) = New Double(n, n) {}
                Dim p_q As Double(,) = New Double(n, n) {}
                Dim l0 As Double(,) = New Double(n, n) {}
                Dim u0 As Double(,) = New Double(n, n) {}
                If commant = "lupq" Then
                    If Run_Function.Math_Matrix_LUPQ(arry1, u0, l0, p_q, p_p, n, False) = False Then
                        DispContant("执行命令的时候出错,请确认你的矩阵非奇异.", False)
                        Return False
                    End If
                    ' The slot order differs from the lup case: U, then L, then p_p and p_q.
                    ShowMatrix(u0, 0)
                    ShowMatrix(l0, 1)
                    ShowMatrix(p_p, 2)
                    ShowMatrix(p_q, 3)
                    Return False
                Else
                    If Run_Function.Math_Matrix_LUPQ(arry1, u0, l0, p_q, p_p, n, True) = False Then
                        DispContant("执行命令的时候出错,请确认你的矩阵非奇异.", False)
                        Return False
                    End If
                    ShowMatrix(u0, 0)
                    ShowMatrix(l0, 1)
                    ShowMatrix(p_p, 2)
                    ShowMatrix(p_q, 3)
                    Return False
                End If
            Case "mulsum"
                ret(0, 0) = Run_Function.Math_MulSum(arry1, Math1(i_Math).m, arry1.Length)
                n = 1
            Case "sum"
                ret(0, 0) = PowerSum(arry1, Math1(i_Math).m, 1)
                n = 1
            Case "colsum"
                ' ColSum's result replaces ret as a whole, while n is still set to 1.
                ret = ColSum(arry1, 1)
                n = 1
            Case "svd2"
                ' SVD2 takes the whole Math1 entry and produces its own output, hence the
                ' immediate False.
                SVD2(Math1(i_Math))
                Return False
            Case "pinv2"
                n = Run_Function.Math_Matrix_Pinv2(arry1, 0, Math1(i_Math).m, ret)
            Case "rpd"
                n = Math1(i_Math).m
                If n * n <> arry1.Length Then
                    DispContant("只有可逆的方阵才能进行右极分解", False)
                    Return False
                End If
                ' The two factors land in arry2 and ret and are shown in slots 0 and 1; the lpd
                ' case repeats this pattern with Math_Matrix_VR.
                If Run_Function.Math_Matrix_RU(arry1, n, arry2, ret) = False Then

                    DispContant("右极分解失败", False)
                    Return False
                End If
                ShowMatrix(arry2, 0)
                ShowMatrix(ret, 1)
                Return False
            Case "lpd"
                n = Math1(i_Math).m
                If n * n <> arry1.Length Then
                    DispContant("只有可逆的方阵才能进行左极分解", False)
                    Return False
                End If
                If Run_Function.Math_Matrix_VR(arry1, n, arry2, ret) = False Then
                    DispContant("左极分解失败", False)
                    Return False
                End If
                ShowMatrix(arry2, 0)
                ShowMatrix(ret, 1)
                Return False

            Case "gs"
                ' n is set from the routine's return value, yet the function returns False right
                ' after showing arry2 and ret.
                n = Run_Function.Math_Matrix_SG(arry1, arry2, ret)
                ShowMatrix(arry2, 0)
                ShowMatrix(ret, 1)
                Return False
            Case "inv"  '求逆
                ' n still holds the default length divided by m, so equality with m means a square
                ' input, e.g. 9 elements with m of 3.
                If n <> Math1(i_Math).m Then
                    DispContant("只有方阵才能求逆。", False)
                    Return False
                Else
                    ' ret is resized to n by n before inversion, so the routine writes into an
                    ' array of the right shape.
                    ReDim ret(n - 1, n - 1)
                    If Run_Function.MatrixInv(arry1, ret) = False Then
                        DispContant("求逆失败。注意：奇异矩阵不能求逆。", False)
                        Return False
                    End If
                End If

            Case "polyfactors" '多项式转化矩阵
                n = PolyType1(arry1, Math1(i_Math).m, Math1(i_Math).Name, 1, ret)
                ' PolyType1 returning zero counts as failure, and no message is shown at this
                ' point.
                If n = 0 Then Return False

            Case "vander" '构建范德蒙(Vandermonde)矩阵

                If arry1.Length < 2 Then
                    DispContant("构建范德蒙(Vandermonde)矩阵时,其矩阵里的元素不能少于2个", False)
                    Return False
                End If

                ' n here is the total element count rather than a column count, which is why at
                ' least 2 elements are required above.
                n = arry1.Length
                Vandermonde(arry1, Math1(i_Math).m, ret)
            Case "transpose" '转置
                Run_Function.Math_Matrix_T(arry1, ret)
            Case "matrixproperty" '矩阵性质
                ' ret becomes one row of three flags starting at 0. Column 2 comes from Spd, and
                ' columns 0 and 1 from Math_Matrix_SPD: 1 sets both, 0 sets only column 0, and any
                ' other value leaves both at 0.
                ReDim ret(0, 2)
                If Spd(arry1, Math1(i_Math).m) = True Then ret(0, 2) = 1
                n = Run_Function.Math_Matrix_SPD(arry1)
                If n = 1 Then
                    ret(0, 0) = 1
                    ret(0, 1) = 1
                ElseIf n = 0 Then
                    ret(0, 0) = 1
                End If
                ' n served as a temporary for the SPD code and is reset to 1 for the one-row
                ' result.
                n = 1
            Case "scatter" '散列矩阵
                n = Run_Function.Math_Matrix_Scatter(arry1, Math1(i_value).m, ret)
            Case "stm" '对称三角矩阵
                ' The default n is passed unchanged, and a False from the routine is reported as
                ' non-symmetric input.
                If Run_Function.Math_Matrix_SymTridMatrix(arry1, n, False, ret) = False Then
                    DispContant("本函数只针对称矩阵", False)
                    Return False
                End If
            Case "norm"
                ret(0, 0) = norm(arry1, Math1(i_Math).m, 2)
                n = 1
            Case "schmidt"
                If Run_Function.Math_Matrix_Schmidt(arry1, ret) = False Then
                    DispContant("运算出错。。请检查是否是方阵。", False)
                    Return False
                Else
                    n = Math1(i_Math).m
                End If
            Case "disp"
                ' GetK fills ret from the Math1 entry itself, so arry1 plays no part in disp.
                Math1(i_Math).GetK(ret)
                n = Math1(i_Math).m
            Case "lu"
                If n <> Math1(i_Math).m Then
                    DispContant("只有方阵才能LU分解。", False)
                    Return False
                Else
                    If Run_Function.Math_Matrix_LU(arry1, n, arry2, ret) = False Then
                        DispContant("LU分解失败。请检查其行列式是否为0。", False)
                        Return False
                    Else
' This label is shared with lu2, so both decompositions display their factors and return the same
' way.
LabelLU:
                        ShowMatrix(arry2, 0)
                        ShowMatrix(ret, 1)
                        Return False
                    End If
                End If
            Case "lu2"
                If n <> Math1(i_Math).m Then
                    DispContant("只有方阵才能LU分解。", False)
                    Return False
                Else
                    If Run_Function.Math_Matrix_LU2(arry1, n, arry2, ret) = False Then
                        DispContant("LU分解失败。请检查其行列式是否为0。", False)
                        Return False
                    Else
                        ' Jumps into the lu branch to reuse its display and return.
                        GoTo LabelLU
                    End If
                End If

            Case "qr"
                If Run_Function.Math_Matrix_QR(arry1, arry2, ret) = False Then
                    DispContant("QR分解失败。注意本函数只有正定矩阵才能QR分解。请尝试函数 qr2", False)
                    Return False
                Else
                    ShowMatrix(arry2, 0)
                    ShowMatrix(ret, 1)
                    Return False
                End If
            Case "qr2"
                ' n and r go to the routine by reference, and the factors are then shown from
                ' arry2 and ret.
                If Run_Function.Math_Matrix_QR22(arry1, arry2, ret, n, r) = False Then
                    DispContant("QR分解失败。", False)
                    Return False
                Else
                    ShowMatrix(arry2, 0)
                    ShowMatrix(ret, 1)
                    Return False
                End If

            Case "trace"
                ' This uses the default n: 9 elements with m of 3 give n of 3 and pass, while 6
                ' elements with m of 2 give n of 3 and fail because 9 differs from 6.
                If n * n <> arry1.Length Then
                    DispContant("只有方阵才能求迹.", False)
                    Return False
                Else
                    ret(0, 0) = Run_Function.Math_Matrix_Trace(arry1, n)
                    n = 1
                End If

            Case Else
                ' An unrecognized command reaches the final True, and j set to -10 is the only
                ' sign it was not handled.
                j = -10

        End Select
        Return True
    End Function
End Class
