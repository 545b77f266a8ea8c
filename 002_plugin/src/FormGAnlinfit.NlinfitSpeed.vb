' Fits the parameters of a user model by an iterative least-squares search with an adaptive step
' size. One version takes its model and derivatives from DllFun and Fun_Diff_Dll, reading data
' rows from PMath.K1; the other works on equation systems through the Equation_ helpers. Each
' search evaluates per-equation residuals into Er2 and costs into JackF, rebuilds Jack every few
' iterations, and asks FormNumber.Run_Function.SolveX for a step dx. It then tries x0 - w*dx at
' several scales of w and keeps the one that lowers the summed cost. Model calls share the
' argument arrays Asm_Paramter and Asm_CostParamters, so a slot set by one helper is read by the
' next: Asm_Paramter slot 0 carries data, slot 1 the parameter vector and slot 2 the equation
' index. ASG and ASG_Dll size the work arrays from A0 and PMath.m before a search, and the best
' parameters are written back into A0.
Partial Public Class FormGAnlinfit
    Inherits System.Windows.Forms.Form


    Private Sub RichTextBox_Code_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox_Code.TextChanged

    End Sub


    ''' <summary>
    ''' Runs the DLL-backed search and returns the lowest total cost found, boxed as Object, and
    ''' overwrites x0 with the matching parameters. The arrays are caller-owned work buffers: Jack
    ''' is equations × parameters, A and L are square in the parameter count, and Er2, JackF,
    ''' JackF2, Er21 and Er22 have one slot per equation. GolabError is ByRef and is lowered
    ''' whenever this run beats it, so calls made with IsCall = True can share one running best.
    ''' </summary>
    Private Function nlinfit_Speed_Dll(ByRef Er2() As Double, ByRef Er21() As Double, ByRef Er22() As Double, ByRef Jack(,) As Double, ByRef JackF() As Double, ByRef JackF2() As Double, ByRef A(,) As Double, ByRef L(,) As Double, _
                                        ByRef B() As Double, ByRef Index() As Integer, ByRef Best_x() As Double, ByRef x0() As Double, ByRef x1() As Double, ByRef x2() As Double, _
                                           ByRef dx() As Double, _
                                           ByRef MinError As Double, ByRef GolabError As Double, ByRef W_Error As Double, ByRef LoopSum As Integer, ByRef MK As Integer, _
                                           ByRef w0 As Double, ByRef R As Random, ByRef IsCall As Boolean) As Object
        Dim w As Double
        ' Error2 is the data-row buffer: it is placed in Asm_Paramter(0) and the helpers receive
        ' the same array as DataX, so filling DataX in place changes what DllFun reads.
        Dim Error2(0) As Double
        Dim Error21 As Double
        Dim Error22 As Double
        Dim [Error] As Double
        Dim m As Integer
        Dim Y As Integer
        ' X is how many consecutive non-improving moves (counted in sk) are tolerated before the
        ' step size is reset and probed again from 1.
        Dim X = 8
        Dim k As Integer
        Dim x_ As Double
        '数据列数
        k = x0.Length - 1
        '源数据调用矩阵列数
        If Dll_IsFun2 = False Then
            ' K1 holds PMath.m rows, so its element count divided by the row count gives the
            ' column count; for example a 10 × 3 table has Length 30, so m = 30 \ 10 - 1 = 2 and
            ' Error2 gets three slots, one data row per model call.
            m = PMath.K1.Length \ PMath.m - 1
            ReDim Error2(m)
            Asm_Paramter(0) = Error2
        Else
            ' When Dll_IsFun2 is set, the whole table is passed at once and the model selects its
            ' row from the equation index in Asm_Paramter(2).
            Asm_Paramter(0) = PMath.K1
        End If
        '方程个数
        Y = PMath.m - 1
        ' Best_x starts as the initial guess, so a run that never improves hands x0 back
        ' unchanged.
        For i = 0 To k
            Best_x(i) = x0(i)
        Next
        Dim sk As Integer
        sk = 0
        w = w0
        ' m_K starts above MK, so the first iteration always builds Jack; the matrix is then
        ' reused for the next MK iterations, e.g. with MK = 3 it is rebuilt on iterations 1, 5 and
        ' 9, while JackF keeps being refreshed by every accepted move.
        Dim m_K = MK + 1
        ' This starting cost is the reference that every trial is compared with, and it is the
        ' value returned if nothing improves.
        [Error] = nlinfit_GetJackF_Dll(Error2, x0, JackF, Er2, Y)
        Label_Error.Text = [Error].ToString
        If IsCall = False Then
            Label_Loop.Text = "0"
            Label_MinEr.Text = [Error].ToString
        End If
        For LoopN = 1 To LoopSum
            ' DoEvents keeps the form responsive and lets the labels repaint during a long search.
            Application.DoEvents()
            If IsCall = False Then
                Label_Loop.Text = LoopN.ToString
            End If
            If m_K > MK Then
                m_K = 1
                nlinfit_GetJack_Dll(Error2, x0, Jack, Y, k)

                ' Each row of Jack is multiplied by the value Asm_Cost_DFun returns for that
                ' equation's current residual in Er2, so SolveX pairs the scaled rows with the
                ' per-equation costs in JackF.
                For i = 0 To Y
                    Asm_CostParamters(1) = i
                    Asm_CostParamters(0) = Er2(i)
                    x_ = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                    For j = 0 To k
                        Jack(i, j) = Jack(i, j) * x_
                    Next
                Next

            Else
                m_K += 1
            End If
            ' SolveX fills dx from Jack and JackF, with A, L, B and Index handed to it as work
            ' arrays and the last two arguments giving the upper indexes of equations and
            ' parameters; a False result ends the search at the best point so far.
            If FormNumber.Run_Function.SolveX(Jack, JackF, A, L, B, Index, dx, IsMathSolve, JackF.Length - 1, dx.Length - 1) = False Then
                Exit For
            End If

            For i = 0 To k
                If Double.IsNaN(dx(i)) Or Double.IsInfinity(dx(i)) Then
                    Exit For
                End If
            Next
            ' Two trial points are built from the same x0: x1 at step w, whose costs go straight
            ' into JackF and Er21, and x2 at 2w, whose costs go into JackF2 and Er22; because x1
            ' writes JackF directly, accepting x1 later needs no cost copy.
            Error21 = nlinfit_NewX_Dll(Error2, x0, x1, dx, JackF, Er21, w, Y, k, R)
            Error22 = nlinfit_NewX_Dll(Error2, x0, x2, dx, JackF2, Er22, w + w, Y, k, R)
            If Error21 > Error22 Then
                ' The double step did better, so w doubles and x2 becomes the current point; the
                ' halving branch below jumps back to label 1 with x2 holding the half-step result.
                w += w
1:              Label_Error.Text = Error22.ToString
                ' The move is taken even when x2 is worse than the best so far; Best_x keeps the
                ' best point separately.
                nlinfit_Copy(x2, x0, k)
                nlinfit_Copy(Er22, Er2, Y)
                nlinfit_Copy(JackF2, JackF, Y)
                ' For example, with [Error] = 5 a trial cost of 4 becomes the new best and clears
                ' sk, while a cost of 6 still moves the search but increments sk.
                If Error22 <= [Error] Then
                    [Error] = Error22
                    nlinfit_Copy(x2, Best_x, k)
2:                  sk = 0
                    ' Reaching MinError ends the run at once.
                    If [Error] <= MinError Then
                        Label_MinEr.Text = [Error].ToString
                        Exit For
                    End If
                    ' With IsCall set, the MinEr label shows the shared GolabError and changes
                    ' only when this run beats it.
                    If IsCall = True Then
                        If [Error] <= GolabError Then
                            GolabError = [Error]
                            Label_MinEr.Text = [Error].ToString
                        End If
                    Else
                        Label_MinEr.Text = [Error].ToString
                    End If

                Else
3:                  sk += 1
                    ' After more than X stalled moves, control goes to the step-size reset at
                    ' label 7.
                    If sk > X Then GoTo 7
                End If
                ' The minimum-step test sits only on this branch, after an x2 move has been taken.
                If w <= W_Error Then Exit For
            Else
                ' Doubling lost to step w, so a half step is tried in x2; if that beats x1, w
                ' halves and control joins the acceptance path at label 1.
                Error22 = nlinfit_NewX_Dll(Error2, x0, x2, dx, JackF2, Er22, w * 0.5, Y, k, R)
                If Error21 > Error22 Then
                    w *= 0.5
                    GoTo 1
                Else
                    ' Here x1 at step w is at least as good as both the doubled and the halved
                    ' step, so w keeps its value.
                    Label_Error.Text = Error21.ToString
                    ' An x1 that matches or beats the best is accepted and handled as an
                    ' improvement through label 2, which clears sk and runs the stop tests.
                    If Error21 <= [Error] Then
5:                      [Error] = Error21
                        nlinfit_Copy(Er21, Er2, Y)
                        nlinfit_Copy(x1, x0, k)
                        nlinfit_Copy(x1, Best_x, k)
4:                      GoTo 2
                    Else
6:                      sk += 1
                        ' Up to X worse moves are still taken at label 8, letting the search cross
                        ' a region where the cost rises; past that, the step size is reset.
                        If sk <= X Then GoTo 8
                    End If
7:
                    ' Reset: w is set back to 1 and the trial is rebuilt from x0; the first trial
                    ' that matches or beats the best jumps to label 5 to be accepted.
                    w = 1
                    Error21 = nlinfit_NewX_Dll(Error2, x0, x1, dx, JackF, Er21, w, Y, k, R)
                    If Error21 <= [Error] Then GoTo 5
                    If w < 1 Then
                        w = 2
                        Error21 = nlinfit_NewX_Dll(Error2, x0, x1, dx, JackF, Er21, w, Y, k, R)
                        If Error21 <= [Error] Then GoTo 5
                        w = 4
                        Error21 = nlinfit_NewX_Dll(Error2, x0, x1, dx, JackF, Er21, w, Y, k, R)
                        If Error21 <= [Error] Then GoTo 5
                        Exit For
                    End If
                    ' The smaller steps 0.5, 0.25 and 0.125 are tried next; if none reaches the
                    ' best cost, the run ends with the best point found.
                    w = 0.5
                    Error21 = nlinfit_NewX_Dll(Error2, x0, x1, dx, JackF, Er21, w, Y, k, R)
                    If Error21 <= [Error] Then GoTo 5
                    w = 0.25
                    Error21 = nlinfit_NewX_Dll(Error2, x0, x1, dx, JackF, Er21, w, Y, k, R)
                    If Error21 <= [Error] Then GoTo 5
                    w = 0.125
                    Error21 = nlinfit_NewX_Dll(Error2, x0, x1, dx, JackF, Er21, w, Y, k, R)
                    If Error21 <= [Error] Then GoTo 5
                    Exit For

8:                  nlinfit_Copy(x1, x0, k)
                    nlinfit_Copy(Er21, Er2, Y)
                End If
            End If
        Next
        ' x0 is the caller's parameter array, so the best point is handed back through it.
        For i = 0 To k
            x0(i) = Best_x(i)
        Next
        Return [Error]
    End Function

    ''' <summary>
    ''' Copies elements 0 through n inclusive, so n is an upper index such as Y or k, not a count.
    ''' </summary>
    Private Sub nlinfit_Copy(ByRef x() As Double, ByRef x0() As Double, ByRef n As Integer)
        For i = 0 To n
            x0(i) = x(i)
        Next
    End Sub
    ''' <summary>
    ''' Builds the trial point x = x0 - w*dx, evaluates Asm_Fun for each equation index 0..m into
    ''' Er2 and the matching Asm_CostFun value into JackF, and returns the sum of those costs.
    ''' </summary>
    Private Function nlinfit_NewX(ByRef x0() As Double, ByRef x() As Double, ByRef dx() As Double, ByRef JackF() As Double, ByRef Er2() As Double, ByRef w As Double, _
                                  ByRef m As Integer, ByRef n As Integer, ByRef R As Random) As Double
        Dim j As Integer
        Dim x_ As Double, SumError As Double
        For j = 0 To n
            x_ = x0(j) - w * dx(j)
            ' A coordinate that would leave [A_Min, A_Max] is instead moved 80 to 100 percent of
            ' the way from x0 toward the crossed bound, with random spread; e.g. x0 = 1, w*dx =
            ' -10 and A_Max = 5 would give 11, which becomes 1 + 4 × (0.8 to 1.0), a value from
            ' 4.2 to 5.
            If x_ > A_Max(j) Then
                x_ = x0(j) + (A_Max(j) - x0(j)) * (0.8 + 0.2 * R.NextDouble)
            ElseIf x_ < A_Min(j) Then
                x_ = x0(j) + (A_Min(j) - x0(j)) * (0.8 + 0.2 * R.NextDouble)
            End If
            x(j) = x_
        Next
        Asm_Paramter(1) = x
        SumError = 0
        For j = 0 To m
            Asm_Paramter(2) = j
            x_ = Asm_Fun.Invoke(Nothing, Asm_Paramter)
            Er2(j) = x_
            Asm_CostParamters(0) = Er2(j)
            Asm_CostParamters(1) = j
            x_ = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
            JackF(j) = x_
            SumError = SumError + x_
        Next

        ' A NaN or infinite sum is replaced by 1E+200, so the comparisons in the search rank that
        ' trial below any finite cost.
        If Double.IsNaN(SumError) Or Double.IsInfinity(SumError) Then
            Return 1.0E+200
        Else
            Return SumError
        End If
    End Function

    ''' <summary>
    ''' Builds and clamps the trial point the same way as nlinfit_NewX, but calls DllFun through
    ''' DynamicInvoke with Asm_Paramter as its argument list.
    ''' </summary>
    Private Function nlinfit_NewX_Dll(ByRef DataX() As Double, ByRef x0() As Double, ByRef x() As Double, ByRef dx() As Double, ByRef JackF() As Double, ByRef Er2() As Double, ByRef w As Double, _
                                  ByRef m As Integer, ByRef n As Integer, ByRef R As Random) As Double
        Dim j As Integer
        Dim i As Integer
        Dim K As Integer
        Dim x_ As Double, SumError As Double
        For j = 0 To n
            x_ = x0(j) - w * dx(j)
            If x_ > A_Max(j) Then
                x_ = x0(j) + (A_Max(j) - x0(j)) * (0.8 + 0.2 * R.NextDouble)
            ElseIf x_ < A_Min(j) Then
                x_ = x0(j) + (A_Min(j) - x0(j)) * (0.8 + 0.2 * R.NextDouble)
            End If
            x(j) = x_
        Next
        Asm_Paramter(1) = x
        SumError = 0
        If Dll_IsFun2 = True Then
            For j = 0 To m
                Asm_Paramter(2) = j
                x_ = DllFun.DynamicInvoke(Asm_Paramter)
                Er2(j) = x_
                Asm_CostParamters(0) = x_
                Asm_CostParamters(1) = j
                x_ = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                JackF(j) = x_
                SumError += x_
            Next
        Else
            ' In row-data mode, DataX (the same array as Asm_Paramter(0)) is refilled with row j
            ' of PMath.K1 before each call, so each call sees one data row instead of an index.
            K = DataX.Length - 1
            For j = 0 To m
                For i = 0 To K
                    DataX(i) = PMath.K1(j, i)
                Next
                x_ = DllFun.DynamicInvoke(Asm_Paramter)
                Er2(j) = x_
                Asm_CostParamters(0) = x_
                Asm_CostParamters(1) = j
                x_ = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                JackF(j) = x_
                SumError += x_
            Next
        End If
        If Double.IsNaN(SumError) Or Double.IsInfinity(SumError) Then
            Return 1.0E+200
        Else
            Return SumError
        End If
    End Function
    ''' <summary>
    ''' Fills Jack(j, i) for equation j and parameter i, from Fun_Diff when Is2 is set and otherwise
    ''' from Asm_Diff, with the equation and parameter indexes in slots 2 and 3 of
    ''' Asm_DiffParamters.
    ''' </summary>
    Private Sub nlinfit_GetJack(ByRef x() As Double, ByRef Jack(,) As Double, ByRef m As Integer, ByRef n As Integer, ByRef Is2 As Boolean)
        Dim j As Integer
        Dim i As Integer
        Asm_Paramter(1) = x
        If Is2 = True Then
            For j = 0 To m
                ' Slot 2 is set for each row so that Fun_Diff evaluates the right equation.
                Asm_Paramter(2) = j
                For i = 0 To n
                    Jack(j, i) = Fun_Diff(x, i, Asm_Paramter)
                Next
            Next
        Else
            Asm_DiffParamters(1) = x
            For j = 0 To m
                Asm_Paramter(2) = j
                Asm_DiffParamters(2) = j
                For i = 0 To n
                    Asm_DiffParamters(3) = i
                    Jack(j, i) = Asm_Diff.Invoke(Nothing, Asm_DiffParamters)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills Jack from Fun_Diff_Dll; in row-data mode, the shared DataX buffer is loaded with row j
    ''' before that row's entries are computed.
    ''' </summary>
    Private Sub nlinfit_GetJack_Dll(ByRef DataX() As Double, ByRef x() As Double, ByRef Jack(,) As Double, ByRef m As Integer, ByRef n As Integer)
        Dim j As Integer
        Dim i As Integer
        Dim k As Integer
        Asm_Paramter(1) = x
        If Dll_IsFun2 = True Then
            For j = 0 To m
                Asm_Paramter(2) = j
                For i = 0 To n
                    Jack(j, i) = Fun_Diff_Dll(x, i, Asm_Paramter)
                Next
            Next
        Else
            k = DataX.Length - 1
            For j = 0 To m
                For i = 0 To k
                    DataX(i) = PMath.K1(j, i)
                Next
                For i = 0 To n
                    Jack(j, i) = Fun_Diff_Dll(x, i, Asm_Paramter)
                Next
            Next
        End If


    End Sub
    ''' <summary>
    ''' Evaluates the point x: equation j's residual goes to Er2(j) and its Asm_CostFun value to
    ''' JackF(j), and the raw summed cost is returned without the 1E+200 substitution used in
    ''' nlinfit_NewX.
    ''' </summary>
    Private Function nlinfit_GetJackF(ByRef x() As Double, ByRef JackF() As Double, ByRef Er2() As Double, ByRef m As Integer) As Double
        Dim j As Integer
        Dim Sum As Double
        Dim w As Double
        Asm_Paramter(1) = x
        Sum = 0
        For j = 0 To m
            Asm_Paramter(2) = j
            w = Asm_Fun.Invoke(Nothing, Asm_Paramter)
            Er2(j) = w
            Asm_CostParamters(0) = Er2(j)
            Asm_CostParamters(1) = j
            w = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
            JackF(j) = w
            Sum += w
        Next
        Return Sum
    End Function
    ''' <summary>
    ''' Gives nlinfit_Speed_Dll its starting residuals, costs and total cost in either data mode.
    ''' </summary>
    Private Function nlinfit_GetJackF_Dll(ByRef DataX() As Double, ByRef x() As Double, ByRef JackF() As Double, ByRef Er2() As Double, ByRef m As Integer) As Double
        Dim j As Integer
        Dim i As Integer
        Dim k As Integer
        Dim Sum As Double
        Dim w As Double
        Asm_Paramter(1) = x
        Sum = 0
        If Dll_IsFun2 = True Then
            For j = 0 To m
                Asm_Paramter(2) = j
                w = DllFun.DynamicInvoke(Asm_Paramter)
                Er2(j) = w
                Asm_CostParamters(0) = w
                Asm_CostParamters(1) = j
                w = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
                Sum += w
                JackF(j) = w
            Next
        Else
            k = DataX.Length - 1
            For j = 0 To m
                For i = 0 To k
                    DataX(i) = PMath.K1(j, i)
                Next
                w = DllFun.DynamicInvoke(Asm_Paramter)
                ' In row-data mode, the DLL result is squared before it is stored in Er2, and this
                ' path takes its cost from Asm_Cost_DFun.
                w *= w
                Er2(j) = w

                Asm_CostParamters(0) = w
                Asm_CostParamters(1) = j
                w = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)

                JackF(j) = w
                Sum += w
            Next
        End If
        Return Sum
    End Function

    ''' <summary>
    ''' Sizes the buffers for nlinfit_Speed_Dll: the parameter-length arrays get k + 1 entries from
    ''' A0, the equation-length arrays get PMath.m, and Jack is PMath.m × (k + 1).
    ''' </summary>
    Private Sub ASG_Dll()
        Dim Jack(0, 0) As Double, JackF(0) As Double
        Dim A(0, 0) As Double, L(0, 0) As Double, B(0) As Double
        Dim Best_x(0) As Double
        Dim Index(0) As Integer
        Dim dx(0) As Double
        Dim x1(0) As Double, x2(0) As Double
        Dim JackF2(0) As Double
        Dim m, k As Integer
        Dim Er2(0) As Double, Er21(0) As Double, Er22(0) As Double
        k = A0.Length - 1
        m = PMath.m - 1
        ReDim Jack(m, k)
        ReDim JackF(m)
        ReDim JackF2(m)
        ReDim A(k, k)
        ReDim L(k, k)
        ReDim B(k)
        ReDim x1(k)
        ReDim x2(k)
        ReDim dx(k)
        ReDim Best_x(k)
        ReDim Index(k)
        ReDim Er2(PMath.m - 1)
        ReDim Er21(PMath.m - 1)
        ReDim Er22(PMath.m - 1)
        ' A0 is passed as x0, so the fitted parameters land in A0; Error_ is the stop threshold,
        ' 1E-12 the smallest step factor and NumericUpDown_MMax the Jacobian refresh interval, and
        ' the search starts at w = 1 with IsCall = False so the labels follow this run.
        nlinfit_Speed_Dll(Er2, Er21, Er22, Jack, JackF, JackF2, A, L, B, Index, Best_x, A0, x1, x2, dx, Error_, 0.0, 0.000000000001, LoopSum, NumericUpDown_MMax.Value, 1, New Random(Environment.TickCount), False)
    End Sub


    Private Sub ComboBox_CostFun_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_CostFun.SelectedIndexChanged
        ' Picking the last cost-function entry opens CostFun.vb from the application directory
        ' with the system's default handler, but only if that file exists.
        If ComboBox_CostFun.SelectedIndex = ComboBox_CostFun.Items.Count - 1 Then
            Dim str_file As String
            str_file = FormNumber.ApplicationDirectoryName + "CostFun.vb"
            If My.Computer.FileSystem.FileExists(str_file) = True Then
                System.Diagnostics.Process.Start(str_file)
            End If


        End If

    End Sub

    ''' <summary>
    ''' Sets up the same buffers as ASG_Dll and starts nlinfit_Speed, forwarding Is2 and the same
    ''' thresholds and refresh interval.
    ''' </summary>
    Private Sub ASG(ByRef Is2 As Boolean)
        Dim Jack(0, 0) As Double, JackF(0) As Double, JackF2(0) As Double
        Dim A(0, 0) As Double, L(0, 0) As Double, B(0) As Double
        Dim Index(0) As Integer
        Dim x1(0) As Double, x2(0) As Double, dx(0) As Double, Best_x(0) As Double
        Dim k, m As Integer
        Dim Er2(0) As Double, Er21(0) As Double, Er22(0) As Double
        k = A0.Length - 1
        m = PMath.m - 1
        ReDim Jack(m, k), JackF(m), JackF2(m), A(k, k), L(k, k), B(k)

        ReDim x1(k), x2(k), dx(k), Best_x(k), Index(k)
        ReDim Er2(m), Er21(m), Er22(m)
        nlinfit_Speed(Er2, Er21, Er22, Jack, JackF, JackF2, A, L, B, Index, Best_x, A0, x1, x2, dx, Error_, 0.0, 0.000000000001, LoopSum, NumericUpDown_MMax.Value, 1, New Random(Environment.TickCount), Is2, False)
    End Sub


    ''' <summary>
    ''' Runs the same adaptive-step search as nlinfit_Speed_Dll on an equation system through
    ''' Equation_GetJackF, Equation_GetJack and Equation_NewX, returning the best total cost as a
    ''' Double and leaving the best parameters in x0; the equation count comes from JackF's length,
    ''' so the caller decides it by how it sizes JackF.
    ''' </summary>
    Private Function Equation_Speed(ByRef Er2() As Double, ByRef Er22() As Double, ByRef Er21() As Double, ByRef Jack(,) As Double, ByRef JackF() As Double, ByRef JackF2() As Double, ByRef A(,) As Double, ByRef L(,) As Double, _
                                        ByRef B() As Double, ByRef Index() As Integer, ByRef Best_x() As Double, ByRef x0() As Double, ByRef x1() As Double, ByRef x2() As Double, _
                                           ByRef dx() As Double, _
                                           ByRef MinError As Double, ByRef GolabError As Double, ByRef W_Error As Double, ByRef LoopSum As Integer, ByRef MK As Integer, _
                                           ByRef w0 As Double, ByRef R As Random, ByRef IsCall As Boolean) As Double
        Dim w As Double
        Dim Error21 As Double
        Dim Error22 As Double
        Dim [Error] As Double
        Dim X = 8
        Dim k As Integer
        Dim H As Integer
        Dim x_ As Double
        '数据列数
        k = x0.Length - 1
        '方程个数
        H = JackF.Length - 1

        For i = 0 To k
            Best_x(i) = x0(i)
        Next
        Dim sk As Integer
        sk = 0
        w = w0
        ' As in the DLL search, Jack is built on the first iteration and then reused for the next
        ' MK iterations.
        Dim m_K = MK + 1
        [Error] = Equation_GetJackF(x0, JackF, Er2, H)
        Label_Error.Text = [Error].ToString
        If IsCall = False Then
            Label_Loop.Text = "0"
            Label_MinEr.Text = [Error].ToString
        End If
        For LoopN = 1 To LoopSum
            Application.DoEvents()
            If IsCall = False Then
                Label_Loop.Text = LoopN.ToString
            End If

            If m_K > MK Then
                m_K = 1
                Equation_GetJack(x0, Jack, H, k)

                ' Rows are scaled by Asm_Cost_DFun at each equation's current residual before the
                ' step is solved.
                For i = 0 To H
                    Asm_CostParamters(0) = Er2(i)
                    Asm_CostParamters(1) = i
                    x_ = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
                    For j = 0 To k
                        Jack(i, j) = Jack(i, j) * x_
                    Next
                Next

            Else
                m_K += 1
            End If
            If FormNumber.Run_Function.SolveX(Jack, JackF, A, L, B, Index, dx, IsMathSolve, JackF.Length - 1, dx.Length - 1) = False Then
                Exit For
            End If

            For i = 0 To k
                If Double.IsNaN(dx(i)) Or Double.IsInfinity(dx(i)) Then
                    Exit For
                End If
            Next
            ' x1 (step w) writes JackF and Er21 directly, and x2 (step 2w) writes JackF2 and Er22,
            ' which are copied over only when x2 is taken.
            Error21 = Equation_NewX(x0, x1, dx, JackF, Er21, w, H, k, R)
            Error22 = Equation_NewX(x0, x2, dx, JackF2, Er22, w + w, H, k, R)
            If Error21 > Error22 Then
                w += w

1:              Label_Error.Text = Error22.ToString
                nlinfit_Copy(x2, x0, k)
                nlinfit_Copy(Er22, Er2, H)
                nlinfit_Copy(JackF2, JackF, H)
                If Error22 <= [Error] Then
                    [Error] = Error22
                    nlinfit_Copy(x2, Best_x, k)
2:                  sk = 0
                    If [Error] <= MinError Then
                        Label_MinEr.Text = [Error].ToString
                        Exit For
                    End If
                    If IsCall = True Then
                        If [Error] <= GolabError Then
                            GolabError = [Error]
                            Label_MinEr.Text = [Error].ToString
                        End If
                    Else
                        Label_MinEr.Text = [Error].ToString
                    End If

                Else
3:                  sk += 1
                    If sk > X Then GoTo 7
                End If
                If w <= W_Error Then Exit For
            Else
                Error22 = Equation_NewX(x0, x2, dx, JackF2, Er22, w * 0.5, H, k, R)
                If Error21 > Error22 Then
                    w *= 0.5
                    GoTo 1
                Else
                    Label_Error.Text = Error21.ToString
                    If Error21 <= [Error] Then
5:                      [Error] = Error21
                        nlinfit_Copy(x1, x0, k)
                        nlinfit_Copy(Er21, Er2, H)
                        nlinfit_Copy(x1, Best_x, k)
4:                      GoTo 2
                    Else
6:                      sk += 1
                        If sk <= X Then GoTo 8
                    End If
7:
                    ' Same reset as the DLL search: w = 1, then 0.5, 0.25 and 0.125 are tried, and
                    ' the run ends if none matches the best cost.
                    w = 1
                    Error21 = Equation_NewX(x0, x1, dx, JackF, Er21, w, H, k, R)
                    If Error21 <= [Error] Then GoTo 5
                    If w < 1 Then
                        w = 2
                        Error21 = Equation_NewX(x0, x1, dx, JackF, Er21, w, H, k, R)
                        If Error21 <= [Error] Then GoTo 5
                        w = 4
                        Error21 = Equation_NewX(x0, x1, dx, JackF, Er21, w, H, k, R)
                        If Error21 <= [Error] Then GoTo 5
                        Exit For
                    End If
                    w = 0.5
                    Error21 = Equation_NewX(x0, x1, dx, JackF, Er21, w, H, k, R)
                    If Error21 <= [Error] Then GoTo 5
                    w = 0.25
                    Error21 = Equation_NewX(x0, x1, dx, JackF, Er21, w, H, k, R)
                    If Error21 <= [Error] Then GoTo 5
                    w = 0.125
                    Error21 = Equation_NewX(x0, x1, dx, JackF, Er21, w, H, k, R)
                    If Error21 <= [Error] Then GoTo 5
                    Exit For

8:                  nlinfit_Copy(x1, x0, k)
                    nlinfit_Copy(Er21, Er2, H)
                End If
            End If
        Next
        ' The best parameters found are handed back through the caller's x0.
        For i = 0 To k
            x0(i) = Best_x(i)
        Next
        Return [Error]
    End Function
End Class
