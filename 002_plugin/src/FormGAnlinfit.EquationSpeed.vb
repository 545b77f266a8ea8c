' Fits parameters with a damped Gauss-Newton style iteration whose step length adapts to whether
' the summed cost rises or falls. The driver routines size the work arrays from A0 and JackM and
' pass them to the solver. The solver repeatedly builds a cost-weighted Jacobian, asks
' FormNumber.Run_Function.SolveX for a correction dx, and scores trial points through the NewX
' helpers. Residuals come from reflected methods (Asm_Fun) or from the DllFun/DLLFun2 delegates,
' and each is passed through Asm_CostFun. The shared argument arrays Asm_Paramter,
' Asm_CostParamters and Asm_DiffParamters are overwritten on every call, so overlapping calls
' would clobber each other's arguments.
Partial Public Class FormGAnlinfit
   Inherits System.Windows.Forms.Form

   Public Delegate Function Fun1(ByVal x() As Double, ByVal a() As Double) As Double
   Public Delegate Function Fun2(ByVal x(,) As Double, ByVal a() As Double, i As Integer) As Double
   Public Delegate Function FunEquation(ByVal a() As Double, i As Integer) As Double
   Public Delegate Function FunMinValue(ByVal a() As Double) As Double

#Region "直接调用论文中的程序"

   ''' <summary>
   ''' Returns the lowest summed cost reached and leaves the matching parameters in x0; m indexes
   ''' parameters and n indexes residuals. The x1 trial at step w writes its residuals to Er21 and
   ''' its costs straight into JackF, while the x2 trial (2w or w/2) uses Er22 and JackF2. The run
   ''' ends when SolveX fails, dx is not finite, MinE reaches MinError, w shrinks to W_Error or the
   ''' fixed-step probes all fail.
   ''' </summary>
   Private Function Equation_Speed_Dll(ByRef Er2() As Double, ByRef Er22() As Double, ByRef Er21() As Double,
      ByRef Jack(,) As Double, ByRef JackF() As Double, ByRef JackF2() As Double,
      ByRef A(,) As Double, ByRef L(,) As Double, ByRef B() As Double, ByRef Index() As Integer,
      ByRef Best_x() As Double, ByRef x0() As Double, ByRef x1() As Double, ByRef x2() As Double, ByRef dx() As Double,
      ByRef MinError As Double, ByRef GolabError As Double, ByRef W_Error As Double,
      ByRef LoopSum As Integer, ByRef MK As Integer, ByRef w0 As Double, ByRef R As Random, ByRef IsCall As Boolean) As Double
      '函数描述
      '    函数自动根据误差函数值的升降情况来对步长进行调整.
      '参数描述
      '    Fun1(x,a)=0是求解的误差方程
      '    Jack是这些函数对x求导的雅克比矩阵
      '    L,U,B是方程组线性组合阶矩阵中的右边常数列,Index是行置换下标.矩阵A是Jack*Jack'.
      '    x0是优化的初值,也是解矢量.方程组的解矢量也放在dx中
      '    W_Error是要求的精度
      '    MK是Jack增加的倍数
      '    w0是牛顿法中的优化时的步长.
      Dim w, w1, dE, E, MinE As Double
      Dim i, j, k, m, n, t As Integer
      ' k counts consecutive iterations without a new minimum; up to 8 are tolerated, and the
      ' ninth triggers the fixed-step probes at AA3.
      Dim MaxN As Integer = 8

      m = x0.Length - 1
      n = JackF.Length - 1
      For i = 0 To m
         Best_x(i) = x0(i)
      Next
      k = 0
      w = w0
      ' Starting t above MK forces a Jacobian build on the first pass; afterwards it is rebuilt
      ' every MK+1 iterations (MK = 3 gives builds at iterations 1, 5, 9) and reused in between.
      t = MK + 1
      ' MinE starts as the cost at the initial point, and this call also fills Er2 and JackF for
      ' the first solve.
      MinE = Equation_GetJackF_Dll(x0, JackF, Er2, n)
      Label_Error.Text = MinE.ToString
      If Not IsCall Then
         Label_Loop.Text = "0"
         Label_MinEr.Text = MinE.ToString
      End If
      For j = 1 To LoopSum
         ' Pumps pending window messages so the labels can repaint while the loop runs.
         Application.DoEvents()
         If Not IsCall Then
            Label_Loop.Text = j.ToString
         End If
         If t > MK Then
            t = 1
            Equation_GetJack_Dll(x0, Jack, n, m)
            ' Chain rule: each row of raw residual derivatives is scaled by the cost function's
            ' derivative at that residual, so the rows match the cost terms held in JackF.
            For i = 0 To n
               Asm_CostParamters(0) = Er2(i)
               Asm_CostParamters(1) = i
               dE = Asm_Cost_DFun.Invoke(Nothing, Asm_CostParamters)
               For q As Integer = 0 To m
                  Jack(i, q) *= dE 'Jack[i,q]*=ErrorFun'(Er2[i])
               Next
            Next
         Else
            t += 1
         End If

         ' Solves for the correction dx from the weighted Jacobian and the current costs; a failed
         ' solve leaves the loop with the best point kept.
         If FormNumber.Run_Function.SolveX(Jack, JackF, A, L, B, Index, dx, IsMathSolve, JackF.Length - 1, dx.Length - 1) = False Then
            Exit For
         End If

         For i = 0 To m
            ' A non-finite correction jumps straight to CC1, which restores Best_x.
            If Double.IsNaN(dx(i)) Or Double.IsInfinity(dx(i)) Then GoTo CC1
         Next
         ' Two trials along the same direction: x1 = x0 - w*dx and x2 = x0 - 2w*dx. A lower cost
         ' at 2w means the step was too short.
         dE = Equation_NewX_Dll(x0, x1, dx, JackF, Er21, w, n, m, R)
         E = Equation_NewX_Dll(x0, x2, dx, JackF2, Er22, w + w, n, m, R)
         If dE > E Then
            ' w is doubled and x2 is accepted. Er22 and JackF2 must be copied back because the x1
            ' trial, not x2, last wrote JackF.
            w += w
AA1:
            Label_Error.Text = E.ToString
            nlinfit_Copy(x2, x0, m)
            nlinfit_Copy(Er22, Er2, n)
            nlinfit_Copy(JackF2, JackF, n)
            If E <= MinE Then
               MinE = E
               nlinfit_Copy(x2, Best_x, m)
BB1:
               ' A new minimum resets the failure count, and reaching MinError ends the fit.
               k = 0
               If MinE <= MinError Then Label_MinEr.Text = MinE.ToString() : Exit For
               ' With IsCall set, the label only shows values that beat GolabError, which is
               ' lowered in place so the caller sees the shared best.
               If IsCall Then
                  If MinE <= GolabError Then
                     GolabError = MinE
                     Label_MinEr.Text = MinE.ToString()
                  End If
               Else
                  Label_MinEr.Text = MinE.ToString()
               End If
            Else
               ' The point was accepted but is not a new minimum, so it counts toward the MaxN
               ' limit.
               k += 1
               If k > MaxN Then GoTo AA3
            End If
            ' Stops once the adaptive step has shrunk to W_Error or below.
            If w <= W_Error Then Exit For
            Continue For
         End If
         ' The half step is tried in x2; if it beats the w step, w is halved and x2 is accepted
         ' through AA1.
         E = Equation_NewX_Dll(x0, x2, dx, JackF2, Er22, w * 0.5, n, m, R)
         If dE > E Then
            w *= 0.5
            GoTo AA1
         End If

         Label_Error.Text = dE.ToString
         ' Neither 2w nor w/2 beat w. The w step's results are already in x1, Er21 and JackF, so
         ' AA2 only copies them into the current and best slots.
         If dE <= MinE Then
AA2:
            MinE = dE
            nlinfit_Copy(x1, x0, m)
            nlinfit_Copy(Er21, Er2, n)
            nlinfit_Copy(x1, Best_x, m)
            GoTo BB1
         End If
         k += 1
         If k > MaxN Then
AA3:
            ' AA3 drops the adaptive w and probes fixed steps: 1 first, then 2 and 4 if the
            ' previous step w1 was below 1, otherwise 0.5, 0.25 and 0.125. The first probe at or
            ' below MinE is accepted through AA2; if every probe fails, the fit ends.
            w1 = w
            w = 1
            dE = Equation_NewX_Dll(x0, x1, dx, JackF, Er21, w, n, m, R)
            If dE <= MinE Then GoTo AA2
            If w1 < 1.0 Then
               w = 2
               dE = Equation_NewX_Dll(x0, x1, dx, JackF, Er21, w, n, m, R)
               If dE <= MinE Then GoTo AA2
               w = 4
               dE = Equation_NewX_Dll(x0, x1, dx, JackF, Er21, w, n, m, R)
               If dE > MinE Then Exit For
               GoTo AA2
            End If

            w = 0.5
            dE = Equation_NewX_Dll(x0, x1, dx, JackF, Er21, w, n, m, R)
            If dE <= MinE Then GoTo AA2
            w = 0.25
            dE = Equation_NewX_Dll(x0, x1, dx, JackF, Er21, w, n, m, R)
            If dE <= MinE Then GoTo AA2
            w = 0.125
            dE = Equation_NewX_Dll(x0, x1, dx, JackF, Er21, w, n, m, R)
            If dE > MinE Then Exit For
            GoTo AA2
         End If
         ' Below the failure limit, the worse x1 point still becomes the current point so the
         ' search moves on, while Best_x keeps the minimum.
         nlinfit_Copy(x1, x0, m)
         nlinfit_Copy(Er21, Er2, n)
      Next

CC1:
      ' Every exit from the loop reaches this point, so x0 always ends as the best point seen,
      ' even if the last accepted step was worse.
      For i = 0 To m
         x0(i) = Best_x(i)
      Next
      Return MinE
   End Function

#Region "用于计算函数的导数"

   ''' <summary>
   ''' Evaluates each residual at x, stores raw values in Er2 and their costs in JackF, and returns
   ''' the cost sum; here m is the last residual index. In two-function mode, rows 0..m-1 come from
   ''' DllFun with their cost multiplied by penalty, and row m comes from DLLFun2 unscaled.
   ''' </summary>
   Private Function Equation_GetJackF_Dll(ByRef x() As Double, ByRef JackF() As Double, ByRef Er2() As Double, ByRef m As Integer) As Double
      Asm_Paramter(0) = x
      Dim i As Integer
      Dim E, SumEr As Double
      SumEr = 0

      If Dll_IsFun2 Then
         For i = 0 To m - 1
            Asm_Paramter(1) = i
            E = DllFun.DynamicInvoke(Asm_Paramter)
            Er2(i) = E 'JackF[i]=ErrorFun(Er2[i])
            Asm_CostParamters(0) = Er2(i)
            Asm_CostParamters(1) = i
            E = Asm_CostFun.Invoke(Nothing, Asm_CostParamters) * penalty
            JackF(i) = E
            SumEr += E
         Next
         Asm_DiffParamters(0) = x
         E = DLLFun2.DynamicInvoke(Asm_DiffParamters)
         ' After the loop i equals m, so this writes the last row.
         Er2(i) = E
         Asm_CostParamters(0) = Er2(i)
         Asm_CostParamters(1) = i
         E = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
         JackF(m) = E
         SumEr += E
         Return SumEr
      End If

      For i = 0 To m
         Asm_Paramter(1) = i
         E = DllFun.DynamicInvoke(Asm_Paramter)
         Er2(i) = E 'JackF[i]=ErrorFun'(Er2[i])
         Asm_CostParamters(0) = Er2(i)
         Asm_CostParamters(1) = i
         E = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
         JackF(i) = E
         SumEr += E
      Next
      Return SumEr
   End Function

   ''' <summary>
   ''' Reflection counterpart of Equation_GetJackF_Dll: Asm_Fun is invoked as a static method once
   ''' per row, with no two-function mode and no penalty factor.
   ''' </summary>
   Private Function Equation_GetJackF(ByRef x() As Double, ByRef JackF() As Double, ByRef Er2() As Double, ByRef m As Integer) As Double
      '参数描述
      '    JackF[i]是方程的误差f''(Er2)
      '    Er2[i]是方程的误差
      Asm_Equation(0) = x
      Dim i As Integer
      Dim E, SumEr As Double

      SumEr = 0
      For i = 0 To m
         Asm_Equation(1) = i
         E = Asm_Fun.Invoke(Nothing, Asm_Equation)
         Er2(i) = E 'JackF[i]=ErrorFun'(Er2[i])
         Asm_CostParamters(0) = Er2(i)
         Asm_CostParamters(1) = i
         E = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
         JackF(i) = E
         SumEr += E
      Next
      Return SumEr
   End Function
   ''' <summary>
   ''' Fills Jack(i,k) with the derivative of residual i with respect to parameter k. Here m is the
   ''' last residual index and n the last parameter index, the reverse of the solver's naming.
   ''' </summary>
   Private Sub Equation_GetJack_Dll(ByRef x() As Double, ByRef Jack(,) As Double, ByRef m As Integer, ByRef n As Integer)
      'Jack
      'Jack[i,k]=Equation'(x,i,k),k=0..m,i=p..n
      Asm_Paramter(0) = x
      Dim i, k As Integer
      If Dll_IsFun2 Then
         For i = 0 To m - 1
            Asm_Paramter(1) = i
            For k = 0 To n
               Jack(i, k) = Fun_Diff_Dll(x, k, Asm_Paramter)
            Next
         Next
         Asm_DiffParamters(0) = x
         For k = 0 To n
            ' i is m after the loop, so the DLLFun2 derivatives fill the last row.
            Jack(i, k) = Fun_Diff_Dll2(x, k, Asm_DiffParamters)
         Next
         Return
      End If

      For i = 0 To m
         Asm_Paramter(1) = i
         For k = 0 To n
            Jack(i, k) = Fun_Diff_Dll(x, k, Asm_Paramter)
         Next
      Next
   End Sub
   ''' <summary>
   ''' Reflection counterpart of Equation_GetJack_Dll, using Fun_Diff with Asm_Equation for every
   ''' row.
   ''' </summary>
   Private Sub Equation_GetJack(ByRef x() As Double, ByRef Jack(,) As Double, ByRef m As Integer, ByRef n As Integer)
      'Jack
      'Jack[i,k]=Equation'(x,i,k),k=0..m,i=p..n
      Asm_Equation(0) = x
      Dim i, k As Integer

      For i = 0 To m
         Asm_Equation(1) = i
         For k = 0 To n
            Jack(i, k) = Fun_Diff(x, k, Asm_Equation)
         Next
      Next
   End Sub
   ''' <summary>
   ''' Builds the trial point x = x0 - w*dx, fills Er2 and JackF for it and returns its summed cost;
   ''' m is the last residual index and n the last parameter index. A component that leaves [A_Min,
   ''' A_Max] is moved 80-100% of the way toward the crossed bound: x0 = 1, A_Max = 2 and candidate
   ''' 5 give a value between 1.8 and 2.0.
   ''' </summary>
   Private Function Equation_NewX_Dll(ByRef x0() As Double, ByRef x() As Double, ByRef dx() As Double, ByRef JackF() As Double, ByRef Er2() As Double, ByRef w As Double, ByRef m As Integer, ByRef n As Integer, ByRef R As Random) As Double
      Dim i As Integer
      Dim a, SumEr As Double

      For i = 0 To n
         a = x0(i) - w * dx(i)
         If a > A_Max(i) Then
            a = x0(i) + (A_Max(i) - x0(i)) * (0.8 + 0.2 * R.NextDouble)
         ElseIf a < A_Min(i) Then
            a = x0(i) + (A_Min(i) - x0(i)) * (0.8 + 0.2 * R.NextDouble)
         End If
         x(i) = a
      Next

      Asm_Paramter(0) = x
      SumEr = 0
      If Dll_IsFun2 Then
         For i = 0 To m - 1
            Asm_Paramter(1) = i
            a = DllFun.DynamicInvoke(Asm_Paramter)
            Er2(i) = a 'JackF[i]=ErrorFun'(Er2[i])
            Asm_CostParamters(0) = Er2(i)
            Asm_CostParamters(1) = i
            a = Asm_CostFun.Invoke(Nothing, Asm_CostParamters) * penalty
            JackF(i) = a
            SumEr += a
         Next
         Asm_DiffParamters(0) = x
         a = DLLFun2.DynamicInvoke(Asm_DiffParamters)
         Er2(i) = a
         Asm_CostParamters(0) = Er2(i)
         Asm_CostParamters(1) = i
         a = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
         JackF(m) = a
         SumEr += a
      Else

         For i = 0 To m
            Asm_Paramter(1) = i
            a = DllFun.DynamicInvoke(Asm_Paramter)
            Er2(i) = a 'JackF[i]=ErrorFun'(Er2[i])
            Asm_CostParamters(0) = Er2(i)
            Asm_CostParamters(1) = i
            a = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
            JackF(i) = a
            SumEr += a
         Next
      End If

      ' A non-finite sum is reported as 1e200, so any finite cost compares as better.
      If Double.IsNaN(SumEr) Or Double.IsInfinity(SumEr) Then
         Return 1.0E+200
      End If
      Return SumEr
   End Function

   ''' <summary>
   ''' Reflection counterpart of Equation_NewX_Dll with the same bounded step but no two-function
   ''' mode or penalty.
   ''' </summary>
   Private Function Equation_NewX(ByRef x0() As Double, ByRef x() As Double, ByRef dx() As Double, ByRef JackF() As Double, ByRef Er2() As Double, ByRef w As Double, ByRef m As Integer, ByRef n As Integer, ByRef R As Random) As Double
      Dim i As Integer
      Dim a, SumEr As Double

      For i = 0 To n
         a = x0(i) - w * dx(i)
         If a > A_Max(i) Then
            a = x0(i) + (A_Max(i) - x0(i)) * (0.8 + 0.2 * R.NextDouble)
         ElseIf a < A_Min(i) Then
            a = x0(i) + (A_Min(i) - x0(i)) * (0.8 + 0.2 * R.NextDouble)
         End If
         x(i) = a
      Next

      Asm_Equation(0) = x
      SumEr = 0
      For i = 0 To m
         Asm_Equation(1) = i
         a = Asm_Fun.Invoke(Nothing, Asm_Equation)
         Er2(i) = a 'JackF[i]=ErrorFun'(Er2[i])
         Asm_CostParamters(0) = Er2(i)
         Asm_CostParamters(1) = i
         a = Asm_CostFun.Invoke(Nothing, Asm_CostParamters)
         JackF(i) = a
         SumEr += a
      Next

      If Double.IsNaN(SumEr) Or Double.IsInfinity(SumEr) Then
         Return 1.0E+200
      End If
      Return SumEr
   End Function
#End Region
   ''' <summary>
   ''' Sizes the work arrays exactly as ASG_Equation_Dll does: m is the last parameter index taken
   ''' from A0, and n = JackM is the last residual index.
   ''' </summary>
   Private Sub ASG_Equation()
      Dim A(,) As Double = New [Double](0, 0) {}
      Dim B() As Double = New [Double](0) {}
      Dim JackT(,) As Double = New [Double](0, 0) {}
      Dim Jack_F(,) As Double = New [Double](0, 0) {}
      Dim Jack_F2() As Double = New [Double](0) {}
      Dim JackF() As Double = New [Double](0) {}
      Dim Er2() As Double = New [Double](0) {}
      Dim E2() As Double = New [Double](0) {}
      Dim E22() As Double = New [Double](0) {}
      Dim Index() As Integer = New Integer(0) {}
      Dim Best_x() As Double = New [Double](0) {}
      Dim X1() As Double = New [Double](0) {}
      Dim X2() As Double = New [Double](0) {}
      Dim X22() As Double = New [Double](0) {}
      Dim m, n As Integer

      m = A0.Length - 1
      n = JackM
      ReDim A(n, m)  'Jack要增加的矢量维数
      ReDim B(n)
      ReDim Jack_F2(n)
      ReDim JackT(m, m)
      ReDim Jack_F(m, m)
      ReDim JackF(m)
      ReDim X1(m)
      ReDim X2(m)
      ReDim X22(m)
      ReDim Best_x(m)
      ReDim Index(m)
      ReDim E2(n)
      ReDim E22(n)
      ReDim Er2(n)

      Equation_Speed(E2, E22, Er2, A, B, Jack_F2, JackT, Jack_F, JackF, Index,
         Best_x, A0, X1, X2, X22, Error_, 0, 0.000000000001, LoopSum,
         NumericUpDown_MMax.Value, 1, New Random(System.Environment.TickCount), False)
   End Sub

   Private Sub ASG_Equation_Dll()
      Dim A(,) As Double = New [Double](0, 0) {}
      Dim B() As Double = New [Double](0) {}
      Dim JackT(,) As Double = New [Double](0, 0) {}
      Dim Jack_F(,) As Double = New [Double](0, 0) {}
      Dim Jack_F2() As Double = New [Double](0) {}
      Dim JackF() As Double = New [Double](0) {}
      Dim Index() As Integer = New Integer(0) {}
      Dim E2() As Double = New [Double](0) {}
      Dim E22() As Double = New [Double](0) {}
      Dim Er2() As Double = New [Double](0) {}
      Dim Best_x() As Double = New [Double](0) {}
      Dim X1() As Double = New [Double](0) {}
      Dim X2() As Double = New [Double](0) {}
      Dim X22() As Double = New [Double](0) {}
      Dim m, n As Integer

      m = A0.Length - 1
      n = JackM
      ReDim A(n, m)  'Jack要增加的矢量维数
      ReDim B(n)
      ReDim Jack_F2(n)
      ReDim JackT(m, m)
      ReDim Jack_F(m, m)
      ReDim JackF(m)
      ReDim X1(m)
      ReDim X2(m)
      ReDim X22(m)
      ReDim Best_x(m)
      ReDim Index(m)
      ReDim E2(n)
      ReDim E22(n)
      ReDim Er2(n)

      ' Argument mapping: E2, E22 and Er2 become the three residual buffers, A (n by m) the
      ' Jacobian, and B and Jack_F2 the two cost vectors. JackT and Jack_F (m by m) become the
      ' solver's A and L, JackF its right-hand side and X22 its dx. A0 is both the start point and
      ' the array that receives the best parameters. The step starts at 1, and IsCall False keeps
      ' every label updating.
      Equation_Speed_Dll(E2, E22, Er2, A, B, Jack_F2, JackT, Jack_F, JackF, Index,
         Best_x, A0, X1, X2, X22, Error_, 0, 0.000000000001, LoopSum,
         NumericUpDown_MMax.Value, 1, New Random(System.Environment.TickCount), False)
   End Sub
#End Region

   ''' <summary>
   ''' The Nbird and LoopSum2 inputs are enabled only for solver choice 0 or for choices after 6.
   ''' </summary>
   Private Sub ComboBox_SolveType_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ComboBox_SolveType.SelectedIndexChanged
      NumericUpDown_Nbird.Enabled = (ComboBox_SolveType.SelectedIndex = 0) Or (ComboBox_SolveType.SelectedIndex > 6)
      NumericUpDown_LoopSum2.Enabled = NumericUpDown_Nbird.Enabled
   End Sub
End Class
