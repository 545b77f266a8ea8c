' Searches through candidate regression formulas, fits each one by least squares, scores it and
' reports the results on the form. Run_Call picks ascending column combinations for plain linear
' sums. Run_Call2 does the same for rational forms, where it multiplies denominator columns by -y
' so the fit stays linear. FunCall1 builds columns of powers for a polynomial. Each of these fills
' the shared DataX and Index arrays and then calls Solve, Solve2 or Solve_Fun_Call1, which share
' the counters, best-so-far records, IsStop and the TObjList buffer. Button_Run_Click must reset
' that shared state before Run and flush the buffer afterwards.
Imports MathSword
Imports MathSword.ArrayOP
Imports System.Windows.Forms

Partial Public Class FormFun
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills DataX columns 1..n so that column j equals column 0 times Px.K1(i,0) raised to j, then
    ''' fits them as a polynomial; with n of 2 or less nothing is built or fitted.
    ''' </summary>
    Private Sub FunCall1(ByVal n As Integer, ByRef Index() As Integer, ByRef LL(,) As Double, ByRef B2() As Double) '公式法求解器,根据X项求解
        Dim i, j, OldIndex As Integer

        If n <= 2 Then Exit Sub

        OldIndex = 0
        For j = 1 To n
            For i = 0 To Px.m - 1
                ' Each column is read from the one before it, so j must rise; for example, column
                ' 3 is column 2 times the same factor, giving column 0 times the factor cubed.
                DataX(i, j) = DataX(i, OldIndex) * Px.K1(i, 0)
            Next
            OldIndex = j
        Next
        Solve_Fun_Call1(Index, n, LL, B2)
    End Sub

    ''' <summary>
    ''' Fits the polynomial columns 0..n now in DataX, scores the fit, and records it in the list,
    ''' the best-so-far fields and the labels.
    ''' </summary>
    Private Sub Solve_Fun_Call1(ByRef Index() As Integer, ByRef n As Integer, ByRef LL(,) As Double, ByRef B2() As Double)  '求解a回归方程
        Dim i, j, k As Integer
        Dim R2 As Double
        Dim EError As Double
        Dim TSum As Double
        Dim M1 As Integer = DataY.Length - 1

        ' Builds the normal equations: A(i,j) is the sum over rows of X(k,i)*X(k,j) and b(i) is
        ' the sum of X(k,i)*y(k); only j >= i is summed and then mirrored, since A is symmetric.
        For i = 0 To n
            For j = i To n
                TSum = 0
                For k = 0 To M1
                    TSum += DataX(k, i) * DataX(k, j)
                Next

                DataA(i, j) = TSum
                DataA(j, i) = TSum
                ' LL and B2 get a second copy so the fallback solver starts from the freshly built
                ' system, whatever the first solver did with DataA and DataB.
                LL(i, j) = TSum
                LL(j, i) = TSum
            Next
            TSum = 0

            For k = 0 To M1
                TSum += DataX(k, i) * DataY(k)
            Next
            DataB(i) = TSum
            B2(i) = TSum
        Next
        If IsStop Then Exit Sub

        ' MathSove_nlinFit is tried first, and SolveCholeskyLDL only when it returns False; if
        ' both fail the model is dropped before ShowNN counts it.
        If Not ObjForm.Run_Function.MathSove_nlinFit(DataA, DataB, n, DataS, Index) Then
            If SolveCholeskyLDL(LL, B2, DataS, n) = False Then Exit Sub
        End If
        If IsStop Then Exit Sub

        R2 = GetR2(DataS, n, EError)
        ' ShowNN counts every model that was solved, even one then dropped for a NaN or infinite
        ' R2; it is checked against FunSum at the end.
        ShowNN += 1

        If Double.IsNaN(R2) Or Double.IsInfinity(R2) Then Exit Sub


        '限制在有效误差下，求全局的最佳匹配
        If EError <= MinError Then
            ' MinError still holds the previous minimum here because it is updated only at the
            ' end. For n = 3 this builds "y = a1+a2*x1+a3*x1^2+a4*x1^3".
            Dim t_1, t_2 As String
            t_1 = "a1=" + DataS(0).ToString + vbCrLf + "a2=" + DataS(1).ToString
            t_2 = "y = a1+a2*x1"
            For TempN = 2 To n
                t_1 &= vbCrLf + "a" + (TempN + 1).ToString + "=" + DataS(TempN).ToString
                t_2 &= "+a" + (TempN + 1).ToString + "*x1^" + (TempN).ToString
            Next
            bestInfo_ = t_1
            bestExpress_ = t_2
            bestVarN_ = n + 1
            bestR2_ = R2
        End If

        If R2 >= LimitR2 And EError <= LimitError Then '如果满足限制,则显示

            ' Columns are the 1-based ID, the coefficient count n+1, the squared-error sum, R2 and
            ' the expression text.
            Dim t_item As New ListViewItem((CurrentN + 1).ToString)
            t_item.SubItems.Add((n + 1).ToString)
            t_item.SubItems.Add(EError.ToString)
            t_item.SubItems.Add(R2.ToString)

            Dim t_1, t_2 As String
            t_1 = "a1=" + DataS(0).ToString + vbCrLf + "a2=" + DataS(1).ToString
            t_2 = "y = a1+a2*x1"
            For TempN = 2 To n
                t_1 &= vbCrLf + "a" + (TempN + 1).ToString + "=" + DataS(TempN).ToString
                t_2 &= "+a" + (TempN + 1).ToString + "*x1^" + (TempN).ToString
            Next

            t_item.SubItems.Add(t_2)

            ' TObjList has slots 0..512, so when the index reaches 512 all 513 items go to the
            ' ListView in one AddRange and the index starts again from -1.
            TObJLiseIndex += 1
            TObjList(TObJLiseIndex) = t_item

            If TObJLiseIndex >= 512 Then
                ListView_obj.Items.AddRange(TObjList)
                t_item.EnsureVisible()
                TObJLiseIndex = -1
            End If

            ' FsINfo is indexed by ID minus 1 and grows by 1024 slots whenever CurrentN passes its
            ' end.
            If CurrentN > FsINfo.Length - 1 Then
                Dim tf2 As Integer = FsINfo.Length + 1024 '每次添加1024
                ReDim Preserve FsINfo(tf2)
            End If
            FsINfo(CurrentN) = t_1
            CurrentN += 1
            ' Reaching the accepted-count limit ends the search here, before BestN, MinErrorIndex
            ' and the labels are updated for this model.
            If CurrentN >= NumericUpDown_MethodN.Value Then
                IsStop = True
                Exit Sub
            End If

            ' BestR and MinError are still the old values at this point, so BestN and
            ' MinErrorIndex receive this item's 1-based ID (CurrentN after the increment) when it
            ' beats them.
            If R2 > BestR Then
                BestN = CurrentN
            End If

            If EError < MinError Then
                MinErrorIndex = CurrentN
            End If

            Label_PiPeiN.Text = CurrentN.ToString
        End If
        ' The labels show every scored model, whether or not it passed the limits.
        Label_N.Text = ShowNN.ToString
        Label_Current_Error.Text = EError.ToString
        Label_R2.Text = R2.ToString

        If R2 > BestR Then
            BestR = R2
            Label_BestR2.Text = Label_R2.Text
        End If

        If EError < MinError Then
            MinError = EError
            Label_MinEror.Text = Label_Current_Error.Text
            RedMin()
        End If
        ' Lets pending UI messages run; any handler that sets IsStop meanwhile ends the
        ' enumeration loops once control returns.
        Application.DoEvents()
        ' FunSum caps how many models are evaluated in total.
        If ShowNN >= FunSum Then IsStop = True
    End Sub

    ''' <summary>
    ''' Recursively enumerates rational formulas y = (a1 + numerator terms)/(1 + denominator terms).
    ''' While m &gt; 1 it picks numerator columns; after that it picks n denominator columns. Each
    ''' pick fills DataX column k and records its Data column in Index(k).
    ''' </summary>
    Private Sub Run_Call2(ByRef Data(,) As Double, ByRef f() As String, ByRef Index() As Integer, ByRef Index2() As Integer, ByRef m As Integer, ByRef n As Integer, ByRef x_n As Integer, ByRef StartIndexM As Integer, ByRef StartIndexN As Integer, ByVal k As Integer, ByRef RetM As Integer, ByRef RetN As Integer, ByRef LL(,) As Double, ByRef B2() As Double)
        Dim I, j, k2, EndIndex As Integer
        Dim M1 As Integer = DataX.GetLength(0) - 1

        If m > 1 Then
            '还有t个数要选
            EndIndex = f.Length - 1 - m
            ' The upper bound leaves enough higher columns for the picks still to come; indices
            ' rise strictly because each level starts at k2+1.
            For k2 = StartIndexM To EndIndex
                For I = 0 To M1
                    DataX(I, k) = Data(I, k2)
                Next
                Index(k) = k2
                Run_Call2(Data, f, Index, Index2, m - 1, n, x_n, k2 + 1, StartIndexN, k + 1, RetM, RetN, LL, B2)
                If IsStop Then Exit For
            Next
            Exit Sub
        End If
        ' Denominator phase: y = P/(1+Q) is rewritten as y = P - y*Q, so each denominator column
        ' is stored as -h*y and the fit stays linear.
        EndIndex = f.Length - 1 - n
        If n = 1 Then
            '不足1个数要选
            For k2 = StartIndexN To EndIndex
                For I = 0 To M1
                    DataX(I, k) = -Data(I, k2) * DataY(I)
                Next
                Index(k) = k2
                Solve2(f, Index, Index2, x_n, RetM, RetN, LL, B2, Data)
                If IsStop Then Exit For
            Next
        Else

            For k2 = StartIndexN To EndIndex
                For I = 0 To M1
                    DataX(I, k) = -Data(I, k2) * DataY(I)
                Next
                Index(k) = k2
                ' m is passed unchanged, which keeps the search in the denominator phase.
                Run_Call2(Data, f, Index, Index2, m, n - 1, x_n, StartIndexM, k2 + 1, k + 1, RetM, RetN, LL, B2)

                If IsStop Then Exit For
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recursively enumerates DeepN-column combinations for a linear sum, filling DataX from column
    ''' DeepN down to column 1 and calling Solve at the last level.
    ''' </summary>
    Private Sub Run_Call(ByRef Data(,) As Double, ByRef f() As String, ByRef Index() As Integer, ByRef IndexX() As Integer, ByRef StartIndex As Integer, ByRef DeepN As Integer, ByRef x_n As Integer, ByRef LL(,) As Double, ByRef B2() As Double)
        Dim i, j, EndIndex, DeepTM As Integer
        Dim M1 As Integer = Data.GetLength(0) - 1
        ' f.Length-2 is the highest allowed index, and each outer level lowers it by DeepN-1 so
        ' later picks still fit; with f.Length = 6 and DeepN = 3 the limits are 2, then 3, then 4.
        EndIndex = f.Length - 2
        If DeepN = 1 Then '当前是第k层
            For j = StartIndex To EndIndex
                Index(DeepN) = j
                For i = 0 To M1
                    DataX(i, DeepN) = Data(i, j)
                Next
                Solve(f, Index, IndexX, x_n, LL, B2)
                If IsStop Then Exit For
            Next
        Else
            DeepTM = DeepN - 1
            EndIndex -= (DeepN - 1) '在最后的合理范围
            For j = StartIndex To EndIndex
                Index(DeepN) = j
                For i = 0 To M1
                    DataX(i, DeepN) = Data(i, j)
                Next
                ' j+1 keeps the chosen indices strictly rising, so no combination repeats in
                ' another order.
                Run_Call(Data, f, Index, IndexX, j + 1, DeepTM, x_n, LL, B2)
                If IsStop Then Exit For
            Next
        End If

    End Sub

    ''' <summary>
    ''' Fits and reports one rational candidate; retM is the count of numerator coefficients
    ''' including a1, and columns retM..n belong to the denominator.
    ''' </summary>
    Private Sub Solve2(ByRef f() As String, ByRef Index() As Integer, ByRef IndexX() As Integer, ByRef n As Integer, ByRef retM As Integer, ByRef RetN As Integer, ByRef LL(,) As Double, ByRef B2() As Double, ByRef Data(,) As Double)
        Dim i, j, k As Integer
        Dim R2 As Double
        Dim EError As Double
        Dim TSum As Double
        Dim M1 As Integer = DataY.Length - 1

        For i = 0 To n
            For j = i To n
                TSum = 0
                For k = 0 To M1
                    TSum += DataX(k, i) * DataX(k, j)
                Next

                DataA(i, j) = TSum
                DataA(j, i) = TSum
                LL(i, j) = TSum
                LL(j, i) = TSum
            Next
            TSum = 0

            For k = 0 To M1
                TSum += DataX(k, i) * DataY(k)
            Next
            DataB(i) = TSum
            B2(i) = TSum
        Next
        If IsStop Then Exit Sub

        If Not ObjForm.Run_Function.MathSove_nlinFit(DataA, DataB, n, DataS, IndexX) Then
            If SolveCholeskyLDL(LL, B2, DataS, n) = False Then Exit Sub
        End If
        If IsStop Then Exit Sub

        ' ShowNN is incremented before GetR22, so a candidate it rejects with NaN is still
        ' counted.
        ShowNN += 1
        R2 = GetR22(DataS, n, retM, RetN, EError, Data, Index)


        If Double.IsNaN(R2) Or Double.IsInfinity(R2) Then Exit Sub

        '限制在有效误差下，求全局的最佳匹配
        If EError < MinError Then
            ' With retM = 2 and n = 3 the text becomes "y=(a1+a2*f1)/(1+a3*f2+a4*f3)", where fk is
            ' f(Index(k)); with retM = 1 there are no brackets and it reads "a1/(1+...)".
            Dim t_1, t_2 As String
            t_1 = "a1=" + DataS(0).ToString
            t_2 = "a1"
            For I = 2 To retM
                t_1 &= vbCrLf + "a" + I.ToString + "=" + DataS(I - 1).ToString
                t_2 &= "+a" + I.ToString + "*" + f(Index(I - 1))
            Next
            If retM > 1 Then
                t_2 = "(" + t_2 + ")/(1"
            Else
                t_2 &= "/(1"
            End If
            For I = retM To n
                t_1 &= vbCrLf + "a" + (1 + I).ToString + "=" + DataS(I).ToString
                t_2 &= "+a" + (I + 1).ToString + "*" + f(Index(I))
            Next
            t_2 &= ")"
            ' Folds a term whose f text starts with "1/" so that "a2*1/x" reads "a2/x".
            t_2 = "y=" & t_2.Replace("*1/", "/")
            bestVarN_ = n + 1
            bestExpress_ = t_2
            bestInfo_ = t_1
            bestR2_ = R2
        End If

        If R2 >= LimitR2 And EError <= LimitError Then '如果满足限制,则显示

            Dim t_item As New ListViewItem((CurrentN + 1).ToString)
            t_item.SubItems.Add((n + 1).ToString)
            t_item.SubItems.Add(EError.ToString)
            t_item.SubItems.Add(R2.ToString)

            Dim t_1, t_2 As String
            t_1 = "a1=" + DataS(0).ToString
            t_2 = "a1"

            For TempN = 2 To retM
                t_1 &= vbCrLf + "a" + TempN.ToString + "=" + DataS(TempN - 1).ToString
                t_2 &= "+a" + TempN.ToString + "*" + f(Index(TempN - 1))
            Next
            If retM > 1 Then
                t_2 = "(" + t_2 + ")/(1"
            Else
                t_2 &= "/(1"
            End If
            For TempN = retM To n
                t_1 &= vbCrLf + "a" + (1 + TempN).ToString + "=" + DataS(TempN).ToString
                t_2 &= "+a" + (TempN + 1).ToString + "*" + f(Index(TempN))
            Next
            t_2 &= ")"
            t_2 = "y=" & t_2.Replace("*1/", "/")
            t_item.SubItems.Add(t_2)

            TObJLiseIndex += 1
            TObjList(TObJLiseIndex) = t_item

            If TObJLiseIndex >= 512 Then
                ListView_obj.Items.AddRange(TObjList)
                t_item.EnsureVisible()
                TObJLiseIndex = -1
            End If

            If CurrentN > FsINfo.Length - 1 Then
                Dim tf2 As Integer = FsINfo.Length + 1024 '每次添加1024
                ReDim Preserve FsINfo(tf2)
            End If
            FsINfo(CurrentN) = t_1
            CurrentN += 1
            If CurrentN >= NumericUpDown_MethodN.Value Then
                IsStop = True
                Exit Sub
            End If

            If R2 > BestR Then
                BestN = CurrentN
            End If

            If EError < MinError Then
                MinErrorIndex = CurrentN
            End If

            Label_PiPeiN.Text = CurrentN.ToString
        End If
        Label_N.Text = ShowNN.ToString
        Label_R2.Text = R2.ToString
        Label_Current_Error.Text = EError.ToString
        If R2 > BestR Then
            BestR = R2
            Label_BestR2.Text = Label_R2.Text
        End If

        If EError < MinError Then
            MinError = EError
            Label_MinEror.Text = Label_Current_Error.Text
            RedMin()
        End If
        Application.DoEvents()
        If ShowNN >= FunSum Then IsStop = True

    End Sub

    ''' <summary>
    ''' Fits and reports one linear-sum candidate from DataX columns 0..n, naming term j by
    ''' f(Index(j)).
    ''' </summary>
    Private Sub Solve(ByRef f() As String, ByRef Index() As Integer, ByRef IndexX() As Integer, ByRef n As Integer, ByRef LL(,) As Double, ByRef B2() As Double)
        Dim i, j, k As Integer
        Dim R2 As Double
        Dim EError As Double
        Dim TSum As Double
        Dim M1 As Integer = DataY.Length - 1

        For i = 0 To n
            For j = i To n
                TSum = 0
                For k = 0 To M1
                    TSum += DataX(k, i) * DataX(k, j)
                Next

                DataA(i, j) = TSum
                DataA(j, i) = TSum
                LL(i, j) = TSum
                LL(j, i) = TSum
            Next
            TSum = 0

            For k = 0 To M1
                TSum += DataX(k, i) * DataY(k)
            Next
            DataB(i) = TSum
            B2(i) = TSum
        Next
        If IsStop Then Exit Sub

        If Not ObjForm.Run_Function.MathSove_nlinFit(DataA, DataB, n, DataS, IndexX) Then
            If SolveCholeskyLDL(LL, B2, DataS, n) = False Then Exit Sub
        End If

        If IsStop Then Exit Sub

        R2 = GetR2(DataS, n, EError)
        ShowNN += 1

        If Double.IsNaN(R2) Or Double.IsInfinity(R2) Then Exit Sub

        '限制在有效误差下，求全局的最佳匹配
        If EError < MinError Then
            Dim t_1, t_2 As String
            t_1 = "a1=" + DataS(0).ToString
            t_2 = "y = a1"
            ' For n = 2 this gives "y = a1+a2*f(Index(1))+a3*f(Index(2))".
            For j = 1 To n
                t_1 &= vbCrLf + "a" + (j + 1).ToString + "=" + DataS(j).ToString
                t_2 &= "+a" + (j + 1).ToString + "*" + f(Index(j))
            Next
            t_2 = t_2.Replace("*1/", "/")
            bestR2_ = R2
            bestExpress_ = t_2
            bestInfo_ = t_1
            bestVarN_ = n + 1
        End If

        If R2 >= LimitR2 And EError <= LimitError Then '如果满足限制,则显示

            Dim t_item As New ListViewItem((CurrentN + 1).ToString)
            t_item.SubItems.Add((n + 1).ToString)
            t_item.SubItems.Add(EError.ToString)
            t_item.SubItems.Add(R2.ToString)

            Dim t_1, t_2 As String
            t_1 = "a1=" + DataS(0).ToString
            t_2 = "y = a1"
            For j = 1 To n
                t_1 &= vbCrLf + "a" + (j + 1).ToString + "=" + DataS(j).ToString
                t_2 &= "+a" + (j + 1).ToString + "*" + f(Index(j))
            Next
            t_2 = t_2.Replace("*1/", "/")
            t_item.SubItems.Add(t_2)

            TObJLiseIndex += 1
            TObjList(TObJLiseIndex) = t_item

            If TObJLiseIndex >= 512 Then
                ListView_obj.Items.AddRange(TObjList)
                t_item.EnsureVisible()
                TObJLiseIndex = -1
            End If

            If CurrentN > FsINfo.Length - 1 Then
                Dim tf2 As Integer = FsINfo.Length + 1024 '每次添加1024
                ReDim Preserve FsINfo(tf2)
            End If
            FsINfo(CurrentN) = t_1
            CurrentN += 1
            If CurrentN >= NumericUpDown_MethodN.Value Then
                IsStop = True
                Exit Sub
            End If

            If R2 > BestR Then
                BestN = CurrentN
            End If

            If EError < MinError Then
                MinErrorIndex = CurrentN
            End If

            Label_PiPeiN.Text = CurrentN.ToString
        End If
        Label_N.Text = ShowNN.ToString
        Label_Current_Error.Text = EError.ToString
        Label_R2.Text = R2.ToString

        If R2 > BestR Then
            BestR = R2
            Label_BestR2.Text = Label_R2.Text
        End If

        If EError < MinError Then
            MinError = EError
            Label_MinEror.Text = Label_Current_Error.Text
            RedMin()
        End If
        Application.DoEvents()
        If ShowNN >= FunSum Then IsStop = True

    End Sub

    ''' <summary>
    ''' Predicts each y as the row of DataX times x and stores it in DataY2. It returns the squared
    ''' correlation between observed and predicted values and sets Error2 to the sum of squared
    ''' residuals. For y = {1,2,3} and a prediction of {1,2,4}: the means are 2 and 7/3, the cross
    ''' sum is 3, tf = 2 and tg = 14/3, so R2 = 9/(28/3) = 27/28 and Error2 = 1.
    ''' </summary>
    Private Function GetR2(ByRef x() As Double, ByRef n As Integer, ByRef Error2 As Double) As Double
        Dim tf, tg, Tmp, Tmp2, TmpM, TmoY, TmoY2 As Double
        Dim i, j, M As Integer

        M = DataY.Length - 1
        TmoY = 0
        TmoY2 = 0

        For i = 0 To M
            Tmp = 0
            For j = 0 To n
                Tmp += DataX(i, j) * x(j)
            Next
            DataY2(i) = Tmp
            TmoY2 += Tmp
            TmoY += DataY(i)
        Next

        TmoY /= M + 1
        TmoY2 /= M + 1
        Tmp = 0
        tf = 0
        tg = 0
        Error2 = 0
        For i = 0 To M
            Tmp += (DataY(i) - TmoY) * (DataY2(i) - TmoY2)
            tf += (DataY(i) - TmoY) ^ 2
            tg += (DataY2(i) - TmoY2) ^ 2
            Error2 += (DataY(i) - DataY2(i)) ^ 2
        Next
        If Double.IsNaN(Tmp) = True Or Double.IsInfinity(Tmp) = True Then
            ' A huge error keeps an overflowed fit from ever being taken as the minimum.
            Error2 = 1.0E+300
            Return 0.0#
        End If
        ' With zero variance on either side the ratio is undefined. 1 is returned only when the
        ' fit matches every point exactly.
        If tg = 0 Or tf = 0 Then
            If Error2 = 0 Then Return 1
            Return 0.0#
        End If
        Tmp = Tmp * Tmp / (tf * tg)

        ' Clamps rounding that would push the ratio just above 1.
        If Tmp > 1 Then Tmp = 1

        Return (Tmp)
    End Function

    ''' <summary>
    ''' Scores a rational fit. For each row the numerator is x(0) plus the terms 1..ret_m-1, the
    ''' denominator is 1 plus the terms ret_m..n, and their quotient is the prediction; R2 and
    ''' Error2 follow as in GetR2.
    ''' </summary>
    Private Function GetR22(ByRef x() As Double, ByRef n As Integer, ByRef ret_m As Integer, ByRef RetN As Integer, ByRef Error2 As Double, ByRef Data(,) As Double, ByRef Index() As Integer) As Double
        Dim tRet, tf, tg, Tmp, TmpD, Tmp2, TmpM, TmoY, TmoY2 As Double
        Dim i, j, M As Integer

        M = DataY.Length - 1
        TmoY = 0
        TmoY2 = 0

        For i = 0 To M
            Tmp = x(0)
            For j = 1 To ret_m - 1
                Tmp += DataX(i, j) * x(j)
            Next
            TmpD = 1
            For j = ret_m To n    '多项式方程的情况
                ' With y zero the term cannot be recovered by dividing by y, so h is read from Data.
                If DataY(i) = 0 Then
                    If DataX(i, j) = 0 Then
                        TmpD += Data(i, Index(j)) * x(j)
                    Else
                        ' A NaN return makes Solve2 drop the candidate.
                        Return Double.NaN
                    End If
                Else
                    ' The column was stored as -h*y, so h*x(j) is recovered as -DataX/y*x(j).
                    TmpD -= DataX(i, j) / DataY(i) * x(j)
                End If
            Next
            Tmp /= TmpD
            DataY2(i) = Tmp
            TmoY2 += Tmp
            TmoY += DataY(i)
        Next

        TmoY /= M + 1
        TmoY2 /= M + 1
        Tmp = 0
        tf = 0
        tg = 0
        Error2 = 0
        For i = 0 To M
            Tmp += (DataY(i) - TmoY) * (DataY2(i) - TmoY2)
            tf += (DataY(i) - TmoY) ^ 2
            tg += (DataY2(i) - TmoY2) ^ 2
            Error2 += (DataY(i) - DataY2(i)) ^ 2
        Next
        If Double.IsNaN(Tmp) = True Or Double.IsInfinity(Tmp) = True Then
            Error2 = 1.0E+300
            Return 0.0#
        End If
        If tg = 0 Or tf = 0 Then
            If Error2 = 0 Then Return 1
            Return 0.0#
        End If
        Tmp = Tmp * Tmp / (tf * tg)
        If Tmp > 1 Then Tmp = 1
        Return (Tmp)
    End Function

    ''' <summary>
    ''' Starts a search: validates the inputs, resets the shared state, runs the search and then
    ''' shows a summary.
    ''' </summary>
    Private Sub Button_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Run.Click
        MinError = 1.0E+200 '修复部分BUG

        If IsRun = True Then
            MessageBox.Show("现在正在查找中,如果想建立新的查找,先执行【停止】操作", "提示")
            Exit Sub
        End If

        ' Formula mode is accepted only with the first fit type.
        If CheckBox_IsFormula.Checked = True AndAlso ComboBox_FitType.SelectedIndex <> 0 Then
            MessageBox.Show("求解类型有误", "出错")
            Exit Sub
        End If
        ' Fit types 2 and 3 use separate routines and skip the combination search and result list
        ' below.
        If ComboBox_FitType.SelectedIndex = 2 Then
            IsRun = True
            FitCloseCur()
            IsRun = False
            CloseRun()
            Exit Sub
        End If
        If ComboBox_FitType.SelectedIndex = 3 Then
            IsRun = True
            FitCloseCur2()
            IsRun = False
            CloseRun()
            Exit Sub
        End If
        If GetIndex() = False Then Exit Sub

        Try
            ' CDbl throws on text that is not a number, and the Catch reports it; R2 limits of 1
            ' or more are refused.
            LimitR2 = CDbl(ComboBox_R2.Text)
            If LimitR2 >= 1 Then
                MessageBox.Show("【R^2下限】值必须小于1", "出错")
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("【R^2下限】有误", "出错")
            Exit Sub
        End Try

        Try
            LimitError = CDbl(ComboBox_Error.Text)
            If LimitError < 0.0# Then
                MessageBox.Show("【误差上限】值不能小于0", "出错")
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("【误差上限】有误", "出错")
            Exit Sub
        End Try


        ' Every counter that the solver methods share must be reset here, or earlier IDs, best
        ' values and buffer positions would carry into the new search.
        IsRun = True
        IsStop = False
        ListView_obj.Items.Clear()
        CurrentN = 0
        BestR = -10
        ShowNN = 0
        BestN = -1
        MinErrorIndex = -1
        TObJLiseIndex = -1
        ' 513 slots, matching the flush at index 512 in the solver methods.
        ReDim TObjList(512)
        MinError = Double.PositiveInfinity

        Sort3(1) = True

        Label_BestR2.Text = "..."
        Label_Current_Error.Text = Label_BestR2.Text
        Label_MinEror.Text = Label_BestR2.Text
        RedMin()
        Label_N.Text = Label_BestR2.Text
        Label_PiPeiN.Text = Label_BestR2.Text
        Label_R2.Text = Label_BestR2.Text
        Label_Var.Text = Label_BestR2.Text
        '得到计算的上限
        FunSum = NumericUpDown_Fun_Sum.Value
        RichTextBox_Express.Clear()


        ComboBox_FitType.Enabled = False

        ' Runs synchronously; the solver methods' DoEvents calls keep the form responsive.
        Run()

        If CheckBox_IsFormula.Checked = False Then
            If TObJLiseIndex <> -1 Then
                ' Trims the buffer to the filled slots so AddRange gets no empty entries.
                ReDim Preserve TObjList(TObJLiseIndex)
                ListView_obj.Items.AddRange(TObjList)
            End If
            ComboBox_FitType.Enabled = True
            CloseRun()

            If MinErrorIndex <> -1 Then

                ' Fit type 4 shows its error as a percentage.
                If ComboBox_FitType.SelectedIndex = 4 Then
                    MessageBox.Show("执行完毕:" & vbCrLf & "最佳误差" & MinError.ToString & "% , ID = " & MinErrorIndex.ToString, "完毕")
                Else
                    MessageBox.Show("执行完毕:" & vbCrLf & "最佳误差平方和=" & MinError.ToString & " , ID = " & MinErrorIndex.ToString & vbCrLf & "最佳相关系数R2=" & BestR.ToString & " , ID = " & BestN.ToString, "完毕")
                End If
                ' IDs are 1-based and the list is 0-based, hence the minus one.
                ListView_obj.Items(MinErrorIndex - 1).Selected = True
                ListView_obj.Items(MinErrorIndex - 1).EnsureVisible()
                ListView_obj.Focus()
            ElseIf ListView_obj.Items.Count <> 0 Then
                ListView_obj.Items(ListView_obj.Items.Count - 1).Selected = True
                ListView_obj.Items(ListView_obj.Items.Count - 1).EnsureVisible()
                ListView_obj.Focus()
            ElseIf BestR >= 0 Then
                If ComboBox_FitType.SelectedIndex = 4 Then
                    MessageBox.Show("执行完毕", "完毕")
                Else
                    MessageBox.Show("执行完毕,在限制条件下未匹配到合适公式,当前最佳相关系数R2=" & BestR.ToString & ",最小误差=" & MinError.ToString, "完毕")
                End If
            Else
                MessageBox.Show("执行完毕", "完毕")
            End If
            ' Shrinks the buffer and clears IsRun so a new search is allowed.
            SelectN = 0
            ReDim TObjList(0)
            IsRun = False
        End If

    End Sub


End Class
