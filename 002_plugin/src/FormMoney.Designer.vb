<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMoney
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMoney))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Button_Save = New System.Windows.Forms.Button()
        Me.Button_run = New System.Windows.Forms.Button()
        Me.Label_LendRRate = New System.Windows.Forms.Label()
        Me.TextBox_HunaLixi = New System.Windows.Forms.TextBox()
        Me.TextBox_huanMoney = New System.Windows.Forms.TextBox()
        Me.Label_LendRMoney = New System.Windows.Forms.Label()
        Me.ComboBox_time = New System.Windows.Forms.ComboBox()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Label_LendStartTime = New System.Windows.Forms.Label()
        Me.ComboBox_ratio = New System.Windows.Forms.ComboBox()
        Me.ComboBox_year = New System.Windows.Forms.ComboBox()
        Me.ComboBox_daiMoney = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Type = New System.Windows.Forms.ComboBox()
        Me.Label_LendYRate = New System.Windows.Forms.Label()
        Me.Label_LendMoney = New System.Windows.Forms.Label()
        Me.Label_lendType = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label_RHuanRMoney = New System.Windows.Forms.Label()
        Me.TextBox_RHuanRMoney = New System.Windows.Forms.TextBox()
        Me.TextBox_RHuanSumMoney = New System.Windows.Forms.TextBox()
        Me.Label_RHuanSumMoney = New System.Windows.Forms.Label()
        Me.Button_Paste = New System.Windows.Forms.Button()
        Me.Button_Save2 = New System.Windows.Forms.Button()
        Me.ComboBox_timeType = New System.Windows.Forms.ComboBox()
        Me.Label_rSumTime = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox_rRate = New System.Windows.Forms.TextBox()
        Me.Label_rSumRate = New System.Windows.Forms.Label()
        Me.RadioButton_SimpleRate = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.ListView_calcRate = New System.Windows.Forms.ListView()
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.NumericUpDown_SumNum = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox_ServceCharge = New System.Windows.Forms.ComboBox()
        Me.ComboBox_sumMoney = New System.Windows.Forms.ComboBox()
        Me.Label_rSumNum = New System.Windows.Forms.Label()
        Me.Label_rSumCharge = New System.Windows.Forms.Label()
        Me.Label_rSumMoney = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.NumericUpDown_SumNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(886, 627)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 20
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.ListView1)
        Me.TabPage1.Controls.Add(Me.Button_Save)
        Me.TabPage1.Controls.Add(Me.Button_run)
        Me.TabPage1.Controls.Add(Me.Label_LendRRate)
        Me.TabPage1.Controls.Add(Me.TextBox_HunaLixi)
        Me.TabPage1.Controls.Add(Me.TextBox_huanMoney)
        Me.TabPage1.Controls.Add(Me.Label_LendRMoney)
        Me.TabPage1.Controls.Add(Me.ComboBox_time)
        Me.TabPage1.Controls.Add(Me.DateTimePicker1)
        Me.TabPage1.Controls.Add(Me.Label_LendStartTime)
        Me.TabPage1.Controls.Add(Me.ComboBox_ratio)
        Me.TabPage1.Controls.Add(Me.ComboBox_year)
        Me.TabPage1.Controls.Add(Me.ComboBox_daiMoney)
        Me.TabPage1.Controls.Add(Me.ComboBox_Type)
        Me.TabPage1.Controls.Add(Me.Label_LendYRate)
        Me.TabPage1.Controls.Add(Me.Label_LendMoney)
        Me.TabPage1.Controls.Add(Me.Label_lendType)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(878, 594)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "常规贷款"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Maroon
        Me.Label4.Location = New System.Drawing.Point(356, 147)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(341, 20)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "注意:本程序计算结果仅供参考,实际请以银行结果为准!"
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(3, 180)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(868, 406)
        Me.ListView1.TabIndex = 36
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "时间"
        Me.ColumnHeader2.Width = 66
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "当月还款金额"
        Me.ColumnHeader3.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "当月还款利息"
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "当月还款本金"
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "目前总还款金额"
        Me.ColumnHeader6.Width = 110
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "目前总还款利息"
        Me.ColumnHeader7.Width = 110
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "剩余还款金额"
        Me.ColumnHeader8.Width = 100
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "实际总还款本金"
        Me.ColumnHeader9.Width = 110
        '
        'Button_Save
        '
        Me.Button_Save.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Save.Location = New System.Drawing.Point(774, 43)
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.Size = New System.Drawing.Size(92, 31)
        Me.Button_Save.TabIndex = 35
        Me.Button_Save.Text = "保存"
        Me.Button_Save.UseVisualStyleBackColor = True
        '
        'Button_run
        '
        Me.Button_run.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_run.Location = New System.Drawing.Point(774, 9)
        Me.Button_run.Name = "Button_run"
        Me.Button_run.Size = New System.Drawing.Size(92, 31)
        Me.Button_run.TabIndex = 34
        Me.Button_run.Text = "计算"
        Me.Button_run.UseVisualStyleBackColor = True
        '
        'Label_LendRRate
        '
        Me.Label_LendRRate.AutoSize = True
        Me.Label_LendRRate.Location = New System.Drawing.Point(356, 47)
        Me.Label_LendRRate.Name = "Label_LendRRate"
        Me.Label_LendRRate.Size = New System.Drawing.Size(103, 20)
        Me.Label_LendRRate.TabIndex = 33
        Me.Label_LendRRate.Text = "总还款利息(元)"
        '
        'TextBox_HunaLixi
        '
        Me.TextBox_HunaLixi.Location = New System.Drawing.Point(468, 44)
        Me.TextBox_HunaLixi.Name = "TextBox_HunaLixi"
        Me.TextBox_HunaLixi.ReadOnly = True
        Me.TextBox_HunaLixi.Size = New System.Drawing.Size(178, 26)
        Me.TextBox_HunaLixi.TabIndex = 32
        '
        'TextBox_huanMoney
        '
        Me.TextBox_huanMoney.Location = New System.Drawing.Point(468, 12)
        Me.TextBox_huanMoney.Name = "TextBox_huanMoney"
        Me.TextBox_huanMoney.ReadOnly = True
        Me.TextBox_huanMoney.Size = New System.Drawing.Size(178, 26)
        Me.TextBox_huanMoney.TabIndex = 31
        '
        'Label_LendRMoney
        '
        Me.Label_LendRMoney.AutoSize = True
        Me.Label_LendRMoney.Location = New System.Drawing.Point(356, 15)
        Me.Label_LendRMoney.Name = "Label_LendRMoney"
        Me.Label_LendRMoney.Size = New System.Drawing.Size(103, 20)
        Me.Label_LendRMoney.TabIndex = 30
        Me.Label_LendRMoney.Text = "总还款金额(元)"
        '
        'ComboBox_time
        '
        Me.ComboBox_time.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_time.FormattingEnabled = True
        Me.ComboBox_time.Items.AddRange(New Object() {"贷款时间(年)", "贷款时间(月)"})
        Me.ComboBox_time.Location = New System.Drawing.Point(14, 80)
        Me.ComboBox_time.Name = "ComboBox_time"
        Me.ComboBox_time.Size = New System.Drawing.Size(102, 28)
        Me.ComboBox_time.TabIndex = 29
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(122, 148)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(178, 26)
        Me.DateTimePicker1.TabIndex = 28
        '
        'Label_LendStartTime
        '
        Me.Label_LendStartTime.AutoSize = True
        Me.Label_LendStartTime.Location = New System.Drawing.Point(10, 147)
        Me.Label_LendStartTime.Name = "Label_LendStartTime"
        Me.Label_LendStartTime.Size = New System.Drawing.Size(93, 20)
        Me.Label_LendStartTime.TabIndex = 27
        Me.Label_LendStartTime.Text = "贷款起始时间"
        '
        'ComboBox_ratio
        '
        Me.ComboBox_ratio.FormattingEnabled = True
        Me.ComboBox_ratio.Items.AddRange(New Object() {"3.2", "4.9", "5.6", "5.88", "6.2"})
        Me.ComboBox_ratio.Location = New System.Drawing.Point(122, 114)
        Me.ComboBox_ratio.Name = "ComboBox_ratio"
        Me.ComboBox_ratio.Size = New System.Drawing.Size(178, 28)
        Me.ComboBox_ratio.TabIndex = 26
        '
        'ComboBox_year
        '
        Me.ComboBox_year.FormattingEnabled = True
        Me.ComboBox_year.Items.AddRange(New Object() {"30", "25", "20", "15", "10", "5"})
        Me.ComboBox_year.Location = New System.Drawing.Point(122, 80)
        Me.ComboBox_year.Name = "ComboBox_year"
        Me.ComboBox_year.Size = New System.Drawing.Size(178, 28)
        Me.ComboBox_year.TabIndex = 25
        '
        'ComboBox_daiMoney
        '
        Me.ComboBox_daiMoney.FormattingEnabled = True
        Me.ComboBox_daiMoney.Items.AddRange(New Object() {"100,0000", "80,0000", "60,0000", "40,0000", "20,0000"})
        Me.ComboBox_daiMoney.Location = New System.Drawing.Point(122, 46)
        Me.ComboBox_daiMoney.Name = "ComboBox_daiMoney"
        Me.ComboBox_daiMoney.Size = New System.Drawing.Size(178, 28)
        Me.ComboBox_daiMoney.TabIndex = 24
        '
        'ComboBox_Type
        '
        Me.ComboBox_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Type.FormattingEnabled = True
        Me.ComboBox_Type.Items.AddRange(New Object() {"等额本息", "等额本金", "先息后本", "一次还本付息"})
        Me.ComboBox_Type.Location = New System.Drawing.Point(122, 12)
        Me.ComboBox_Type.Name = "ComboBox_Type"
        Me.ComboBox_Type.Size = New System.Drawing.Size(178, 28)
        Me.ComboBox_Type.TabIndex = 23
        '
        'Label_LendYRate
        '
        Me.Label_LendYRate.AutoSize = True
        Me.Label_LendYRate.Location = New System.Drawing.Point(10, 117)
        Me.Label_LendYRate.Name = "Label_LendYRate"
        Me.Label_LendYRate.Size = New System.Drawing.Size(101, 20)
        Me.Label_LendYRate.TabIndex = 22
        Me.Label_LendYRate.Text = "贷款年利率(%)"
        '
        'Label_LendMoney
        '
        Me.Label_LendMoney.AutoSize = True
        Me.Label_LendMoney.Location = New System.Drawing.Point(10, 49)
        Me.Label_LendMoney.Name = "Label_LendMoney"
        Me.Label_LendMoney.Size = New System.Drawing.Size(89, 20)
        Me.Label_LendMoney.TabIndex = 21
        Me.Label_LendMoney.Text = "贷款金额(元)"
        '
        'Label_lendType
        '
        Me.Label_lendType.AutoSize = True
        Me.Label_lendType.Location = New System.Drawing.Point(10, 15)
        Me.Label_lendType.Name = "Label_lendType"
        Me.Label_lendType.Size = New System.Drawing.Size(65, 20)
        Me.Label_lendType.TabIndex = 20
        Me.Label_lendType.Text = "贷款方式"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label_RHuanRMoney)
        Me.TabPage2.Controls.Add(Me.TextBox_RHuanRMoney)
        Me.TabPage2.Controls.Add(Me.TextBox_RHuanSumMoney)
        Me.TabPage2.Controls.Add(Me.Label_RHuanSumMoney)
        Me.TabPage2.Controls.Add(Me.Button_Paste)
        Me.TabPage2.Controls.Add(Me.Button_Save2)
        Me.TabPage2.Controls.Add(Me.ComboBox_timeType)
        Me.TabPage2.Controls.Add(Me.Label_rSumTime)
        Me.TabPage2.Controls.Add(Me.Button1)
        Me.TabPage2.Controls.Add(Me.TextBox_rRate)
        Me.TabPage2.Controls.Add(Me.Label_rSumRate)
        Me.TabPage2.Controls.Add(Me.RadioButton_SimpleRate)
        Me.TabPage2.Controls.Add(Me.RadioButton1)
        Me.TabPage2.Controls.Add(Me.ListView_calcRate)
        Me.TabPage2.Controls.Add(Me.NumericUpDown_SumNum)
        Me.TabPage2.Controls.Add(Me.ComboBox_ServceCharge)
        Me.TabPage2.Controls.Add(Me.ComboBox_sumMoney)
        Me.TabPage2.Controls.Add(Me.Label_rSumNum)
        Me.TabPage2.Controls.Add(Me.Label_rSumCharge)
        Me.TabPage2.Controls.Add(Me.Label_rSumMoney)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(878, 594)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "利率反算"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label_RHuanRMoney
        '
        Me.Label_RHuanRMoney.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_RHuanRMoney.AutoSize = True
        Me.Label_RHuanRMoney.Location = New System.Drawing.Point(430, 43)
        Me.Label_RHuanRMoney.Name = "Label_RHuanRMoney"
        Me.Label_RHuanRMoney.Size = New System.Drawing.Size(103, 20)
        Me.Label_RHuanRMoney.TabIndex = 43
        Me.Label_RHuanRMoney.Text = "总还款利息(元)"
        '
        'TextBox_RHuanRMoney
        '
        Me.TextBox_RHuanRMoney.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_RHuanRMoney.Location = New System.Drawing.Point(542, 40)
        Me.TextBox_RHuanRMoney.Name = "TextBox_RHuanRMoney"
        Me.TextBox_RHuanRMoney.ReadOnly = True
        Me.TextBox_RHuanRMoney.Size = New System.Drawing.Size(178, 26)
        Me.TextBox_RHuanRMoney.TabIndex = 42
        '
        'TextBox_RHuanSumMoney
        '
        Me.TextBox_RHuanSumMoney.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_RHuanSumMoney.Location = New System.Drawing.Point(542, 8)
        Me.TextBox_RHuanSumMoney.Name = "TextBox_RHuanSumMoney"
        Me.TextBox_RHuanSumMoney.ReadOnly = True
        Me.TextBox_RHuanSumMoney.Size = New System.Drawing.Size(178, 26)
        Me.TextBox_RHuanSumMoney.TabIndex = 41
        '
        'Label_RHuanSumMoney
        '
        Me.Label_RHuanSumMoney.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_RHuanSumMoney.AutoSize = True
        Me.Label_RHuanSumMoney.Location = New System.Drawing.Point(430, 11)
        Me.Label_RHuanSumMoney.Name = "Label_RHuanSumMoney"
        Me.Label_RHuanSumMoney.Size = New System.Drawing.Size(103, 20)
        Me.Label_RHuanSumMoney.TabIndex = 40
        Me.Label_RHuanSumMoney.Text = "总还款金额(元)"
        '
        'Button_Paste
        '
        Me.Button_Paste.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Paste.Location = New System.Drawing.Point(774, 105)
        Me.Button_Paste.Name = "Button_Paste"
        Me.Button_Paste.Size = New System.Drawing.Size(92, 31)
        Me.Button_Paste.TabIndex = 39
        Me.Button_Paste.Text = "粘贴"
        Me.Button_Paste.UseVisualStyleBackColor = True
        '
        'Button_Save2
        '
        Me.Button_Save2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Save2.Location = New System.Drawing.Point(774, 46)
        Me.Button_Save2.Name = "Button_Save2"
        Me.Button_Save2.Size = New System.Drawing.Size(92, 31)
        Me.Button_Save2.TabIndex = 38
        Me.Button_Save2.Text = "保存"
        Me.Button_Save2.UseVisualStyleBackColor = True
        '
        'ComboBox_timeType
        '
        Me.ComboBox_timeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_timeType.FormattingEnabled = True
        Me.ComboBox_timeType.Items.AddRange(New Object() {"年", "月", "日", "周"})
        Me.ComboBox_timeType.Location = New System.Drawing.Point(93, 111)
        Me.ComboBox_timeType.Name = "ComboBox_timeType"
        Me.ComboBox_timeType.Size = New System.Drawing.Size(178, 28)
        Me.ComboBox_timeType.TabIndex = 37
        '
        'Label_rSumTime
        '
        Me.Label_rSumTime.AutoSize = True
        Me.Label_rSumTime.Location = New System.Drawing.Point(8, 114)
        Me.Label_rSumTime.Name = "Label_rSumTime"
        Me.Label_rSumTime.Size = New System.Drawing.Size(79, 20)
        Me.Label_rSumTime.TabIndex = 36
        Me.Label_rSumTime.Text = "每期数单位"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(774, 9)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(92, 31)
        Me.Button1.TabIndex = 35
        Me.Button1.Text = "计算"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox_rRate
        '
        Me.TextBox_rRate.Location = New System.Drawing.Point(542, 110)
        Me.TextBox_rRate.Name = "TextBox_rRate"
        Me.TextBox_rRate.ReadOnly = True
        Me.TextBox_rRate.Size = New System.Drawing.Size(178, 26)
        Me.TextBox_rRate.TabIndex = 32
        '
        'Label_rSumRate
        '
        Me.Label_rSumRate.AutoSize = True
        Me.Label_rSumRate.Location = New System.Drawing.Point(457, 113)
        Me.Label_rSumRate.Name = "Label_rSumRate"
        Me.Label_rSumRate.Size = New System.Drawing.Size(79, 20)
        Me.Label_rSumRate.TabIndex = 31
        Me.Label_rSumRate.Text = "反算年利率"
        '
        'RadioButton_SimpleRate
        '
        Me.RadioButton_SimpleRate.AutoSize = True
        Me.RadioButton_SimpleRate.Checked = True
        Me.RadioButton_SimpleRate.Location = New System.Drawing.Point(307, 76)
        Me.RadioButton_SimpleRate.Name = "RadioButton_SimpleRate"
        Me.RadioButton_SimpleRate.Size = New System.Drawing.Size(83, 24)
        Me.RadioButton_SimpleRate.TabIndex = 30
        Me.RadioButton_SimpleRate.TabStop = True
        Me.RadioButton_SimpleRate.Text = "单利计算"
        Me.RadioButton_SimpleRate.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(307, 113)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(83, 24)
        Me.RadioButton1.TabIndex = 29
        Me.RadioButton1.Text = "复利计算"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'ListView_calcRate
        '
        Me.ListView_calcRate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_calcRate.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14})
        Me.ListView_calcRate.FullRowSelect = True
        Me.ListView_calcRate.GridLines = True
        Me.ListView_calcRate.HideSelection = False
        Me.ListView_calcRate.Location = New System.Drawing.Point(8, 150)
        Me.ListView_calcRate.Name = "ListView_calcRate"
        Me.ListView_calcRate.Size = New System.Drawing.Size(858, 436)
        Me.ListView_calcRate.TabIndex = 28
        Me.ListView_calcRate.UseCompatibleStateImageBehavior = False
        Me.ListView_calcRate.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "第几期(贷)"
        Me.ColumnHeader10.Width = 111
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "手续费"
        Me.ColumnHeader11.Width = 161
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "还款金额"
        Me.ColumnHeader12.Width = 195
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "贷款本金"
        Me.ColumnHeader13.Width = 160
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "备注"
        Me.ColumnHeader14.Width = 157
        '
        'NumericUpDown_SumNum
        '
        Me.NumericUpDown_SumNum.Location = New System.Drawing.Point(93, 79)
        Me.NumericUpDown_SumNum.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown_SumNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_SumNum.Name = "NumericUpDown_SumNum"
        Me.NumericUpDown_SumNum.Size = New System.Drawing.Size(178, 26)
        Me.NumericUpDown_SumNum.TabIndex = 27
        Me.NumericUpDown_SumNum.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ComboBox_ServceCharge
        '
        Me.ComboBox_ServceCharge.FormattingEnabled = True
        Me.ComboBox_ServceCharge.Items.AddRange(New Object() {"100,0000", "80,0000", "60,0000", "40,0000", "20,0000", "10,0000", "2000", "1000"})
        Me.ComboBox_ServceCharge.Location = New System.Drawing.Point(93, 43)
        Me.ComboBox_ServceCharge.Name = "ComboBox_ServceCharge"
        Me.ComboBox_ServceCharge.Size = New System.Drawing.Size(178, 28)
        Me.ComboBox_ServceCharge.TabIndex = 26
        '
        'ComboBox_sumMoney
        '
        Me.ComboBox_sumMoney.FormattingEnabled = True
        Me.ComboBox_sumMoney.Items.AddRange(New Object() {"100,0000", "80,0000", "60,0000", "40,0000", "20,0000", "10,0000", "2000", "1000"})
        Me.ComboBox_sumMoney.Location = New System.Drawing.Point(93, 9)
        Me.ComboBox_sumMoney.Name = "ComboBox_sumMoney"
        Me.ComboBox_sumMoney.Size = New System.Drawing.Size(178, 28)
        Me.ComboBox_sumMoney.TabIndex = 25
        '
        'Label_rSumNum
        '
        Me.Label_rSumNum.AutoSize = True
        Me.Label_rSumNum.Location = New System.Drawing.Point(8, 79)
        Me.Label_rSumNum.Name = "Label_rSumNum"
        Me.Label_rSumNum.Size = New System.Drawing.Size(79, 20)
        Me.Label_rSumNum.TabIndex = 23
        Me.Label_rSumNum.Text = "贷款总期数"
        '
        'Label_rSumCharge
        '
        Me.Label_rSumCharge.AutoSize = True
        Me.Label_rSumCharge.Location = New System.Drawing.Point(8, 44)
        Me.Label_rSumCharge.Name = "Label_rSumCharge"
        Me.Label_rSumCharge.Size = New System.Drawing.Size(79, 20)
        Me.Label_rSumCharge.TabIndex = 22
        Me.Label_rSumCharge.Text = "贷款手续费"
        '
        'Label_rSumMoney
        '
        Me.Label_rSumMoney.AutoSize = True
        Me.Label_rSumMoney.Location = New System.Drawing.Point(8, 12)
        Me.Label_rSumMoney.Name = "Label_rSumMoney"
        Me.Label_rSumMoney.Size = New System.Drawing.Size(79, 20)
        Me.Label_rSumMoney.TabIndex = 21
        Me.Label_rSumMoney.Text = "贷款总金额"
        '
        'FormMoney
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(886, 627)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "FormMoney"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "贷款计算"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.NumericUpDown_SumNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Button_run As System.Windows.Forms.Button
    Friend WithEvents Label_LendRRate As System.Windows.Forms.Label
    Friend WithEvents TextBox_HunaLixi As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_huanMoney As System.Windows.Forms.TextBox
    Friend WithEvents Label_LendRMoney As System.Windows.Forms.Label
    Friend WithEvents ComboBox_time As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label_LendStartTime As System.Windows.Forms.Label
    Friend WithEvents ComboBox_ratio As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_year As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_daiMoney As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Type As System.Windows.Forms.ComboBox
    Friend WithEvents Label_LendYRate As System.Windows.Forms.Label
    Friend WithEvents Label_LendMoney As System.Windows.Forms.Label
    Friend WithEvents Label_lendType As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TextBox_rRate As System.Windows.Forms.TextBox
    Friend WithEvents Label_rSumRate As System.Windows.Forms.Label
    Friend WithEvents RadioButton_SimpleRate As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents ListView_calcRate As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents NumericUpDown_SumNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox_ServceCharge As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_sumMoney As System.Windows.Forms.ComboBox
    Friend WithEvents Label_rSumNum As System.Windows.Forms.Label
    Friend WithEvents Label_rSumCharge As System.Windows.Forms.Label
    Friend WithEvents Label_rSumMoney As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBox_timeType As System.Windows.Forms.ComboBox
    Friend WithEvents Label_rSumTime As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button_Save2 As System.Windows.Forms.Button
    Friend WithEvents Button_Paste As System.Windows.Forms.Button
    Friend WithEvents Label_RHuanRMoney As System.Windows.Forms.Label
    Friend WithEvents TextBox_RHuanRMoney As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_RHuanSumMoney As System.Windows.Forms.TextBox
    Friend WithEvents Label_RHuanSumMoney As System.Windows.Forms.Label
End Class
