Partial Public Class FormFIR
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFIR))
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDown_LimitHigh = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_LimitLow = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDown_LimitF = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_SampleF = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox_FilterType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button_save = New System.Windows.Forms.Button()
        Me.NumericUpDown_FilterNum = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage_Window = New System.Windows.Forms.TabPage()
        Me.Label_window_a8 = New System.Windows.Forms.Label()
        Me.TextBox_window_a8 = New System.Windows.Forms.TextBox()
        Me.TextBox_window_a7 = New System.Windows.Forms.TextBox()
        Me.Label_window_a7 = New System.Windows.Forms.Label()
        Me.TextBox_window_a6 = New System.Windows.Forms.TextBox()
        Me.Label_window_a6 = New System.Windows.Forms.Label()
        Me.TextBox_window_a5 = New System.Windows.Forms.TextBox()
        Me.Label_window_a5 = New System.Windows.Forms.Label()
        Me.Label_window_a4 = New System.Windows.Forms.Label()
        Me.TextBox_window_a4 = New System.Windows.Forms.TextBox()
        Me.TextBox_window_a3 = New System.Windows.Forms.TextBox()
        Me.Label_window_a3 = New System.Windows.Forms.Label()
        Me.TextBox_window_a2 = New System.Windows.Forms.TextBox()
        Me.Label_window_a2 = New System.Windows.Forms.Label()
        Me.TextBox_window_a1 = New System.Windows.Forms.TextBox()
        Me.Label_window_a1 = New System.Windows.Forms.Label()
        Me.ComboBox_WindowType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage_Solve = New System.Windows.Forms.TabPage()
        Me.ComboBox_LineType = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.RichTextBox_note = New System.Windows.Forms.RichTextBox()
        Me.ComboBox_dst = New System.Windows.Forms.ComboBox()
        Me.ComboBox_src = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage_IIRFun = New System.Windows.Forms.TabPage()
        Me.Label_IIR_Dist = New System.Windows.Forms.Label()
        Me.TextBox_IIR_Ap = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox_IIR_Gain = New System.Windows.Forms.TextBox()
        Me.ComboBox_IIRFun = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComboBox_Var = New System.Windows.Forms.ComboBox()
        Me.DrawCurve1 = New TalteVio.DrawCurve()
        Me.CheckBox_norm = New System.Windows.Forms.CheckBox()
        Me.TextBox_NormMul = New System.Windows.Forms.TextBox()
        Me.Button_windowFun = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox_PlotInter = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ComboBox_Method = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl_NormFilter = New System.Windows.Forms.TabControl()
        Me.TabPage_MaxFilter = New System.Windows.Forms.TabPage()
        Me.NumericUpDown_maxFilterNum = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TabPage_MinFilter = New System.Windows.Forms.TabPage()
        Me.NumericUpDown_filterMin = New System.Windows.Forms.NumericUpDown()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabPage_MeanFilter = New System.Windows.Forms.TabPage()
        Me.NumericUpDown_meanNum = New System.Windows.Forms.NumericUpDown()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TabPage_Median = New System.Windows.Forms.TabPage()
        Me.NumericUpDown_MedianNum = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TabPage_SquaredMean = New System.Windows.Forms.TabPage()
        Me.NumericUpDown_SquaredMeanNum = New System.Windows.Forms.NumericUpDown()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TabPage_SquaredFilter = New System.Windows.Forms.TabPage()
        Me.NumericUpDown_SquaredNum = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TabPage_SqrtFilter = New System.Windows.Forms.TabPage()
        Me.NumericUpDown_SqrtNum = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TabPage_limitAmp = New System.Windows.Forms.TabPage()
        Me.TextBox_limitAmp_amp = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TabPage_CutAmp = New System.Windows.Forms.TabPage()
        Me.TextBox_RefZero = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TextBox_CutAmp_Amp = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TabPage_NLMS = New System.Windows.Forms.TabPage()
        Me.TextBox_NLMS_mu = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.NumericUpDown_NLMS_SplitNum = New System.Windows.Forms.NumericUpDown()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.NumericUpDown_NLMSFilter_Iter = New System.Windows.Forms.NumericUpDown()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.NumericUpDown_NLMSFilter_WSize = New System.Windows.Forms.NumericUpDown()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TabPage_EKF = New System.Windows.Forms.TabPage()
        Me.TextBox_EKF_r = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TextBox_EKF_q = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TextBox_EKF_h = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox_EKF_b = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TextBox_EKF_a = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TabPage_SavitzkyGolayFilter = New System.Windows.Forms.TabPage()
        Me.TextBox_SGFilter_a = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.NumericUpDown_SGFilter_m = New System.Windows.Forms.NumericUpDown()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.NumericUpDown_SGFilter_n = New System.Windows.Forms.NumericUpDown()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.TabPage_WhittakerFilter = New System.Windows.Forms.TabPage()
        Me.TextBox_Whittaker_r = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.ComboBox_dispVar = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ComboBox_Filter2 = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TabPage_RadialFun = New System.Windows.Forms.TabPage()
        Me.TextBox_RadialFun_a = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.NumericUpDown_RadialFun_halfWSize = New System.Windows.Forms.NumericUpDown()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.ComboBox_RadialFun_type = New System.Windows.Forms.ComboBox()
        Me.TabPage_ConvFilter = New System.Windows.Forms.TabPage()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.RichTextBox_Conv = New System.Windows.Forms.RichTextBox()
        CType(Me.NumericUpDown_LimitHigh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_LimitLow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_LimitF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_SampleF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_FilterNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage_Window.SuspendLayout()
        Me.TabPage_Solve.SuspendLayout()
        Me.TabPage_IIRFun.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl_NormFilter.SuspendLayout()
        Me.TabPage_MaxFilter.SuspendLayout()
        CType(Me.NumericUpDown_maxFilterNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_MinFilter.SuspendLayout()
        CType(Me.NumericUpDown_filterMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_MeanFilter.SuspendLayout()
        CType(Me.NumericUpDown_meanNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_Median.SuspendLayout()
        CType(Me.NumericUpDown_MedianNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_SquaredMean.SuspendLayout()
        CType(Me.NumericUpDown_SquaredMeanNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_SquaredFilter.SuspendLayout()
        CType(Me.NumericUpDown_SquaredNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_SqrtFilter.SuspendLayout()
        CType(Me.NumericUpDown_SqrtNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_limitAmp.SuspendLayout()
        Me.TabPage_CutAmp.SuspendLayout()
        Me.TabPage_NLMS.SuspendLayout()
        CType(Me.NumericUpDown_NLMS_SplitNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_NLMSFilter_Iter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_NLMSFilter_WSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_EKF.SuspendLayout()
        Me.TabPage_SavitzkyGolayFilter.SuspendLayout()
        CType(Me.NumericUpDown_SGFilter_m, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_SGFilter_n, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_WhittakerFilter.SuspendLayout()
        Me.TabPage_RadialFun.SuspendLayout()
        CType(Me.NumericUpDown_RadialFun_halfWSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_ConvFilter.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.Location = New System.Drawing.Point(5, 243)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 21)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "频率上限"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(5, 205)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 21)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "频率下限"
        '
        'NumericUpDown_LimitHigh
        '
        Me.NumericUpDown_LimitHigh.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_LimitHigh.Location = New System.Drawing.Point(86, 241)
        Me.NumericUpDown_LimitHigh.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_LimitHigh.Name = "NumericUpDown_LimitHigh"
        Me.NumericUpDown_LimitHigh.Size = New System.Drawing.Size(175, 29)
        Me.NumericUpDown_LimitHigh.TabIndex = 30
        Me.NumericUpDown_LimitHigh.Value = New Decimal(New Integer() {6500, 0, 0, 0})
        '
        'NumericUpDown_LimitLow
        '
        Me.NumericUpDown_LimitLow.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_LimitLow.Location = New System.Drawing.Point(86, 203)
        Me.NumericUpDown_LimitLow.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_LimitLow.Name = "NumericUpDown_LimitLow"
        Me.NumericUpDown_LimitLow.Size = New System.Drawing.Size(175, 29)
        Me.NumericUpDown_LimitLow.TabIndex = 29
        Me.NumericUpDown_LimitLow.Value = New Decimal(New Integer() {4500, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(5, 167)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 21)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "截止频率"
        '
        'NumericUpDown_LimitF
        '
        Me.NumericUpDown_LimitF.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_LimitF.Location = New System.Drawing.Point(86, 165)
        Me.NumericUpDown_LimitF.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_LimitF.Name = "NumericUpDown_LimitF"
        Me.NumericUpDown_LimitF.Size = New System.Drawing.Size(175, 29)
        Me.NumericUpDown_LimitF.TabIndex = 27
        Me.NumericUpDown_LimitF.Value = New Decimal(New Integer() {6500, 0, 0, 0})
        '
        'NumericUpDown_SampleF
        '
        Me.NumericUpDown_SampleF.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_SampleF.Location = New System.Drawing.Point(86, 127)
        Me.NumericUpDown_SampleF.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_SampleF.Name = "NumericUpDown_SampleF"
        Me.NumericUpDown_SampleF.Size = New System.Drawing.Size(175, 29)
        Me.NumericUpDown_SampleF.TabIndex = 26
        Me.NumericUpDown_SampleF.Value = New Decimal(New Integer() {450000, 0, 0, 0})
        '
        'ComboBox_FilterType
        '
        Me.ComboBox_FilterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_FilterType.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_FilterType.FormattingEnabled = True
        Me.ComboBox_FilterType.Items.AddRange(New Object() {"低通", "高通", "带通", "带阻"})
        Me.ComboBox_FilterType.Location = New System.Drawing.Point(86, 50)
        Me.ComboBox_FilterType.Name = "ComboBox_FilterType"
        Me.ComboBox_FilterType.Size = New System.Drawing.Size(175, 29)
        Me.ComboBox_FilterType.TabIndex = 22
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 129)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 21)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "采样频率"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 21)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "目标滤波"
        '
        'Button_save
        '
        Me.Button_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_save.Location = New System.Drawing.Point(176, 814)
        Me.Button_save.Name = "Button_save"
        Me.Button_save.Size = New System.Drawing.Size(84, 33)
        Me.Button_save.TabIndex = 38
        Me.Button_save.Text = "导出"
        Me.Button_save.UseVisualStyleBackColor = True
        '
        'NumericUpDown_FilterNum
        '
        Me.NumericUpDown_FilterNum.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_FilterNum.Location = New System.Drawing.Point(86, 89)
        Me.NumericUpDown_FilterNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_FilterNum.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_FilterNum.Name = "NumericUpDown_FilterNum"
        Me.NumericUpDown_FilterNum.Size = New System.Drawing.Size(174, 29)
        Me.NumericUpDown_FilterNum.TabIndex = 40
        Me.NumericUpDown_FilterNum.Value = New Decimal(New Integer() {158, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label10.Location = New System.Drawing.Point(5, 91)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(74, 21)
        Me.Label10.TabIndex = 39
        Me.Label10.Text = "滤波阶数"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage_Window)
        Me.TabControl1.Controls.Add(Me.TabPage_Solve)
        Me.TabControl1.Controls.Add(Me.TabPage_IIRFun)
        Me.TabControl1.Location = New System.Drawing.Point(12, 433)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(257, 375)
        Me.TabControl1.TabIndex = 58
        '
        'TabPage_Window
        '
        Me.TabPage_Window.Controls.Add(Me.Label_window_a8)
        Me.TabPage_Window.Controls.Add(Me.TextBox_window_a8)
        Me.TabPage_Window.Controls.Add(Me.TextBox_window_a7)
        Me.TabPage_Window.Controls.Add(Me.Label_window_a7)
        Me.TabPage_Window.Controls.Add(Me.TextBox_window_a6)
        Me.TabPage_Window.Controls.Add(Me.Label_window_a6)
        Me.TabPage_Window.Controls.Add(Me.TextBox_window_a5)
        Me.TabPage_Window.Controls.Add(Me.Label_window_a5)
        Me.TabPage_Window.Controls.Add(Me.Label_window_a4)
        Me.TabPage_Window.Controls.Add(Me.TextBox_window_a4)
        Me.TabPage_Window.Controls.Add(Me.TextBox_window_a3)
        Me.TabPage_Window.Controls.Add(Me.Label_window_a3)
        Me.TabPage_Window.Controls.Add(Me.TextBox_window_a2)
        Me.TabPage_Window.Controls.Add(Me.Label_window_a2)
        Me.TabPage_Window.Controls.Add(Me.TextBox_window_a1)
        Me.TabPage_Window.Controls.Add(Me.Label_window_a1)
        Me.TabPage_Window.Controls.Add(Me.ComboBox_WindowType)
        Me.TabPage_Window.Controls.Add(Me.Label4)
        Me.TabPage_Window.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_Window.Name = "TabPage_Window"
        Me.TabPage_Window.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Window.Size = New System.Drawing.Size(249, 341)
        Me.TabPage_Window.TabIndex = 0
        Me.TabPage_Window.Text = "加窗设计"
        Me.TabPage_Window.UseVisualStyleBackColor = True
        '
        'Label_window_a8
        '
        Me.Label_window_a8.AutoSize = True
        Me.Label_window_a8.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_window_a8.Location = New System.Drawing.Point(58, 304)
        Me.Label_window_a8.Name = "Label_window_a8"
        Me.Label_window_a8.Size = New System.Drawing.Size(28, 21)
        Me.Label_window_a8.TabIndex = 77
        Me.Label_window_a8.Text = "a8"
        '
        'TextBox_window_a8
        '
        Me.TextBox_window_a8.Location = New System.Drawing.Point(92, 301)
        Me.TextBox_window_a8.Name = "TextBox_window_a8"
        Me.TextBox_window_a8.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_window_a8.TabIndex = 76
        '
        'TextBox_window_a7
        '
        Me.TextBox_window_a7.Location = New System.Drawing.Point(92, 265)
        Me.TextBox_window_a7.Name = "TextBox_window_a7"
        Me.TextBox_window_a7.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_window_a7.TabIndex = 75
        '
        'Label_window_a7
        '
        Me.Label_window_a7.AutoSize = True
        Me.Label_window_a7.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_window_a7.Location = New System.Drawing.Point(59, 268)
        Me.Label_window_a7.Name = "Label_window_a7"
        Me.Label_window_a7.Size = New System.Drawing.Size(28, 21)
        Me.Label_window_a7.TabIndex = 74
        Me.Label_window_a7.Text = "a7"
        '
        'TextBox_window_a6
        '
        Me.TextBox_window_a6.Location = New System.Drawing.Point(92, 229)
        Me.TextBox_window_a6.Name = "TextBox_window_a6"
        Me.TextBox_window_a6.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_window_a6.TabIndex = 72
        '
        'Label_window_a6
        '
        Me.Label_window_a6.AutoSize = True
        Me.Label_window_a6.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_window_a6.Location = New System.Drawing.Point(59, 232)
        Me.Label_window_a6.Name = "Label_window_a6"
        Me.Label_window_a6.Size = New System.Drawing.Size(28, 21)
        Me.Label_window_a6.TabIndex = 73
        Me.Label_window_a6.Text = "a6"
        '
        'TextBox_window_a5
        '
        Me.TextBox_window_a5.Location = New System.Drawing.Point(92, 193)
        Me.TextBox_window_a5.Name = "TextBox_window_a5"
        Me.TextBox_window_a5.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_window_a5.TabIndex = 70
        '
        'Label_window_a5
        '
        Me.Label_window_a5.AutoSize = True
        Me.Label_window_a5.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_window_a5.Location = New System.Drawing.Point(58, 196)
        Me.Label_window_a5.Name = "Label_window_a5"
        Me.Label_window_a5.Size = New System.Drawing.Size(28, 21)
        Me.Label_window_a5.TabIndex = 71
        Me.Label_window_a5.Text = "a5"
        '
        'Label_window_a4
        '
        Me.Label_window_a4.AutoSize = True
        Me.Label_window_a4.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_window_a4.Location = New System.Drawing.Point(58, 160)
        Me.Label_window_a4.Name = "Label_window_a4"
        Me.Label_window_a4.Size = New System.Drawing.Size(28, 21)
        Me.Label_window_a4.TabIndex = 69
        Me.Label_window_a4.Text = "a4"
        '
        'TextBox_window_a4
        '
        Me.TextBox_window_a4.Location = New System.Drawing.Point(92, 157)
        Me.TextBox_window_a4.Name = "TextBox_window_a4"
        Me.TextBox_window_a4.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_window_a4.TabIndex = 68
        '
        'TextBox_window_a3
        '
        Me.TextBox_window_a3.Location = New System.Drawing.Point(92, 121)
        Me.TextBox_window_a3.Name = "TextBox_window_a3"
        Me.TextBox_window_a3.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_window_a3.TabIndex = 66
        '
        'Label_window_a3
        '
        Me.Label_window_a3.AutoSize = True
        Me.Label_window_a3.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_window_a3.Location = New System.Drawing.Point(58, 124)
        Me.Label_window_a3.Name = "Label_window_a3"
        Me.Label_window_a3.Size = New System.Drawing.Size(28, 21)
        Me.Label_window_a3.TabIndex = 67
        Me.Label_window_a3.Text = "a3"
        '
        'TextBox_window_a2
        '
        Me.TextBox_window_a2.Location = New System.Drawing.Point(92, 85)
        Me.TextBox_window_a2.Name = "TextBox_window_a2"
        Me.TextBox_window_a2.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_window_a2.TabIndex = 64
        '
        'Label_window_a2
        '
        Me.Label_window_a2.AutoSize = True
        Me.Label_window_a2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_window_a2.Location = New System.Drawing.Point(59, 88)
        Me.Label_window_a2.Name = "Label_window_a2"
        Me.Label_window_a2.Size = New System.Drawing.Size(28, 21)
        Me.Label_window_a2.TabIndex = 65
        Me.Label_window_a2.Text = "a2"
        '
        'TextBox_window_a1
        '
        Me.TextBox_window_a1.Location = New System.Drawing.Point(92, 49)
        Me.TextBox_window_a1.Name = "TextBox_window_a1"
        Me.TextBox_window_a1.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_window_a1.TabIndex = 59
        '
        'Label_window_a1
        '
        Me.Label_window_a1.AutoSize = True
        Me.Label_window_a1.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_window_a1.Location = New System.Drawing.Point(58, 52)
        Me.Label_window_a1.Name = "Label_window_a1"
        Me.Label_window_a1.Size = New System.Drawing.Size(28, 21)
        Me.Label_window_a1.TabIndex = 63
        Me.Label_window_a1.Text = "a1"
        '
        'ComboBox_WindowType
        '
        Me.ComboBox_WindowType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_WindowType.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_WindowType.FormattingEnabled = True
        Me.ComboBox_WindowType.Items.AddRange(New Object() {"BartlettHann", "Blackman", "BlackmanHarris", "BlackmanNuttall", "ConfinedGaussian", "CosineSum", "DolphChebyshev", "Flattop", "Gaussian", "GPA", "Hamming", "Hanning", "HannPoisson", "Kaiser", "Lanczos", "Nuttall", "Parzen", "PlanckTaper", "PowerSine", "Rectangular", "Sine", "Triangular", "Tukey", "Ultraspherical", "Welch", "..."})
        Me.ComboBox_WindowType.Location = New System.Drawing.Point(92, 13)
        Me.ComboBox_WindowType.Name = "ComboBox_WindowType"
        Me.ComboBox_WindowType.Size = New System.Drawing.Size(143, 29)
        Me.ComboBox_WindowType.TabIndex = 27
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 21)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "窗口函数"
        '
        'TabPage_Solve
        '
        Me.TabPage_Solve.Controls.Add(Me.ComboBox_LineType)
        Me.TabPage_Solve.Controls.Add(Me.Label12)
        Me.TabPage_Solve.Controls.Add(Me.RichTextBox_note)
        Me.TabPage_Solve.Controls.Add(Me.ComboBox_dst)
        Me.TabPage_Solve.Controls.Add(Me.ComboBox_src)
        Me.TabPage_Solve.Controls.Add(Me.Label8)
        Me.TabPage_Solve.Controls.Add(Me.Label2)
        Me.TabPage_Solve.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_Solve.Name = "TabPage_Solve"
        Me.TabPage_Solve.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Solve.Size = New System.Drawing.Size(249, 341)
        Me.TabPage_Solve.TabIndex = 1
        Me.TabPage_Solve.Text = "优化设计"
        Me.TabPage_Solve.UseVisualStyleBackColor = True
        '
        'ComboBox_LineType
        '
        Me.ComboBox_LineType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_LineType.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_LineType.FormattingEnabled = True
        Me.ComboBox_LineType.Items.AddRange(New Object() {"偶对称", "奇对称", "无限制"})
        Me.ComboBox_LineType.Location = New System.Drawing.Point(93, 92)
        Me.ComboBox_LineType.Name = "ComboBox_LineType"
        Me.ComboBox_LineType.Size = New System.Drawing.Size(150, 29)
        Me.ComboBox_LineType.TabIndex = 66
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.Location = New System.Drawing.Point(13, 95)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(74, 21)
        Me.Label12.TabIndex = 65
        Me.Label12.Text = "系数类型"
        '
        'RichTextBox_note
        '
        Me.RichTextBox_note.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_note.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_note.Location = New System.Drawing.Point(17, 134)
        Me.RichTextBox_note.Name = "RichTextBox_note"
        Me.RichTextBox_note.ReadOnly = True
        Me.RichTextBox_note.Size = New System.Drawing.Size(226, 191)
        Me.RichTextBox_note.TabIndex = 63
        Me.RichTextBox_note.Text = "1. 原始序列: 带噪声的序列。" & Global.Microsoft.VisualBasic.ChrW(10) & "2. 预期序列: 降噪后的序列。" & Global.Microsoft.VisualBasic.ChrW(10) & "3. 原始与预期序列同维度。" & Global.Microsoft.VisualBasic.ChrW(10) & "4. 变量每行代表不同序列。"
        '
        'ComboBox_dst
        '
        Me.ComboBox_dst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_dst.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_dst.FormattingEnabled = True
        Me.ComboBox_dst.Location = New System.Drawing.Point(93, 52)
        Me.ComboBox_dst.Name = "ComboBox_dst"
        Me.ComboBox_dst.Size = New System.Drawing.Size(150, 29)
        Me.ComboBox_dst.TabIndex = 64
        '
        'ComboBox_src
        '
        Me.ComboBox_src.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_src.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_src.FormattingEnabled = True
        Me.ComboBox_src.Location = New System.Drawing.Point(93, 13)
        Me.ComboBox_src.Name = "ComboBox_src"
        Me.ComboBox_src.Size = New System.Drawing.Size(150, 29)
        Me.ComboBox_src.TabIndex = 63
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.Location = New System.Drawing.Point(13, 55)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 21)
        Me.Label8.TabIndex = 62
        Me.Label8.Text = "预期序列"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 21)
        Me.Label2.TabIndex = 61
        Me.Label2.Text = "原始序列"
        '
        'TabPage_IIRFun
        '
        Me.TabPage_IIRFun.Controls.Add(Me.Label_IIR_Dist)
        Me.TabPage_IIRFun.Controls.Add(Me.TextBox_IIR_Ap)
        Me.TabPage_IIRFun.Controls.Add(Me.Label15)
        Me.TabPage_IIRFun.Controls.Add(Me.TextBox_IIR_Gain)
        Me.TabPage_IIRFun.Controls.Add(Me.ComboBox_IIRFun)
        Me.TabPage_IIRFun.Controls.Add(Me.Label14)
        Me.TabPage_IIRFun.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_IIRFun.Name = "TabPage_IIRFun"
        Me.TabPage_IIRFun.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_IIRFun.Size = New System.Drawing.Size(249, 341)
        Me.TabPage_IIRFun.TabIndex = 2
        Me.TabPage_IIRFun.Text = "设计方式"
        Me.TabPage_IIRFun.UseVisualStyleBackColor = True
        '
        'Label_IIR_Dist
        '
        Me.Label_IIR_Dist.AutoSize = True
        Me.Label_IIR_Dist.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_IIR_Dist.Location = New System.Drawing.Point(44, 106)
        Me.Label_IIR_Dist.Name = "Label_IIR_Dist"
        Me.Label_IIR_Dist.Size = New System.Drawing.Size(184, 21)
        Me.Label_IIR_Dist.TabIndex = 66
        Me.Label_IIR_Dist.Text = "通带内的最大衰减值(dB)"
        '
        'TextBox_IIR_Ap
        '
        Me.TextBox_IIR_Ap.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBox_IIR_Ap.Location = New System.Drawing.Point(92, 130)
        Me.TextBox_IIR_Ap.Name = "TextBox_IIR_Ap"
        Me.TextBox_IIR_Ap.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_IIR_Ap.TabIndex = 65
        Me.TextBox_IIR_Ap.Text = "0.5"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.Location = New System.Drawing.Point(44, 52)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(42, 21)
        Me.Label15.TabIndex = 64
        Me.Label15.Text = "增益"
        '
        'TextBox_IIR_Gain
        '
        Me.TextBox_IIR_Gain.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBox_IIR_Gain.Location = New System.Drawing.Point(92, 49)
        Me.TextBox_IIR_Gain.Name = "TextBox_IIR_Gain"
        Me.TextBox_IIR_Gain.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_IIR_Gain.TabIndex = 63
        Me.TextBox_IIR_Gain.Text = "1"
        '
        'ComboBox_IIRFun
        '
        Me.ComboBox_IIRFun.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_IIRFun.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_IIRFun.FormattingEnabled = True
        Me.ComboBox_IIRFun.Items.AddRange(New Object() {"Bessel", "Butterworth", "ChebyshevI", "ChebyshevII"})
        Me.ComboBox_IIRFun.Location = New System.Drawing.Point(92, 13)
        Me.ComboBox_IIRFun.Name = "ComboBox_IIRFun"
        Me.ComboBox_IIRFun.Size = New System.Drawing.Size(143, 29)
        Me.ComboBox_IIRFun.TabIndex = 29
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label14.Location = New System.Drawing.Point(13, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(74, 21)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "滤波函数"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.Location = New System.Drawing.Point(5, 281)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(74, 21)
        Me.Label9.TabIndex = 59
        Me.Label9.Text = "滤波序列"
        '
        'ComboBox_Var
        '
        Me.ComboBox_Var.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Var.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_Var.FormattingEnabled = True
        Me.ComboBox_Var.Location = New System.Drawing.Point(86, 278)
        Me.ComboBox_Var.Name = "ComboBox_Var"
        Me.ComboBox_Var.Size = New System.Drawing.Size(175, 29)
        Me.ComboBox_Var.TabIndex = 60
        '
        'DrawCurve1
        '
        Me.DrawCurve1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrawCurve1.Axis_Long_Line = 14
        Me.DrawCurve1.Axis_Short_Line = 8
        Me.DrawCurve1.Axis_X_Format = CType(0, Byte)
        Me.DrawCurve1.Axis_X_Text = "Time(s)"
        Me.DrawCurve1.Axis_Y_Left_Text = "Pressure(MPa)"
        Me.DrawCurve1.Axis_Y_Right_Text = "y2"
        Me.DrawCurve1.AxisBackColor = System.Drawing.Color.White
        Me.DrawCurve1.AxisTextFont = New System.Drawing.Font("宋体", 12.0!)
        Me.DrawCurve1.AxisValueFont = New System.Drawing.Font("宋体", 10.5!)
        Me.DrawCurve1.DispN = 3
        Me.DrawCurve1.DrawBackColor = System.Drawing.Color.White
        Me.DrawCurve1.DrawType = CType(0, Byte)
        Me.DrawCurve1.IsAutoMoveInTime = True
        Me.DrawCurve1.IsDoubleYAxis = False
        Me.DrawCurve1.IsFillLine = True
        Me.DrawCurve1.IsShowGrid = True
        Me.DrawCurve1.IsShowLabel = False
        Me.DrawCurve1.IsShowLeftYAxis = True
        Me.DrawCurve1.IsShowRightYAxis = False
        Me.DrawCurve1.IsShowTitle = True
        Me.DrawCurve1.IsShowXAxis = True
        Me.DrawCurve1.LabelBackColor = System.Drawing.Color.Transparent
        Me.DrawCurve1.LabelFont = New System.Drawing.Font("宋体", 11.0!)
        Me.DrawCurve1.LabelLineLong = 32
        Me.DrawCurve1.Location = New System.Drawing.Point(273, 12)
        Me.DrawCurve1.Margin = New System.Windows.Forms.Padding(5)
        Me.DrawCurve1.MaxN = 2000
        Me.DrawCurve1.Name = "DrawCurve1"
        Me.DrawCurve1.ReSizeTime = 64
        Me.DrawCurve1.Size = New System.Drawing.Size(950, 835)
        Me.DrawCurve1.TabIndex = 33
        Me.DrawCurve1.TimeAddInteral = 1000
        Me.DrawCurve1.Title = "P-T"
        Me.DrawCurve1.TitleFont = New System.Drawing.Font("宋体", 12.0!)
        Me.DrawCurve1.X_Is_Incremental = True
        Me.DrawCurve1.X_IsSame = True
        Me.DrawCurve1.ZoomTime = 64
        '
        'CheckBox_norm
        '
        Me.CheckBox_norm.AutoSize = True
        Me.CheckBox_norm.Location = New System.Drawing.Point(86, 359)
        Me.CheckBox_norm.Name = "CheckBox_norm"
        Me.CheckBox_norm.Size = New System.Drawing.Size(93, 25)
        Me.CheckBox_norm.TabIndex = 61
        Me.CheckBox_norm.Text = "归化增益"
        Me.CheckBox_norm.UseVisualStyleBackColor = True
        '
        'TextBox_NormMul
        '
        Me.TextBox_NormMul.Enabled = False
        Me.TextBox_NormMul.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBox_NormMul.Location = New System.Drawing.Point(86, 390)
        Me.TextBox_NormMul.Name = "TextBox_NormMul"
        Me.TextBox_NormMul.Size = New System.Drawing.Size(174, 29)
        Me.TextBox_NormMul.TabIndex = 62
        Me.TextBox_NormMul.Text = "1"
        '
        'Button_windowFun
        '
        Me.Button_windowFun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_windowFun.Location = New System.Drawing.Point(79, 814)
        Me.Button_windowFun.Name = "Button_windowFun"
        Me.Button_windowFun.Size = New System.Drawing.Size(84, 33)
        Me.Button_windowFun.TabIndex = 63
        Me.Button_windowFun.Text = "计算"
        Me.Button_windowFun.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.Location = New System.Drawing.Point(6, 321)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(74, 21)
        Me.Label11.TabIndex = 64
        Me.Label11.Text = "相位间隔"
        '
        'TextBox_PlotInter
        '
        Me.TextBox_PlotInter.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBox_PlotInter.Location = New System.Drawing.Point(86, 318)
        Me.TextBox_PlotInter.Name = "TextBox_PlotInter"
        Me.TextBox_PlotInter.Size = New System.Drawing.Size(174, 29)
        Me.TextBox_PlotInter.TabIndex = 65
        Me.TextBox_PlotInter.Text = "1"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label13.Location = New System.Drawing.Point(5, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(74, 21)
        Me.Label13.TabIndex = 66
        Me.Label13.Text = "设计类型"
        '
        'ComboBox_Method
        '
        Me.ComboBox_Method.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Method.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_Method.FormattingEnabled = True
        Me.ComboBox_Method.Items.AddRange(New Object() {"FIR", "IIR", "NLMS", "SG滤波", "开方滤波", "平方滤波", "中值滤波", "均值滤波", "卷积滤波", "最大值滤波", "最小值滤波", "限幅值滤波", "卡尔曼滤波", "平方均值滤波", "幅值截断滤波", "Whittaker滤波", "径向基函数滤波"})
        Me.ComboBox_Method.Location = New System.Drawing.Point(86, 13)
        Me.ComboBox_Method.Name = "ComboBox_Method"
        Me.ComboBox_Method.Size = New System.Drawing.Size(175, 29)
        Me.ComboBox_Method.TabIndex = 67
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabControl_NormFilter)
        Me.Panel1.Controls.Add(Me.ComboBox_dispVar)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.ComboBox_Filter2)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Location = New System.Drawing.Point(393, 66)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(266, 547)
        Me.Panel1.TabIndex = 68
        '
        'TabControl_NormFilter
        '
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_MaxFilter)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_MinFilter)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_MeanFilter)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_Median)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_SquaredMean)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_SquaredFilter)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_SqrtFilter)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_limitAmp)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_CutAmp)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_NLMS)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_EKF)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_SavitzkyGolayFilter)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_WhittakerFilter)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_RadialFun)
        Me.TabControl_NormFilter.Controls.Add(Me.TabPage_ConvFilter)
        Me.TabControl_NormFilter.Location = New System.Drawing.Point(4, 92)
        Me.TabControl_NormFilter.Name = "TabControl_NormFilter"
        Me.TabControl_NormFilter.SelectedIndex = 0
        Me.TabControl_NormFilter.Size = New System.Drawing.Size(253, 450)
        Me.TabControl_NormFilter.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.TabControl_NormFilter.TabIndex = 79
        '
        'TabPage_MaxFilter
        '
        Me.TabPage_MaxFilter.Controls.Add(Me.NumericUpDown_maxFilterNum)
        Me.TabPage_MaxFilter.Controls.Add(Me.Label21)
        Me.TabPage_MaxFilter.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_MaxFilter.Name = "TabPage_MaxFilter"
        Me.TabPage_MaxFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_MaxFilter.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_MaxFilter.TabIndex = 0
        Me.TabPage_MaxFilter.Text = "最大值滤波"
        Me.TabPage_MaxFilter.UseVisualStyleBackColor = True
        '
        'NumericUpDown_maxFilterNum
        '
        Me.NumericUpDown_maxFilterNum.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_maxFilterNum.Location = New System.Drawing.Point(86, 13)
        Me.NumericUpDown_maxFilterNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_maxFilterNum.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_maxFilterNum.Name = "NumericUpDown_maxFilterNum"
        Me.NumericUpDown_maxFilterNum.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_maxFilterNum.TabIndex = 71
        Me.NumericUpDown_maxFilterNum.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label21.Location = New System.Drawing.Point(6, 17)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(74, 21)
        Me.Label21.TabIndex = 70
        Me.Label21.Text = "滑窗大小"
        '
        'TabPage_MinFilter
        '
        Me.TabPage_MinFilter.Controls.Add(Me.NumericUpDown_filterMin)
        Me.TabPage_MinFilter.Controls.Add(Me.Label17)
        Me.TabPage_MinFilter.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_MinFilter.Name = "TabPage_MinFilter"
        Me.TabPage_MinFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_MinFilter.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_MinFilter.TabIndex = 1
        Me.TabPage_MinFilter.Text = "最小值滤波"
        Me.TabPage_MinFilter.UseVisualStyleBackColor = True
        '
        'NumericUpDown_filterMin
        '
        Me.NumericUpDown_filterMin.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_filterMin.Location = New System.Drawing.Point(86, 13)
        Me.NumericUpDown_filterMin.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_filterMin.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_filterMin.Name = "NumericUpDown_filterMin"
        Me.NumericUpDown_filterMin.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_filterMin.TabIndex = 73
        Me.NumericUpDown_filterMin.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label17.Location = New System.Drawing.Point(6, 17)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(74, 21)
        Me.Label17.TabIndex = 72
        Me.Label17.Text = "滑窗大小"
        '
        'TabPage_MeanFilter
        '
        Me.TabPage_MeanFilter.Controls.Add(Me.NumericUpDown_meanNum)
        Me.TabPage_MeanFilter.Controls.Add(Me.Label19)
        Me.TabPage_MeanFilter.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_MeanFilter.Name = "TabPage_MeanFilter"
        Me.TabPage_MeanFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_MeanFilter.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_MeanFilter.TabIndex = 2
        Me.TabPage_MeanFilter.Text = "均值滤波"
        Me.TabPage_MeanFilter.UseVisualStyleBackColor = True
        '
        'NumericUpDown_meanNum
        '
        Me.NumericUpDown_meanNum.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_meanNum.Location = New System.Drawing.Point(86, 13)
        Me.NumericUpDown_meanNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_meanNum.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_meanNum.Name = "NumericUpDown_meanNum"
        Me.NumericUpDown_meanNum.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_meanNum.TabIndex = 75
        Me.NumericUpDown_meanNum.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label19.Location = New System.Drawing.Point(6, 17)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(74, 21)
        Me.Label19.TabIndex = 74
        Me.Label19.Text = "滑窗大小"
        '
        'TabPage_Median
        '
        Me.TabPage_Median.Controls.Add(Me.NumericUpDown_MedianNum)
        Me.TabPage_Median.Controls.Add(Me.Label20)
        Me.TabPage_Median.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_Median.Name = "TabPage_Median"
        Me.TabPage_Median.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Median.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_Median.TabIndex = 3
        Me.TabPage_Median.Text = "中值滤波"
        Me.TabPage_Median.UseVisualStyleBackColor = True
        '
        'NumericUpDown_MedianNum
        '
        Me.NumericUpDown_MedianNum.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_MedianNum.Location = New System.Drawing.Point(86, 13)
        Me.NumericUpDown_MedianNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_MedianNum.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_MedianNum.Name = "NumericUpDown_MedianNum"
        Me.NumericUpDown_MedianNum.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_MedianNum.TabIndex = 75
        Me.NumericUpDown_MedianNum.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label20.Location = New System.Drawing.Point(6, 17)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(74, 21)
        Me.Label20.TabIndex = 74
        Me.Label20.Text = "滑窗大小"
        '
        'TabPage_SquaredMean
        '
        Me.TabPage_SquaredMean.Controls.Add(Me.NumericUpDown_SquaredMeanNum)
        Me.TabPage_SquaredMean.Controls.Add(Me.Label22)
        Me.TabPage_SquaredMean.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_SquaredMean.Name = "TabPage_SquaredMean"
        Me.TabPage_SquaredMean.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_SquaredMean.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_SquaredMean.TabIndex = 4
        Me.TabPage_SquaredMean.Text = "平方均值滤波"
        Me.TabPage_SquaredMean.UseVisualStyleBackColor = True
        '
        'NumericUpDown_SquaredMeanNum
        '
        Me.NumericUpDown_SquaredMeanNum.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_SquaredMeanNum.Location = New System.Drawing.Point(86, 13)
        Me.NumericUpDown_SquaredMeanNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_SquaredMeanNum.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_SquaredMeanNum.Name = "NumericUpDown_SquaredMeanNum"
        Me.NumericUpDown_SquaredMeanNum.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_SquaredMeanNum.TabIndex = 75
        Me.NumericUpDown_SquaredMeanNum.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label22.Location = New System.Drawing.Point(6, 17)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(74, 21)
        Me.Label22.TabIndex = 74
        Me.Label22.Text = "滑窗大小"
        '
        'TabPage_SquaredFilter
        '
        Me.TabPage_SquaredFilter.Controls.Add(Me.NumericUpDown_SquaredNum)
        Me.TabPage_SquaredFilter.Controls.Add(Me.Label23)
        Me.TabPage_SquaredFilter.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_SquaredFilter.Name = "TabPage_SquaredFilter"
        Me.TabPage_SquaredFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_SquaredFilter.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_SquaredFilter.TabIndex = 5
        Me.TabPage_SquaredFilter.Text = "平方滤波"
        Me.TabPage_SquaredFilter.UseVisualStyleBackColor = True
        '
        'NumericUpDown_SquaredNum
        '
        Me.NumericUpDown_SquaredNum.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_SquaredNum.Location = New System.Drawing.Point(86, 13)
        Me.NumericUpDown_SquaredNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_SquaredNum.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_SquaredNum.Name = "NumericUpDown_SquaredNum"
        Me.NumericUpDown_SquaredNum.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_SquaredNum.TabIndex = 77
        Me.NumericUpDown_SquaredNum.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label23.Location = New System.Drawing.Point(6, 17)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(74, 21)
        Me.Label23.TabIndex = 76
        Me.Label23.Text = "滑窗大小"
        '
        'TabPage_SqrtFilter
        '
        Me.TabPage_SqrtFilter.Controls.Add(Me.NumericUpDown_SqrtNum)
        Me.TabPage_SqrtFilter.Controls.Add(Me.Label24)
        Me.TabPage_SqrtFilter.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_SqrtFilter.Name = "TabPage_SqrtFilter"
        Me.TabPage_SqrtFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_SqrtFilter.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_SqrtFilter.TabIndex = 6
        Me.TabPage_SqrtFilter.Text = "开方滤波"
        Me.TabPage_SqrtFilter.UseVisualStyleBackColor = True
        '
        'NumericUpDown_SqrtNum
        '
        Me.NumericUpDown_SqrtNum.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_SqrtNum.Location = New System.Drawing.Point(86, 13)
        Me.NumericUpDown_SqrtNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_SqrtNum.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_SqrtNum.Name = "NumericUpDown_SqrtNum"
        Me.NumericUpDown_SqrtNum.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_SqrtNum.TabIndex = 77
        Me.NumericUpDown_SqrtNum.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label24.Location = New System.Drawing.Point(6, 17)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(74, 21)
        Me.Label24.TabIndex = 76
        Me.Label24.Text = "滑窗大小"
        '
        'TabPage_limitAmp
        '
        Me.TabPage_limitAmp.Controls.Add(Me.TextBox_limitAmp_amp)
        Me.TabPage_limitAmp.Controls.Add(Me.Label25)
        Me.TabPage_limitAmp.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_limitAmp.Name = "TabPage_limitAmp"
        Me.TabPage_limitAmp.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_limitAmp.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_limitAmp.TabIndex = 7
        Me.TabPage_limitAmp.Text = "限幅值滤波"
        Me.TabPage_limitAmp.UseVisualStyleBackColor = True
        '
        'TextBox_limitAmp_amp
        '
        Me.TextBox_limitAmp_amp.Location = New System.Drawing.Point(86, 12)
        Me.TextBox_limitAmp_amp.Name = "TextBox_limitAmp_amp"
        Me.TextBox_limitAmp_amp.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_limitAmp_amp.TabIndex = 78
        Me.TextBox_limitAmp_amp.Text = "1000"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label25.Location = New System.Drawing.Point(6, 15)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(74, 21)
        Me.Label25.TabIndex = 77
        Me.Label25.Text = "限制幅值"
        '
        'TabPage_CutAmp
        '
        Me.TabPage_CutAmp.Controls.Add(Me.TextBox_RefZero)
        Me.TabPage_CutAmp.Controls.Add(Me.Label27)
        Me.TabPage_CutAmp.Controls.Add(Me.TextBox_CutAmp_Amp)
        Me.TabPage_CutAmp.Controls.Add(Me.Label26)
        Me.TabPage_CutAmp.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_CutAmp.Name = "TabPage_CutAmp"
        Me.TabPage_CutAmp.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_CutAmp.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_CutAmp.TabIndex = 8
        Me.TabPage_CutAmp.Text = "幅值截断滤波"
        Me.TabPage_CutAmp.UseVisualStyleBackColor = True
        '
        'TextBox_RefZero
        '
        Me.TextBox_RefZero.Location = New System.Drawing.Point(91, 58)
        Me.TextBox_RefZero.Name = "TextBox_RefZero"
        Me.TextBox_RefZero.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_RefZero.TabIndex = 82
        Me.TextBox_RefZero.Text = "0"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label27.Location = New System.Drawing.Point(11, 61)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(74, 21)
        Me.Label27.TabIndex = 81
        Me.Label27.Text = "参考零值"
        '
        'TextBox_CutAmp_Amp
        '
        Me.TextBox_CutAmp_Amp.Location = New System.Drawing.Point(91, 14)
        Me.TextBox_CutAmp_Amp.Name = "TextBox_CutAmp_Amp"
        Me.TextBox_CutAmp_Amp.Size = New System.Drawing.Size(143, 29)
        Me.TextBox_CutAmp_Amp.TabIndex = 80
        Me.TextBox_CutAmp_Amp.Text = "30"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label26.Location = New System.Drawing.Point(11, 17)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(74, 21)
        Me.Label26.TabIndex = 79
        Me.Label26.Text = "截断幅值"
        '
        'TabPage_NLMS
        '
        Me.TabPage_NLMS.Controls.Add(Me.TextBox_NLMS_mu)
        Me.TabPage_NLMS.Controls.Add(Me.Label31)
        Me.TabPage_NLMS.Controls.Add(Me.NumericUpDown_NLMS_SplitNum)
        Me.TabPage_NLMS.Controls.Add(Me.Label30)
        Me.TabPage_NLMS.Controls.Add(Me.NumericUpDown_NLMSFilter_Iter)
        Me.TabPage_NLMS.Controls.Add(Me.Label29)
        Me.TabPage_NLMS.Controls.Add(Me.NumericUpDown_NLMSFilter_WSize)
        Me.TabPage_NLMS.Controls.Add(Me.Label28)
        Me.TabPage_NLMS.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_NLMS.Name = "TabPage_NLMS"
        Me.TabPage_NLMS.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_NLMS.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_NLMS.TabIndex = 9
        Me.TabPage_NLMS.Text = "归一化LMS滤波"
        Me.TabPage_NLMS.UseVisualStyleBackColor = True
        '
        'TextBox_NLMS_mu
        '
        Me.TextBox_NLMS_mu.Location = New System.Drawing.Point(86, 137)
        Me.TextBox_NLMS_mu.Name = "TextBox_NLMS_mu"
        Me.TextBox_NLMS_mu.Size = New System.Drawing.Size(153, 29)
        Me.TextBox_NLMS_mu.TabIndex = 85
        Me.TextBox_NLMS_mu.Text = "0.001"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label31.Location = New System.Drawing.Point(6, 140)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(74, 21)
        Me.Label31.TabIndex = 84
        Me.Label31.Text = "步长系数"
        '
        'NumericUpDown_NLMS_SplitNum
        '
        Me.NumericUpDown_NLMS_SplitNum.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_NLMS_SplitNum.Location = New System.Drawing.Point(86, 95)
        Me.NumericUpDown_NLMS_SplitNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_NLMS_SplitNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_NLMS_SplitNum.Name = "NumericUpDown_NLMS_SplitNum"
        Me.NumericUpDown_NLMS_SplitNum.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_NLMS_SplitNum.TabIndex = 83
        Me.NumericUpDown_NLMS_SplitNum.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label30.Location = New System.Drawing.Point(6, 99)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(74, 21)
        Me.Label30.TabIndex = 82
        Me.Label30.Text = "分割次数"
        '
        'NumericUpDown_NLMSFilter_Iter
        '
        Me.NumericUpDown_NLMSFilter_Iter.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_NLMSFilter_Iter.Location = New System.Drawing.Point(86, 55)
        Me.NumericUpDown_NLMSFilter_Iter.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_NLMSFilter_Iter.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_NLMSFilter_Iter.Name = "NumericUpDown_NLMSFilter_Iter"
        Me.NumericUpDown_NLMSFilter_Iter.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_NLMSFilter_Iter.TabIndex = 81
        Me.NumericUpDown_NLMSFilter_Iter.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label29.Location = New System.Drawing.Point(6, 59)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(74, 21)
        Me.Label29.TabIndex = 80
        Me.Label29.Text = "迭代次数"
        '
        'NumericUpDown_NLMSFilter_WSize
        '
        Me.NumericUpDown_NLMSFilter_WSize.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_NLMSFilter_WSize.Location = New System.Drawing.Point(86, 13)
        Me.NumericUpDown_NLMSFilter_WSize.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_NLMSFilter_WSize.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_NLMSFilter_WSize.Name = "NumericUpDown_NLMSFilter_WSize"
        Me.NumericUpDown_NLMSFilter_WSize.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_NLMSFilter_WSize.TabIndex = 79
        Me.NumericUpDown_NLMSFilter_WSize.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label28.Location = New System.Drawing.Point(6, 17)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(74, 21)
        Me.Label28.TabIndex = 78
        Me.Label28.Text = "权值个数"
        '
        'TabPage_EKF
        '
        Me.TabPage_EKF.Controls.Add(Me.TextBox_EKF_r)
        Me.TabPage_EKF.Controls.Add(Me.Label36)
        Me.TabPage_EKF.Controls.Add(Me.TextBox_EKF_q)
        Me.TabPage_EKF.Controls.Add(Me.Label35)
        Me.TabPage_EKF.Controls.Add(Me.TextBox_EKF_h)
        Me.TabPage_EKF.Controls.Add(Me.Label34)
        Me.TabPage_EKF.Controls.Add(Me.TextBox_EKF_b)
        Me.TabPage_EKF.Controls.Add(Me.Label33)
        Me.TabPage_EKF.Controls.Add(Me.TextBox_EKF_a)
        Me.TabPage_EKF.Controls.Add(Me.Label32)
        Me.TabPage_EKF.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_EKF.Name = "TabPage_EKF"
        Me.TabPage_EKF.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_EKF.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_EKF.TabIndex = 10
        Me.TabPage_EKF.Text = "卡尔曼滤波"
        Me.TabPage_EKF.UseVisualStyleBackColor = True
        '
        'TextBox_EKF_r
        '
        Me.TextBox_EKF_r.Location = New System.Drawing.Point(105, 187)
        Me.TextBox_EKF_r.Name = "TextBox_EKF_r"
        Me.TextBox_EKF_r.Size = New System.Drawing.Size(137, 29)
        Me.TextBox_EKF_r.TabIndex = 95
        Me.TextBox_EKF_r.Text = "0.05"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label36.Location = New System.Drawing.Point(9, 191)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(90, 21)
        Me.Label36.TabIndex = 94
        Me.Label36.Text = "观测协方差"
        '
        'TextBox_EKF_q
        '
        Me.TextBox_EKF_q.Location = New System.Drawing.Point(105, 144)
        Me.TextBox_EKF_q.Name = "TextBox_EKF_q"
        Me.TextBox_EKF_q.Size = New System.Drawing.Size(137, 29)
        Me.TextBox_EKF_q.TabIndex = 93
        Me.TextBox_EKF_q.Text = "0.002"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label35.Location = New System.Drawing.Point(9, 148)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(90, 21)
        Me.Label35.TabIndex = 92
        Me.Label35.Text = "噪声协方差"
        '
        'TextBox_EKF_h
        '
        Me.TextBox_EKF_h.Location = New System.Drawing.Point(105, 99)
        Me.TextBox_EKF_h.Name = "TextBox_EKF_h"
        Me.TextBox_EKF_h.Size = New System.Drawing.Size(136, 29)
        Me.TextBox_EKF_h.TabIndex = 91
        Me.TextBox_EKF_h.Text = "1"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label34.Location = New System.Drawing.Point(8, 102)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(74, 21)
        Me.Label34.TabIndex = 90
        Me.Label34.Text = "观测系数"
        '
        'TextBox_EKF_b
        '
        Me.TextBox_EKF_b.Location = New System.Drawing.Point(105, 55)
        Me.TextBox_EKF_b.Name = "TextBox_EKF_b"
        Me.TextBox_EKF_b.Size = New System.Drawing.Size(134, 29)
        Me.TextBox_EKF_b.TabIndex = 89
        Me.TextBox_EKF_b.Text = "0"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label33.Location = New System.Drawing.Point(6, 58)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(74, 21)
        Me.Label33.TabIndex = 88
        Me.Label33.Text = "控制系数"
        '
        'TextBox_EKF_a
        '
        Me.TextBox_EKF_a.Location = New System.Drawing.Point(105, 14)
        Me.TextBox_EKF_a.Name = "TextBox_EKF_a"
        Me.TextBox_EKF_a.Size = New System.Drawing.Size(134, 29)
        Me.TextBox_EKF_a.TabIndex = 87
        Me.TextBox_EKF_a.Text = "1"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label32.Location = New System.Drawing.Point(6, 17)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(74, 21)
        Me.Label32.TabIndex = 86
        Me.Label32.Text = "传输系数"
        '
        'TabPage_SavitzkyGolayFilter
        '
        Me.TabPage_SavitzkyGolayFilter.Controls.Add(Me.TextBox_SGFilter_a)
        Me.TabPage_SavitzkyGolayFilter.Controls.Add(Me.Label37)
        Me.TabPage_SavitzkyGolayFilter.Controls.Add(Me.NumericUpDown_SGFilter_m)
        Me.TabPage_SavitzkyGolayFilter.Controls.Add(Me.Label38)
        Me.TabPage_SavitzkyGolayFilter.Controls.Add(Me.NumericUpDown_SGFilter_n)
        Me.TabPage_SavitzkyGolayFilter.Controls.Add(Me.Label39)
        Me.TabPage_SavitzkyGolayFilter.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_SavitzkyGolayFilter.Name = "TabPage_SavitzkyGolayFilter"
        Me.TabPage_SavitzkyGolayFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_SavitzkyGolayFilter.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_SavitzkyGolayFilter.TabIndex = 11
        Me.TabPage_SavitzkyGolayFilter.Text = "Savitzky Golay滤波器"
        Me.TabPage_SavitzkyGolayFilter.UseVisualStyleBackColor = True
        '
        'TextBox_SGFilter_a
        '
        Me.TextBox_SGFilter_a.Location = New System.Drawing.Point(86, 100)
        Me.TextBox_SGFilter_a.Name = "TextBox_SGFilter_a"
        Me.TextBox_SGFilter_a.Size = New System.Drawing.Size(153, 29)
        Me.TextBox_SGFilter_a.TabIndex = 91
        Me.TextBox_SGFilter_a.Text = "1"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label37.Location = New System.Drawing.Point(6, 103)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(74, 21)
        Me.Label37.TabIndex = 90
        Me.Label37.Text = "间隔系数"
        '
        'NumericUpDown_SGFilter_m
        '
        Me.NumericUpDown_SGFilter_m.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_SGFilter_m.Location = New System.Drawing.Point(86, 57)
        Me.NumericUpDown_SGFilter_m.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_SGFilter_m.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_SGFilter_m.Name = "NumericUpDown_SGFilter_m"
        Me.NumericUpDown_SGFilter_m.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_SGFilter_m.TabIndex = 89
        Me.NumericUpDown_SGFilter_m.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label38.Location = New System.Drawing.Point(6, 61)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(74, 21)
        Me.Label38.TabIndex = 88
        Me.Label38.Text = "半窗宽度"
        '
        'NumericUpDown_SGFilter_n
        '
        Me.NumericUpDown_SGFilter_n.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_SGFilter_n.Location = New System.Drawing.Point(86, 15)
        Me.NumericUpDown_SGFilter_n.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_SGFilter_n.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_SGFilter_n.Name = "NumericUpDown_SGFilter_n"
        Me.NumericUpDown_SGFilter_n.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_SGFilter_n.TabIndex = 87
        Me.NumericUpDown_SGFilter_n.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label39.Location = New System.Drawing.Point(6, 19)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(74, 21)
        Me.Label39.TabIndex = 86
        Me.Label39.Text = "拟合次数"
        '
        'TabPage_WhittakerFilter
        '
        Me.TabPage_WhittakerFilter.Controls.Add(Me.TextBox_Whittaker_r)
        Me.TabPage_WhittakerFilter.Controls.Add(Me.Label40)
        Me.TabPage_WhittakerFilter.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_WhittakerFilter.Name = "TabPage_WhittakerFilter"
        Me.TabPage_WhittakerFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_WhittakerFilter.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_WhittakerFilter.TabIndex = 12
        Me.TabPage_WhittakerFilter.Text = "Whittaker滤波"
        Me.TabPage_WhittakerFilter.UseVisualStyleBackColor = True
        '
        'TextBox_Whittaker_r
        '
        Me.TextBox_Whittaker_r.Location = New System.Drawing.Point(86, 11)
        Me.TextBox_Whittaker_r.Name = "TextBox_Whittaker_r"
        Me.TextBox_Whittaker_r.Size = New System.Drawing.Size(153, 29)
        Me.TextBox_Whittaker_r.TabIndex = 93
        Me.TextBox_Whittaker_r.Text = "1"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label40.Location = New System.Drawing.Point(6, 14)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(74, 21)
        Me.Label40.TabIndex = 92
        Me.Label40.Text = "权重比值"
        '
        'ComboBox_dispVar
        '
        Me.ComboBox_dispVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_dispVar.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_dispVar.FormattingEnabled = True
        Me.ComboBox_dispVar.Location = New System.Drawing.Point(82, 57)
        Me.ComboBox_dispVar.Name = "ComboBox_dispVar"
        Me.ComboBox_dispVar.Size = New System.Drawing.Size(175, 29)
        Me.ComboBox_dispVar.TabIndex = 72
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label18.Location = New System.Drawing.Point(3, 62)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(74, 21)
        Me.Label18.TabIndex = 71
        Me.Label18.Text = "滤波序列"
        '
        'ComboBox_Filter2
        '
        Me.ComboBox_Filter2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Filter2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_Filter2.FormattingEnabled = True
        Me.ComboBox_Filter2.Location = New System.Drawing.Point(82, 14)
        Me.ComboBox_Filter2.Name = "ComboBox_Filter2"
        Me.ComboBox_Filter2.Size = New System.Drawing.Size(175, 29)
        Me.ComboBox_Filter2.TabIndex = 68
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label16.Location = New System.Drawing.Point(3, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(74, 21)
        Me.Label16.TabIndex = 67
        Me.Label16.Text = "设计类型"
        '
        'TabPage_RadialFun
        '
        Me.TabPage_RadialFun.Controls.Add(Me.ComboBox_RadialFun_type)
        Me.TabPage_RadialFun.Controls.Add(Me.Label43)
        Me.TabPage_RadialFun.Controls.Add(Me.TextBox_RadialFun_a)
        Me.TabPage_RadialFun.Controls.Add(Me.Label41)
        Me.TabPage_RadialFun.Controls.Add(Me.NumericUpDown_RadialFun_halfWSize)
        Me.TabPage_RadialFun.Controls.Add(Me.Label42)
        Me.TabPage_RadialFun.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_RadialFun.Name = "TabPage_RadialFun"
        Me.TabPage_RadialFun.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_RadialFun.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_RadialFun.TabIndex = 13
        Me.TabPage_RadialFun.Text = "径向基权滤波"
        Me.TabPage_RadialFun.UseVisualStyleBackColor = True
        '
        'TextBox_RadialFun_a
        '
        Me.TextBox_RadialFun_a.Location = New System.Drawing.Point(86, 56)
        Me.TextBox_RadialFun_a.Name = "TextBox_RadialFun_a"
        Me.TextBox_RadialFun_a.Size = New System.Drawing.Size(153, 29)
        Me.TextBox_RadialFun_a.TabIndex = 95
        Me.TextBox_RadialFun_a.Text = "1"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label41.Location = New System.Drawing.Point(6, 59)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(74, 21)
        Me.Label41.TabIndex = 94
        Me.Label41.Text = "冗余距离"
        '
        'NumericUpDown_RadialFun_halfWSize
        '
        Me.NumericUpDown_RadialFun_halfWSize.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_RadialFun_halfWSize.Location = New System.Drawing.Point(86, 13)
        Me.NumericUpDown_RadialFun_halfWSize.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_RadialFun_halfWSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_RadialFun_halfWSize.Name = "NumericUpDown_RadialFun_halfWSize"
        Me.NumericUpDown_RadialFun_halfWSize.Size = New System.Drawing.Size(153, 29)
        Me.NumericUpDown_RadialFun_halfWSize.TabIndex = 93
        Me.NumericUpDown_RadialFun_halfWSize.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label42.Location = New System.Drawing.Point(6, 17)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(74, 21)
        Me.Label42.TabIndex = 92
        Me.Label42.Text = "半窗宽度"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label43.Location = New System.Drawing.Point(6, 103)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(74, 21)
        Me.Label43.TabIndex = 96
        Me.Label43.Text = "函数类型"
        '
        'ComboBox_RadialFun_type
        '
        Me.ComboBox_RadialFun_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_RadialFun_type.FormattingEnabled = True
        Me.ComboBox_RadialFun_type.Location = New System.Drawing.Point(86, 100)
        Me.ComboBox_RadialFun_type.Name = "ComboBox_RadialFun_type"
        Me.ComboBox_RadialFun_type.Size = New System.Drawing.Size(153, 29)
        Me.ComboBox_RadialFun_type.TabIndex = 97
        '
        'TabPage_ConvFilter
        '
        Me.TabPage_ConvFilter.Controls.Add(Me.RichTextBox_Conv)
        Me.TabPage_ConvFilter.Controls.Add(Me.Label44)
        Me.TabPage_ConvFilter.Location = New System.Drawing.Point(4, 30)
        Me.TabPage_ConvFilter.Name = "TabPage_ConvFilter"
        Me.TabPage_ConvFilter.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_ConvFilter.Size = New System.Drawing.Size(245, 416)
        Me.TabPage_ConvFilter.TabIndex = 14
        Me.TabPage_ConvFilter.Text = "卷积滤波"
        Me.TabPage_ConvFilter.UseVisualStyleBackColor = True
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label44.Location = New System.Drawing.Point(6, 15)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(74, 21)
        Me.Label44.TabIndex = 93
        Me.Label44.Text = "卷积系数"
        '
        'RichTextBox_Conv
        '
        Me.RichTextBox_Conv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Conv.Location = New System.Drawing.Point(10, 39)
        Me.RichTextBox_Conv.Name = "RichTextBox_Conv"
        Me.RichTextBox_Conv.Size = New System.Drawing.Size(229, 371)
        Me.RichTextBox_Conv.TabIndex = 94
        Me.RichTextBox_Conv.Text = ""
        '
        'FormFIR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1238, 861)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ComboBox_Method)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBox_PlotInter)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Button_windowFun)
        Me.Controls.Add(Me.TextBox_NormMul)
        Me.Controls.Add(Me.CheckBox_norm)
        Me.Controls.Add(Me.ComboBox_Var)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.NumericUpDown_FilterNum)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Button_save)
        Me.Controls.Add(Me.DrawCurve1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.NumericUpDown_LimitHigh)
        Me.Controls.Add(Me.NumericUpDown_LimitLow)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.NumericUpDown_LimitF)
        Me.Controls.Add(Me.NumericUpDown_SampleF)
        Me.Controls.Add(Me.ComboBox_FilterType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormFIR"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "滤波器设计"
        CType(Me.NumericUpDown_LimitHigh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_LimitLow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_LimitF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_SampleF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_FilterNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage_Window.ResumeLayout(False)
        Me.TabPage_Window.PerformLayout()
        Me.TabPage_Solve.ResumeLayout(False)
        Me.TabPage_Solve.PerformLayout()
        Me.TabPage_IIRFun.ResumeLayout(False)
        Me.TabPage_IIRFun.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabControl_NormFilter.ResumeLayout(False)
        Me.TabPage_MaxFilter.ResumeLayout(False)
        Me.TabPage_MaxFilter.PerformLayout()
        CType(Me.NumericUpDown_maxFilterNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_MinFilter.ResumeLayout(False)
        Me.TabPage_MinFilter.PerformLayout()
        CType(Me.NumericUpDown_filterMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_MeanFilter.ResumeLayout(False)
        Me.TabPage_MeanFilter.PerformLayout()
        CType(Me.NumericUpDown_meanNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_Median.ResumeLayout(False)
        Me.TabPage_Median.PerformLayout()
        CType(Me.NumericUpDown_MedianNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_SquaredMean.ResumeLayout(False)
        Me.TabPage_SquaredMean.PerformLayout()
        CType(Me.NumericUpDown_SquaredMeanNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_SquaredFilter.ResumeLayout(False)
        Me.TabPage_SquaredFilter.PerformLayout()
        CType(Me.NumericUpDown_SquaredNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_SqrtFilter.ResumeLayout(False)
        Me.TabPage_SqrtFilter.PerformLayout()
        CType(Me.NumericUpDown_SqrtNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_limitAmp.ResumeLayout(False)
        Me.TabPage_limitAmp.PerformLayout()
        Me.TabPage_CutAmp.ResumeLayout(False)
        Me.TabPage_CutAmp.PerformLayout()
        Me.TabPage_NLMS.ResumeLayout(False)
        Me.TabPage_NLMS.PerformLayout()
        CType(Me.NumericUpDown_NLMS_SplitNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_NLMSFilter_Iter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_NLMSFilter_WSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_EKF.ResumeLayout(False)
        Me.TabPage_EKF.PerformLayout()
        Me.TabPage_SavitzkyGolayFilter.ResumeLayout(False)
        Me.TabPage_SavitzkyGolayFilter.PerformLayout()
        CType(Me.NumericUpDown_SGFilter_m, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_SGFilter_n, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_WhittakerFilter.ResumeLayout(False)
        Me.TabPage_WhittakerFilter.PerformLayout()
        Me.TabPage_RadialFun.ResumeLayout(False)
        Me.TabPage_RadialFun.PerformLayout()
        CType(Me.NumericUpDown_RadialFun_halfWSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_ConvFilter.ResumeLayout(False)
        Me.TabPage_ConvFilter.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
