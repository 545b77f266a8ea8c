' Fits parameters to user-supplied functions by nonlinear least squares, and also handles the
' form's controls that choose how the fit is set up. The fitted functions and cost functions are
' invoked by reflection. LM_Fun2_Call_Equation_Dll runs a Levenberg-Marquardt loop: it evaluates
' DllFun (plus DLLFun2 when Dll_IsFun2) once per data index, passes each result through
' Asm_CostFun and Asm_Cost_DFun, builds the normal equations from finite-difference derivatives,
' and solves them with one of three solvers. nlinfit_Speed is a second search that scales a solved
' step up or down to find an improving point. Both methods read the shared field IsRun each
' iteration so the user can stop them. Both call Application.DoEvents so the form stays responsive
' during a run.
Imports System.Reflection.Assembly
Imports System.Reflection
Imports TalteVio
Partial Public Class FormGAnlinfit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Levenberg-Marquardt法,已知函数式，适用于多个函数求和
    ''' </summary>
    ''' <param name="a">参数初值，返回逼近值</param>
    Private Function LM_Fun2_Call_Equation_Dll(ByRef a() As Double, ByRef AJ(,) As Double, ByRef Jack(,) As Double, ByRef BJ() As Double, ByRef LJ(,) As Double, ByRef V() As Double, ByRef JX() As Double,
ByRef Index() As Integer, ByRef R As Random, ByRef ErrorM As Double) As Double
        Dim i, k, M, N As Integer
        ' MM comes from the field A0, not from a. The arrays a, VA and the Jacobian columns are
        ' all indexed 0..MM, so a must be at least that long.
        Dim MM As Integer = A0.Length - 1
        Dim ErrorA, Pk, Error_0 As Double
        Dim VA(MM) As Double
        ' ErrorA holds the best cost so far, and starting it at 1.0E+200 lets the first finite
        ' cost be accepted. If the first cost is NaN or larger, the loop stops at once and a is
        ' overwritten from VA, which still holds zeros.
        ErrorA = 1.0E+200
        ' The invoke argument lists store the array reference itself. That is how later changes to
        ' a(k), including the finite-difference nudges, reach DllFun and DLLFun2 without
        ' rebuilding the arguments.
        Asm_Paramter(0) = a
        If Dll_IsFun2 Then Asm_DiffParamters(0) = a
        ' j counts iterations since the last Jacobian rebuild. Only when j = 1 are Jack, AJ and BJ
        ' refreshed; other iterations recompute only the residuals V. It cycles 1..MMax.
        Dim j As Integer = 1
        Dim L, Nh As Double
        For M = 0 To LoopSum
            ' Lets the form process events mid-run, which is also how IsRun can change while the
            ' loop is running.
            Application.DoEvents()
            Pk = 0
            If j = 1 Then
                If Dll_IsFun2 Then
                    ' Rows 0..JackM-1 come from DllFun, one per data index i, and are scaled by
                    ' penalty. Row JackM comes from DLLFun2 and is not scaled.
                    For i = 0 To JackM - 1
                        Asm_Paramter(1) = i
                        Error_0 = DllFun.DynamicInvoke(Asm_Paramter)
                        Asm_CostParamters(0) = Error_0
                        Asm_CostParamters(1) = i '-------N-----------------
                        ' V holds the negated cost, so the solved step is the one that lowers it.
                        ' The Asm_Cost_DFun value multiplies every column derivative from
                        ' Fun_Diff_Dll for this row.
                        Error_0 = Asm_CostFun.Invoke(Nothing, Asm_CostParamters) * penalty
                        Pk += Error_0
                        V(i) = -Error_0
                        Error_0 = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters) * penalty
                        For k = 0 To MM
                            Jack(i, k) = Fun_Diff_Dll(a, k, Asm_Paramter) * Error_0
                        Next
                    Next
                    ' After the loop i equals JackM. This extra term therefore lands in the last
                    ' row of V and Jack, and is passed to the cost functions with index JackM.
                    Error_0 = DLLFun2.DynamicInvoke(Asm_DiffParamters)
                    Asm_CostParamters(0) = Error_0
                    Asm_CostParamters(1) = i '-------N-----------------
                    Error_0 = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    Pk += Error_0
                    V(i) = -Error_0
                    Error_0 = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                    For k = 0 To MM
                        Jack(JackM, k) = Fun_Diff_Dll2(a, k, Asm_DiffParamters) * Error_0
                    Next
                Else
                    ' Without DLLFun2, all JackM + 1 rows come from DllFun and none is multiplied
                    ' by penalty.
                    For i = 0 To JackM
                        Asm_Paramter(1) = i
                        Error_0 = DllFun.DynamicInvoke(Asm_Paramter)
                        Asm_CostParamters(0) = Error_0
                        Asm_CostParamters(1) = i '-------N-----------------
                        Error_0 = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                        Pk += Error_0
                        V(i) = -Error_0
                        Error_0 = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                        For k = 0 To MM
                            Jack(i, k) = Fun_Diff_Dll(a, k, Asm_Paramter) * Error_0
                        Next
                    Next
                End If
            Else
                ' Iterations without a refresh repeat the same residual computation but leave Jack
                ' as it was.
                If Dll_IsFun2 Then
                    For i = 0 To JackM - 1
                        Asm_Paramter(1) = i
                        Error_0 = DllFun.DynamicInvoke(Asm_Paramter)
                        Asm_CostParamters(0) = Error_0
                        Asm_CostParamters(1) = i '-------N-----------------
                        Error_0 = Asm_CostFun.Invoke(Nothing, Asm_CostParamters) * penalty
                        Pk += Error_0
                        V(i) = -Error_0
                    Next
                    Error_0 = DLLFun2.DynamicInvoke(Asm_DiffParamters)
                    Asm_CostParamters(0) = Error_0
                    Asm_CostParamters(1) = i '-------N-----------------
                    Error_0 = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                    Pk += Error_0
                    V(JackM) = -Error_0
                Else
                    For i = 0 To JackM
                        Asm_Paramter(1) = i
                        Error_0 = DllFun.DynamicInvoke(Asm_Paramter)
                        Asm_CostParamters(0) = Error_0
                        Asm_CostParamters(1) = i '-------N-----------------
                        Error_0 = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                        Pk += Error_0
                        V(i) = -Error_0
                    Next
                End If
            End If
            ' A step is kept only if the total cost did not rise; otherwise the loop ends and the
            ' best parameters are restored below.
            If Pk <= ErrorA Then
                For k = 0 To MM
                    VA(k) = a(k)
                Next k
                ErrorA = Pk
                ' Reaching the target Error_ returns at once. Here a already equals VA, so no
                ' restore is needed.
                If Pk <= Error_ Then
                    Return Pk
                End If
                If Not IsRun Then Exit For

                ' Builds the normal equations AJ = Jack^T·Jack and BJ = Jack^T·V. Only one half of
                ' AJ is summed and then mirrored. L, declared Double, serves as the row counter.
                If j = 1 Then
                    For k = 0 To MM
                        For i = k To MM
                            Error_0 = 0
                            For L = 0 To JackM
                                Error_0 += Jack(L, k) * Jack(L, i)
                            Next L
                            AJ(i, k) = Error_0
                            AJ(k, i) = Error_0
                        Next i
                        Error_0 = 0
                        For L = 0 To JackM
                            Error_0 += Jack(L, k) * V(L)
                        Next L
                        BJ(k) = Error_0
                    Next k

                Else
                    ' Between refreshes only BJ is rebuilt. AJ keeps what it held after the
                    ' previous solve, including any damping added to its diagonal.
                    For k = 0 To MM
                        Error_0 = 0
                        For L = 0 To JackM
                            Error_0 += Jack(L, k) * V(L)
                        Next L
                        BJ(k) = Error_0
                    Next k
                End If

                ' Nh is added to the diagonal on every pass, so the additions accumulate. For
                ' example, in the Cholesky path one failure adds 0.01 and the next adds 0.08,
                ' leaving 0.09 in total. Once Nh passes 1e6 the whole iteration loop ends.
                Nh = 0
                Do

                    For k = 0 To MM

                        AJ(k, k) += Nh
                    Next k
                    ' IsMathSolve selects the solver. With 1, MathSove_nlinFit is used and a
                    ' reported failure triggers a retry with more damping. With 2, SolveByLLT is
                    ' used with no retry. Any other value uses the in-line Cholesky below.
                    If IsMathSolve = 1 Then
                        If FormNumber.Run_Function.MathSove_nlinFit(AJ, BJ, MM, JX, Index) Then
                            Exit Do
                        Else
                            If Nh = 0 Then
                                Nh = 0.1
                            Else
                                If Nh > 1000000 Then Exit For
                                Nh *= 8
                            End If
                        End If
                    Else
                        If IsMathSolve = 2 Then
                            FormNumber.Run_Function.SolveByLLT(AJ, BJ, JX)
                        Else
                            ' In-line Cholesky builds a lower-triangular LJ with AJ = LJ·LJ^T. A
                            ' non-positive pivot means AJ is not positive definite, so control
                            ' jumps to aa to add damping and retry.
                            If AJ(0, 0) <= 0 Then
                                GoTo aa
                            End If
                            LJ(0, 0) = Math.Sqrt(AJ(0, 0))
                            For k = 1 To MM
                                Error_0 = AJ(k, k)
                                For i = 0 To k - 1
                                    L = AJ(k, i)
                                    For N = 0 To i - 1
                                        L -= LJ(k, N) * LJ(i, N)
                                    Next N
                                    L /= LJ(i, i)
                                    Error_0 -= L ^ 2
                                    LJ(k, i) = L
                                Next i
                                If Error_0 <= 0 Then
                                    GoTo aa
                                End If
                                LJ(k, k) = Math.Sqrt(Error_0)
                            Next k
                            ' Forward substitution solves LJ·y = BJ, writing y into JX.
                            For k = 0 To MM
                                L = BJ(k)
                                For i = 0 To k - 1
                                    L -= LJ(k, i) * JX(i)
                                Next i
                                JX(k) = L / LJ(k, k)
                            Next k
                            ' Back substitution solves LJ^T·x = y, writing x into BJ over the
                            ' right-hand side. The result is then copied into JX.
                            For k = MM To 0 Step -1
                                L = JX(k)
                                For i = k + 1 To MM
                                    L -= LJ(i, k) * BJ(i)
                                Next i
                                BJ(k) = L / LJ(k, k)
                            Next k
                            For k = 0 To MM
                                JX(k) = BJ(k)
                            Next k
                        End If
                        Exit Do
' Reached only by GoTo. The first damping here is 0.01, against 0.1 in the MathSove_nlinFit path;
' both then grow eightfold per retry.
aa:                     If Nh = 0 Then
                            Nh = 0.01
                        Else
                            If Nh > 1000000 Then Exit For
                            Nh *= 8
                        End If
                    End If
                Loop
                ' A coordinate that would pass a bound is instead placed 80–100% of the way from
                ' a(k) to that bound. For example, a = 1, A_Max = 2 and a step of +4 give a value
                ' in [1.8, 2.0]. Error_0 sums the absolute step sizes.
                L = 0
                Error_0 = 0
                For k = 0 To MM
                    Error_0 = Error_0 + Math.Abs(JX(k))
                    Nh = a(k) + JX(k)
                    If Nh > A_Max(k) Then
                        Nh = a(k) + (A_Max(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    ElseIf Nh < A_Min(k) Then
                        Nh = a(k) + (A_Min(k) - a(k)) * (0.8 + 0.2 * R.NextDouble())
                    End If
                    a(k) = Nh
                Next k
                ' Stops once the summed absolute step falls below 1e-12.
                If Error_0 < 0.000000000001 Then Exit For
                If j >= MMax Then
                    j = 1
                Else
                    j += 1
                End If
            Else
                ' The cost rose, so the loop stops without applying a step.
                Exit For
            End If
        Next M
        ' Restores the best parameters found; ErrorA is their cost.
        For k = 0 To MM
            a(k) = VA(k)
        Next k
        Return ErrorA
    End Function


#Region "求函数的偏导 Diff"


    ''' <summary>
    ''' Takes a central difference, step 1e-9, of the squared DllFun output with respect to a(j). It
    ''' works because Pars(0) refers to the same array a, so nudging a(j) in place changes what
    ''' DllFun sees. The final add puts a(j) back, though rounding can change its last bits.
    ''' </summary>
    Public Function Fun_Diff_Dll(ByRef a() As Double, ByRef j As Integer, ByRef Pars() As Object) As Double
        Dim GP1 As Double
        a(j) += 0.000000001

        GP1 = DllFun.DynamicInvoke(Pars) ^ 2
        a(j) -= 0.000000001 * 2
        GP1 -= DllFun.DynamicInvoke(Pars) ^ 2 ' f1-f0
        ' A NaN or -Infinity difference is replaced by 1e-9 with no penalty, so the returned
        ' derivative is 1e-9 / 2e-9 = 0.5. +Infinity passes through unchanged.
        If Double.IsNaN(GP1) Or Double.IsNegativeInfinity(GP1) Then
            GP1 = 0.000000001
        Else
            GP1 *= penalty
        End If
        a(j) += 0.000000001
        Return GP1 * (1 / (2.0# * 0.000000001))
    End Function
    ''' <summary>
    ''' Same central difference for DLLFun2 through Asm_DiffParamters, on the raw rather than
    ''' squared value and without penalty.
    ''' </summary>
    Public Function Fun_Diff_Dll2(ByRef a() As Double, ByRef j As Integer, ByRef Pars() As Object) As Double
        Dim GP1 As Double
        a(j) += 0.000000001

        GP1 = DLLFun2.DynamicInvoke(Pars)
        a(j) -= 0.000000001 * 2
        GP1 -= DLLFun2.DynamicInvoke(Pars)   ' f1-f0
        If Double.IsNaN(GP1) Or Double.IsNegativeInfinity(GP1) Then GP1 = 0.000000001

        a(j) += 0.000000001
        Return GP1 * (1 / (2.0# * 0.000000001))
    End Function
    ''' <summary>
    ''' Same again for the reflected static method Asm_Fun, invoked with no target instance.
    ''' </summary>
    Public Function Fun_Diff(ByRef a() As Double, ByRef j As Integer, ByRef Pars() As Object) As Double
        Dim GP1 As Double
        a(j) += 0.000000001

        GP1 = Asm_Fun.Invoke(Nothing, Pars)
        a(j) -= 0.000000001 * 2
        GP1 -= Asm_Fun.Invoke(Nothing, Pars)   ' f1-f0
        If Double.IsNaN(GP1) Or Double.IsNegativeInfinity(GP1) Then GP1 = 0.000000001

        a(j) += 0.000000001
        Return GP1 * (1 / (2.0# * 0.000000001))
    End Function

#End Region

    ''' <summary>
    ''' Index 0 enables only the Nbird count. Indices 1 and 2 enable the solver choice and MMax, and
    ''' 3 and 4 enable all four controls. Any other index leaves the controls as they were.
    ''' </summary>
    Private Sub ComboBox_SolveType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case ComboBox_SolveType.SelectedIndex
            Case 0
                ComboBox_SolveE.Enabled = False
                NumericUpDown_LoopSum2.Enabled = False
                NumericUpDown_Nbird.Enabled = True
                NumericUpDown_MMax.Enabled = False
            Case 1
                ComboBox_SolveE.Enabled = True
                NumericUpDown_LoopSum2.Enabled = False
                NumericUpDown_Nbird.Enabled = False
                NumericUpDown_MMax.Enabled = True
            Case 2
                ComboBox_SolveE.Enabled = True
                NumericUpDown_LoopSum2.Enabled = False
                NumericUpDown_Nbird.Enabled = False
                NumericUpDown_MMax.Enabled = True
            Case 3
                ComboBox_SolveE.Enabled = True
                NumericUpDown_LoopSum2.Enabled = True
                NumericUpDown_Nbird.Enabled = True
                NumericUpDown_MMax.Enabled = True
            Case 4
                ComboBox_SolveE.Enabled = True
                NumericUpDown_LoopSum2.Enabled = True
                NumericUpDown_Nbird.Enabled = True
                NumericUpDown_MMax.Enabled = True

        End Select
    End Sub

#Region "编译设置"
    ''' <summary>
    ''' When checked, the objective comes from a DLL, so the path picker is enabled and the code
    ''' editor disabled. The limit box is disabled only for a DLL with problem type 0. This matches
    ''' ComboBox_SolveProblem_SelectedIndexChanged, so the two handlers must change together.
    ''' </summary>
    Private Sub CheckBox_C_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_C.CheckedChanged
        If ComboBox_SolveProblem.SelectedIndex = 1 Then
            ComboBox_Penalt.Enabled = False
            ComboBox_Express.Enabled = False
        Else
            ComboBox_Express.Enabled = Not CheckBox_C.Checked
            ComboBox_Penalt.Enabled = True
        End If

        ComboBox_DllPath.Enabled = CheckBox_C.Checked
        RichTextBox_Code.Enabled = Not CheckBox_C.Checked
        If CheckBox_C.Checked Then
            If ComboBox_SolveProblem.SelectedIndex = 0 Then
                RichTextBox_Limit.Enabled = False
            Else
                RichTextBox_Limit.Enabled = True
            End If
        Else
            RichTextBox_Limit.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' These five handlers give the code editor's context menu its copy, paste, cut, select-all and
    ''' clear actions.
    ''' </summary>
    Private Sub 复制ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem.Click
        RichTextBox_Code.Copy()
    End Sub

    Private Sub 粘贴ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 粘贴ToolStripMenuItem.Click
        RichTextBox_Code.Paste()
    End Sub

    Private Sub 剪切ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 剪切ToolStripMenuItem.Click
        RichTextBox_Code.Cut()
    End Sub

    Private Sub 全选ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全选ToolStripMenuItem.Click
        RichTextBox_Code.SelectAll()
    End Sub

    Private Sub 清空ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空ToolStripMenuItem.Click
        RichTextBox_Code.Clear()
    End Sub

    Private Sub ComboBox_DllPath_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_DllPath.SelectedIndexChanged
        ' Item 0 works as a browse entry. Picking it opens a file dialog, and the chosen path is
        ' put in the text and passed to AddItem; cancelling changes nothing.
        If ComboBox_DllPath.SelectedIndex = 0 Then
            Dim Open_File As New OpenFileDialog
            Open_File.Filter = "*.dll|*.dll"
            If Open_File.ShowDialog = Windows.Forms.DialogResult.OK Then
                ComboBox_DllPath.Text = Open_File.FileName
                AddItem(ComboBox_DllPath)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Problem type 1 disables the expression list; otherwise that list follows the DLL check box.
    ''' The x selectors can be used only for type 0.
    ''' </summary>
    Private Sub ComboBox_SolveProblem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_SolveProblem.SelectedIndexChanged
        If ComboBox_SolveProblem.SelectedIndex = 1 Then
            ComboBox_Express.Enabled = False
        Else
            If CheckBox_C.Checked Then
                ComboBox_Express.Enabled = False
            Else
                ComboBox_Express.Enabled = True
            End If
        End If
        If ComboBox_SolveProblem.SelectedIndex = 0 Then
            ComboBox_x.Enabled = True
            ComboBox_x_Name.Enabled = True
            If CheckBox_C.Checked Then
                RichTextBox_Limit.Enabled = False
            Else
                RichTextBox_Limit.Enabled = True
            End If
        Else
            RichTextBox_Limit.Enabled = True
            ComboBox_x.Enabled = False
            ComboBox_x_Name.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' These five handlers give the limit box's context menu the same clipboard and edit actions as
    ''' the code editor.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        RichTextBox_Limit.Copy()
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        RichTextBox_Limit.Paste()
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        RichTextBox_Limit.Cut()
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        RichTextBox_Limit.SelectAll()
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        RichTextBox_Limit.Clear()
    End Sub

#End Region

    ''' <summary>
    '''  已知函数式，适用于多个函数求和
    ''' </summary>
    ''' <param name="Er2">误差值</param>
    ''' <param name="Er22">误差值</param>
    ''' <param name="Er21">误差值</param>
    ''' <param name="Jack">函数的导数Jack=df/dx_i</param>
    ''' <param name="JackF">函数的值JackF=f值</param>
    ''' <param name="A">方程组的系数</param>
    ''' <param name="L">方程组的系数</param>
    ''' <param name="B">常量</param>
    ''' <param name="Best_x">最佳点</param>
    Private Function nlinfit_Speed(ByRef Er2() As Double, ByRef Er22() As Double, ByRef Er21() As Double, ByRef Jack(,) As Double, ByRef JackF() As Double, ByRef JackF2() As Double, ByRef A(,) As Double,
  ByRef L(,) As Double, ByRef B() As Double, ByRef Index() As Integer, ByRef Best_x() As Double, ByRef x0() As Double, ByRef x1() As Double, ByRef x2() As Double, ByRef dx() As Double,
             ByRef MinError As Double, ByRef GolabError As Double, ByRef W_Error As Double, ByRef LoopSum As Integer, ByRef MK As Integer, ByRef w0 As Double, ByRef R As Random, ByRef Is2 As Boolean, ByRef IsCall As Boolean)
        Dim E0, Ep, Ep2, Ea, Ep0 As Double
        Dim i, j, k, m, N, M2 As Integer
        Dim MM As Integer
        ' m_Max caps how many moves in a row may fail to beat the best cost before the step scale
        ' is reset at L4.
        Dim m_Max As Integer = 8
        MM = x0.Length - 1
        ' m is the last residual index, taken from PMath.m, and MM is the last parameter index.
        m = PMath.m - 1

        For i = 0 To MM
            Best_x(i) = x0(i)
        Next

        M2 = 0
        Ea = w0
        ' Starting k above MK forces a Jacobian on the first iteration. After that, rebuilds
        ' happen every MK + 1 iterations: with MK = 3, on iterations 1, 5, 9 and so on.
        k = MK + 1
        ' Ep0 is the best cost seen so far, and Best_x holds the point where it was reached.
        Ep0 = nlinfit_GetJackF(x0, JackF, Er2, m) '求函数值
        Label_Error.Text = Ep0.ToString
        If IsCall = False Then
            Label_Loop.Text = "0"
            Label_MinEr.Text = Ep0.ToString
        End If
        For N = 1 To LoopSum
            ' A stop request returns the best cost without copying Best_x back into x0.
            If Not IsRun Then
                '反馈
                Return Ep0
            End If
            Application.DoEvents()
            If IsCall = False Then Label_Loop.Text = N.ToString
            If k > MK Then
                k = 1
                nlinfit_GetJack(x0, Jack, m, MM, Is2)
                ' Each Jacobian row is multiplied by the cost derivative at that row's error
                ' Er2(i). The solve therefore works on the cost rather than on the raw residual.
                For i = 0 To m
                    E0 = Er2(i)
                    Asm_CostParamters(0) = E0
                    Asm_CostParamters(1) = i '-------N-----------------
                    E0 = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                    For j = 0 To MM
                        Jack(i, j) *= E0
                    Next
                Next i
            Else
                k += 1
            End If
            ' SolveX fills dx, and a reported failure ends the search.
            If FormNumber.Run_Function.SolveX(Jack, JackF, A, L, B, Index, dx, IsMathSolve, JackF.Length - 1, dx.Length - 1) = False Then Exit For
            ' If this loop exits early on NaN or Infinity, j stays at most MM; a full pass leaves
            ' j = MM + 1, which the next test relies on.
            For j = 0 To MM
                If Double.IsNaN(dx(j)) Or Double.IsInfinity(dx(j)) Then Exit For
            Next
            If j <= MM Then Exit For
            ' Builds two trial points along dx: x1 at scale Ea and x2 at 2·Ea. Each has its own
            ' error buffers, so either one can be adopted by copying.
            Ep = nlinfit_NewX(x0, x1, dx, JackF, Er21, Ea, m, MM, R)
            Ep2 = nlinfit_NewX(x0, x2, dx, JackF2, Er22, Ea + Ea, m, MM, R)
            ' Doubling helped, so the larger scale is kept and the search moves to x2. This
            ' happens even if x2 is worse than the best, since only Best_x tracks the best.
            If ((Ep > Ep2)) Then
                Ea += Ea
' L0 is also reached from the halving branch, in which case x2 holds the half-scale trial.
L0:
                Label_Error.Text = Ep2.ToString
                nlinfit_Copy(x2, x0, MM)
                nlinfit_Copy(Er22, Er2, m)
                nlinfit_Copy(JackF2, JackF, m)
                ' M2 counts consecutive moves that did not improve on Ep0, and any improvement
                ' resets it at L1.
                If Ep2 <= Ep0 Then
                    Ep0 = Ep2
                    nlinfit_Copy(x2, Best_x, MM)
L1:
                    M2 = 0
                    ' Reaching MinError ends the search. With IsCall set, the caller's running
                    ' best GolabError is lowered instead of always updating the label.
                    If Ep0 <= MinError Then
                        Label_MinEr.Text = Ep0.ToString
                        Exit For
                    End If
                    If IsCall Then
                        If Ep0 <= GolabError Then
                            GolabError = Ep0
                            Label_MinEr.Text = Ep0.ToString
                        End If
                    Else
                        Label_MinEr.Text = Ep0.ToString
                    End If
                Else
                    M2 += 1
                    If M2 > m_Max Then GoTo L4
                End If
L2:
                ' A step scale at or below W_Error ends the search.
                If Ea <= W_Error Then Exit For
            Else
                ' Doubling did not help, so half the scale is tried. If that beats x1, Ea is
                ' halved and the point is adopted through L0.
                Ep2 = nlinfit_NewX(x0, x2, dx, JackF2, Er22, Ea * 0.5, m, MM, R)
                If (Ep > Ep2) Then
                    Ea *= 0.5
                    GoTo L0
                Else
                    Label_Error.Text = Ep.ToString
                    If Ep <= Ep0 Then
' L3 adopts x1 as both the current and the best point, then reuses the bookkeeping at L1.
L3:
                        Ep0 = Ep
                        nlinfit_Copy(x1, x0, MM)
                        nlinfit_Copy(Er21, Er2, m)
                        nlinfit_Copy(x1, Best_x, MM)
                        GoTo L1
                    Else
                        M2 += 1
                        If M2 > m_Max Then
' L4 resets the scale to 1 and retries along the same dx at 1, 0.5, 0.25 and 0.125. The first
' trial no worse than Ep0 is adopted via L3; if none qualifies, the search ends.
L4:
                            Ea = 1
                            Ep = nlinfit_NewX(x0, x1, dx, JackF, Er21, Ea, m, MM, R)
                            If Ep <= Ep0 Then GoTo L3
                            If Ea < 1 Then
                                Ea = 2
                                Ep = nlinfit_NewX(x0, x1, dx, JackF, Er21, Ea, m, MM, R)
                                If Ep <= Ep0 Then GoTo L3
                                Ea = 4
                                Ep = nlinfit_NewX(x0, x1, dx, JackF, Er21, Ea, m, MM, R)
                                If Ep <= Ep0 Then
                                    GoTo L3
                                Else
                                    Exit For
                                End If
                            Else
                                Ea = 0.5
                                Ep = nlinfit_NewX(x0, x1, dx, JackF, Er21, Ea, m, MM, R)
                                If Ep <= Ep0 Then GoTo L3
                                Ea = 0.25
                                Ep = nlinfit_NewX(x0, x1, dx, JackF, Er21, Ea, m, MM, R)
                                If Ep <= Ep0 Then GoTo L3
                                Ea = 0.125
                                Ep = nlinfit_NewX(x0, x1, dx, JackF, Er21, Ea, m, MM, R)
                                If Ep <= Ep0 Then
                                    GoTo L3
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
                ' With at most m_Max misses so far, the search moves to x1 anyway, even though it
                ' is worse than Ep0.
                nlinfit_Copy(x1, x0, MM)
                nlinfit_Copy(Er21, Er2, m)
            End If
        Next
        ' Returns the best point found in x0 together with its cost.
        For j = 0 To MM
            x0(j) = Best_x(j)
        Next
        Return Ep0
    End Function
End Class
