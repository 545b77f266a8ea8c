' Fits curves and searches for classifying expressions over the matrix variables held by ObjForm,
' and shows the results in this form's labels and list view. FitCloseCur2 builds a least-squares
' system for an implicit curve that is quadratic in y and solves its normal equations. Threshold
' walks through combinations of candidate terms and calls Threshold_Solve for each one.
' Threshold_Solve refines a product of two linear forms and passes the fitted coefficients to
' DispValue, which records matches and the best result so far. The shared arrays DataX, DataY,
' DataA, DataB and DataS must already be sized before the search runs, and SolveAB reads DataA and
' DataB.
Imports TalteVio

Partial Public Class FormFun
    Inherits System.Windows.Forms.Form

    ''用于线性拟合多项式参数的方法 */
    Private Sub FitCloseCur2()
        ' Fits y^2 + y*(a0+a1*x+...+a[fn]*x^fn) + b0+b1*x+...+b[fm]*x^fm = 0 by ordinary least
        ' squares, with y^2 as the target and the other terms as regressors.
        Dim VarIndex() As Integer = New Integer() {0}
        Dim i_m, i_n, j, k, fn, fm, m, n As Integer
        Dim Error1, Error2, v As Double
        Dim B2() As Double = New Double() {0}
        Dim Sx As Double, Sy As Double, Rxy As Double, Syy As Double
        Dim LL(,) As Double = New Double(0, 0) {{0}}
        Dim tS, ts2, ts3 As String
        Dim FitP() As String = New String() {""}

        Dim xIndex, Yindex As Integer


        xIndex = ObjForm.GetMathIndex(ComboBox_x.Text)
        If xIndex = -1 Then
            MessageBox.Show("自变量x有误")
            Return
        End If
        Px = ObjForm.Math1(xIndex)
        ' A matrix variable has a single column exactly when its row count m equals the total
        ' element count of K1.
        If Px.m <> Px.K1.Length Then
            MessageBox.Show("自变量x必须是列数为1的矩阵变量")
            Return
        End If
        Yindex = ObjForm.GetMathIndex(ComboBox_y.Text)

        If Yindex = -1 Then
            MessageBox.Show("因变量y有误")
            Return
        End If
        Py = ObjForm.Math1(Yindex)
        If Py.m <> Py.K1.Length Then
            MessageBox.Show("因变量y必须是列数为1的矩阵变量")
            Return
        End If
        If Px.m <> Py.m Then
            MessageBox.Show("因变量y与自变量x矩阵变量维度不一致")
            Return
        End If

        With ObjForm.Run_Function

            fn = 0
            fm = 100

            ' The user enters "fn,fm", and each value must lie in 0..100; "4,8" is the default.
            ts2 = .InputBoxStr("1、y^2+y*(a[0]+a[1]*x+a[2]*x^2+...+a[n]*x^n)+b[0]+b[1]*x+b[2]*x^2+...+b[m]*x^m=0" & vbCrLf & _
                "2、此参数主要设置n与m,此参数区间[0,100]" & vbCrLf & _
                     "3、格式 n,m", "次方", "4,8", Label_BestR2.Font)
            FitP = ts2.Split(New Char() {","c})
            If FitP.Length <> 2 OrElse Integer.TryParse(FitP(0), fn) = False Then
' The range and parse checks further down jump back to this label, so every bad input shows the
' same message.
LabelNext:
                MessageBox.Show("x最高次数有误")

                Return
            End If
            If fn < 0 Or fn > 100 Then GoTo LabelNext
            If Integer.TryParse(FitP(1), fm) = False Then GoTo LabelNext
            If fm < 0 Or fm > 100 Then GoTo LabelNext
            ' n is the last row index and m is the last column index, so there are m+1 = fn+fm+2
            ' columns; for example, input "1,2" gives the columns y, y*x, 1, x, x^2.
            n = Px.m - 1
            m = fn + fm + 1

            ReDim DataX(n, m), DataY(n), DataA(m, m), DataB(m)
            ReDim DataS(m)

            ReDim VarIndex(m)
            ReDim B2(m)
            ReDim LL(m, m)

            ' Column 0 holds y and column fn+1 holds the constant 1, which starts the b block;
            ' each later column is the previous column times x.
            i_n = fn + 1
            For i_m = 0 To n
                DataX(i_m, 0) = Py.K1(i_m, 0)
                DataX(i_m, i_n) = 1
                DataY(i_m) = Py.K1(i_m, 0) ^ 2
            Next
            For i_n = 1 To fn
                j = i_n - 1

                For i_m = 0 To n

                    DataX(i_m, i_n) = DataX(i_m, j) * Px.K1(i_m, 0)

                Next
            Next


            For i_n = fn + 2 To m
                j = i_n - 1

                For i_m = 0 To n

                    DataX(i_m, i_n) = DataX(i_m, j) * Px.K1(i_m, 0)

                Next
            Next


            ' Accumulates the symmetric normal equations X'X and X'y^2, filling only the upper
            ' triangle and mirroring it; LL and B2 get separate copies so the fallback solver
            ' works on the system as it was built.
            For i_n = 0 To m
                For j = i_n To m
                    v = 0
                    For i_m = 0 To n

                        v += DataX(i_m, i_n) * DataX(i_m, j)

                    Next
                    DataA(i_n, j) = v
                    DataA(j, i_n) = v
                    LL(i_n, j) = v
                    LL(j, i_n) = v
                Next
                v = 0
                For i_m = 0 To n

                    v += DataX(i_m, i_n) * DataY(i_m)

                Next
                DataB(i_n) = v
                B2(i_n) = v
            Next
            ' If the first solver reports failure, the same system is tried with an LDL Cholesky
            ' decomposition before the fit is abandoned.
            If Not ObjForm.Run_Function.MathSove_nlinFit(DataA, DataB, m, DataS, VarIndex) Then
                If Not SolveCholeskyLDL(LL, B2, DataS, m) Then
                    MessageBox.Show("拟合失败,请更改参数")
                    Return
                End If
            End If


            Sx = 0
            Sy = 0
            Error2 = 0
            ' Column 0 is overwritten with the fitted y^2 of each row, which is safe because the
            ' design matrix is no longer needed; Error2 is the residual sum of squares.
            For i_m = 0 To n
                v = 0
                For i_n = 0 To m
                    v += DataX(i_m, i_n) * DataS(i_n)
                Next
                DataX(i_m, 0) = v

                Sx += v
                Sy += DataY(i_m)
                Error2 += (v - DataY(i_m)) ^ 2
            Next
            Error1 = 0
            Rxy = 0
            Syy = 0
            Sx = Sx / (n + 1)
            Sy = Sy / (n + 1)
            For i_m = 0 To n
                Error1 += (DataX(i_m, 0) - Sx) * (DataY(i_m) - Sy)
                Rxy += (DataX(i_m, 0) - Sx) ^ 2
                Syy += (DataY(i_m) - Sy) ^ 2
            Next
            ' Rxy becomes the squared correlation cov^2/(var_fit*var_obs) between fitted and
            ' observed y^2, and it stays 0 when either variance is zero.
            Rxy *= Syy
            If Rxy <> 0 Then Rxy = Error1 * Error1 / Rxy
            ' y^2+a1x+a2*x^2+a3*x^3=y^2+y*(a1+a2x+a3*x^2)=0
            ReDim FsINfo(0)
            ts2 = ""
            FsINfo(0) = ""
            i_n = 1
            ' Coefficients are shown negated because moving the fitted terms to the left side
            ' gives y^2 - S·terms = 0; zero coefficients are skipped, and the labels a1, a2...
            ' count only the kept ones.
            For i_k = 0 To fn
                If DataS(i_k) = 0 Then Continue For
                tS = "a" & i_n.ToString
                i_n += 1

                FsINfo(0) += tS & " = " & (-DataS(i_k)).ToString & vbCrLf

                ' The term at index i_k multiplies y by x^i_k, so index 0 carries no x and index 1
                ' carries a bare x.
                If i_k = 1 Then
                    tS += "*x"
                ElseIf i_k > 1 Then
                    tS += "*x^" & i_k.ToString
                End If
                ts2 += tS & " + "
            Next
            ' Trims the trailing " + " and adds brackets only when more than one term remains; for
            ' example, only a1 nonzero gives "y^2 + y*a1".
            If ts2 <> "" Then
                ts2 = Mid(ts2, 1, ts2.Length - 3)
                If ts2.IndexOf("+") <> -1 Then ts2 = "(" & ts2 & ")"
                ts2 = "y*" & ts2
            End If
            If ts2 <> "" Then
                ts2 = "y^2 + " & ts2
            Else
                ts2 = "y^2"
            End If
            ts3 = ""
            i_n = 1
            k = 0
            ' k is the power of x within the b block, counted from 0 at column fn+1.
            For i_k = fn + 1 To m
                If DataS(i_k) <> 0 Then
                    tS = "b" & i_n.ToString
                    i_n += 1
                    FsINfo(0) += tS & " = " & (-DataS(i_k)).ToString & vbCrLf
                    If k = 1 Then
                        tS += "*x"
                    ElseIf k > 1 Then
                        tS += "*x^" & k.ToString
                    End If
                    ts3 += tS & " + "
                End If
                k += 1
            Next
            If ts3 <> "" Then
                ts3 = Mid(ts3, 1, ts3.Length - 3)
                If ts3.IndexOf("+") <> -1 Then ts3 = "(" & ts3 & ")"

                ts2 += " + " & ts3

            End If
            ts2 += " = 0"

            Label_BestR2.Text = Rxy.ToString
            Label_R2.Text = Rxy.ToString

            ' m+1 is the number of fitted coefficients, zero ones included.
            Label_PiPeiN.Text = (m + 1).ToString
            Label_MinEror.Text = Error2.ToString
            Label_Current_Error.Text = Error2.ToString
            ' The list shows only this single fit, so earlier rows are cleared first.
            Dim Lsvl1 As ListViewItem
            Lsvl1 = New ListViewItem("1")
            ListView_obj.Items.Clear()
            Lsvl1.SubItems.Add((m + 1).ToString)
            Lsvl1.SubItems.Add(Error2.ToString)
            Lsvl1.SubItems.Add(Rxy.ToString)
            Lsvl1.SubItems.Add(ts2)
            ListView_obj.Items.Add(Lsvl1)
            Lsvl1.Selected = True

        End With
    End Sub

    Private Sub ComboBox_ReDo_X_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_ReDo_X.SelectedIndexChanged
        ' Index 0 disables all four range boxes, 1 and 2 enable only MaxX and MinX, and 3 and 4
        ' enable all four; any other index leaves them unchanged.
        Select Case ComboBox_ReDo_X.SelectedIndex
            Case 0
                ComboBox_MaxX.Enabled = False
                ComboBox_MinX.Enabled = False
                ComboBox_Max_X.Enabled = False
                ComboBox_Min_X.Enabled = False
            Case 1, 2
                ComboBox_MaxX.Enabled = True
                ComboBox_MinX.Enabled = True
                ComboBox_Max_X.Enabled = False
                ComboBox_Min_X.Enabled = False

            Case 3, 4
                ComboBox_MaxX.Enabled = True
                ComboBox_MinX.Enabled = True
                ComboBox_Max_X.Enabled = True
                ComboBox_Min_X.Enabled = True

        End Select

    End Sub
    ''' <summary>
    ''' Counts the direct children of Fun_2 whose runtime type name matches CheckBox_1_x; controls
    ''' nested inside child containers are not visited.
    ''' </summary>
    Private Function GetFunVar() As Integer
        Dim S1 As String = CheckBox_1_x.GetType.ToString
        Dim c As Integer = 0
        For Each ctlx In Fun_2.Controls
            If ctlx.GetType.ToString = S1 Then
                c += 1
            End If
        Next
        Return c
    End Function
    ''' <summary>
    ''' Parameters 0..m-1 (a) and m..Tc (b) weight the chosen data columns in the model
    ''' (1+Σa·f)*(1+Σb·f); a row labelled 1 counts as correct when the product is positive, and a
    ''' row labelled 0 when it is zero or negative.
    ''' </summary>
    Private Sub Threshold_Solve(ByRef Data(,) As Double, ByRef f() As String, ByRef fIndex() As Integer, ByVal m As Integer, ByVal n As Integer, ByRef LL(,) As Double, ByRef B2() As Double, ByRef Index() As Integer, ByRef x0() As Double, ByRef Rand As Random)
        Dim i, j, k, l, c As Integer
        Dim v, v2, v3 As Double
        Dim Ta, Tc, Ucc As Integer

        Tc = m + n - 1

        For i = 0 To Tc
            ' The start point is random in [-4, 4) for each parameter.
            DataS(i) = (Rand.NextDouble - 0.5) * 8
            x0(i) = DataS(i)
        Next
        Ucc = Data.GetLength(0) - 1
        Ta = Ucc + 2

        For j = 1 To Ucc + 2  '循环一定次数
            If IsStop Then Exit For
            Application.DoEvents()
            k = 0
            l = 0
            For i = 0 To Ucc

                v = 1.0

                For c = 0 To m - 1

                    v += Data(i, fIndex(c)) * DataS(c)

                Next
                v2 = 1.0
                For c = m To Tc
                    v2 += Data(i, fIndex(c)) * DataS(c)
                Next

                ' A misclassified row gets the residual v3 = product - 1 for label 1 or product +
                ' 1 for label 0, measured against the target ±1; when a factor is zero the product
                ' is zero, so v3 = -1. Rows with other labels are always skipped.
                If v > 0 Then

                    If v2 > 0 Then
                        If DataY(i) = 0 Then
                            v3 = v * v2 + 1
                        Else
                            Continue For
                        End If

                    Else
                        If DataY(i) = 1 Then
                            v3 = v * v2 - 1
                        Else
                            Continue For
                        End If

                    End If

                ElseIf v < 0 Then
                    If v2 < 0 Then
                        If DataY(i) = 0 Then

                            v3 = v * v2 + 1
                        Else
                            Continue For
                        End If

                    ElseIf v2 > 0 Then

                        If DataY(i) = 1 Then

                            v3 = v * v2 - 1
                        Else
                            Continue For
                        End If
                    Else
                        If DataY(i) = 1 Then

                            v3 = -1
                        Else
                            Continue For
                        End If
                    End If

                Else

                    If DataY(i) = 1 Then

                        v3 = -1
                    Else
                        Continue For
                    End If

                End If

                ' Row k is v3 times the gradient of the product, which is the gradient of the row
                ' loss v3^2/2 stored in DataY2; these rows form a Gauss-Newton system over
                ' misclassified rows only.
                For c = 0 To m - 1

                    DataX(k, c) = v3 * v2 * Data(i, fIndex(c))

                Next

                For c = m To Tc
                    DataX(k, c) = v3 * v * Data(i, fIndex(c))
                Next

                DataY2(k) = v3 * v3 / 2
                l += 1
                k += 1

            Next

            ' Stops when no row is misclassified, keeping that step with Ta 0, or when the count
            ' failed to drop. Ta starts at rows+1, so the first pass stops only with no row
            ' misclassified.
            If l = 0 Then
                Ta = 0
                For l = 0 To Tc
                    x0(l) = DataS(l)
                Next
                Exit For
            End If
            If l >= Ta Then Exit For

            Ta = l

            ' x0 keeps the parameters that produced the count Ta, so after any exit x0 and Ta
            ' still describe the same tested point.
            For l = 0 To Tc
                x0(l) = DataS(l)
            Next
            ' k now indexes the last misclassified row, and l is reused as the row counter in the
            ' sums below.
            k -= 1
            For i = 0 To Tc

                For c = i To Tc
                    v = 0
                    For l = 0 To k

                        v += DataX(l, i) * DataX(l, c)

                    Next
                    DataA(i, c) = v
                    DataA(c, i) = v

                Next
                v = 0
                For l = 0 To k

                    v += DataX(l, i) * DataY2(l)

                Next

                DataB(i) = v

            Next

            ' The solved step is subtracted from x0 to give the next parameters, which the next
            ' pass tests; parameters from the final pass are never tested.
            If Not SolveAB(LL, B2, Index, DataS, Tc) Then Exit For

            For i = 0 To Tc
                DataS(i) = x0(i) - DataS(i)

            Next

        Next
        ' The reported value is the percentage of rows misclassified; for example, 3 of 60 rows
        ' gives 5.
        v3 = 100.0 * Ta / (Ucc + 1.0)

        DispValue(x0, f, fIndex, m, n, v3)
    End Sub
    ''' <summary>
    ''' Recursively picks m strictly increasing feature indices for the a slots, then n for the b
    ''' slots, and runs Threshold_Solve once every slot is filled; IsStop ends each loop level after
    ''' the current call.
    ''' </summary>
    Private Sub Threshold(ByRef Data(,) As Double, ByRef f() As String, ByRef fIndex() As Integer, ByVal f_m As Integer, ByVal f_n As Integer, ByRef m As Integer, ByRef n As Integer, ByRef i_m As Integer, ByRef i_n As Integer, ByRef LL(,) As Double, ByRef B2() As Double, ByRef Index() As Integer, ByRef x0() As Double, ByRef Rand As Random)
        Dim i, nn As Integer

        If i_m = m Then

            ' nn is the number of b slots still open, and the upper bound f.Length-nn leaves
            ' enough higher values for them.
            nn = n - i_n
            If nn = 1 Then
                For i = f_n To f.Length - nn
                    fIndex(m + i_n) = i - 1

                    Threshold_Solve(Data, f, fIndex, m, n, LL, B2, Index, x0, Rand)
                    If IsStop Then Exit For
                Next
            Else
                For i = f_n To f.Length - nn
                    fIndex(m + i_n) = i - 1

                    Threshold(Data, f, fIndex, f_m, i + 1, m, n, i_m, i_n + 1, LL, B2, Index, x0, Rand)
                    If IsStop Then Exit For
                Next
            End If

        Else
            ' f_n passes unchanged through the a recursion, so the b choices do not depend on the
            ' a choices; fIndex stores i-1, and for example f.Length=5, m=2, f_m=1 lets the first
            ' slot use indices 0..2.
            nn = m - i_m

            For i = f_m To f.Length - nn
                fIndex(i_m) = i - 1

                Threshold(Data, f, fIndex, i + 1, f_n, m, n, i_m + 1, i_n, LL, B2, Index, x0, Rand)

                If IsStop Then Exit For

            Next

        End If
    End Sub


    Private Sub DispValue(ByRef x0() As Double, ByRef f() As String, ByRef fIndex() As Integer, ByRef m As Integer, ByRef n As Integer, ByRef YError As Double)
        Dim i As Integer
        Dim S As String
        Dim S2 As String
        Dim L1 As ListViewItem

        Dim S3, S4 As String
        Dim Nm As Integer
        Dim n2 As Integer
        ' Every evaluated candidate updates the current-error label and the counter ShowNN, even
        ' when it is not listed.
        Label_Current_Error.Text = YError.ToString & "%"
        ShowNN += 1
        Label_N.Text = ShowNN.ToString

        ' A candidate at or under LimitError is buffered as a row showing its number, term count,
        ' error and expression.
        If YError <= LimitError Then
            Nm = CurrentN + 1
            L1 = New ListViewItem(Nm.ToString)
            Nm = n + m
            L1.SubItems.Add(Nm.ToString)
            L1.SubItems.Add(YError.ToString)
            L1.SubItems.Add("1")
            S = "a1=" & x0(0).ToString
            S2 = "(1+a1*" & f(fIndex(0))
            n2 = m - 1
            For i = 1 To n2
                S = S & vbCrLf & "a" & (i + 1).ToString & "=" & x0(i).ToString
                S2 = S2 & "+a" & (i + 1).ToString & "*" & f(fIndex(i))
            Next
            S2 += ")*(1"
            For i = m To m + n - 1
                S = S & vbCrLf & "b" & (i + 1 - m).ToString & "=" & x0(i).ToString
                S2 = S2 & "+b" & (i + 1 - m).ToString & "*" & f(fIndex(i))
            Next
            S2 = S2 & ")"
            L1.SubItems.Add(S2)
            ' The index is incremented before the store, and the buffer is added to the list only
            ' once it reaches 512, so rows below that stay buffered until added elsewhere.
            TObJLiseIndex += 1
            TObjList(TObJLiseIndex) = L1
            If TObJLiseIndex >= 512 Then
                ListView_obj.Items.AddRange(TObjList)
                L1.EnsureVisible()
                TObJLiseIndex = -1
            End If
            ' FsINfo grows by 1025 slots whenever CurrentN passes its end, and entry CurrentN
            ' keeps the parameter text of the listed row.
            If CurrentN > FsINfo.Length - 1 Then
                i = FsINfo.Length + 1024
                ReDim Preserve FsINfo(i)
            End If
            FsINfo(CurrentN) = S
            CurrentN += 1
            Label_PiPeiN.Text = CurrentN.ToString

        End If
        ' A strictly lower error replaces the stored best expression; MinErrorIndex takes CurrentN
        ' after any increment above, which is the 1-based number of the row just listed.
        If YError < MinError Then

            S3 = "a1=" & x0(0).ToString
            S4 = "(1+a1*" & f(fIndex(0))

            For i_m = 1 To m - 1
                S3 = S3 & vbCrLf & "a" & (i_m + 1).ToString & "=" & x0(i_m).ToString
                S4 = S4 & "+a" & (i_m + 1).ToString & "*" & f(fIndex(i_m))
            Next
            S4 = S4 & ")*(1"
            For i_m = m To m + n - 1
                S3 = S3 & vbCrLf & "b" & (i_m + 1 - m).ToString & "=" & x0(i_m).ToString
                S4 = S4 & "+b" & (i_m + 1 - m).ToString & "*" & f(fIndex(i_m))
            Next
            S4 = S4 & ")"
            bestExpress_ = S4
            bestInfo_ = S3
            bestVarN_ = n + m
            bestR2_ = ""
            MinError = YError

            Label_MinEror.Text = Label_Current_Error.Text
            MinErrorIndex = CurrentN

        End If
    End Sub

    ''' <summary>
    ''' n is the last unknown index; DataA and DataB are copied into LL and B2 so the LDL fallback
    ''' gets the system as built, and the solution is written to DataS.
    ''' </summary>
    Private Function SolveAB(ByRef LL(,) As Double, ByRef B2() As Double, ByRef Index() As Integer, ByRef x() As Double, ByRef n As Integer) As Boolean
        Dim i, j As Integer
        For i = 0 To n

            For j = i To n
                LL(i, j) = DataA(i, j)
                LL(j, i) = DataA(i, j)
            Next
            B2(i) = DataB(i)
        Next


        If Not ObjForm.Run_Function.MathSove_nlinFit(DataA, DataB, n, DataS, Index) Then


            If Not SolveCholeskyLDL(LL, B2, DataS, n) Then

                Return False
            End If
        End If


        Return True
    End Function



End Class
