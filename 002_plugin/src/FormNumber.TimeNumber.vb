' Holds the form's handlers for several computation commands. Each handler receives its arguments
' as strings. A string names either a stored matrix variable, looked up through GetMathIndex in
' Math1, or a plain number. Each handler checks the counts and shapes, hands the arrays to a
' Run_Function routine, and shows the result through ShowMatrix, ShowMatrixByRow or 显示矩阵. Any bad
' argument is reported with DispContant(…, False), and the handler exits before anything is shown.
' The commands cover element-wise time values, relative error, submatrix extraction,
' packed-storage LDLT/LLT decomposition, solving and multiplication, and exponential-smoothing
' forecasts.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Math

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "时间多项式的拟合函数"
    ''' <summary>
    ''' Builds one output matrix from six components, each given as a number, a one-element matrix
    ''' or a full matrix. A first pass fixes the output shape. A second pass broadcasts scalars to
    ''' that shape. Each element is then validated and converted by Run_Function.
    ''' </summary>
    Private Sub GetTimeNumber(ByVal y1 As String, ByRef m1 As String, ByRef d1 As String, ByRef h1 As String, ByRef f1 As String, ByRef s1 As String)
        Dim i As Integer
        Dim y11(,) As Double = New Double(0, 0) {}
        Dim m11(,) As Double = New Double(0, 0) {}
        Dim d11(,) As Double = New Double(0, 0) {}
        Dim h11(,) As Double = New Double(0, 0) {}
        Dim f11(,) As Double = New Double(0, 0) {}
        Dim s11(,) As Double = New Double(0, 0) {}
        Dim B11(,) As Double = New Double(0, 0) {}
        Dim y0 As Double
        Dim kkk As Integer

        ' Starting at 1×1 means that when every argument is a scalar or empty, the output is a
        ' single element.
        Dim R1 As Integer = 1
        Dim C1 As Integer = 1
        Dim CF1 As Integer

        ' First pass: only matrix variables affect the shape here, and literals are parsed later.
        If y1 <> "" Then
            CF1 = GetMathIndex(y1)
            If CF1 <> -1 Then         '被    拟     合    的     数     中
                R1 = Math1(CF1).m
                C1 = Math1(CF1).K1.Length
                ' kkk remembers the 1-based position of the argument whose shape was adopted, so
                ' later mismatch messages can name both arguments.
                kkk = 1
            End If
        End If

        If m1 <> "" Then
            CF1 = GetMathIndex(m1)
            If CF1 <> -1 Then         '被    拟     合    的     数     中
                ' C1 still equal to 1 means no multi-element matrix has been seen yet, so this one
                ' sets R1 and C1.
                If C1 = 1 Then
                    R1 = Math1(CF1).m
                    C1 = Math1(CF1).K1.Length
                    kkk = 2

                ElseIf Math1(CF1).K1.Length <> 1 AndAlso ((Math1(CF1).m <> R1) Or (Math1(CF1).K1.Length <> C1)) Then
                    ' Reached when this matrix has more than one element and its row count or
                    ' element count differs from the adopted shape. One-element matrices never
                    ' fail this check.
                    DispContant("第" & kkk.ToString & "、2个矩阵变量维数不对应", False)
                    Exit Sub
                End If
            End If
        End If

        If d1 <> "" Then
            CF1 = GetMathIndex(d1)
            If CF1 <> -1 Then         '被    拟     合    的     数     中
                If C1 = 1 Then
                    R1 = Math1(CF1).m
                    C1 = Math1(CF1).K1.Length
                    kkk = 3

                ElseIf Math1(CF1).K1.Length <> 1 AndAlso ((Math1(CF1).m <> R1) Or (Math1(CF1).K1.Length <> C1)) Then
                    DispContant("第" & kkk.ToString & "、3个矩阵变量维数不对应", False)
                    Exit Sub
                End If
            End If
        End If

        If h1 <> "" Then
            CF1 = GetMathIndex(h1)
            If CF1 <> -1 Then         '被    拟     合    的     数     中
                If C1 = 1 Then
                    R1 = Math1(CF1).m
                    C1 = Math1(CF1).K1.Length
                    kkk = 4

                ElseIf Math1(CF1).K1.Length <> 1 AndAlso ((Math1(CF1).m <> R1) Or (Math1(CF1).K1.Length <> C1)) Then
                    DispContant("第" & kkk.ToString & "、4个矩阵变量维数不对应", False)
                    Exit Sub

                End If
            End If
        End If

        If f1 <> "" Then
            CF1 = GetMathIndex(f1)
            If CF1 <> -1 Then         '被    拟     合    的     数     中
                If C1 = 1 Then
                    R1 = Math1(CF1).m
                    C1 = Math1(CF1).K1.Length
                    kkk = 5

                ElseIf Math1(CF1).K1.Length <> 1 AndAlso ((Math1(CF1).m <> R1) Or (Math1(CF1).K1.Length <> C1)) Then
                    DispContant("第" & kkk.ToString & "、5个矩阵变量维数不对应", False)
                    Exit Sub

                End If
            End If
        End If

        If s1 <> "" Then
            CF1 = GetMathIndex(s1)
            If CF1 <> -1 Then         '被    拟     合    的     数     中
                If C1 = 1 Then
                    R1 = Math1(CF1).m
                    C1 = Math1(CF1).K1.Length
                    kkk = 6

                ElseIf Math1(CF1).K1.Length <> 1 AndAlso ((Math1(CF1).m <> R1) Or (Math1(CF1).K1.Length <> C1)) Then
                    DispContant("第" & kkk.ToString & "、6个矩阵变量维数不对应", False)
                    Exit Sub

                End If
            End If
        End If
        ' At this point C1 holds the total element count, not the column count, so it is moved to
        ' CF1 and divided by the rows.
        CF1 = C1
        C1 = CF1 \ R1 '计算输出的列数
        kkk = R1 * C1
        ' Converts the column count to an upper bound for the array. Example: 3 rows and 12
        ' elements give C1 = 4 and kkk = 12 = CF1, so C1 becomes 3, meaning columns 0..3. With all
        ' scalars, R1 = 1 and C1 = 1 give the bounds 0,0.
        If kkk > CF1 Then C1 = C1 - 2 Else If kkk = CF1 Then C1 = C1 - 1

        R1 = R1 - 1
        ' Each component array is allocated at the output shape. An argument left empty therefore
        ' contributes zeros to every element.
        y11 = New Double(R1, C1) {}
        m11 = New Double(R1, C1) {}
        d11 = New Double(R1, C1) {}
        h11 = New Double(R1, C1) {}
        f11 = New Double(R1, C1) {}
        s11 = New Double(R1, C1) {}
        B11 = New Double(R1, C1) {}

        ' Second pass: a literal must parse with CDbl, and its failure exits with the argument's
        ' 1-based position.
        If y1 <> "" Then
            CF1 = GetMathIndex(y1)
            If CF1 = -1 Then
                Try
                    y0 = CDbl(y1)
                Catch ex As Exception
                    DispContant("第1个变量有误", False)
                    Exit Sub
                End Try
                For i = 0 To R1
                    For kkk = 0 To C1
                        y11(i, kkk) = y0
                    Next
                Next
            Else
                If Math1(CF1).K1.Length = 1 Then
                    y0 = Math1(CF1).K1(0, 0)
                    For i = 0 To R1
                        For kkk = 0 To C1
                            y11(i, kkk) = y0
                        Next
                    Next
                Else
                    ' A multi-element matrix replaces the allocated array with the stored array
                    ' reference itself. It is only read below.
                    y11 = Math1(CF1).K1
                End If
            End If
        End If

        If m1 <> "" Then
            CF1 = GetMathIndex(m1)
            If CF1 = -1 Then
                Try
                    y0 = CDbl(m1)
                Catch ex As Exception
                    DispContant("第2个变量有误", False)
                    Exit Sub
                End Try
                For i = 0 To R1
                    For kkk = 0 To C1
                        m11(i, kkk) = y0
                    Next
                Next
            Else
                If Math1(CF1).K1.Length = 1 Then
                    y0 = Math1(CF1).K1(0, 0)
                    For i = 0 To R1
                        For kkk = 0 To C1
                            m11(i, kkk) = y0
                        Next
                    Next
                Else
                    m11 = Math1(CF1).K1
                End If
            End If
        End If

        If d1 <> "" Then
            CF1 = GetMathIndex(d1)
            If CF1 = -1 Then
                Try
                    y0 = CDbl(d1)
                Catch ex As Exception
                    DispContant("第3个变量有误", False)
                    Exit Sub
                End Try
                For i = 0 To R1
                    For kkk = 0 To C1
                        d11(i, kkk) = y0
                    Next
                Next
            Else
                If Math1(CF1).K1.Length = 1 Then
                    y0 = Math1(CF1).K1(0, 0)
                    For i = 0 To R1
                        For kkk = 0 To C1
                            d11(i, kkk) = y0
                        Next
                    Next
                Else
                    d11 = Math1(CF1).K1
                End If
            End If
        End If

        If h1 <> "" Then
            CF1 = GetMathIndex(h1)
            If CF1 = -1 Then
                Try
                    y0 = CDbl(h1)
                Catch ex As Exception
                    DispContant("第4个变量有误", False)
                    Exit Sub
                End Try
                For i = 0 To R1
                    For kkk = 0 To C1
                        h11(i, kkk) = y0
                    Next
                Next
            Else
                If Math1(CF1).K1.Length = 1 Then
                    y0 = Math1(CF1).K1(0, 0)
                    For i = 0 To R1
                        For kkk = 0 To C1
                            h11(i, kkk) = y0
                        Next
                    Next
                Else
                    h11 = Math1(CF1).K1
                End If
            End If
        End If

        If f1 <> "" Then
            CF1 = GetMathIndex(f1)
            If CF1 = -1 Then
                Try
                    y0 = CDbl(f1)
                Catch ex As Exception
                    DispContant("第5个变量有误", False)
                    Exit Sub
                End Try
                For i = 0 To R1
                    For kkk = 0 To C1
                        f11(i, kkk) = y0
                    Next
                Next
            Else
                If Math1(CF1).K1.Length = 1 Then
                    y0 = Math1(CF1).K1(0, 0)
                    For i = 0 To R1
                        For kkk = 0 To C1
                            f11(i, kkk) = y0
                        Next
                    Next
                Else
                    f11 = Math1(CF1).K1
                End If
            End If
        End If

        If s1 <> "" Then
            CF1 = GetMathIndex(s1)
            If CF1 = -1 Then
                Try
                    y0 = CDbl(s1)
                Catch ex As Exception
                    DispContant("第6个变量有误", False)
                    Exit Sub
                End Try
                For i = 0 To R1
                    For kkk = 0 To C1
                        s11(i, kkk) = y0
                    Next
                Next
            Else
                If Math1(CF1).K1.Length = 1 Then
                    y0 = Math1(CF1).K1(0, 0)
                    For i = 0 To R1
                        For kkk = 0 To C1
                            s11(i, kkk) = y0
                        Next
                    Next
                Else
                    s11 = Math1(CF1).K1
                End If
            End If
        End If
        ' Each element is checked with GetTimeNumberIsOK before it is converted. The first failing
        ' element stops the command and reports its 1-based row and column, and nothing is shown.
        For i = 0 To R1
            For kkk = 0 To C1
                If Run_Function.GetTimeNumberIsOK(y11(i, kkk), m11(i, kkk), d11(i, kkk), h11(i, kkk), f11(i, kkk), s11(i, kkk)) Then
                    B11(i, kkk) = Run_Function.GetTimeNumber(y11(i, kkk), m11(i, kkk), d11(i, kkk), h11(i, kkk), f11(i, kkk), s11(i, kkk))
                Else
                    DispContant("第" & (i + 1).ToString & "行" & (kkk + 1).ToString & "列的元素有误", False)
                    Exit Sub
                End If
            Next
        Next
        ShowMatrix(B11, 0)
    End Sub

#End Region

    ''' <summary>
    ''' Compares two stored matrices element by element through Run_Function.GetRelativeError. Both
    ''' arguments must name matrix variables, because literals are rejected here.
    ''' </summary>
    Private Sub GetRelativeError(ByVal a As String, ByVal b As String)
        Dim i As Integer
        Dim C(,) As Double = New Double(0, 0) {}
        Dim yy1, yy2 As Matrix

        i = GetMathIndex(a)
        If i = -1 Then
            DispContant("第1个参数必须为矩阵变量", False)
            Exit Sub
        End If
        yy1 = Math1(i)

        i = GetMathIndex(b)
        If i = -1 Then
            DispContant("第2个参数必须为矩阵变量", False)
            Exit Sub
        End If
        yy2 = Math1(i)
        ' Equal row counts and equal element counts together imply equal column counts.
        If yy1.m <> yy2.m Or yy1.K1.Length <> yy2.K1.Length Then
            DispContant("第1、2个矩阵变量维数必须一致", False)
            Exit Sub
        End If
        Dim td1 As Double
        Dim td2 As Double
        ' C receives the element-wise result and td1/td2 receive two scalars. The three results go
        ' to output slots 0, 1 and 2.
        Run_Function.GetRelativeError(yy1.K1, yy2.K1, C, td1, td2)
        ShowMatrix(C, 0)
        ShowMatrix(td1, 1)
        ShowMatrix(td2, 2)
    End Sub

    ''' <summary>
    ''' Extracts a block from a stored matrix. The block is given by a 1-based start row and column
    ''' and by row and column counts, and each is parsed with CInt.
    ''' </summary>
    Private Sub GetMatrixPart(ByVal a As String, ByVal i_start As String, ByVal j_start As String, ByVal i_n As String, ByVal j_n As String)
        Dim i As Integer, j, kk1, kk2 As Integer
        Dim ym As Matrix
        Dim xo(,) As Double


        i = GetMathIndex(a)
        If i = -1 Then
            DispContant("第1个参数必须为矩阵变量", False)
            Exit Sub
        End If
        ym = Math1(i)
        i_start = getSymMatrix(i_start)
        j_start = getSymMatrix(j_start)
        i_n = getSymMatrix(i_n)
        j_n = getSymMatrix(j_n)
        Try
            i = CInt(i_start)
        Catch ex As Exception
            DispContant("第2个参数有误", False)
            Exit Sub
        End Try
        ' The start row must lie within 1..m.
        If i < 1 Or i > ym.m Then
            DispContant("第2个参数范围有误", False)
            Exit Sub
        End If
        Try
            j = CInt(j_start)
        Catch ex As Exception
            DispContant("第3个参数有误", False)
            Exit Sub
        End Try

        ' j * m <= Length is the same as j <= column count. For a 3×4 matrix (Length 12), j = 4
        ' gives 12 and passes, while j = 5 gives 15 and is rejected.
        If j < 1 Or j * ym.m > ym.K1.Length Then
            DispContant("第3个参数范围有误", False)
            Exit Sub
        End If
        Try
            kk1 = CInt(i_n)
        Catch ex As Exception
            DispContant("第4个参数有误", False)
            Exit Sub
        End Try
        ' The block's last row, i + kk1 - 1, must not pass row m. Example: for m = 3 and i = 2,
        ' kk1 may be at most 2.
        If kk1 < 1 Or kk1 + i - 1 > ym.m Then
            DispContant("第4个参数范围有误", False)
            Exit Sub
        End If
        Try
            kk2 = CInt(j_n)
        Catch ex As Exception
            DispContant("第5个参数有误", False)
            Exit Sub
        End Try
        ' The block's last column, j + kk2 - 1, times m must fit in Length. For a 3×4 matrix with
        ' j = 2, kk2 = 3 gives 4 * 3 = 12 and passes, while kk2 = 4 gives 15 and is rejected.
        If kk2 < 1 Or (j + kk2 - 1) * ym.m > ym.K1.Length Then
            DispContant("第5个参数范围有误", False)
            Exit Sub
        End If
        ReDim xo(0, 0)
        ' The overload takes its index arguments ByRef and decrements them, so i, j, kk1 and kk2
        ' hold 0-based values after this call.
        xo = GetMatrixPart(ym.K1, i, j, kk1, kk2)
        ShowMatrix(xo, 0)
    End Sub

    ''' <summary>
    ''' Copies the block that starts at the given 1-based row and column and spans i_n × j_n
    ''' elements into a new array. It does no bounds checking, so the caller must validate ranges
    ''' first.
    ''' </summary>
    Private Function GetMatrixPart(ByRef A(,) As Double, ByRef i_Start As Integer, ByRef j_Start As Integer, ByRef i_n As Integer, ByRef j_n As Integer) As Double(,)
        Dim i, j, k As Integer
        Dim B(,) As Double
        ' Counts become inclusive upper bounds and starts become 0-based. These changes reach the
        ' caller because the parameters are ByRef. Example: start 2 and count 2 become 1 and 1,
        ' which selects source rows 1..2.
        i_n = i_n - 1
        j_n = j_n - 1
        i_Start = i_Start - 1
        j_Start = j_Start - 1
        ReDim B(i_n, j_n)
        For i = 0 To i_n
            k = i + i_Start
            For j = 0 To j_n
                B(i, j) = A(k, j_Start + j)
            Next
        Next
        Return B
    End Function

    ''' <summary>
    ''' Works on a matrix held in packed form: s1 holds the packed values and s1_index holds an
    ''' index vector into them. Type_ selects decomposition, solving, or multiplication by the
    ''' matrix in bs. Results go to the variable named by Names(0), except for type 4, which shows
    ''' its product directly.
    ''' </summary>
    Private Sub CompressedStorage(ByVal s1 As String, ByVal s1_index As String, ByVal bs As String, ByRef Type_ As Short)
        Dim k1, j_index, n As Integer
        Dim xi_1, xi_2 As Matrix
        '   类型：  1 解YLDLT(Compressed_Storage(xi_1, xi_2))=xi 2 解YLDLT(x,Compressed_Storage(xi_1, xi_2)=x,Matrix_b)
        '           3 解YLDLT(Compressed_Storage(xi_1, xi_2))=Compressed_Storage(xi_1, xi_2,Matrix_b)
        '           4 解YLDLT(Compressed_Storage(xi_1, xi_2))
        '           5 LLT分解 6 解LLT 7 LLT压缩存储 8 解LLT压缩存储

        Dim xx(0) As Double '一维数组
        Dim xx1(0) As Double '一维数组
        Dim xi1(0) As Double '一维数组
        Dim xi2(0) As Double '一维数组
        Dim xo(0, 0) As Double '二维数组
        Dim J1(0) As Integer '一维数组

        k1 = GetMathIndex(s1)
        If k1 = -1 Then
            DispContant("第1个参数必须为列或行为1的矩阵变量", False)
            Exit Sub
        End If
        xi_1 = Math1(k1)
        ' A vector is accepted as a single row (m = 1) or a single column (m equals the element
        ' count).
        If xi_1.m <> 1 And xi_1.m <> xi_1.K1.Length Then
            DispContant("第1个参数必须为列或行为1的矩阵变量", False)
            Exit Sub
        End If
        k1 = GetMathIndex(s1_index)
        If k1 = -1 Then
            DispContant("第2个参数必须为列或行为1的矩阵变量", False)
            Exit Sub
        End If
        xi_2 = Math1(k1)
        If xi_2.m <> 1 And xi_2.m <> xi_2.K1.Length Then
            DispContant("第2个参数必须为列或行为1的矩阵变量", False)
            Exit Sub
        End If

        ' Both vectors are flattened to 1-D. The index values are then stored into Integer J1,
        ' which converts them implicitly under Option Strict Off.
        xx = CopyArry2DTo1D(xi_1.K1)
        xi2 = CopyArry2DTo1D(xi_2.K1)
        n = xi2.Length - 1
        ReDim J1(n)

        ' Starting from -1 forces every index to be strictly greater than the one before it.
        j_index = -1
        For k1 = 0 To n
            J1(k1) = xi2(k1)
            If J1(k1) <= j_index Then
                DispContant("第2个参数的元素数据值必须依次递增", False)
                Exit Sub
            End If
            j_index = J1(k1)
        Next

        If J1(0) <> 0 Then
            DispContant("第2个参数的第1个元素值必须为0", False)
            Exit Sub
        End If
        ' The indexes must begin at 0 and end at the last packed position. With 6 packed values,
        ' {0, 2, 5} passes, while {0, 2, 4} fails here.
        If J1(n) <> xx.Length - 1 Then
            DispContant("第2个参数的第最后1个元素值必须为" & (xx.Length - 1).ToString & ",即第1个参数元素个数减1", False)
            Exit Sub
        End If
        ' Types 1 and 5 only decompose. The result has as many entries as the packed values and is
        ' stored below as the new variable.
        If Type_ = 1 Or Type_ = 5 Then
            n = xx.Length - 1
            ReDim xi2(n)
            Try
                If Type_ = 1 Then
                    If Run_Function.SolveEquation_LDLT_Decomposition(xx, J1, xi2) = False Then
                        DispContant("分解失败,请检查数据是否有误", False)
                        Exit Sub
                    End If
                ElseIf Type_ = 5 Then
                    If Run_Function.SolveEquation_LLT_Decomposition(xx, J1, xi2) = False Then
                        DispContant("分解失败,请检查数据是否有误", False)
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                DispContant("分解失败,请检查数据是否有误", False)
                Exit Sub
            End Try
        Else
            ' The remaining types need a third matrix argument.
            k1 = GetMathIndex(bs)
            If k1 = -1 Then
                DispContant("第3个参数必须为矩阵变量", False)
                Exit Sub
            End If
            ' xi_2 is reused here for the third argument. Only xi_1, the first argument, decides
            ' the result's orientation later.
            xi_2 = Math1(k1)    '源数据
            If Type_ = 2 Or Type_ = 3 Or Type_ = 6 Or Type_ = 7 Then
                ' For solving, the right-hand side needs one entry per index, so J1.Length is the
                ' system size.
                If xi_2.K1.Length <> J1.Length Then
                    DispContant("第3个参数元素个数必须与第2个参数一致", False)
                    Exit Sub
                End If
                xx1 = CopyArry2DTo1D(xi_2.K1)
                If Type_ = 2 Or Type_ = 6 Then
                    n = xx1.Length - 1
                    ReDim xi2(n)
                    Try
                        ' Types 2 and 6 pass the packed values to the solver exactly as given,
                        ' with no decomposition step first.
                        If Type_ = 2 Then Call Run_Function.SolveEquation_LDLT(xx, J1, xx1, xi2) _
                        Else If Type_ = 6 Then Call Run_Function.SolveEquation_LLT(xx, J1, xx1, xi2)
                    Catch ex As Exception
                        DispContant("执行出错,请检查表达式是否有误", False)
                        Exit Sub
                    End Try
                Else
                    ' Types 3 and 7 first decompose into xi1. The solve then uses that decomposed
                    ' data, so one call handles an undecomposed matrix.
                    n = xx.Length - 1
                    ReDim xi1(n)
                    Try
                        If Type_ = 3 Then
                            If Run_Function.SolveEquation_LDLT_Decomposition(xx, J1, xi1) = False Then
                                DispContant("求解失败,请检查数据是否有误", False)
                                Exit Sub
                            End If
                        ElseIf Type_ = 7 Then
                            If Run_Function.SolveEquation_LLT_Decomposition(xx, J1, xi1) = False Then
                                DispContant("求解失败,请检查数据是否有误", False)
                                Exit Sub
                            End If
                        End If
                    Catch ex As Exception
                        DispContant("求解失败,请检查数据是否有误", False)
                        Exit Sub
                    End Try
                    n = xx1.Length - 1
                    ReDim xi2(n)
                    Try
                        If Type_ = 3 Then Call Run_Function.SolveEquation_LDLT(xi1, J1, xx1, xi2) _
                        Else If Type_ = 7 Then Call Run_Function.SolveEquation_LLT(xi1, J1, xx1, xi2)
                    Catch ex As Exception
                        DispContant("求解失败,请检查数据是否有误", False)
                        Exit Sub
                    End Try
                End If
            ElseIf Type_ = 4 Then
                ' Type 4 multiplies the packed matrix by bs, so bs needs one row per index.
                If xi_2.m <> J1.Length Then
                    DispContant("第3个矩阵变量行数必须与第2个参数元素个数一致", False)
                    Exit Sub
                End If
                Try
                    ' CompressMul returns a 2-D product. It is shown immediately, and the command
                    ' exits without storing a result variable.
                    xo = Run_Function.CompressMul(xx, J1, xi_2.K1)
                Catch ex As Exception
                    DispContant("求解失败,请检查数据是否有误", False)
                    Exit Sub
                End Try
                ShowMatrix(xo, 0)
                Exit Sub
            End If
        End If
        ' The result vector is written into the variable slot for Names(0), replacing its previous
        ' dimensions.
        j_index = MathIndex(Names(0))
        n = xi2.Length
        ' The result keeps the orientation of the first argument. A row input gives a 1×n row, and
        ' otherwise the result is an n×1 column.
        If xi_1.m = 1 Then
            Math1(j_index).m = 1
            n = n - 1
            ReDim Math1(j_index).K1(0, n)
            For k1 = 0 To n
                Math1(j_index).K1(0, k1) = xi2(k1)
            Next
        Else
            Math1(j_index).m = n
            n = n - 1
            ReDim Math1(j_index).K1(n, 0)
            For k1 = 0 To n
                Math1(j_index).K1(k1, 0) = xi2(k1)
            Next
        End If
        显示矩阵(Math1(j_index).K1, Math1(j_index).m, j_index)
    End Sub

    ''' <summary>
    ''' Runs one of four exponential-smoothing forecasts on the flattened data in OldData. Type_
    ''' decides how many of the numeric parameters var2..var8 are read. The smoothed or forecast
    ''' series xy and the possibly extended input xx are both shown by row.
    ''' </summary>
    Private Sub DataForecast(ByVal OldData As String, ByVal var1 As String, ByVal var2 As String, ByVal var3 As String, ByVal var4 As String, ByVal var5 As String, ByVal var6 As String, ByVal var7 As String, ByVal var8 As String, ByRef Type_ As Short)
        Dim i, N1, N2 As Integer
        Dim Alpha, beta, gamma, t_const, Alpha2, beta2, t_period As Double
        Dim xx(0) As Double  '源数据
        Dim xy(0) As Double  '预测数据
        '   类型：  1 DataForecastExpSmooth1       2 DataForecastExpSmooth2     3 DataForecastExpSmooth_Add
        '           4 DataForecastExpSmooth_Mul
        i = GetMathIndex(OldData)
        If i = -1 Then
            DispContant("第1个参数有误", False)
            Exit Sub
        End If
        xx = CopyArry2DTo1D(Math1(i).K1)
        ' At least three data points are required.
        If xx.Length < 3 Then
            DispContant("第1个参数有误", False)
            Exit Sub
        End If
        ' N1 keeps the original data count. The routines receive it even after the arrays are
        ' extended below.
        N1 = xx.Length
        If var1 <> "" Then
            var1 = getSymMatrix(var1)
            Try
                N2 = CInt(var1)
                If N2 < 3 Then
                    DispContant("第2个参数有误", False)
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("第2个参数有误", False)
                Exit Sub
            End Try
            ' An explicit length N2 resizes both arrays while keeping their contents. For example,
            ' with 10 data points and N2 = 15, xx(10..14) are zero and N1 stays 10. A smaller N2
            ' truncates the data.
            ReDim Preserve xx(N2 - 1)
            ReDim Preserve xy(N2 - 1)
        Else
            ReDim xy(N1 - 1)
        End If

        var2 = getSymMatrix(var2)
        Try
            Alpha = CDbl(var2)
        Catch ex As Exception
            DispContant("第3个参数有误", False)
            Exit Sub
        End Try
        var3 = getSymMatrix(var3)
        Try
            beta = CDbl(var3)
        Catch ex As Exception
            DispContant("第4个参数有误", False)
            Exit Sub
        End Try
        If Type_ = 1 Then
            ' The Run_Function routines take beta before Alpha, which is the reverse of the
            ' argument order.
            Run_Function.DataForecastExpSmooth1(xx, xy, beta, Alpha, N1)
        Else
            var4 = getSymMatrix(var4)
            Try
                gamma = CDbl(var4)
            Catch ex As Exception
                DispContant("第5个参数有误", False)
                Exit Sub
            End Try
            var5 = getSymMatrix(var5)
            Try
                t_const = CDbl(var5)
            Catch ex As Exception
                DispContant("第6个参数有误", False)
                Exit Sub
            End Try
            If Type_ = 2 Then
                Run_Function.DataForecastExpSmooth2(xx, xy, beta, Alpha, t_const, gamma, N1)
            Else
                var6 = getSymMatrix(var6)
                Try
                    Alpha2 = CDbl(var6)
                Catch ex As Exception
                    DispContant("第7个参数有误", False)
                    Exit Sub
                End Try
                var7 = getSymMatrix(var7)
                Try
                    beta2 = CDbl(var7)
                Catch ex As Exception
                    DispContant("第8个参数有误", False)
                    Exit Sub
                End Try
                var8 = getSymMatrix(var8)
                Try
                    t_period = CDbl(var8)
                Catch ex As Exception
                    DispContant("第9个参数有误", False)
                    Exit Sub
                End Try
                ' CInt rounds the period to the nearest integer, with halves going to even, so 0.4
                ' becomes 0 and is rejected.
                i = CInt(t_period)
                If i < 1 Then
                    DispContant("第9个参数有误", False)
                    Exit Sub
                End If
                If Type_ = 3 Then
                    Run_Function.DataForecastExpSmooth_Add(xx, xy, beta, Alpha, t_const, gamma, beta2, Alpha2, i, N1)
                ElseIf Type_ = 4 Then
                    Run_Function.DataForecastExpSmooth_Mul(xx, xy, beta, Alpha, t_const, gamma, beta2, Alpha2, i, N1)
                End If
            End If
        End If
        ' The forecast goes to output slot 0 and the input data, including any zero padding, to
        ' slot 1.
        ShowMatrixByRow(xy, 0)
        ShowMatrixByRow(xx, 1)
    End Sub

End Class
