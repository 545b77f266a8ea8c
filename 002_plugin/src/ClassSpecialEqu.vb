''' <summary>
''' Wraps a native solver for the matrix equation A X B + C X D = G, whose handle is created in the
''' constructor and freed by Dispose. The list overload of Solve sends each matrix's K1 with its row
''' and column counts to specialEqu_addA, addB, addC and addD, sets G, then has the native side
''' write the solution into a caller-sized x. The string overload resolves names through FormNumber:
''' the first name is G, later names come in pairs, and one empty name divides the pairs before it
''' (for addA and addB) from those after it (for addC and addD). It checks dimensions against G and
''' earlier pairs, reports errors through DispContant, sizes x and then calls the list overload.
''' </summary>
Public Class ClassSpecialEqu
    Private ptr_ As IntPtr = IntPtr.Zero

    Public x(,) As Double = New Double(0, 0) {}
    Public Sub New()
        ptr_ = specialEqu_create()
    End Sub

    ''' <summary>
    ''' 求解函数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Solve(ByRef a As Generic.List(Of Matrix),
                          ByRef b As Generic.List(Of Matrix),
                          ByRef c As Generic.List(Of Matrix),
                          ByRef d As Generic.List(Of Matrix),
                          ByRef g As Matrix,
                          ByRef x(,) As Double) As Boolean
        Dim m As Integer, n As Integer
        For Each v In a
            ' Columns are the total element count divided by the row count, the same rule used for
            ' each group and for G.
            m = v.K1.GetLength(0)
            n = CInt(v.K1.Length / m)
            Call specialEqu_addA(ptr_, v.K1(0, 0), m, n)
        Next
        For Each v In b
            m = v.K1.GetLength(0)
            n = CInt(v.K1.Length / m)
            Call specialEqu_addB(ptr_, v.K1(0, 0), m, n)
        Next
        For Each v In c
            m = v.K1.GetLength(0)
            n = CInt(v.K1.Length / m)
            Call specialEqu_addC(ptr_, v.K1(0, 0), m, n)
        Next
        For Each v In d
            m = v.K1.GetLength(0)
            n = CInt(v.K1.Length / m)
            Call specialEqu_addD(ptr_, v.K1(0, 0), m, n)
        Next
        m = g.K1.GetLength(0)
        n = CInt(g.K1.Length / m)
        Call specialEqu_setG(ptr_, g.K1(0, 0), m, n)

        ' The native routine writes into the storage starting at x(0,0), so x must already have
        ' the solution's shape; a nonzero result means success.
        Return specialEqu_solve(ptr_, x(0, 0)) <> 0
    End Function


    ''' <summary>
    ''' 释放函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose()
        If ptr_ <> IntPtr.Zero Then
            api_FreeHandle(ptr_)
            ptr_ = IntPtr.Zero
        End If
    End Sub

    ''' <summary>
    ''' Solve A X B + C X D = G
    ''' </summary>
    ''' <param name="var"></param>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Solve(ByRef var() As String, ByRef obj As FormNumber) As Boolean
        '检测第一个变量是否有效
        Dim first As Matrix = Nothing
        ' Returning Nothing from a Boolean function yields False, so an invalid first name fails
        ' with no message here.
        If Not obj.GetMatrixFromVar(var(0), 1, first) Then Return Nothing

        '求解所有有效变量，例如A X B C X D = g n=8 此数字一定为偶数，其中AD C之前，XB之后为一组
        Dim len As Integer = var.Length
        Dim k As Integer = 1, first2 As Boolean = False
        Dim vecX As New Generic.List(Of Matrix)
        Dim vecA As New Generic.List(Of Matrix)
        Dim vecC As New Generic.List(Of Matrix)
        Dim vecBD As New Generic.List(Of Matrix)
        Dim vb As Matrix = Nothing

        While k < len
            '如果第二个参数有*符号则跳过
            If var(k) = "" Then
                If first2 Then
                    obj.DispContant("第" & (k + 1).ToString & "个参数有误", False)
                    Return False
                End If
                first2 = True : k += 1
                Continue While
            End If

            '检测第一个数据是否有效
            If k + 1 = len Then
                obj.DispContant("参数个数有误", False)
                Return False
            End If
            If Not obj.GetMatrixFromVar(var(k), k + 1, vb) Then Return False
            '检测行数是否相等
            If vb.K1.GetLength(0) <> first.K1.GetLength(0) Then
                obj.DispContant("第" & (k + 1).ToString & "个参数的行数与第1个参数行数不一致", False)
                Return False
            End If

            '根据第一数据确定列数/行数
            If first2 Then
                If vecBD.Count = 0 Then
                    '检测之前变量是否有效
                    If vecX.Count <> 0 AndAlso vecX(0).K1.GetLength(0) * vb.K1.GetLength(0) <> vb.K1.Length Then
                        obj.DispContant("第" & (k - 1).ToString & "个参数行数与第" & (k + 1).ToString & "个参数列数不一致", False)
                        Return False
                    End If
                    vecBD.Add(vb)
                Else
                    '检测是否始终有效
                    If vb.K1.Length <> vecBD(0).K1.Length Then
                        obj.DispContant("第" & (k - 1).ToString & "、" & (k + 1).ToString & "个参数维度不一致", False)
                        Return False
                    End If
                    vecBD.Add(vb)
                End If

            Else
                If vecA.Count = 0 Then
                    vecA.Add(vb)
                Else
                    '检测是否始终有效
                    If vb.K1.Length <> vecA(0).K1.Length Then
                        obj.DispContant("第" & (k - 1).ToString & "、" & (k + 1).ToString & "个参数维度不一致", False)
                        Return False
                    End If
                    vecA.Add(vb)
                End If
            End If

            '第二个参数
            k += 1
            If Not obj.GetMatrixFromVar(var(k), k + 1, vb) Then Return False
            ' The second matrix of a pair must have as many columns as G: its rows times G's
            ' columns must equal its element count.
            If vb.K1.GetLength(0) * first.K1.Length / first.K1.GetLength(0) <> vb.K1.Length Then
                obj.DispContant("第" & (k + 1).ToString & "个参数的列数与第1个参数列数不一致", False)
                Return False
            End If
            '根据第一数据确定列数/行数
            If first2 Then
                If vecC.Count = 0 Then
                    '检测之前变量是否有效
                    If vecA.Count <> 0 AndAlso vecA(0).K1.Length / vecA(0).K1.GetLength(0) <> vb.K1.GetLength(0) Then
                        obj.DispContant("第" & (k - 3).ToString & "个参数列数与第" & (k + 1).ToString & "个参数行数不一致", False)
                        Return False
                    End If
                    vecC.Add(vb)
                Else
                    '检测是否始终有效
                    If vb.K1.Length <> vecC(0).K1.Length Then
                        obj.DispContant("第" & (k - 1).ToString & "、" & (k + 1).ToString & "个参数维度不一致", False)
                        Return False
                    End If
                    vecC.Add(vb)
                End If

            Else
                If vecX.Count = 0 Then
                    vecX.Add(vb)
                Else
                    '检测是否始终有效
                    If vb.K1.Length <> vecX(0).K1.Length Then
                        obj.DispContant("第" & (k - 1).ToString & "、" & (k + 1).ToString & "个参数维度不一致", False)
                        Return False
                    End If
                    vecX.Add(vb)
                End If
            End If

            ' Moves past the pair: with {"G","A","B","","C","D"}, A and B fill vecA and vecX, the
            ' empty name sets first2, and C and D fill vecBD and vecC.
            k += 1
        End While
        '求解变量
        Dim m As Integer, n As Integer
        If vecA.Count <> 0 Then
            ' Sizing from the groups before the separator: with A 3 by 4 and B 5 by 2, x becomes 4
            ' by 5.
            m = CInt(vecA(0).K1.Length / vecA(0).K1.GetLength(0) - 1)
            n = vecX(0).K1.GetLength(0) - 1
            ReDim x(m, n)
        ElseIf vecBD.Count <> 0 Then
            ' With no pairs before the separator, x takes its rows from the first right matrix and
            ' its columns from the first left matrix after it.
            m = CInt(vecBD(0).K1.Length / vecBD(0).K1.GetLength(0) - 1)
            n = vecC(0).K1.GetLength(0) - 1
            ReDim x(n, m)
        Else
            obj.DispContant("确实有效参数", False)
            Return False
        End If

        ' The lists are passed in the order A, B, C, D, with G as the right-hand side and x as the
        ' output.
        If Solve(vecA, vecX, vecBD, vecC, first, x) Then
            Return True
        Else
            obj.DispContant("求解出错", False)
            Return False
        End If


    End Function

End Class
