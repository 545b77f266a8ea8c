' Prepares data for a regression-significance search, then drives that search over a range of
' variable counts. Run copies the columns of Px into the work matrix XY, with names in V: through
' SetFun for fit types 0 and 4, or column by column otherwise. It then either hands everything to
' callOtherCall, or sizes the shared Data arrays and calls Threshold, or FunCall1, Run_Call and
' Run_Call2, for each count until IsStop is set. OnesFun rescales one matrix column in place and
' rewrites the matching expression text so the formula still describes the new values.
Imports MathSwordDraw.MathV2

Partial Public Class FormFun
    Inherits System.Windows.Forms.Form

#Region "参数设置"

#End Region

#Region "回归显著性"
    Private Sub Run()

        Dim ii As Integer
        Dim XY(0, 0) As Double, X0(0, 0) As Double, Y0(0) As Double, Max_X As Double
        Dim V(0) As String
        Dim k(0) As Integer, kType(0) As Integer

        Dim Pxx As Matrix
        Dim iType As Integer '选择模式
        Dim nVar As Integer
        Dim nCol As Integer
        Dim iMin As Integer

        ' Only fit types 0 and 4 use the mapping settings. Modes 1 and 2 need both mapping bounds
        ' to parse, and modes 3 and 4 also need both reference bounds. Any failure ends Run before
        ' data is touched.
        If ComboBox_FitType.SelectedIndex = 0 Or ComboBox_FitType.SelectedIndex = 4 Then
            iType = ComboBox_ReDo_X.SelectedIndex
            Select Case iType '参数设置/映射
                Case 1, 2
                    If Not Double.TryParse(ComboBox_MaxX.Text, Max_X) Then
                        MessageBox.Show("【参数设置/映射最大值】有误")
                        Exit Sub
                    End If
                    If Not Double.TryParse(ComboBox_MinX.Text, Max_X) Then
                        MessageBox.Show("【参数设置/映射最小值】有误")
                        Exit Sub
                    End If
                Case 3, 4
                    If Not Double.TryParse(ComboBox_MaxX.Text, Max_X) Then
                        MessageBox.Show("【参数设置/映射最大值】有误")
                        Exit Sub
                    End If
                    If Not Double.TryParse(ComboBox_MinX.Text, Max_X) Then
                        MessageBox.Show("【参数设置/映射最小值】有误")
                        Exit Sub
                    End If
                    If Not Double.TryParse(ComboBox_Max_X.Text, Max_X) Then
                        MessageBox.Show("【参数设置/参照最大值】有误")
                        Exit Sub
                    End If
                    If Not Double.TryParse(ComboBox_Min_X.Text, Max_X) Then
                        MessageBox.Show("【参数设置/参照最小值】有误")
                        Exit Sub
                    End If
            End Select
        End If

        ' Column count of Px, since K1 is m rows by columns. With 10 rows, 3 columns and nVar 4,
        ' ii is 3 and iType is 11, so XY is 10 by 12 and V, k and kType get 13 slots each.
        ii = Px.K1.Length \ Px.m
        If ComboBox_FitType.SelectedIndex = 0 Or ComboBox_FitType.SelectedIndex = 4 Then
            nVar = GetFunVar()
        Else
            nVar = 1
        End If
        iType = ii * nVar - 1

        ReDim XY(Px.m - 1, iType) 'X和Y的数据
        ReDim V(0 To iType + 1)
        ReDim k(0 To iType + 1)
        ReDim kType(0 To iType + 1)

        ' From here ii is the last source column index.
        ii -= 1

        If ComboBox_FitType.SelectedIndex = 0 Or ComboBox_FitType.SelectedIndex = 4 Then
            If ComboBox_ReDo_X.SelectedIndex <> 0 Then
                ' With a mapping mode set, SetFun works on a copy of Px, so Px itself keeps its
                ' raw values.
                Pxx = New Matrix
                Pxx.m = Px.m
                nCol = Px.K1.Length \ Px.m - 1
                ReDim Pxx.K1(Px.m - 1, nCol)
                For i = 0 To Pxx.m - 1
                    For j = 0 To nCol
                        Pxx.K1(i, j) = Px.K1(i, j)
                    Next
                Next
                SetFun(Pxx, XY, V, Px.m - 1, ii)
            Else
                SetFun(Px, XY, V, Px.m - 1, ii)
            End If
        Else   '直接
            ' Without expansion, each source column is copied unchanged and named x1, x2 and so
            ' on.
            For j = 0 To ii
                V(j) = "x" & (1 + j).ToString
                For i = 0 To Px.m - 1
                    XY(i, j) = Px.K1(i, j)
                Next
            Next
        End If

        If CheckBox_IsFormula.Checked Then

            callOtherCall(NumericUpDown_Down.Value, NumericUpDown_UP.Value, 16, LimitError, LimitR2, V, XY, Py.K1)
            Exit Sub
        End If

        ' ii is reused as the last index for the upper count when sizing the working arrays.
        ii = NumericUpDown_UP.Value - 1

        '-------------------------------------------------------
        ReDim DataX(Px.m - 1, ii)
        ReDim DataY(Px.m - 1)
        ReDim DataY2(Px.m - 1)

        ReDim DataA(ii, ii)
        ReDim DataB(ii)
        ReDim DataS(ii)

        ReDim X0(ii, ii)
        ReDim Y0(ii)

        ' Column 0 of DataX is a constant 1 for the intercept term, and DataY takes the first
        ' column of Py.
        For i = 0 To Px.m - 1
            DataX(i, 0) = 1
            DataY(i) = Py.K1(i, 0)
        Next i
        ' k(0) holds the number of candidate columns.
        k(0) = iType + 1
        '-------------------------------------------------------

        '选择
        If NumericUpDown_UP.Value > NumericUpDown_Down.Value Then
            ' The two counts may be entered either way round. ii becomes the larger minus one and
            ' iMin the smaller, and ii is then capped at iType + 1.
            ii = NumericUpDown_UP.Value - 1
            iMin = NumericUpDown_Down.Value
        Else
            ii = NumericUpDown_Down.Value - 1
            iMin = NumericUpDown_UP.Value
        End If
        If ii > iType + 1 Then ii = iType + 1

        If ComboBox_FitType.SelectedIndex = 4 Then '枚举法
            Dim Rnd As Random = New Random(Environment.TickCount)
            Dim SutIndex(0) As Double
            ReDim SutIndex(Me.DataS.Length - 1)

            ii += 1
            LimitError *= 100

            ' Each count j is split into every pair i and j - i with both parts at least 1; for
            ' example, j = 4 gives 1+3, 2+2 and 3+1. Threshold runs for each pair, and IsStop ends
            ' Run.
            For j = iMin To ii
                Label_Var.Text = j.ToString

                For i = 1 To j - 1
                    Threshold(XY, V, k, 1, 1, i, j - i, 0, 0, X0, Y0, kType, SutIndex, Rnd)
                    If IsStop Then Exit Sub
                Next

            Next
            Exit Sub
        End If

        ' Here j is zero-based, so the label shows j + 1. A single-column Px gets FunCall1 first,
        ' then Run_Call, then Run_Call2 for each split i and j + 1 - i.
        For j = iMin - 1 To ii
            Label_Var.Text = (j + 1).ToString

            If Px.K1.Length = Px.m Then FunCall1(j, kType, X0, Y0)
            Run_Call(XY, V, k, kType, 0, j, j, X0, Y0)
            If IsStop Then Exit For
            For i = 1 To j
                Run_Call2(XY, V, k, kType, i, j + 1 - i, j, 0, 0, 1, i + 0, j + 1 - i, X0, Y0)
                If IsStop Then Exit Sub
            Next

        Next
    End Sub

    ''' <summary>
    ''' Maps into Min1 to Max1. Types 1 and 2 take the source range from the column's own extremes;
    ''' types 3 and 4 take it from Max2 and Min2, so values outside that range land outside the
    ''' target. pMat and xn change in place.
    ''' </summary>
    Private Function OnesFun(ByRef pMat As Matrix, ByRef j As Integer, ByRef Type_ As Integer, ByRef Max1 As Double, ByRef Min1 As Double, ByRef Max2 As Double, ByRef Min2 As Double, ByRef xn As String) As Boolean

        ' A zero-width target range, or a constant source range below, leaves the column and xn
        ' untouched and returns False.
        If Max1 = Min1 Then Return False

        Dim r1, Max, Min As Double

        If Type_ < 3 Then
            Max = pMat.K1(0, j)
            Min = Max
            For i = 1 To pMat.m - 1
                If Max < pMat.K1(i, j) Then
                    Max = pMat.K1(i, j)
                ElseIf Min > pMat.K1(i, j) Then
                    Min = pMat.K1(i, j)
                End If
            Next
        Else
            Max = Max2
            Min = Min2
        End If
        If Min = Max Then Return False

        Select Case Type_
            Case 1, 3
                ' Linear map. With column min 2, max 6 and target 0 to 1, r1 is 0.25, the value 4
                ' becomes 0.5, and xn "x" becomes "0.25*(x-2)".
                r1 = (Max1 - Min1) / (Max - Min)

                For i = 0 To pMat.m - 1
                    pMat.K1(i, j) = (pMat.K1(i, j) - Min) * r1 + Min1
                Next
                If Min > 0 Then
                    xn = "(" + xn + "-" + Min.ToString + ")"
                ElseIf Min < 0 Then
                    xn = "(" + xn + "+" + (-Min).ToString + ")"
                End If
                xn = r1.ToString + "*" + xn
                If Min1 > 0 Then
                    xn = xn + "+" + Min1.ToString
                ElseIf Min1 < 0 Then
                    xn = xn + Min1.ToString
                End If

            Case 2, 4
                ' Quadratic map from the minimum. With the same numbers, r1 is 1/16, the value 4
                ' becomes 0.25, and 6 becomes 1.
                r1 = (Max1 - Min1) / ((Max - Min) ^ 2)
                For i = 0 To pMat.m - 1
                    pMat.K1(i, j) = (pMat.K1(i, j) - Min) ^ 2 * r1 + Min1
                Next

                If Min > 0 Then
                    xn = "(" + xn + "-" + Min.ToString + ")"
                ElseIf Min < 0 Then
                    xn = "(" + xn + "+" + (-Min).ToString + ")"
                End If

                xn = r1.ToString + "*" + xn + "^2"
                If Min1 > 0 Then
                    xn = xn + "+" + Min1.ToString
                ElseIf Min1 < 0 Then
                    xn = xn + Min1.ToString
                End If
        End Select

        ' The parentheses let the term act as one factor in a larger formula. A Type_ outside 1 to
        ' 4 also reaches this line, with only the parentheses added, and returns True.
        xn = "(" + xn + ")"

        Return True
    End Function

#End Region

End Class
