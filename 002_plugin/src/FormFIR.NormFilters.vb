' Applies a chosen signal filter to the variable selected in ComboBox_dispVar and plots the source
' and the result together on DrawCurve1. Every filter sub follows the same sequence: StartDraw
' fills vLine1_.y from the variable's K1 and sizes vLine2_.y to match, a filter routine reads the
' first array and writes the second, and EndDraw rebuilds the index x axis and redraws on the UI
' thread. StartDraw sets the shared flag vIsDraw_ and EndDraw clears it, so a run started while
' another is open returns at once. The handlers at the end rerun a filter whenever one of its
' parameter controls changes.
Imports System.Text.RegularExpressions
Imports TalteVio

Partial Public Class FormFIR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filter kinds with a Byte base; members number from 0 in declaration order, so MaxFilter_E is
    ''' 0 and ConvFilter_E is 14, and reordering them changes every later value.
    ''' </summary>
    Private Enum FilterType_E As Byte
        MaxFilter_E
        MinFilter_E
        SqrtFilter_E
        SquaredFilter_E
        MeanFilter_E
        MedianFilter_E
        MeanSquaredFilter_E
        LimitAmp_E
        CutAmp_E
        NLMSFilter_E
        EKFFilter_E
        SavitzkyGolayFilter_E
        WhittakerFilter_E
        RadialFunFilter_E
        ConvFilter_E    '卷积 
    End Enum


    ''' <summary>
    ''' Returns True only when the source and output arrays are ready for a filter call; on False
    ''' nothing has changed, and vIsDraw_ stays clear.
    ''' </summary>
    Private Function StartDraw() As Boolean
        Dim index As Integer
        ' Or evaluates all three tests, and any one of them blocks the run; vIsDraw_ stops a
        ' second run from starting before EndDraw has finished the first.
        If vLoad_ Or vIsDraw_ Or ComboBox_dispVar.SelectedItem Is Nothing Then
            Return False
        End If


        index = vMain.GetMathIndex(ComboBox_dispVar.SelectedItem)

        ' A name that vMain cannot resolve gives -1, and the run is skipped without touching
        ' either curve.
        If index = -1 Then
            Return False
        End If

        ' Set before the arrays change, so EndDraw must follow every True return or later runs
        ' stay blocked.
        vIsDraw_ = True
        ' The length of this array sets the element count for every filter call below.
        vLine1_.y = CopyArry2DTo1D(vMain.Math1(index).K1)

        ' The output gets the same length as the input; ReDim without Preserve zeroes any earlier
        ' result.
        ReDim vLine2_.y(vLine1_.y.Length - 1)

        StartDraw = True
    End Function

    Private Sub EndDraw()
        ' Binds the source and filtered curves as the chart's two lines only when the chart does
        ' not already hold exactly two.
        If DrawCurve1.Lines.Count <> 2 Then
            ReDim DrawCurve1.Lines(1)
            DrawCurve1.Lines(0) = vLine1_
            DrawCurve1.Lines(1) = vLine2_
        End If

        Dim n As Integer = vLine1_.y.Length - 1

        ' The x values are sample indices; with 5 samples x becomes 0,1,2,3,4, and a later
        ' 5-sample run whose x(4) is already 4 skips the rebuild.
        If vLine1_.x.Length <> vLine1_.y.Length OrElse vLine1_.x(n) <> n Then

            ReDim vLine1_.x(n), vLine2_.x(n)

            For i = 0 To n
                vLine1_.x(i) = i
                vLine2_.x(i) = i
            Next
        End If

        ' The Boolean argument is not read inside the lambda; it only fits Action(Of Boolean).
        Dim act As Action(Of Boolean) = Sub(t As Boolean)

                                            If DrawCurve1.Lines(0) IsNot Nothing Then

                                                DrawCurve1.Initialization()
                                                DrawCurve1.GetBitSize()
                                                DrawCurve1.DrawAxis()
                                                DrawCurve1.DrawLine()
                                                DrawCurve1.UpData()
                                            End If

                                        End Sub
        ' Invoke blocks until drawing ends, so vIsDraw_ is cleared only after the chart has been
        ' redrawn, whichever thread called.
        If Me.InvokeRequired Then
            Me.Invoke(act, True)
        Else
            act(True)
        End If

        vIsDraw_ = False

    End Sub


    ''' <summary>
    ''' Each simple filter passes the first elements of the input and output arrays with their
    ''' length; Convert.ToInt32 rounds a Decimal to the nearest even integer, so 2.5 gives 2.
    ''' </summary>
    Private Sub MaxFilter()
        If StartDraw() = False Then Exit Sub


        filterByMaxFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length,
                Convert.ToInt32(NumericUpDown_maxFilterNum.Value))

        EndDraw()
    End Sub

    Private Sub MinFilter()
        If StartDraw() = False Then Exit Sub


        filterByMinFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, Convert.ToInt32(NumericUpDown_filterMin.Value))

        EndDraw()
    End Sub

    Private Sub SquaredMeanFilter()
        If StartDraw() = False Then Exit Sub


        filterByMeanSquaredFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, Convert.ToInt32(NumericUpDown_SquaredMeanNum.Value))

        EndDraw()
    End Sub

    Private Sub MedianFilter()
        If StartDraw() = False Then Exit Sub


        filterByMedianFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, Convert.ToInt32(NumericUpDown_MedianNum.Value))

        EndDraw()
    End Sub

    Private Sub MeanFilter()
        If StartDraw() = False Then Exit Sub


        filterByMeanFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, Convert.ToInt32(NumericUpDown_meanNum.Value))

        EndDraw()
    End Sub

    Private Sub SqrtFilter()
        If StartDraw() = False Then Exit Sub


        filterBySqrtFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, Convert.ToInt32(NumericUpDown_SqrtNum.Value))

        EndDraw()
    End Sub

    Private Sub SquaredFilter()
        If StartDraw() = False Then Exit Sub


        filterBySquaredFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, Convert.ToInt32(NumericUpDown_SquaredNum.Value))
        EndDraw()
    End Sub

    Private Sub LimitAmpFilter()
        ' Repeats StartDraw's guard so that busy or unselected states skip text parsing as well.
        If vLoad_ Or vIsDraw_ Or ComboBox_dispVar.SelectedItem Is Nothing Then Exit Sub

        Dim amp As Double
        '处理读取信号
        If Double.TryParse(TextBox_limitAmp_amp.Text, amp) Then
            ' Text that does not parse leaves the previous result on the chart.
            If StartDraw() = False Then Exit Sub


            filterByLimitAmpFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, amp)
            EndDraw()
        End If
    End Sub

    Private Sub CutAmpFilter()
        If vLoad_ Or vIsDraw_ Or ComboBox_dispVar.SelectedItem Is Nothing Then Exit Sub

        Dim amp As Double
        Dim refZero As Double

        '处理读取信号
        If Double.TryParse(TextBox_CutAmp_Amp.Text, amp) AndAlso Double.TryParse(TextBox_RefZero.Text, refZero) Then
            ' Both the amplitude and the reference zero must parse before anything is drawn.
            If StartDraw() = False Then Exit Sub


            filterByHardLimitFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, amp, refZero)

            EndDraw()
        End If
    End Sub

    Private Sub NLMSFilter()
        If vLoad_ Or vIsDraw_ Or ComboBox_dispVar.SelectedItem Is Nothing Then Exit Sub

        Dim mu As Double
        '处理读取信号
        If Double.TryParse(TextBox_NLMS_mu.Text, mu) Then
            If StartDraw() = False Then Exit Sub
            ' The NumericUpDown values go through as their Decimal Value rather than through
            ' Convert.ToInt32 as in the simple filters.
            filterByNLSM(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, NumericUpDown_NLMSFilter_WSize.Value, NumericUpDown_NLMSFilter_Iter.Value, mu, NumericUpDown_NLMS_SplitNum.Value)

            EndDraw()
        End If
    End Sub

    Private Sub EKFFilter()
        If vLoad_ Or vIsDraw_ Or ComboBox_dispVar.SelectedItem Is Nothing Then Exit Sub


        Dim a, b, h, r, q As Double
        '处理读取信号
        If Double.TryParse(TextBox_EKF_a.Text, a) AndAlso Double.TryParse(TextBox_EKF_b.Text, b) AndAlso Double.TryParse(TextBox_EKF_h.Text, h) AndAlso Double.TryParse(TextBox_EKF_r.Text, r) AndAlso Double.TryParse(TextBox_EKF_q.Text, q) Then
            ' All five EKF parameters must parse; the first one that fails ends the AndAlso chain.
            If StartDraw() = False Then Exit Sub

            ' q is passed ahead of r, the reverse of the order in which the text boxes are parsed.
            filterByEKF(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, a, b, h, q, r)

            EndDraw()
        End If
    End Sub


    Private Sub WhittakerFilter()
        If vLoad_ Or vIsDraw_ Or ComboBox_dispVar.SelectedItem Is Nothing Then Exit Sub


        Dim r As Double
        '处理读取信号
        If Double.TryParse(TextBox_Whittaker_r.Text, r) Then
            If StartDraw() = False Then Exit Sub
            ' Argument order differs from the filterBy routines: input, count, r, then output.
            data_SmoothWhittaker1D(vLine1_.y(0), vLine2_.y.Length, r, vLine2_.y(0))

            EndDraw()
        End If
    End Sub

    Private Sub RadialFunFilter()
        If vLoad_ Or vIsDraw_ Or ComboBox_dispVar.SelectedItem Is Nothing Then Exit Sub


        Dim a As Double

        '处理读取信号
        If Double.TryParse(TextBox_RadialFun_a.Text, a) Then
            If StartDraw() = False Then Exit Sub
            ' The routine type is the list position plus one, so the first item gives 1 and no
            ' selection (-1) gives 0.
            filterByRadialFun(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, NumericUpDown_RadialFun_halfWSize.Value, a, CByte(ComboBox_RadialFun_type.SelectedIndex + 1))
            EndDraw()
        End If
    End Sub

    Private Sub ConvFilter()
        If vLoad_ Or vIsDraw_ Or ComboBox_dispVar.SelectedItem Is Nothing Then Exit Sub

        Dim strList As String
        Dim reg As Regex
        Dim index As Integer
        ' Line feeds, carriage returns and spaces all become commas, so any mix of them separates
        ' coefficients.
        strList = RichTextBox_Conv.Text.Replace(vbLf, ",").Replace(" ", ",").Replace(vbCr, ",")

        reg = New Regex(",+")

        ' Collapses runs of commas; " 1 2\r\n3 " becomes ",1,2,,,3," and then ",1,2,3,".
        strList = reg.Replace(strList, ",")

        ' After the trailing and leading commas are removed, ",1,2,3," becomes "1,2,3".
        If strList.EndsWith(",") Then       '以“,”结尾
            strList = Microsoft.VisualBasic.Mid(strList, 1, strList.Length - 1)
        End If

        If strList.StartsWith(",") Then
            If strList.Length = 1 Then      '开头就是分隔符
                Exit Sub
            End If
            strList = Microsoft.VisualBasic.Mid(strList, 2, strList.Length - 1)     '开头是分隔符
        End If

        ' Empty text splits to one empty token and is handled by the single-token path.
        Dim strings As String() = strList.Split(","c)
        Dim temp As Double()

        ' A lone token shorter than 100 characters is first tried as a variable name, whose K1
        ' then serves as the kernel.
        If strings.Length = 1 AndAlso strList.Length < 100 Then
            index = vMain.GetMathIndex(strList)

            If index <> -1 Then
                If StartDraw() = False Then Exit Sub
                ' K1.Length counts every element of the 2-D array, so a 3 by 2 K1 gives six
                ' coefficients starting at K1(0,0).
                filterByConvFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, vMain.Math1(index).K1(0, 0), vMain.Math1(index).K1.Length)
                EndDraw()
                Exit Sub
            End If
        End If

        ' A lone token that names no variable is rejected, so typing "1" shows the message until a
        ' second coefficient follows.
        If strings.Length = 1 Then
            MessageBox.Show("卷积系数有误")
            Exit Sub
        End If

        ReDim temp(0)
        ReDim temp(strings.Length - 1)
        ' Any token that is not a number stops the run before StartDraw, so the previous curve
        ' stays on the chart.
        For i = 0 To strings.Length - 1
            If Double.TryParse(strings(i), temp(i)) = False Then
                MessageBox.Show("卷积系数有误")
                Exit Sub
            End If
        Next

        If StartDraw() = False Then Exit Sub
        ' The coefficients are handed over as the first element of temp and its length.
        filterByConvFilter(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, temp(0), temp.Length)
        EndDraw()

    End Sub


    Private Sub SavitzkyGolayFilter()
        If vLoad_ Or vIsDraw_ Or ComboBox_dispVar.SelectedItem Is Nothing Then Exit Sub


        Dim filterA As Double
        '处理读取信号
        If Double.TryParse(TextBox_SGFilter_a.Text, filterA) Then
            If StartDraw() = False Then Exit Sub
            filterBySavitzkyGolay(vLine1_.y(0), vLine2_.y(0), vLine2_.y.Length, filterA, NumericUpDown_SGFilter_n.Value, NumericUpDown_SGFilter_m.Value)

            EndDraw()
        End If
    End Sub

    '***************************************************************************************
    Private Sub NumericUpDown_filterMin_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_filterMin.ValueChanged
        ' Each handler reruns its filter on every change, so the plot follows the controls;
        ' changes made while vIsDraw_ is set are dropped.
        MinFilter()
    End Sub

    Private Sub NumericUpDown_SquaredMean_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_SquaredMeanNum.ValueChanged
        SquaredMeanFilter()
    End Sub

    Private Sub NumericUpDown_MedianNum_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_MedianNum.ValueChanged
        MedianFilter()
    End Sub

    Private Sub NumericUpDown_meanNum_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_meanNum.ValueChanged
        MeanFilter()
    End Sub

    Private Sub NumericUpDown1_ValueChanged_1(sender As Object, e As EventArgs) Handles NumericUpDown_SqrtNum.ValueChanged
        SqrtFilter()
    End Sub

    Private Sub NumericUpDown_SquaredNum_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_SquaredNum.ValueChanged
        SquaredFilter()
    End Sub

    Private Sub TextBox_limitAmp_amp_TextChanged(sender As Object, e As EventArgs) Handles TextBox_limitAmp_amp.TextChanged
        LimitAmpFilter()
    End Sub

    Private Sub TextBox_CutAmp_Amp_TextChanged(sender As Object, e As EventArgs) Handles TextBox_CutAmp_Amp.TextChanged
        CutAmpFilter()
    End Sub

    Private Sub TextBox_RefZero_TextChanged(sender As Object, e As EventArgs) Handles TextBox_RefZero.TextChanged
        ' The reference zero feeds the same filter as the amplitude, so either text box triggers a
        ' rerun.
        CutAmpFilter()
    End Sub

    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs) Handles TextBox_window_a3.TextChanged, TextBox_window_a2.TextChanged, TextBox_window_a1.TextChanged, TextBox_window_a4.TextChanged, TextBox_window_a6.TextChanged, TextBox_window_a5.TextChanged, TextBox_window_a8.TextChanged, TextBox_window_a7.TextChanged
        ' All eight window text boxes rerun the NLMS filter.
        NLMSFilter()
    End Sub

    Private Sub NumericUpDown_NLMSFilter_WSize_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_NLMSFilter_WSize.ValueChanged
        NLMSFilter()
    End Sub

    Private Sub NumericUpDown_NLMSFilter_Iter_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_NLMSFilter_Iter.ValueChanged
        NLMSFilter()
    End Sub

    Private Sub NumericUpDown_NLMS_SplitNum_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_NLMS_SplitNum.ValueChanged
        NLMSFilter()
    End Sub

    Private Sub TextBox_NLMS_mu_TextChanged(sender As Object, e As EventArgs) Handles TextBox_NLMS_mu.TextChanged
        NLMSFilter()
    End Sub

    Private Sub TextBox_EKF_a_TextChanged(sender As Object, e As EventArgs) Handles TextBox_EKF_a.TextChanged
        EKFFilter()
    End Sub

    Private Sub TextBox_EKF_b_TextChanged(sender As Object, e As EventArgs) Handles TextBox_EKF_b.TextChanged
        EKFFilter()
    End Sub

    Private Sub TextBox_EKF_h_TextChanged(sender As Object, e As EventArgs) Handles TextBox_EKF_h.TextChanged
        EKFFilter()
    End Sub

    Private Sub TextBox_EKF_q_TextChanged(sender As Object, e As EventArgs) Handles TextBox_EKF_q.TextChanged
        EKFFilter()
    End Sub

    Private Sub TextBox_EKF_r_TextChanged(sender As Object, e As EventArgs) Handles TextBox_EKF_r.TextChanged
        EKFFilter()
    End Sub

    Private Sub TextBox_SGFilter_a_TextChanged(sender As Object, e As EventArgs) Handles TextBox_SGFilter_a.TextChanged
        SavitzkyGolayFilter()
    End Sub

    Private Sub NumericUpDown_SGFilter_m_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_SGFilter_m.ValueChanged
        SavitzkyGolayFilter()
    End Sub

    Private Sub NumericUpDown_SGFilter_n_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_SGFilter_n.ValueChanged
        SavitzkyGolayFilter()
    End Sub

    Private Sub TextBox_Whittaker_r_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Whittaker_r.TextChanged
        WhittakerFilter()
    End Sub

    Private Sub NumericUpDown_RadialFun_halfWSize_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_RadialFun_halfWSize.ValueChanged
        RadialFunFilter()
    End Sub

    Private Sub TextBox_RadialFun_a_TextChanged(sender As Object, e As EventArgs) Handles TextBox_RadialFun_a.TextChanged
        RadialFunFilter()
    End Sub

    Private Sub ComboBox_RadialFun_type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_RadialFun_type.SelectedIndexChanged
        RadialFunFilter()
    End Sub

    Private Sub RichTextBox_Conv_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox_Conv.TextChanged
        ' Every keystroke reparses the whole coefficient list, so partial input can show the error
        ' message.
        ConvFilter()
    End Sub
End Class
