' Sets up the filter form when it loads and wires the FIR, IIR and window-parameter controls to
' the vFIR_ helper. On Load, the form sizes and hides Panel1, copies the ComboBox_Method items
' into ComboBox_Filter2, configures the plot and both line pens, fills the variable combos from
' vMain.Math1 and passes the starting frequencies to vFIR_. It then calls InitMapParam and
' InitPage. InitPage has to run after ComboBox_Filter2 is filled, because it builds mapFilter_
' from that combo's item texts. Changing the filter type either redraws the window or silently
' recomputes the IIR result, and SetDisp reads window parameters from mapWinParam_ overrides
' before asking vFIR_.
Imports TalteVio
Imports ModuleFun2
Imports GuiControl

Partial Public Class FormFIR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds both lookups with Dictionary.Add, which throws on a duplicate key, so this runs once
    ''' per form instance (only at the end of Load).
    ''' </summary>
    Private Sub InitPage()
        Me.mapFilter2_.Add(FilterType_E.MaxFilter_E, Me.TabPage_MaxFilter)
        Me.mapFilter2_.Add(FilterType_E.MinFilter_E, Me.TabPage_MinFilter)
        Me.mapFilter2_.Add(FilterType_E.MeanFilter_E, Me.TabPage_MeanFilter)
        Me.mapFilter2_.Add(FilterType_E.MedianFilter_E, Me.TabPage_Median)
        Me.mapFilter2_.Add(FilterType_E.MeanSquaredFilter_E, Me.TabPage_SquaredMean)
        Me.mapFilter2_.Add(FilterType_E.SquaredFilter_E, Me.TabPage_SquaredFilter)
        Me.mapFilter2_.Add(FilterType_E.SqrtFilter_E, Me.TabPage_SqrtFilter)
        Me.mapFilter2_.Add(FilterType_E.LimitAmp_E, Me.TabPage_limitAmp)
        Me.mapFilter2_.Add(FilterType_E.CutAmp_E, Me.TabPage_CutAmp)
        Me.mapFilter2_.Add(FilterType_E.NLMSFilter_E, Me.TabPage_NLMS)
        Me.mapFilter2_.Add(FilterType_E.EKFFilter_E, Me.TabPage_EKF)
        Me.mapFilter2_.Add(FilterType_E.SavitzkyGolayFilter_E, Me.TabPage_SavitzkyGolayFilter)
        Me.mapFilter2_.Add(FilterType_E.WhittakerFilter_E, Me.TabPage_WhittakerFilter)
        Me.mapFilter2_.Add(FilterType_E.RadialFunFilter_E, Me.TabPage_RadialFun)
        Me.mapFilter2_.Add(FilterType_E.ConvFilter_E, Me.TabPage_ConvFilter)

        ' Maps each combo index to a filter type by its displayed text; for example, if item 0
        ' reads "NLMS", then mapFilter_(0) is NLMSFilter_E. Items whose text matches none of these
        ' get no entry, so lookups by index must allow for a missing key.
        Dim val_ As Integer = Me.ComboBox_Filter2.Items.Count - 1
        For i1_ As Integer = 0 To val_
            Dim str1_ As String = CType(Me.ComboBox_Filter2.Items.Item(i1_), String)
            If str1_ = "开方滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.SqrtFilter_E)
            ElseIf str1_ = "平方滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.SquaredFilter_E)
            ElseIf str1_ = "最大值滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.MaxFilter_E)
            ElseIf str1_ = "最小值滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.MinFilter_E)
            ElseIf str1_ = "均值滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.MeanFilter_E)
            ElseIf str1_ = "中值滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.MedianFilter_E)
            ElseIf str1_ = "平方均值滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.MeanSquaredFilter_E)
            ElseIf str1_ = "限幅值滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.LimitAmp_E)
            ElseIf str1_ = "幅值截断滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.CutAmp_E)
            ElseIf str1_ = "NLMS" Then
                Me.mapFilter_.Add(i1_, FilterType_E.NLMSFilter_E)
            ElseIf str1_ = "卡尔曼滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.EKFFilter_E)
            ElseIf str1_ = "SG滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.SavitzkyGolayFilter_E)
            ElseIf str1_ = "Whittaker滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.WhittakerFilter_E)
            ElseIf str1_ = "径向基函数滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.RadialFunFilter_E)
            ElseIf str1_ = "卷积滤波" Then
                Me.mapFilter_.Add(i1_, FilterType_E.ConvFilter_E)
            End If
        Next

        ' The tab pages are detached here but stay reachable through mapFilter2_, so a page can be
        ' added back by filter type later.
        Me.TabControl_NormFilter.TabPages.Clear()
        ' Stretches the tab control from its top down to Panel1's bottom edge, and the
        ' top-and-bottom anchor keeps it stretching when Panel1 is resized.
        Me.TabControl_NormFilter.Height = Me.Panel1.Height - Me.TabControl_NormFilter.Top
        Me.TabControl_NormFilter.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom

        ' Fills the combo with the texts "1" to "19"; index 0 selects "1".
        For i1_ As Integer = 1 To 19
            Me.ComboBox_RadialFun_type.Items.Add(i1_.ToString)
        Next
        Me.ComboBox_RadialFun_type.SelectedIndex = 0
    End Sub

    Private Sub FormFIR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Panel1.Top = 0
        Me.Panel1.Left = 0
        ' Makes Panel1 exactly as tall as the plot's bottom edge, which InitPage later uses to
        ' size the tab control.
        Me.Panel1.Height = Me.DrawCurve1.Height + Me.DrawCurve1.Top
        Me.Panel1.Hide()

        ' Must happen before InitPage, which reads these copied items to build mapFilter_.
        For Each obj_ As Object In Me.ComboBox_Method.Items
            Me.ComboBox_Filter2.Items.Add(obj_)
        Next

        Me.DrawCurve1.IsShowLabel = True
        Me.DrawCurve1.Title = "滤波效果"
        Me.DrawCurve1.Axis_X_Text = "序号"
        Me.DrawCurve1.Axis_Y_Left_Text = "幅值"
        Me.DrawCurve1.DrawCurve_SizeChanged()

        Me.vLine1_.Pen = New Pen(Brushes.Black, 2.0!)
        Me.vLine2_.Pen = New Pen(Brushes.Red, 2.0!)

        Me.vLine1_.Name = "原始序列"
        Me.vLine2_.Name = "滤波系列"

        ' Gives vFIR_ a back-reference to this form.
        Me.vFIR_.vForm = Me

        ' Changing SelectedIndex from -1 raises SelectedIndexChanged during Load, so
        ' vFIR_.SetFilterType and possibly UpdateWindow or IIRFun already run here, before the
        ' frequencies below are set.
        Me.ComboBox_FilterType.SelectedIndex = 0
        Me.ComboBox_WindowType.SelectedIndex = Me.ComboBox_WindowType.Items.Count - 1

        ' Each matrix name goes into all four combos in the same order, so the same index means
        ' the same variable in each of them.
        For Each m_ As Matrix In vMain.Math1
            Me.ComboBox_Var.Items.Add(m_.Name)
            Me.ComboBox_src.Items.Add(m_.Name)
            Me.ComboBox_dst.Items.Add(m_.Name)

            Me.ComboBox_dispVar.Items.Add(m_.Name)
        Next

        ' Selects the last variable; with an empty Math1 the index is -1, which leaves nothing
        ' selected.
        Me.ComboBox_Var.SelectedIndex = Me.ComboBox_Var.Items.Count - 1

        ' Uses ComboBox_Var's count, which equals ComboBox_dispVar's because both were filled by
        ' the same loop.
        Me.ComboBox_dispVar.SelectedIndex = Me.ComboBox_Var.Items.Count - 1
        ' With two or more variables, source and destination default to different entries; for
        ' example, with 3 matrices src is index 1 and dst is index 2.
        If Me.ComboBox_src.Items.Count > 1 Then
            Me.ComboBox_src.SelectedIndex = Me.ComboBox_src.Items.Count - 2
        Else
            Me.ComboBox_src.SelectedIndex = Me.ComboBox_src.Items.Count - 1
        End If
        Me.ComboBox_dst.SelectedIndex = Me.ComboBox_dst.Items.Count - 1

        Me.vFIR_.SetSamplingFrequency(Me.NumericUpDown_SampleF.Value)
        Me.vFIR_.SetLimitFrequency(Me.NumericUpDown_LimitF.Value)

        Me.vFIR_.SetHighLimitFrequency(Me.NumericUpDown_LimitHigh.Value)
        Me.vFIR_.SetLowLimitFrequency(Me.NumericUpDown_LimitLow.Value)

        Me.InitMapParam()

        Me.CheckBox_norm.Checked = True
        Me.vVar_ = Me.ComboBox_Var.SelectedItem
        Me.ComboBox_LineType.SelectedIndex = 0

        Me.ComboBox_Method.SelectedIndex = 0
        Me.ComboBox_IIRFun.SelectedIndex = 0

        ' Half the filter length, rounded down: a length of 11 gives 5.0. The Decimal value is
        ' converted with CDbl before the division.
        Me.vPlotDist_ = CDbl(Me.NumericUpDown_FilterNum.Value - 1) / 2
        Me.TextBox_PlotInter.Text = vPlotDist_.ToString()

        Me.InitPage()
        ' Cleared only after every control above has been initialised.
        Me.vLoad_ = False
        Me.vOder_ = 3
    End Sub


#Region "关于窗函数滤波"

    ''' <summary>
    ''' Both window types share the same dictionary instance, so changing an entry for one changes
    ''' it for the other. Ids 1 to 8 override what vFIR_.GetWindowParam would supply.
    ''' </summary>
    Private Sub InitMapParam()
        Dim dict_ As New Dictionary(Of Integer, String)
        dict_.Add(1, "0.36")
        dict_.Add(2, "0.14")
        dict_.Add(3, "0.2")
        dict_.Add(4, "0.1")
        dict_.Add(5, "0.08")
        dict_.Add(6, "0.06")
        dict_.Add(7, "0.02")
        dict_.Add(8, "0.04")
        Me.mapWinParam_.Add(FirWindowFunType_E.Hanning_E, dict_)
        Me.mapWinParam_.Add(FirWindowFunType_E.Nuttall_E, dict_)
    End Sub

    Private Sub ComboBox_FilterType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_FilterType.SelectedIndexChanged
        ' Passes the raw index as the filter type, so the combo's item order must match
        ' FirFilterType_E.
        Me.vFIR_.SetFilterType(Me.ComboBox_FilterType.SelectedIndex)
        ' Low-pass and high-pass use the single cutoff box, while band-pass and band-stop use the
        ' low and high boxes instead.
        Select Case Me.ComboBox_FilterType.SelectedIndex
            Case FirFilterType_E.LowPass_E
                Me.NumericUpDown_LimitHigh.Enabled = False
                Me.NumericUpDown_LimitLow.Enabled = False

                Me.NumericUpDown_LimitF.Enabled = True
            Case FirFilterType_E.HighPass_E
                Me.NumericUpDown_LimitHigh.Enabled = False
                Me.NumericUpDown_LimitLow.Enabled = False
                Me.NumericUpDown_LimitF.Enabled = True
            Case FirFilterType_E.BandPass_E
                Me.NumericUpDown_LimitHigh.Enabled = True
                Me.NumericUpDown_LimitLow.Enabled = True
                Me.NumericUpDown_LimitF.Enabled = False
            Case FirFilterType_E.BandStop_E
                Me.NumericUpDown_LimitHigh.Enabled = True
                Me.NumericUpDown_LimitLow.Enabled = True
                Me.NumericUpDown_LimitF.Enabled = False

        End Select

        ' On the window tab only the window is redrawn; elsewhere an IIR result is recomputed
        ' without message boxes when the current method is not FIR.
        If Me.TabControl1.SelectedTab Is Me.TabPage_Window Then
            Me.UpdateWindow(False)
        Else
            If Not Me.vMethodIsFir_ Then
                Dim isTip_ As Boolean = False
                Me.IIRFun(isTip_)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False without drawing if a text field fails to parse; isTip only controls whether
    ''' message boxes are shown and is never assigned.
    ''' </summary>
    Private Function IIRFun(ByRef isTip As Boolean) As Boolean
        Dim gain_ As Double
        If Not Double.TryParse(Me.TextBox_IIR_Gain.Text, gain_) Then
            If isTip Then MessageBox.Show("增益参数有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        ' The Ap box takes part only while enabled; otherwise solveByIIR gets 0 for the third
        ' argument.
        If Me.TextBox_IIR_Ap.Enabled Then
            Dim ap_ As Double
            If Not Double.TryParse(Me.TextBox_IIR_Ap.Text, ap_) Then
                If isTip Then MessageBox.Show(Me.Label_IIR_Dist.Text & "有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            ' R = sqrt(|10^(ap/10) − 1|); ap = 1 gives sqrt(0.2589) ≈ 0.509. Abs keeps a negative
            ' ap valid: ap = −1 gives sqrt(0.206) ≈ 0.454.
            Dim R_ As Double = Math.Sqrt(Math.Abs(10 ^ (ap_ * 0.1) - 1))
            Me.vFIR_.solveByIIR(Me.ComboBox_IIRFun.SelectedIndex, gain_, R_, 0)
        Else
            Me.vFIR_.solveByIIR(Me.ComboBox_IIRFun.SelectedIndex, gain_, 0, 0)
        End If

        Me.Draw(True)
        If isTip Then MessageBox.Show("计算完成", "完成", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return True
    End Function

    ''' <summary>
    ''' Lookup order: an override from mapWinParam_ first, then vFIR_. For example, Hanning with id
    ''' 3 shows "0.2", Hanning with id 9 falls back to GetWindowParam(9), and any unmapped window
    ''' type always uses vFIR_.
    ''' </summary>
    Private Sub SetDisp(ByVal id As Integer, ByRef txt As TextBox, ByVal tp As FirWindowFunType_E)
        If Me.mapWinParam_.ContainsKey(tp) Then
            If Me.mapWinParam_.Item(tp).ContainsKey(id) Then
                Dim dict_ As Dictionary(Of Integer, String) = Me.mapWinParam_.Item(tp)
                txt.Text = dict_.Item(id)
            Else
                txt.Text = Me.vFIR_.GetWindowParam(id).ToString
            End If
            Exit Sub
        End If

        txt.Text = Me.vFIR_.GetWindowParam(id).ToString
    End Sub

#End Region

End Class
