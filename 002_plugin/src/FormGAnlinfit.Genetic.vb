' Runs a population-based random search that looks for the parameter vector A0 giving the smallest
' error, within the per-parameter bounds A_Min and A_Max. Run first scores the starting A0, then
' seeds Nbird individuals uniformly inside the middle half of each bound range. Over up to LoopSum
' generations it moves each individual toward or past the best vector found so far, trying up to
' three candidate formulas. Each candidate is scored through a Select Case on SolveType that
' routes to one of several evaluators. A0 and the form labels always show the best result, and the
' search stops early once that error reaches Error_ or IsRun turns False.
Partial Public Class FormGAnlinfit
    Inherits System.Windows.Forms.Form

#Region "遗传算法求解"
    ''' <summary>
    ''' Keeps one global best and one personal best per individual. The global best is the error E
    ''' with its vector in A0. Each individual's personal best is its error in y2(i) with its vector
    ''' in row i of G. A candidate replaces an individual only if it scores less than or equal to
    ''' that individual's y2 value. It also becomes the global best if it scores less than or equal
    ''' to E.
    ''' </summary>
    Private Sub Run()
        'GA遗传算法

        Dim R0 As Double, jj As Integer
        ' G holds one row per individual and one column per parameter. X0 is the scratch candidate
        ' handed to every evaluator, and y2(i) is the best error recorded for row i of G.
        Dim G(0, 0) As Double, X0(0) As Double, b1p(0) As Double, y2(0) As Double
        Dim E As Double
        ' GT, C, Cc, G2, GG and the arrays on the next lines are work buffers passed by reference
        ' to the evaluators. They are sized once below according to SolveType, and the same
        ' buffers are reused for every evaluation in the run.
        Dim GG(0, 0) As Double, GT(0, 0) As Double, C(0) As Double, G2(0, 0) As Double, Cc(0) As Double
        Dim x1 As Double
        Dim Y(0) As Double, Bp(0) As Double, Cp(0) As Double, Dp(0) As Double, Ap(0) As Double, Yp(0) As Double
        Dim Ai(0) As Double, Bi(0) As Double, Ap_(0) As Double
        ' Seeded from the tick count, so two runs with the same settings draw different
        ' populations and moves. The same generator is also passed into the evaluators.
        Dim ran As New Random(Environment.TickCount)
        Dim NumData As Integer, Ny As Integer, Nv As Integer
        Dim SortData(0) As Integer

        ' Nbird is a form field and is changed here, not copied. From this point on it is the
        ' highest row index, so every loop below runs 0 To Nbird.
        Nbird = Nbird - 1
        ' Nv is the highest parameter index, and each row of G and X0 spans 0 To Nv.
        Nv = A0.Length - 1
        ' Scores the incoming A0 so the search starts with a real best error E. SolveType below 20
        ' uses Fun, 40 to 52 uses Fun_Dll_Run, and every other value uses Fun_Equation.
        Try
            If SolveType < 20 Then
                Dim nLen As Integer = PMath.K1.Length \ PMath.m - 1
                E = Fun(A0)
            ElseIf SolveType >= 40 And SolveType <= 52 Then
                Dim nLen As Integer = PMath.K1.Length \ PMath.m - 1
                E = Fun_Dll_Run(A0)
            Else
                E = Fun_Equation(A0)
            End If
        Catch ex As Exception
            ' 1.0E+200 is the failure score used throughout. It is so large that any successful
            ' evaluation beats it under the <= comparisons, so a failing vector is kept only when
            ' nothing better has been seen.
            E = 1.0E+200
        End Try

        ' The generation counter starts at 0, and both error labels begin with the score of the
        ' starting vector.
        Label_Loop.Text = "0"
        Label_Error.Text = E.ToString
        Label_MinEr.Text = E.ToString
        ' Allocated after Nbird and Nv are fixed, so G is (Nbird+1) by (Nv+1), y2 has one slot per
        ' individual and X0 has one slot per parameter.
        ReDim G(Nbird, Nv)
        ReDim y2(Nbird)
        ReDim X0(Nv)

        ' Every SolveType except 0, 7, 8, 20, 28, 48 and 128 gets the square GT buffer, C and Cc
        ' of parameter length, and a GG buffer. In GG the rows count data points and the columns
        ' count parameters.
        If SolveType <> 0 And SolveType <> 7 And SolveType <> 8 And SolveType <> 20 And SolveType <> 28 And SolveType <> 48 And SolveType <> 128 Then
            ReDim GT(Nv, Nv)
            ReDim C(Nv)
            ReDim Cc(Nv)
            ' The row count comes from PMath.m for SolveType below 20 or 40 to 52, and from JackM
            ' + 1 otherwise.
            If SolveType < 20 Or (SolveType >= 40 And SolveType <= 52) Then
                ReDim GG(PMath.m - 1, Nv)
                ReDim Y(PMath.m - 1)
            Else
                ReDim GG(JackM, Nv)
                ReDim Y(JackM)
            End If
            ' IsMathSolve picks which buffer is allocated: SortData with one slot per parameter
            ' when it equals 1, otherwise the square G2 matrix.
            If IsMathSolve = 1 Then
                ReDim SortData(Nv)
            Else
                ReDim G2(Nv, Nv)
            End If
        ElseIf SolveType = 7 Or SolveType = 8 Or SolveType = 28 Or SolveType = 48 Or SolveType = 128 Then
            If SolveType < 20 Or SolveType = 48 Or SolveType = 128 Then
                Ny = PMath.m - 1
            Else
                Ny = JackM
            End If
            ReDim C(Ny)
            ReDim Cc(Nv)
            ReDim b1p(Nv)
        End If

        ' These types also need Ap, Bp, Cp and Dp with one slot per parameter. Yp and b1p are
        ' re-dimensioned to data length here, which replaces any parameter-length b1p allocated
        ' above.
        If SolveType = 5 Or SolveType = 6 Or SolveType = 25 Or SolveType = 26 Or SolveType = 11 Or SolveType = 12 Or SolveType = 31 Or SolveType = 32 Or SolveType = 52 Or SolveType = 132 Then
            ReDim Bp(Nv)
            ReDim Cp(Nv)
            ReDim Dp(Nv)
            ReDim Ap(Nv)
            If SolveType < 20 Or SolveType = 52 Then
                Ny = PMath.m - 1
            Else
                Ny = JackM
            End If
            ReDim Yp(Ny)
            ReDim b1p(Ny)
            ' jj is read once from the MMax control and then passed unchanged to every
            ' nlinfit_Speed and Equation_Speed call in the run.
            jj = CInt(NumericUpDown_MMax.Value)
        End If

        ' NumData counts completed generations and is compared against LoopSum in the main loop.
        NumData = 0
        ' Ai, Bi and Ap_ are sized per SolveType from PMath.m or JackM. Types that are not listed
        ' keep the one-element arrays from the declarations.
        If SolveType = 7 Or SolveType = 8 Or SolveType = 48 Then
            ReDim Ai(PMath.m - 1)
        ElseIf SolveType = 11 Or SolveType = 12 Or SolveType = 52 Then
            ReDim Ai(PMath.m - 1)
            ReDim Bi(PMath.m - 1)
            ReDim Ap_(PMath.m - 1)
        ElseIf SolveType = 28 Or SolveType = 30 Or SolveType = 128 Then
            ReDim Ai(JackM)
        ElseIf SolveType = 32 Or SolveType = 132 Then
            ' This branch depends on the block above having already resized b1p to data length. If
            ' the two blocks are reordered, Ai, Bi and Ap_ end up with one element.
            ReDim Ai(b1p.Length - 1)
            ReDim Bi(b1p.Length - 1)
            ReDim Ap_(b1p.Length - 1)
        End If

        ' Builds the initial population. Every individual is scored immediately, so y2 is filled
        ' before the first generation compares against it.
        For i As Integer = 0 To Nbird
            ' Pending window messages are processed here, so the labels repaint. Handlers that run
            ' in between can also change form fields such as IsRun, which the loop checks.
            Application.DoEvents()
            For j As Integer = 0 To Nv
                ' This equals the midpoint plus a quarter of the range times 2*(0.5 - r), so
                ' values fall in the middle half of [A_Min, A_Max]. For example, with A_Min = 0
                ' and A_Max = 10, r = 0 gives 7.5, r = 0.5 gives 5 and r near 1 gives just above
                ' 2.5.
                R0 = (A_Max(j) + A_Min(j) + (A_Max(j) - A_Min(j)) * (0.5 - ran.NextDouble)) / 2
                X0(j) = R0
                G(i, j) = R0
            Next

            ' Scores X0 with the evaluator chosen by SolveType, and each branch turns an exception
            ' into the failure score. The gradient, LM and Speed routines also receive the work
            ' buffers, the generator and the current best E. Their return value is the only thing
            ' compared here.
            Select Case SolveType
                Case 0
                    Try
                        R0 = Fun(X0)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 7
                    Try
                        R0 = Gradient_nlinFit(Cc, Ai, X0, b1p, C, LoopSum2, E, True, ran)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 8
                    Try
                        R0 = Gradient_nlinFit2(Cc, Ai, X0, b1p, C, LoopSum2, E, True, ran)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 9
                    Try
                        R0 = LM_Fun_Call(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 10
                    Try
                        R0 = LM_Fun2_Call(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 11
                    Try
                        ' Cases 11 and 12 make the same call and differ only in the second-to-last
                        ' Boolean. The 1e-12 literal is passed in the same position to every Speed
                        ' variant.
                        R0 = nlinfit_Speed(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, False, True)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 12
                    Try
                        R0 = nlinfit_Speed(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True, True)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 20
                    Try
                        R0 = Fun_Equation(X0)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 28
                    Try
                        R0 = Gradient_Equal(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 30
                    Try
                        R0 = LM_Fun2_Call_Equation(Ai, X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 32
                    Try
                        R0 = Equation_Speed(Ai, Bi, Ap_, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 40
                    Try
                        R0 = Fun_Dll_Run(X0)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 48
                    Try
                        R0 = Gradient_nlinFit2_DLL(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 50
                    Try
                        R0 = LM_Fun2_Call_Dll(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 52
                    Try
                        R0 = nlinfit_Speed_Dll(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 128
                    Try
                        R0 = Gradient_Equal_Dll(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 130
                    Try
                        R0 = LM_Fun2_Call_Equation_Dll(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
                Case 132
                    Try
                        R0 = Equation_Speed_Dll(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                    Catch ex As Exception
                        R0 = 1.0E+200
                    End Try
            End Select

            ' Ties count as improvements because of <=. On each one, E, its label and A0 are
            ' updated together, so A0 always holds the vector whose score is shown as the minimum.
            If R0 <= E Then
                E = R0
                Label_MinEr.Text = E.ToString

                ' The vector is copied from X0 as it stands after the evaluator returns.
                For j As Integer = 0 To Nv
                    A0(j) = X0(j)
                Next

                ' Reaching the target error Error_ ends the search immediately. A0 already holds
                ' the winning vector, and the rest of the population stays unscored.
                If E <= Error_ Then '原来程序计算到这里就结束了
                    Label_Error.Text = R0.ToString
                    Exit Sub
                End If
            End If
            Label_Error.Text = R0.ToString
            ' This is checked only after the individual is scored, so stopping here leaves y2(i)
            ' unset for this row and the rows after it.
            If IsRun = False Then GoTo L2

            ' The individual's personal best starts as its own initial score, even when that score
            ' is 1.0E+200.
            y2(i) = R0
        Next i

        ' Each pass is one generation, and every individual gets up to three candidate moves built
        ' from its own row in G and the global best A0.
        Do While NumData < LoopSum
            Application.DoEvents()
            NumData = NumData + 1
            Label_Loop.Text = NumData.ToString
            For i As Integer = 0 To Nbird
                For j As Integer = 0 To Nv
                    x1 = ran.NextDouble
                    ' With s = 2*x1 - 1 in [-1, 1), the candidate is G - s*(G - A0). At s = 1 it
                    ' lands on A0, at s = 0 it stays at G, and at s = -1 it reflects away from A0.
                    ' For example, G = 4, A0 = 6 and x1 = 0.75 give 4 - 0.5*(-2) = 5.
                    R0 = G(i, j) - (x1 + x1 - 1) * (G(i, j) - A0(j))
                    ' An out-of-range candidate is replaced by a point 60% to 100% of the way from
                    ' G toward the bound it crossed. For example, G = 8, A_Max = 10 and x1 = 0.5
                    ' give 8 + 2*0.8 = 9.6, which stays in range as long as G does.
                    If R0 > A_Max(j) Then
                        R0 = G(i, j) + (A_Max(j) - G(i, j)) * (0.6 + x1 * 0.4)
                    ElseIf R0 < A_Min(j) Then
                        R0 = G(i, j) + (A_Min(j) - G(i, j)) * (0.6 + x1 * 0.4)
                    End If
                    X0(j) = R0
                Next j
                ' This is the first scoring of the generation's candidate, with the same dispatch
                ' and failure handling as in the initial population.
                Select Case SolveType
                    Case 0
                        Try
                            R0 = Fun(X0)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 7
                        Try
                            R0 = Gradient_nlinFit(Cc, Ai, X0, b1p, C, LoopSum2, E, True, ran)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 8
                        Try
                            R0 = Gradient_nlinFit2(Cc, Ai, X0, b1p, C, LoopSum2, E, True, ran)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 9
                        Try
                            R0 = LM_Fun_Call(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 10
                        Try
                            R0 = LM_Fun2_Call(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 11
                        Try
                            R0 = nlinfit_Speed(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, False, True)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 12
                        Try
                            R0 = nlinfit_Speed(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True, True)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 20
                        Try
                            R0 = Fun_Equation(X0)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 28
                        Try
                            R0 = Gradient_Equal(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 30
                        Try
                            R0 = LM_Fun2_Call_Equation(Ai, X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 32
                        Try
                            R0 = Equation_Speed(Ai, Bi, Ap_, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 40
                        Try
                            R0 = Fun_Dll_Run(X0)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 48
                        Try
                            R0 = Gradient_nlinFit2_DLL(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 50
                        Try
                            R0 = LM_Fun2_Call_Dll(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 52
                        Try
                            R0 = nlinfit_Speed_Dll(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 128
                        Try
                            R0 = Gradient_Equal_Dll(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 130
                        Try
                            R0 = LM_Fun2_Call_Equation_Dll(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                    Case 132
                        Try
                            R0 = Equation_Speed_Dll(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                        Catch ex As Exception
                            R0 = 1.0E+200
                        End Try
                End Select
                Label_Error.Text = R0.ToString
                ' The candidate is accepted only if it is no worse than this individual's own
                ' best. Otherwise up to two more candidates are drawn in the Else branch.
                If R0 <= y2(i) Then
' All three candidate attempts jump here on success. X0 holds whichever candidate was accepted,
' and R0 holds its score, so the code below stores the right pair.
L0:
                    If R0 <= E Then
                        E = R0
                        Label_MinEr.Text = E.ToString
                        For j As Integer = 0 To Nv
                            A0(j) = X0(j)
                        Next
                        ' Hitting the target error Error_ jumps to the end of Run, skipping the
                        ' population update for this row.
                        If E <= Error_ Then GoTo L2
                    End If
                    ' A stop request is honoured before the row is overwritten, so G and y2 still
                    ' describe the previous accepted state.
                    If IsRun = False Then GoTo L2
                    ' The personal best score and its vector in row i of G are replaced together,
                    ' which keeps y2(i) equal to the score of G(i, ·).
                    y2(i) = R0
                    For j As Integer = 0 To Nv
                        G(i, j) = X0(j)
                    Next
                Else
                    ' The first candidate was worse than y2(i), so the individual keeps its row
                    ' and tries a move weighted toward the global best.
                    If IsRun = False Then GoTo L2
                    For j As Integer = 0 To Nv
                        x1 = ran.NextDouble
                        ' The weights (0.5 - x1) and (0.5 + x1) sum to 1, and the weight on A0
                        ' ranges from 0.5 to 1.5, so the point can overshoot past the best. For
                        ' example, G = 4, A0 = 6 and x1 = 0.25 give 1 + 4.5 = 5.5, while x1 = 0.9
                        ' gives -1.6 + 8.4 = 6.8.
                        R0 = G(i, j) * (0.5 - x1) + A0(j) * (0.5 + x1)
                        If R0 > A_Max(j) Then
                            R0 = G(i, j) + (A_Max(j) - G(i, j)) * (0.6 + x1 * 0.4)
                        ElseIf R0 < A_Min(j) Then
                            R0 = G(i, j) + (A_Min(j) - G(i, j)) * (0.6 + x1 * 0.4)
                        End If
                        X0(j) = R0
                    Next

                    ' This is the second scoring for the individual in this generation, using the
                    ' same evaluator routing.
                    Select Case SolveType
                        Case 0
                            Try
                                R0 = Fun(X0)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 7
                            Try
                                R0 = Gradient_nlinFit(Cc, Ai, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 8
                            Try
                                R0 = Gradient_nlinFit2(Cc, Ai, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 9
                            Try
                                R0 = LM_Fun_Call(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 10
                            Try
                                R0 = LM_Fun2_Call(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 11
                            Try
                                R0 = nlinfit_Speed(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, False, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 12
                            Try
                                R0 = nlinfit_Speed(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 20
                            Try
                                R0 = Fun_Equation(X0)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 28
                            Try
                                R0 = Gradient_Equal(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 30
                            Try
                                R0 = LM_Fun2_Call_Equation(Ai, X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 32
                            Try
                                R0 = Equation_Speed(Ai, Bi, Ap_, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 40
                            Try
                                R0 = Fun_Dll_Run(X0)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 48
                            Try
                                R0 = Gradient_nlinFit2_DLL(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 50
                            Try
                                R0 = LM_Fun2_Call_Dll(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 52
                            Try
                                R0 = nlinfit_Speed_Dll(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 128
                            Try
                                R0 = Gradient_Equal_Dll(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 130
                            Try
                                R0 = LM_Fun2_Call_Equation_Dll(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 132
                            Try
                                R0 = Equation_Speed_Dll(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                    End Select
                    Label_Error.Text = R0.ToString
                    ' Success re-enters the shared acceptance code at L0 with this second
                    ' candidate in X0.
                    If R0 <= y2(i) Then GoTo L0
                    If IsRun = False Then GoTo L2

                    ' The third attempt is a convex blend of the individual's row and the global
                    ' best, so unlike the second attempt it never lands beyond either point. For
                    ' example, G = 4, A0 = 6 and x1 = 0.25 give 1 + 4.5 = 5.5.
                    For j As Integer = 0 To Nv
                        x1 = ran.NextDouble
                        R0 = G(i, j) * x1 + A0(j) * (1 - x1)
                        If R0 > A_Max(j) Then
                            R0 = G(i, j) + (A_Max(j) - G(i, j)) * (0.6 + x1 * 0.4)
                        ElseIf R0 < A_Min(j) Then
                            R0 = G(i, j) + (A_Min(j) - G(i, j)) * (0.6 + x1 * 0.4)
                        End If
                        X0(j) = R0
                    Next

                    ' This is the third and last scoring. If it also fails to beat y2(i), the
                    ' individual is left unchanged for this generation.
                    Select Case SolveType
                        Case 0
                            Try
                                R0 = Fun(X0)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 7
                            Try
                                R0 = Gradient_nlinFit(Cc, Ai, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 8
                            Try
                                R0 = Gradient_nlinFit2(Cc, Ai, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 9
                            Try
                                R0 = LM_Fun_Call(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 10
                            Try
                                R0 = LM_Fun2_Call(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 11
                            Try
                                R0 = nlinfit_Speed(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, False, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 12
                            Try
                                R0 = nlinfit_Speed(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 20
                            Try
                                R0 = Fun_Equation(X0)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 28
                            Try
                                R0 = Gradient_Equal(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 30
                            Try
                                R0 = LM_Fun2_Call_Equation(Ai, X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 32
                            Try
                                R0 = Equation_Speed(Ai, Bi, Ap_, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 40
                            Try
                                R0 = Fun_Dll_Run(X0)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 48
                            Try
                                R0 = Gradient_nlinFit2_DLL(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 50
                            Try
                                R0 = LM_Fun2_Call_Dll(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 52
                            Try
                                R0 = nlinfit_Speed_Dll(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 128
                            Try
                                R0 = Gradient_Equal_Dll(Ai, Cc, X0, b1p, C, LoopSum2, E, True, ran)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 130
                            Try
                                R0 = LM_Fun2_Call_Equation_Dll(X0, GT, GG, C, G2, Y, Cc, SortData, ran, E)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                        Case 132
                            Try
                                R0 = Equation_Speed_Dll(Ai, Ap_, Bi, GG, b1p, Yp, GT, G2, C, SortData, Ap, X0, Bp, Cp, Dp, Error_, E, 0.000000000001, LoopSum2, jj, 1, ran, True)
                            Catch ex As Exception
                                R0 = 1.0E+200
                            End Try
                    End Select
                    Label_Error.Text = R0.ToString
                    ' Success is stored through L0 as usual. If all three candidates fail, the
                    ' loop moves on to the next individual with G and y2 untouched.
                    If R0 <= y2(i) Then GoTo L0
                    If IsRun = False Then GoTo L2
                End If
            Next
        Loop
' This is the single exit point for a stop request or a reached target. Once the generation limit
' is exhausted the loop just falls through, and in every case the best result is left in A0 and
' Label_MinEr.
L2:
    End Sub
#End Region

End Class
