' Fits model parameters in place with a damped Gauss-Newton loop, in four variants that differ
' mainly in how each point's model value and parameter derivatives are obtained: reflected
' methods, Fun_Diff, the delegate DllFun, or an equation-style argument array. Each pass scores
' every point through Asm_CostFun and sums the scores into the error. On passes where op is 1 it
' also rebuilds the Jacobian Jack, the normal matrix AJ = JackᵀJack and the right side BJ =
' Jackᵀ·V, where V holds the negated costs. The step JX solves AJ·JX = BJ with the solver chosen
' by IsMathSolve, adding growing diagonal damping when a solve fails, and is pulled inside
' A_Min..A_Max before it is added to a. The shared argument arrays are filled slot by slot in
' place, so their layout must match what the invoked methods read.
Imports System.Reflection

Partial Public Class FormGAnlinfit
    Inherits Form

    '数据声明



    Private Function LM_Fun_Call(ByRef a() As Double, ByRef AJ(,) As Double, ByRef Jack(,) As Double, ByRef BJ() As Double, ByRef LJ(,) As Double, ByRef V() As Double, ByRef JX() As Double, ByRef Index() As Integer, ByRef R As Random, ByRef ErrorM As Double) As Double
        ' Searches on a in place using reflected model and derivative methods, and returns the
        ' error of the parameters left in a. P is the last accepted error and Pa the parameters
        ' that produced it. The caller sizes the work arrays for Num+1 parameters and PMath.m
        ' points. They outlive a pass so that Jack can be reused on passes that skip rebuilding
        ' it.
        Dim YNum As Integer
        Dim k, m, n, LoopX As Integer
        ' Num is the highest parameter index, so parameters run 0..Num; with three entries in A0,
        ' Num is 2.
        Dim Num As Integer = A0.Length - 1
        Dim P, Ptemp As Double
        Dim Pa(Num) As Double
        Dim R1, R2 As Double
        Dim ErrorSum As Double
        Dim op As Byte
        ' Starting P at 1.0E+200 keeps the first pass's error from ever being rejected by the rise
        ' test below.
        P = 1.0E+200
        YNum = PMath.K1.Length \ PMath.m - 1
        ' Slot 1 holds the array a itself, so later in-place updates of a(k) reach every Invoke
        ' without the slot being written again.
        Asm_Paramter(1) = a
        Asm_DiffParamters(1) = a
        op = 1
        ' At most LoopSum+1 passes; each one evaluates the error at the current a and, if that
        ' error is accepted, takes one step.
        For LoopX = 0 To LoopSum
            ' Lets pending UI messages run each pass, so the form stays responsive and a handler
            ' that changes IsRun can stop the search at the check below.
            System.Windows.Forms.Application.DoEvents()
            ErrorSum = 0.0

            ' Full pass: residuals plus a fresh Jacobian row for each of the PMath.m points.
            If op = 1 Then
                For k = 0 To PMath.m - 1

                    Asm_Paramter(2) = k
                    ' The model value for point k at the current a becomes the first cost
                    ' argument, and the cost method scores it for point k.
                    Ptemp = CDbl(Asm_Fun.Invoke(Nothing, Asm_Paramter)) '计算数值
                    Asm_CostParamters(0) = Ptemp
                    Asm_CostParamters(1) = k
                    Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    ' ErrorSum is the plain sum of the per-point costs; V holds their negatives as
                    ' the residual the step tries to cancel.
                    ErrorSum += Ptemp
                    V(k) = -Ptemp

                    Asm_DiffParamters(2) = k
                    ' The cost derivative is taken with the same (value, k) arguments; each
                    ' Jacobian entry is the model derivative for parameter n times it, in
                    ' chain-rule form.
                    Ptemp = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                    For n = 0 To Num
                        ' Slot 2 of the derivative arguments already holds k; slot 3 selects which
                        ' parameter is differentiated.
                        Asm_DiffParamters(3) = n
                        Jack(k, n) = Asm_Diff.Invoke(Nothing, Asm_DiffParamters) * Ptemp
                    Next
                Next
            Else

                ' Light pass: only the residuals are refreshed, and Jack keeps the rows from the
                ' last full pass.
                For k = 0 To PMath.m - 1

                    Asm_Paramter(2) = k
                    Ptemp = CDbl(Asm_Fun.Invoke(Nothing, Asm_Paramter)) '计算数值
                    Asm_CostParamters(0) = Ptemp
                    Asm_CostParamters(1) = k
                    Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    ErrorSum += Ptemp
                    V(k) = -Ptemp

                Next

            End If

            ' A rise in error rejects the current a. The loop ends and the restore after it puts
            ' back Pa; an equal error is still accepted.
            If ErrorSum > P Then
                Exit For
            End If
            ' Snapshot taken before the step, so every later exit can rewind to the parameters
            ' whose error is P.
            For n = 0 To Num
                Pa(n) = a(n)
            Next
            P = ErrorSum

            ' Reaching Error_ returns at once; a has not been stepped this pass, so it already
            ' equals Pa.
            If ErrorSum <= Error_ Then
                LM_Fun_Call = ErrorSum
                Exit Function '迭代到最小值
            ElseIf IsRun = True Then
                '开始迭代
                If op = 1 Then
                    ' AJ = JackᵀJack is summed only for n ≥ k and mirrored, because the matrix is
                    ' symmetric; BJ = Jackᵀ·V is formed in the same k loop.
                    For k = 0 To Num
                        For n = k To Num
                            Ptemp = 0.0
                            For m = 0 To PMath.m - 1
                                Ptemp += Jack(m, k) * Jack(m, n)
                            Next
                            AJ(n, k) = Ptemp
                            AJ(k, n) = Ptemp
                        Next

                        Ptemp = 0.0
                        For m = 0 To PMath.m - 1
                            Ptemp += Jack(m, k) * V(m)
                        Next

                        BJ(k) = Ptemp
                    Next
                Else
                    ' With op above 1, AJ is not rebuilt and keeps whatever the previous pass left
                    ' in it, including diagonal terms added during damping. BJ is rebuilt from the
                    ' kept Jack and the fresh V.
                    For k = 0 To Num

                        Ptemp = 0.0
                        For m = 0 To PMath.m - 1
                            Ptemp += Jack(m, k) * V(m)
                        Next

                        BJ(k) = Ptemp
                    Next

                End If


                ' Each pass of the While adds R1 to the diagonal on top of earlier additions, so
                ' after tries with 0, 0.1 and 0.8 the diagonal has grown by 0.9.
                R1 = 0
                While True
                    '加入正则化项
                    For k = 0 To Num
                        AJ(k, k) += R1
                    Next

                    ' Solver choice: 1 retries MathSove_nlinFit with damping while it returns
                    ' False, 2 calls SolveByLLT once with no retry, and any other value runs the
                    ' inline LLT below.
                    If (IsMathSolve = 1) Then


                        ' Solver 1 reports failure through its return value. On this path R1
                        ' starts at 0.1 and grows ×8; past 1.0E+6 a further failure ends the run.
                        If FormNumber.Run_Function.MathSove_nlinFit(AJ, BJ, Num, JX, Index) Then
                            Exit While
                        ElseIf R1 = 0 Then
                            R1 = 0.1 '初始化正则化项为0，矩阵无法求解，则自动加入正则化项
                            Continue While
                        Else
                            ' Exit For leaves the LoopX loop, not the While, so running out of
                            ' damping ends the whole search and a is rewound to Pa. Counting R1 =
                            ' 0, the solver is tried ten times, up to R1 = 0.1·8^8 ≈ 1.68E+6.
                            If R1 > 1000000.0 Then Exit For
                            R1 *= 8.0
                            Continue While

                        End If


                    Else
                        '开始迭代
                        If (IsMathSolve = 2) Then
                            ' The SolveByLLT result is taken as is and falls through to Exit
                            ' While.
                            FormNumber.Run_Function.SolveByLLT(AJ, BJ, JX)
                        Else
                            ' A non-positive leading pivot cannot start the factorisation, so this
                            ' case goes straight to damping.
                            If AJ(0, 0) <= 0.0 Then
' Shared damping step, also reached by GoTo when a later pivot fails. Here R1 runs 0.01, 0.08, …
' up to 0.01·8^9 ≈ 1.34E+6, which gives eleven attempts counting R1 = 0.
NEXT_Sub_1:
                                If R1 = 0 Then
                                    R1 = 0.01 '初始化正则化项为0，矩阵无法求解，则自动加入正则化项
                                    Continue While
                                ElseIf R1 > 1000000.0 Then
                                    Exit For
                                Else
                                    R1 *= 8.0
                                    Continue While
                                End If
                            Else
                                ' 进行Jack矩阵的LLT分解
                                LJ(0, 0) = Math.Sqrt(AJ(0, 0))
                                ' Builds a lower-triangular LJ with LJ·LJᵀ = AJ row by row,
                                ' reading only the lower half of AJ. For AJ = [[4,2],[2,3]]:
                                ' LJ(0,0)=2, LJ(1,0)=2/2=1, R2=3−1=2, LJ(1,1)=√2.
                                For k = 1 To Num

                                    ' R2 starts from the diagonal and loses the square of each
                                    ' off-diagonal entry in row k; what remains is the squared
                                    ' pivot.
                                    R2 = AJ(k, k)
                                    For m = 0 To k - 1

                                        Ptemp = AJ(k, m)
                                        For n = 0 To m - 1
                                            Ptemp -= LJ(k, n) * LJ(m, n)
                                        Next
                                        Ptemp /= LJ(m, m)
                                        R2 -= Ptemp ^ 2.0
                                        LJ(k, m) = Ptemp
                                    Next

                                    ' A non-positive remainder means AJ is not positive definite
                                    ' at this damping. The retry refactors from row 0, and BJ has
                                    ' not been overwritten yet, so the right side is still intact.
                                    If R2 <= 0 Then
                                        ' 强制禁止得到的分解矩阵
                                        GoTo NEXT_Sub_1
                                    Else
                                        LJ(k, k) = Math.Sqrt(R2)
                                    End If

                                Next

                                '进行第一个回代
                                For k = 0 To Num
                                    ' Forward substitution solves LJ·y = BJ into JX; each entry
                                    ' uses only the y values already found above it.
                                    Ptemp = BJ(k)
                                    For m = 0 To k - 1
                                        Ptemp -= LJ(k, m) * JX(m)
                                    Next
                                    JX(k) = Ptemp / LJ(k, k)
                                Next

                                '进行第二个回代
                                For k = Num To 0 Step -1

                                    ' Back substitution solves LJᵀ·x = y bottom-up. It reads y
                                    ' from JX and writes x into BJ, overwriting the right side,
                                    ' and the loop below copies x into JX.
                                    Ptemp = JX(k)
                                    For m = k + 1 To Num
                                        Ptemp -= LJ(m, k) * BJ(m)
                                    Next
                                    BJ(k) = Ptemp / LJ(k, k)
                                Next
                                For k = 0 To Num
                                    JX(k) = BJ(k)
                                Next
                            End If

                        End If
                        ' Non-1 solver paths leave the While after a single pass unless a pivot
                        ' failure sent control back through Continue While.
                        Exit While
                    End If

                End While

                Ptemp = 0.0
                ' R2 is reused to total |JX(k)|, the L1 size of the step.
                R2 = 0.0 '统计步长
                For k = 0 To Num
                    R2 += Math.Abs(JX(k))
                    ' R1 is reused here as the candidate new value of parameter k.
                    R1 = a(k) + JX(k)

                    ' A candidate beyond a bound is replaced by a point 80% to just under 100% of
                    ' the way toward that bound, since NextDouble lies in [0,1). For example, a=2,
                    ' A_Max=3 and candidate 7 give a value in [2.8, 3.0).
                    If R1 > A_Max(k) Then
                        R1 = a(k) + (A_Max(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    ElseIf R1 < A_Min(k) Then
                        R1 = a(k) + (A_Min(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    End If
                    a(k) = R1
                Next

                ' A total step under 1.0E-12 ends the search; the stepped a is discarded by the
                ' restore after the loop.
                If R2 < 1.0E-12 Then
                    Exit For
                End If

                ' Cycles op through 1..MMax. With MMax = 3, the Jacobian is rebuilt on passes 1,
                ' 4, 7, …; with MMax at 1 or below, it is rebuilt every pass.
                If op >= MMax Then
                    op = 1
                Else
                    op += 1
                End If

            Else
                ' A false IsRun ends the search after this pass's error has been taken into P and
                ' Pa.
                Exit For
            End If
        Next
        ' Every exit except the Error_ return lands here and rewinds a to Pa.
        For k = 0 To Num
            a(k) = Pa(k)
        Next


        ' Accepted errors never increase and a rejected one is larger, so P is the lowest error
        ' evaluated.
        LM_Fun_Call = P

    End Function


    ''' <summary>
    ''' Same search as LM_Fun_Call, but each Jacobian entry comes from Fun_Diff, given the current
    ''' a, the parameter index and the model's own argument array.
    ''' </summary>
    Private Function LM_Fun2_Call(ByRef a() As Double, ByRef AJ(,) As Double, ByRef Jack(,) As Double, ByRef BJ() As Double, ByRef LJ(,) As Double, ByRef V() As Double, ByRef JX() As Double, ByRef Index() As Integer, ByRef R As Random, ByRef ErrorM As Double) As Double
        Dim YNum As Integer
        Dim k, m, n, LoopX As Integer
        Dim Num As Integer = A0.Length - 1
        Dim P, Ptemp As Double
        Dim Pa(Num) As Double
        Dim R1, R2 As Double
        Dim ErrorSum As Double
        Dim op As Byte
        P = 1.0E+200
        YNum = PMath.K1.Length \ PMath.m - 1
        ' Only the model arguments are bound to a here; no derivative argument array is filled.
        Asm_Paramter(1) = a
        op = 1
        For LoopX = 0 To LoopSum
            System.Windows.Forms.Application.DoEvents()
            ErrorSum = 0.0

            If op = 1 Then
                For k = 0 To PMath.m - 1

                    Asm_Paramter(2) = k
                    Ptemp = CDbl(Asm_Fun.Invoke(Nothing, Asm_Paramter)) '计算数值
                    Asm_CostParamters(0) = Ptemp
                    Asm_CostParamters(1) = k
                    Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    ErrorSum += Ptemp
                    V(k) = -Ptemp

                    ' Asm_CostParamters still holds this point's model value and k, so the cost
                    ' derivative belongs to the same point.
                    Ptemp = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                    For n = 0 To Num

                        ' Fun_Diff receives Asm_Paramter with slot 2 already set to k, so it works
                        ' on point k.
                        Jack(k, n) = Fun_Diff(a, n, Asm_Paramter) * Ptemp
                    Next
                Next
            Else

                ' Light pass: Jack is kept from the last full pass and only V and ErrorSum are
                ' refreshed.
                For k = 0 To PMath.m - 1

                    Asm_Paramter(2) = k
                    Ptemp = CDbl(Asm_Fun.Invoke(Nothing, Asm_Paramter)) '计算数值
                    Asm_CostParamters(0) = Ptemp
                    Asm_CostParamters(1) = k
                    Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    ErrorSum += Ptemp
                    V(k) = -Ptemp

                Next

            End If

            ' A rise in error ends the loop; the restore at the end puts back Pa.
            If ErrorSum > P Then
                Exit For
            End If
            For n = 0 To Num
                Pa(n) = a(n)
            Next
            P = ErrorSum

            If ErrorSum <= Error_ Then
                LM_Fun2_Call = ErrorSum
                Exit Function '迭代到最小值
            ElseIf IsRun = True Then
                '开始迭代
                If op = 1 Then
                    ' Symmetric AJ = JackᵀJack and BJ = Jackᵀ·V, as in LM_Fun_Call.
                    For k = 0 To Num
                        For n = k To Num
                            Ptemp = 0.0
                            For m = 0 To PMath.m - 1
                                Ptemp += Jack(m, k) * Jack(m, n)
                            Next
                            AJ(n, k) = Ptemp
                            AJ(k, n) = Ptemp
                        Next

                        Ptemp = 0.0
                        For m = 0 To PMath.m - 1
                            Ptemp += Jack(m, k) * V(m)
                        Next

                        BJ(k) = Ptemp
                    Next
                Else
                    ' AJ is left as the previous pass left it; only BJ is rebuilt.
                    For k = 0 To Num

                        Ptemp = 0.0
                        For m = 0 To PMath.m - 1
                            Ptemp += Jack(m, k) * V(m)
                        Next

                        BJ(k) = Ptemp
                    Next

                End If


                ' The diagonal damping accumulates across retries, as in LM_Fun_Call.
                R1 = 0
                While True
                    '加入正则化项
                    For k = 0 To Num
                        AJ(k, k) += R1
                    Next

                    If (IsMathSolve = 1) Then


                        If FormNumber.Run_Function.MathSove_nlinFit(AJ, BJ, Num, JX, Index) Then
                            Exit While
                        ElseIf R1 = 0 Then
                            R1 = 0.1 '初始化正则化项为0，矩阵无法求解，则自动加入正则化项
                            Continue While
                        Else
                            ' Exit For ends the LoopX search, not just the retry loop.
                            If R1 > 1000000.0 Then Exit For
                            R1 *= 8.0
                            Continue While

                        End If


                    Else
                        '开始迭代
                        If (IsMathSolve = 2) Then
                            FormNumber.Run_Function.SolveByLLT(AJ, BJ, JX)
                        Else
                            ' The inline LLT damping starts at 0.01, a tenth of solver 1's start.
                            If AJ(0, 0) <= 0.0 Then
NEXT_Sub_1:
                                If R1 = 0 Then
                                    R1 = 0.01 '初始化正则化项为0，矩阵无法求解，则自动加入正则化项
                                    Continue While
                                ElseIf R1 > 1000000.0 Then
                                    Exit For
                                Else
                                    R1 *= 8.0
                                    Continue While
                                End If
                            Else
                                ' 进行Jack矩阵的LLT分解
                                LJ(0, 0) = Math.Sqrt(AJ(0, 0))
                                For k = 1 To Num

                                    R2 = AJ(k, k)
                                    For m = 0 To k - 1

                                        Ptemp = AJ(k, m)
                                        For n = 0 To m - 1
                                            Ptemp -= LJ(k, n) * LJ(m, n)
                                        Next
                                        Ptemp /= LJ(m, m)
                                        R2 -= Ptemp ^ 2.0
                                        LJ(k, m) = Ptemp
                                    Next

                                    ' A failed pivot jumps back to damping before BJ is
                                    ' overwritten.
                                    If R2 <= 0 Then
                                        ' 强制禁止得到的分解矩阵
                                        GoTo NEXT_Sub_1
                                    Else
                                        LJ(k, k) = Math.Sqrt(R2)
                                    End If

                                Next

                                '进行第一个回代
                                For k = 0 To Num
                                    Ptemp = BJ(k)
                                    For m = 0 To k - 1
                                        Ptemp -= LJ(k, m) * JX(m)
                                    Next
                                    JX(k) = Ptemp / LJ(k, k)
                                Next

                                '进行第二个回代
                                For k = Num To 0 Step -1

                                    ' Writes the solution into BJ, and the loop below copies it
                                    ' into JX.
                                    Ptemp = JX(k)
                                    For m = k + 1 To Num
                                        Ptemp -= LJ(m, k) * BJ(m)
                                    Next
                                    BJ(k) = Ptemp / LJ(k, k)
                                Next
                                For k = 0 To Num
                                    JX(k) = BJ(k)
                                Next
                            End If

                        End If
                        Exit While
                    End If

                End While

                Ptemp = 0.0
                R2 = 0.0 '统计步长
                For k = 0 To Num
                    R2 += Math.Abs(JX(k))
                    R1 = a(k) + JX(k)

                    ' Out-of-range candidates move 80%–100% of the way toward the bound they
                    ' crossed.
                    If R1 > A_Max(k) Then
                        R1 = a(k) + (A_Max(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    ElseIf R1 < A_Min(k) Then
                        R1 = a(k) + (A_Min(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    End If
                    a(k) = R1
                Next

                ' A tiny step ends the search and a is rewound to Pa.
                If R2 < 1.0E-12 Then
                    Exit For
                End If

                If op >= MMax Then
                    op = 1
                Else
                    op += 1
                End If

            Else
                Exit For
            End If
        Next
        ' Rewinds a to the parameters whose error P is returned.
        For k = 0 To Num
            a(k) = Pa(k)
        Next


        LM_Fun2_Call = P

    End Function
    ''' <summary>
    ''' Same search, with the model called through the delegate DllFun via DynamicInvoke and
    ''' derivatives from Fun_Diff_Dll. Dll_IsFun2 decides whether the point index is written into
    ''' the argument array.
    ''' </summary>
    Private Function LM_Fun2_Call_Dll(ByRef a() As Double, ByRef AJ(,) As Double, ByRef Jack(,) As Double, ByRef BJ() As Double, ByRef LJ(,) As Double, ByRef V() As Double, ByRef JX() As Double, ByRef Index() As Integer, ByRef R As Random, ByRef ErrorM As Double) As Double
        Dim YNum As Integer
        Dim k, m, n, LoopX As Integer
        Dim Num As Integer = A0.Length - 1
        Dim P, Ptemp As Double
        Dim Pa(Num) As Double
        Dim R1, R2 As Double
        Dim ErrorSum As Double
        Dim op As Byte
        P = 1.0E+200
        YNum = PMath.K1.Length \ PMath.m - 1
        Asm_Paramter(1) = a
        op = 1
        For LoopX = 0 To LoopSum
            System.Windows.Forms.Application.DoEvents()
            ErrorSum = 0.0

            If op = 1 Then
                ' With Dll_IsFun2 set, slot 2 receives k before each call, so the delegate sees
                ' the point index.
                If Dll_IsFun2 Then
                    For k = 0 To PMath.m - 1

                        Asm_Paramter(2) = k
                        Ptemp = CDbl(DllFun.DynamicInvoke(Asm_Paramter)) '计算数值
                        Asm_CostParamters(0) = Ptemp
                        Asm_CostParamters(1) = k
                        Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                        ErrorSum += Ptemp
                        ' 0 - Ptemp gives the same negated cost as the other variants.
                        V(k) = 0 - Ptemp

                        Ptemp = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                        For n = 0 To Num

                            ' Fun_Diff_Dll gets the argument array whose slot 2 holds the current
                            ' k.
                            Jack(k, n) = Fun_Diff_Dll(a, n, Asm_Paramter) * Ptemp
                        Next
                    Next
                Else
                    ' Here slot 2 is not written, so every DynamicInvoke in this loop gets the
                    ' same arguments; k reaches only the cost method, through
                    ' Asm_CostParamters(1).
                    For k = 0 To PMath.m - 1


                        Ptemp = CDbl(DllFun.DynamicInvoke(Asm_Paramter)) '计算数值
                        Asm_CostParamters(0) = Ptemp
                        Asm_CostParamters(1) = k
                        Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                        ErrorSum += Ptemp
                        V(k) = 0 - Ptemp

                        Ptemp = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                        For n = 0 To Num

                            Jack(k, n) = Fun_Diff_Dll(a, n, Asm_Paramter) * Ptemp
                        Next
                    Next
                End If


            Else
                ' The light pass keeps the same Dll_IsFun2 split, refreshing V and ErrorSum but
                ' not Jack.
                If Dll_IsFun2 Then
                    For k = 0 To PMath.m - 1

                        Asm_Paramter(2) = k
                        Ptemp = CDbl(DllFun.DynamicInvoke(Asm_Paramter)) '计算数值
                        Asm_CostParamters(0) = Ptemp
                        Asm_CostParamters(1) = k
                        Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                        ErrorSum += Ptemp
                        V(k) = 0 - Ptemp

                    Next
                Else
                    For k = 0 To PMath.m - 1


                        Ptemp = CDbl(DllFun.DynamicInvoke(Asm_Paramter)) '计算数值
                        Asm_CostParamters(0) = Ptemp
                        Asm_CostParamters(1) = k
                        Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                        ErrorSum += Ptemp
                        V(k) = 0 - Ptemp

                    Next
                End If

            End If

            ' Error rise ends the search, and Pa is restored after the loop.
            If ErrorSum > P Then
                Exit For
            End If
            For n = 0 To Num
                Pa(n) = a(n)
            Next
            P = ErrorSum

            ' At Error_, a still equals Pa and is returned without a restore.
            If ErrorSum <= Error_ Then
                LM_Fun2_Call_Dll = ErrorSum
                Exit Function '迭代到最小值
            ElseIf IsRun = True Then
                '开始迭代
                If op = 1 Then
                    ' Rebuilds the symmetric AJ and BJ from the fresh Jack.
                    For k = 0 To Num
                        For n = k To Num
                            Ptemp = 0.0
                            For m = 0 To PMath.m - 1
                                Ptemp += Jack(m, k) * Jack(m, n)
                            Next
                            AJ(n, k) = Ptemp
                            AJ(k, n) = Ptemp
                        Next

                        Ptemp = 0.0
                        For m = 0 To PMath.m - 1
                            Ptemp += Jack(m, k) * V(m)
                        Next

                        BJ(k) = Ptemp
                    Next
                Else
                    For k = 0 To Num

                        Ptemp = 0.0
                        For m = 0 To PMath.m - 1
                            Ptemp += Jack(m, k) * V(m)
                        Next

                        BJ(k) = Ptemp
                    Next

                End If


                ' Damping restarts from 0 for each step.
                R1 = 0
                While True
                    '加入正则化项
                    For k = 0 To Num
                        AJ(k, k) += R1
                    Next

                    If (IsMathSolve = 1) Then


                        If FormNumber.Run_Function.MathSove_nlinFit(AJ, BJ, Num, JX, Index) Then
                            Exit While
                        ElseIf R1 = 0 Then
                            R1 = 0.1 '初始化正则化项为0，矩阵无法求解，则自动加入正则化项
                            Continue While
                        Else
                            ' Past 1.0E+6, a further failure leaves the LoopX loop.
                            If R1 > 1000000.0 Then Exit For
                            R1 *= 8.0
                            Continue While

                        End If


                    Else
                        '开始迭代
                        If (IsMathSolve = 2) Then
                            FormNumber.Run_Function.SolveByLLT(AJ, BJ, JX)
                        Else
                            ' Inline LLT path, identical to the one in LM_Fun_Call.
                            If AJ(0, 0) <= 0.0 Then
NEXT_Sub_1:
                                If R1 = 0 Then
                                    R1 = 0.01 '初始化正则化项为0，矩阵无法求解，则自动加入正则化项
                                    Continue While
                                ElseIf R1 > 1000000.0 Then
                                    Exit For
                                Else
                                    R1 *= 8.0
                                    Continue While
                                End If
                            Else
                                ' 进行Jack矩阵的LLT分解
                                LJ(0, 0) = Math.Sqrt(AJ(0, 0))
                                For k = 1 To Num

                                    R2 = AJ(k, k)
                                    For m = 0 To k - 1

                                        Ptemp = AJ(k, m)
                                        For n = 0 To m - 1
                                            Ptemp -= LJ(k, n) * LJ(m, n)
                                        Next
                                        Ptemp /= LJ(m, m)
                                        R2 -= Ptemp ^ 2.0
                                        LJ(k, m) = Ptemp
                                    Next

                                    ' Non-positive pivot: retry with more damping.
                                    If R2 <= 0 Then
                                        ' 强制禁止得到的分解矩阵
                                        GoTo NEXT_Sub_1
                                    Else
                                        LJ(k, k) = Math.Sqrt(R2)
                                    End If

                                Next

                                '进行第一个回代
                                For k = 0 To Num
                                    Ptemp = BJ(k)
                                    For m = 0 To k - 1
                                        Ptemp -= LJ(k, m) * JX(m)
                                    Next
                                    JX(k) = Ptemp / LJ(k, k)
                                Next

                                '进行第二个回代
                                For k = Num To 0 Step -1

                                    ' Back substitution stores x in BJ, which is then copied to
                                    ' JX.
                                    Ptemp = JX(k)
                                    For m = k + 1 To Num
                                        Ptemp -= LJ(m, k) * BJ(m)
                                    Next
                                    BJ(k) = Ptemp / LJ(k, k)
                                Next
                                For k = 0 To Num
                                    JX(k) = BJ(k)
                                Next
                            End If

                        End If
                        Exit While
                    End If

                End While

                Ptemp = 0.0
                ' Step size is totalled as the sum of |JX(k)|.
                R2 = 0.0 '统计步长
                For k = 0 To Num
                    R2 += Math.Abs(JX(k))
                    R1 = a(k) + JX(k)

                    If R1 > A_Max(k) Then
                        R1 = a(k) + (A_Max(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    ElseIf R1 < A_Min(k) Then
                        R1 = a(k) + (A_Min(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    End If
                    a(k) = R1
                Next

                ' Stops when the step total falls below 1.0E-12.
                If R2 < 1.0E-12 Then
                    Exit For
                End If

                ' op cycles 1..MMax to decide when Jack is rebuilt.
                If op >= MMax Then
                    op = 1
                Else
                    op += 1
                End If

            Else
                Exit For
            End If
        Next
        For k = 0 To Num
            a(k) = Pa(k)
        Next


        ' Returns the error of the restored parameters.
        LM_Fun2_Call_Dll = P

    End Function


    ''' <summary>
    ''' Same search where the model is invoked with Asm_Equation, slot 0 holding the parameters and
    ''' slot 1 the point index, over points 0..JackM inclusive. Each point's model value is also
    ''' written to Er2.
    ''' </summary>
    Private Function LM_Fun2_Call_Equation(ByRef Er2() As Double, ByRef a() As Double, ByRef AJ(,) As Double, ByRef Jack(,) As Double, ByRef BJ() As Double, ByRef LJ(,) As Double, ByRef V() As Double, ByRef JX() As Double, ByRef Index() As Integer, ByRef R As Random, ByRef ErrorM As Double) As Double
        Dim YNum As Integer
        Dim k, m, n, LoopX As Integer
        Dim Num As Integer = A0.Length - 1
        Dim P, Ptemp As Double
        Dim Pa(Num) As Double
        Dim R1, R2 As Double
        Dim ErrorSum As Double
        Dim op As Byte
        P = 1.0E+200
        YNum = JackM
        ' Slot 0 holds the array a itself, so in-place steps reach later calls.
        Asm_Equation(0) = a
        op = 1
        For LoopX = 0 To LoopSum
            System.Windows.Forms.Application.DoEvents()
            ErrorSum = 0.0

            If op = 1 Then
                ' Points run to JackM inclusive, so Jack, V and Er2 need JackM+1 rows.
                For k = 0 To JackM

                    Asm_Equation(1) = k
                    Ptemp = CDbl(Asm_Fun.Invoke(Nothing, Asm_Equation)) '计算数值
                    ' Er2 keeps the model values of the last pass evaluated. After a rejected
                    ' pass, those belong to the stepped a, not the restored Pa.
                    Er2(k) = Ptemp
                    Asm_CostParamters(0) = Er2(k)
                    Asm_CostParamters(1) = k
                    Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    ErrorSum += Ptemp
                    V(k) = -Ptemp

                    Ptemp = CDbl(Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters))
                    For n = 0 To Num

                        ' Fun_Diff gets Asm_Equation with slot 1 already set to k.
                        Jack(k, n) = Fun_Diff(a, n, Asm_Equation) * Ptemp
                    Next
                Next
            Else

                ' Light pass: model values, Er2 and V are refreshed, and Jack is kept.
                For k = 0 To JackM

                    Asm_Equation(1) = k
                    Ptemp = CDbl(Asm_Fun.Invoke(Nothing, Asm_Equation)) '计算数值
                    Er2(k) = Ptemp
                    Asm_CostParamters(0) = Er2(k)
                    Asm_CostParamters(1) = k
                    Ptemp = CDbl(Asm_CostFun.Invoke(Nothing, Asm_CostParamters))
                    ErrorSum += Ptemp
                    V(k) = -Ptemp

                Next

            End If

            ' An error rise ends the loop; the restore puts back Pa.
            If ErrorSum > P Then
                Exit For
            End If
            For n = 0 To Num
                Pa(n) = a(n)
            Next
            P = ErrorSum

            If ErrorSum <= Error_ Then
                LM_Fun2_Call_Equation = ErrorSum
                Exit Function '迭代到最小值
            ElseIf IsRun = True Then
                '开始迭代
                If op = 1 Then
                    For k = 0 To Num
                        For n = k To Num
                            Ptemp = 0.0
                            ' Sums run over JackM+1 points here, not PMath.m.
                            For m = 0 To JackM
                                Ptemp += Jack(m, k) * Jack(m, n)
                            Next
                            AJ(n, k) = Ptemp
                            AJ(k, n) = Ptemp
                        Next

                        Ptemp = 0.0
                        For m = 0 To JackM
                            Ptemp += Jack(m, k) * V(m)
                        Next

                        BJ(k) = Ptemp
                    Next
                Else
                    ' Without a rebuild, AJ keeps its earlier contents and damping.
                    For k = 0 To Num

                        Ptemp = 0.0
                        For m = 0 To JackM
                            Ptemp += Jack(m, k) * V(m)
                        Next

                        BJ(k) = Ptemp
                    Next

                End If


                ' Each retry adds R1 on top of earlier diagonal additions.
                R1 = 0
                While True
                    '加入正则化项
                    For k = 0 To Num
                        AJ(k, k) += R1
                    Next

                    If (IsMathSolve = 1) Then


                        If FormNumber.Run_Function.MathSove_nlinFit(AJ, BJ, Num, JX, Index) Then
                            Exit While
                        ElseIf R1 = 0 Then
                            R1 = 0.1 '初始化正则化项为0，矩阵无法求解，则自动加入正则化项
                            Continue While
                        Else
                            ' Running out of damping ends the whole search.
                            If R1 > 1000000.0 Then Exit For
                            R1 *= 8.0
                            Continue While

                        End If


                    Else
                        '开始迭代
                        If (IsMathSolve = 2) Then
                            FormNumber.Run_Function.SolveByLLT(AJ, BJ, JX)
                        Else
                            ' A non-positive AJ(0,0) goes straight to damping.
                            If AJ(0, 0) <= 0.0 Then
NEXT_Sub_1:
                                If R1 = 0 Then
                                    R1 = 0.01 '初始化正则化项为0，矩阵无法求解，则自动加入正则化项
                                    Continue While
                                ElseIf R1 > 1000000.0 Then
                                    Exit For
                                Else
                                    R1 *= 8.0
                                    Continue While
                                End If
                            Else
                                ' 进行Jack矩阵的LLT分解
                                LJ(0, 0) = Math.Sqrt(AJ(0, 0))
                                For k = 1 To Num

                                    R2 = AJ(k, k)
                                    For m = 0 To k - 1

                                        Ptemp = AJ(k, m)
                                        For n = 0 To m - 1
                                            Ptemp -= LJ(k, n) * LJ(m, n)
                                        Next
                                        Ptemp /= LJ(m, m)
                                        R2 -= Ptemp ^ 2.0
                                        LJ(k, m) = Ptemp
                                    Next

                                    ' The retry refactors from row 0, and BJ is still unchanged.
                                    If R2 <= 0 Then
                                        ' 强制禁止得到的分解矩阵
                                        GoTo NEXT_Sub_1
                                    Else
                                        LJ(k, k) = Math.Sqrt(R2)
                                    End If

                                Next

                                '进行第一个回代
                                For k = 0 To Num
                                    Ptemp = BJ(k)
                                    For m = 0 To k - 1
                                        Ptemp -= LJ(k, m) * JX(m)
                                    Next
                                    JX(k) = Ptemp / LJ(k, k)
                                Next

                                '进行第二个回代
                                For k = Num To 0 Step -1

                                    ' Solves LJᵀ·x = y bottom-up into BJ.
                                    Ptemp = JX(k)
                                    For m = k + 1 To Num
                                        Ptemp -= LJ(m, k) * BJ(m)
                                    Next
                                    BJ(k) = Ptemp / LJ(k, k)
                                Next
                                For k = 0 To Num
                                    JX(k) = BJ(k)
                                Next
                            End If

                        End If
                        Exit While
                    End If

                End While

                Ptemp = 0.0
                ' R2 totals the absolute step sizes.
                R2 = 0.0 '统计步长
                For k = 0 To Num
                    R2 += Math.Abs(JX(k))
                    R1 = a(k) + JX(k)

                    ' A candidate past a bound moves 80%–100% of the way toward it.
                    If R1 > A_Max(k) Then
                        R1 = a(k) + (A_Max(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    ElseIf R1 < A_Min(k) Then
                        R1 = a(k) + (A_Min(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    End If
                    a(k) = R1
                Next

                ' A negligible step ends the search.
                If R2 < 1.0E-12 Then
                    Exit For
                End If

                ' Jack is rebuilt when op returns to 1.
                If op >= MMax Then
                    op = 1
                Else
                    op += 1
                End If

            Else
                Exit For
            End If
        Next
        ' Rewinds a to Pa, the parameters matching P.
        For k = 0 To Num
            a(k) = Pa(k)
        Next


        ' Returns the lowest accepted error, P.
        LM_Fun2_Call_Equation = P

    End Function


End Class
