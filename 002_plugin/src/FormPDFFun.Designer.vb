<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPDFFun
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPDFFun))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DrawCurve_ = New TalteVio.DrawCurve()
        Me.WebBrowser_ = New System.Windows.Forms.WebBrowser()
        Me.ComboBox_data = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListView_ = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ProgressBar_Process = New System.Windows.Forms.ProgressBar()
        Me.ListView_res = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.查看ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.NumericUpDown_threadNum = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button_Solve = New System.Windows.Forms.Button()
        Me.Button_Stop = New System.Windows.Forms.Button()
        Me.CheckBox_SWO2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_SWO = New System.Windows.Forms.CheckBox()
        Me.CheckBox_SC_Slow = New System.Windows.Forms.CheckBox()
        Me.CheckBox_SC_Fast = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Run = New System.Windows.Forms.CheckBox()
        Me.CheckBox_GTO = New System.Windows.Forms.CheckBox()
        Me.CheckBox_LG2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_LG = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown_nbirdNum = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_error = New System.Windows.Forms.TextBox()
        Me.Label_error = New System.Windows.Forms.Label()
        Me.NumericUpDown_IterNum = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.导出ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SplitContainer1.Panel1.SuspendLayout
        Me.SplitContainer1.Panel2.SuspendLayout
        Me.SplitContainer1.SuspendLayout
        Me.TabPage2.SuspendLayout
        Me.ContextMenuStrip1.SuspendLayout
        Me.GroupBox1.SuspendLayout
        CType(Me.NumericUpDown_threadNum,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.NumericUpDown_nbirdNum,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.NumericUpDown_IterNum,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ContextMenuStrip2.SuspendLayout
        Me.SuspendLayout
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ItemSize = New System.Drawing.Size(120, 26)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1209, 748)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer1)
        Me.TabPage1.Controls.Add(Me.ComboBox_data)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.ListView_)
        Me.TabPage1.Location = New System.Drawing.Point(4, 30)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1201, 714)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "常规"
        Me.TabPage1.UseVisualStyleBackColor = true
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(262, 6)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DrawCurve_)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser_)
        Me.SplitContainer1.Size = New System.Drawing.Size(931, 700)
        Me.SplitContainer1.SplitterDistance = 349
        Me.SplitContainer1.TabIndex = 5
        '
        'DrawCurve_
        '
        Me.DrawCurve_.Axis_Long_Line = 14
        Me.DrawCurve_.Axis_Short_Line = 8
        Me.DrawCurve_.Axis_X_Format = CType(0,Byte)
        Me.DrawCurve_.Axis_X_Start = Double.NegativeInfinity
        Me.DrawCurve_.Axis_X_Step = Double.NegativeInfinity
        Me.DrawCurve_.Axis_X_Text = "Time(s)"
        Me.DrawCurve_.Axis_Y_Left_Start = Double.NegativeInfinity
        Me.DrawCurve_.Axis_Y_Left_Step = Double.NegativeInfinity
        Me.DrawCurve_.Axis_Y_Left_Text = "Pressure(MPa)"
        Me.DrawCurve_.Axis_Y_Right_Start = Double.NegativeInfinity
        Me.DrawCurve_.Axis_Y_Right_Step = Double.NegativeInfinity
        Me.DrawCurve_.Axis_Y_Right_Text = "y2"
        Me.DrawCurve_.AxisBackColor = System.Drawing.Color.White
        Me.DrawCurve_.AxisTextFont = New System.Drawing.Font("宋体", 12!)
        Me.DrawCurve_.AxisValueFont = New System.Drawing.Font("宋体", 10.5!)
        Me.DrawCurve_.BackgroundImage = CType(resources.GetObject("DrawCurve_.BackgroundImage"),System.Drawing.Image)
        Me.DrawCurve_.DispN = 3
        Me.DrawCurve_.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrawCurve_.DrawBackColor = System.Drawing.Color.White
        Me.DrawCurve_.DrawType = CType(0,Byte)
        Me.DrawCurve_.IsAutoMoveInTime = true
        Me.DrawCurve_.IsDoubleYAxis = false
        Me.DrawCurve_.IsFillLine = true
        Me.DrawCurve_.IsShowGrid = true
        Me.DrawCurve_.IsShowLabel = false
        Me.DrawCurve_.IsShowLeftYAxis = true
        Me.DrawCurve_.IsShowRightYAxis = false
        Me.DrawCurve_.IsShowTitle = true
        Me.DrawCurve_.IsShowXAxis = true
        Me.DrawCurve_.LabelBackColor = System.Drawing.Color.Transparent
        Me.DrawCurve_.LabelFont = New System.Drawing.Font("宋体", 11!)
        Me.DrawCurve_.LabelLineLong = 32
        Me.DrawCurve_.Location = New System.Drawing.Point(0, 0)
        Me.DrawCurve_.Margin = New System.Windows.Forms.Padding(8, 9, 8, 9)
        Me.DrawCurve_.MaxN = 2000
        Me.DrawCurve_.Name = "DrawCurve_"
        Me.DrawCurve_.ReSizeTime = 64
        Me.DrawCurve_.Size = New System.Drawing.Size(931, 349)
        Me.DrawCurve_.TabIndex = 2
        Me.DrawCurve_.TimeAddInteral = 1000
        Me.DrawCurve_.Title = "P-T"
        Me.DrawCurve_.TitleFont = New System.Drawing.Font("宋体", 12!)
        Me.DrawCurve_.X_Is_Incremental = true
        Me.DrawCurve_.X_IsSame = true
        Me.DrawCurve_.ZoomTime = 64
        '
        'WebBrowser_
        '
        Me.WebBrowser_.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser_.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser_.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser_.Name = "WebBrowser_"
        Me.WebBrowser_.Size = New System.Drawing.Size(931, 347)
        Me.WebBrowser_.TabIndex = 0
        '
        'ComboBox_data
        '
        Me.ComboBox_data.FormattingEnabled = true
        Me.ComboBox_data.Location = New System.Drawing.Point(82, 6)
        Me.ComboBox_data.Name = "ComboBox_data"
        Me.ComboBox_data.Size = New System.Drawing.Size(174, 29)
        Me.ComboBox_data.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(2, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 21)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "数据样本"
        '
        'ListView_
        '
        Me.ListView_.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.ListView_.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView_.ContextMenuStrip = Me.ContextMenuStrip2
        Me.ListView_.FullRowSelect = true
        Me.ListView_.GridLines = true
        Me.ListView_.HideSelection = false
        Me.ListView_.Location = New System.Drawing.Point(6, 41)
        Me.ListView_.MultiSelect = false
        Me.ListView_.Name = "ListView_"
        Me.ListView_.Size = New System.Drawing.Size(250, 667)
        Me.ListView_.TabIndex = 1
        Me.ListView_.UseCompatibleStateImageBehavior = false
        Me.ListView_.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "名称"
        Me.ColumnHeader2.Width = 196
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ProgressBar_Process)
        Me.TabPage2.Controls.Add(Me.ListView_res)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 30)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1201, 714)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "匹配"
        Me.TabPage2.UseVisualStyleBackColor = true
        '
        'ProgressBar_Process
        '
        Me.ProgressBar_Process.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ProgressBar_Process.Location = New System.Drawing.Point(8, 199)
        Me.ProgressBar_Process.Maximum = 1000
        Me.ProgressBar_Process.Name = "ProgressBar_Process"
        Me.ProgressBar_Process.Size = New System.Drawing.Size(1185, 49)
        Me.ProgressBar_Process.TabIndex = 2
        '
        'ListView_res
        '
        Me.ListView_res.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ListView_res.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.ListView_res.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView_res.FullRowSelect = true
        Me.ListView_res.GridLines = true
        Me.ListView_res.HideSelection = false
        Me.ListView_res.Location = New System.Drawing.Point(8, 254)
        Me.ListView_res.MultiSelect = false
        Me.ListView_res.Name = "ListView_res"
        Me.ListView_res.Size = New System.Drawing.Size(1185, 452)
        Me.ListView_res.TabIndex = 1
        Me.ListView_res.UseCompatibleStateImageBehavior = false
        Me.ListView_res.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "排名"
        Me.ColumnHeader3.Width = 109
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "概率函数"
        Me.ColumnHeader4.Width = 375
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "误差平方和"
        Me.ColumnHeader5.Width = 260
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.查看ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(113, 30)
        '
        '查看ToolStripMenuItem
        '
        Me.查看ToolStripMenuItem.Name = "查看ToolStripMenuItem"
        Me.查看ToolStripMenuItem.Size = New System.Drawing.Size(112, 26)
        Me.查看ToolStripMenuItem.Text = "查看"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_threadNum)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Button_Solve)
        Me.GroupBox1.Controls.Add(Me.Button_Stop)
        Me.GroupBox1.Controls.Add(Me.CheckBox_SWO2)
        Me.GroupBox1.Controls.Add(Me.CheckBox_SWO)
        Me.GroupBox1.Controls.Add(Me.CheckBox_SC_Slow)
        Me.GroupBox1.Controls.Add(Me.CheckBox_SC_Fast)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Run)
        Me.GroupBox1.Controls.Add(Me.CheckBox_GTO)
        Me.GroupBox1.Controls.Add(Me.CheckBox_LG2)
        Me.GroupBox1.Controls.Add(Me.CheckBox_LG)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_nbirdNum)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TextBox_error)
        Me.GroupBox1.Controls.Add(Me.Label_error)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_IterNum)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1185, 187)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "参数设置"
        '
        'NumericUpDown_threadNum
        '
        Me.NumericUpDown_threadNum.Location = New System.Drawing.Point(88, 110)
        Me.NumericUpDown_threadNum.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.NumericUpDown_threadNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_threadNum.Name = "NumericUpDown_threadNum"
        Me.NumericUpDown_threadNum.Size = New System.Drawing.Size(177, 29)
        Me.NumericUpDown_threadNum.TabIndex = 25
        Me.NumericUpDown_threadNum.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(8, 113)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 21)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "线程数量"
        '
        'Button_Solve
        '
        Me.Button_Solve.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Button_Solve.Location = New System.Drawing.Point(974, 138)
        Me.Button_Solve.Name = "Button_Solve"
        Me.Button_Solve.Size = New System.Drawing.Size(96, 37)
        Me.Button_Solve.TabIndex = 19
        Me.Button_Solve.Text = "求解"
        Me.Button_Solve.UseVisualStyleBackColor = true
        '
        'Button_Stop
        '
        Me.Button_Stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Button_Stop.Location = New System.Drawing.Point(1083, 138)
        Me.Button_Stop.Name = "Button_Stop"
        Me.Button_Stop.Size = New System.Drawing.Size(96, 37)
        Me.Button_Stop.TabIndex = 18
        Me.Button_Stop.Text = "停止"
        Me.Button_Stop.UseVisualStyleBackColor = true
        '
        'CheckBox_SWO2
        '
        Me.CheckBox_SWO2.AutoSize = true
        Me.CheckBox_SWO2.Location = New System.Drawing.Point(464, 148)
        Me.CheckBox_SWO2.Name = "CheckBox_SWO2"
        Me.CheckBox_SWO2.Size = New System.Drawing.Size(156, 25)
        Me.CheckBox_SWO2.TabIndex = 17
        Me.CheckBox_SWO2.Text = "启用SWO2求解器"
        Me.CheckBox_SWO2.UseVisualStyleBackColor = true
        '
        'CheckBox_SWO
        '
        Me.CheckBox_SWO.AutoSize = true
        Me.CheckBox_SWO.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox_SWO.Checked = true
        Me.CheckBox_SWO.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_SWO.Location = New System.Drawing.Point(464, 106)
        Me.CheckBox_SWO.Name = "CheckBox_SWO"
        Me.CheckBox_SWO.Size = New System.Drawing.Size(147, 25)
        Me.CheckBox_SWO.TabIndex = 16
        Me.CheckBox_SWO.Text = "启用SWO求解器"
        Me.CheckBox_SWO.UseVisualStyleBackColor = true
        '
        'CheckBox_SC_Slow
        '
        Me.CheckBox_SC_Slow.AutoSize = true
        Me.CheckBox_SC_Slow.Location = New System.Drawing.Point(464, 64)
        Me.CheckBox_SC_Slow.Name = "CheckBox_SC_Slow"
        Me.CheckBox_SC_Slow.Size = New System.Drawing.Size(172, 25)
        Me.CheckBox_SC_Slow.TabIndex = 15
        Me.CheckBox_SC_Slow.Text = "启用SC_Slow求解器"
        Me.CheckBox_SC_Slow.UseVisualStyleBackColor = true
        '
        'CheckBox_SC_Fast
        '
        Me.CheckBox_SC_Fast.AutoSize = true
        Me.CheckBox_SC_Fast.Checked = true
        Me.CheckBox_SC_Fast.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_SC_Fast.Location = New System.Drawing.Point(464, 22)
        Me.CheckBox_SC_Fast.Name = "CheckBox_SC_Fast"
        Me.CheckBox_SC_Fast.Size = New System.Drawing.Size(167, 25)
        Me.CheckBox_SC_Fast.TabIndex = 14
        Me.CheckBox_SC_Fast.Text = "启用SC_Fast求解器"
        Me.CheckBox_SC_Fast.UseVisualStyleBackColor = true
        '
        'CheckBox_Run
        '
        Me.CheckBox_Run.AutoSize = true
        Me.CheckBox_Run.Location = New System.Drawing.Point(295, 148)
        Me.CheckBox_Run.Name = "CheckBox_Run"
        Me.CheckBox_Run.Size = New System.Drawing.Size(139, 25)
        Me.CheckBox_Run.TabIndex = 13
        Me.CheckBox_Run.Text = "启用Run求解器"
        Me.CheckBox_Run.UseVisualStyleBackColor = true
        '
        'CheckBox_GTO
        '
        Me.CheckBox_GTO.AutoSize = true
        Me.CheckBox_GTO.Location = New System.Drawing.Point(295, 106)
        Me.CheckBox_GTO.Name = "CheckBox_GTO"
        Me.CheckBox_GTO.Size = New System.Drawing.Size(143, 25)
        Me.CheckBox_GTO.TabIndex = 12
        Me.CheckBox_GTO.Text = "启用GTO求解器"
        Me.CheckBox_GTO.UseVisualStyleBackColor = true
        '
        'CheckBox_LG2
        '
        Me.CheckBox_LG2.AutoSize = true
        Me.CheckBox_LG2.Location = New System.Drawing.Point(295, 67)
        Me.CheckBox_LG2.Name = "CheckBox_LG2"
        Me.CheckBox_LG2.Size = New System.Drawing.Size(138, 25)
        Me.CheckBox_LG2.TabIndex = 11
        Me.CheckBox_LG2.Text = "启用LG2求解器"
        Me.CheckBox_LG2.UseVisualStyleBackColor = true
        '
        'CheckBox_LG
        '
        Me.CheckBox_LG.AutoSize = true
        Me.CheckBox_LG.Checked = true
        Me.CheckBox_LG.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_LG.Location = New System.Drawing.Point(295, 25)
        Me.CheckBox_LG.Name = "CheckBox_LG"
        Me.CheckBox_LG.Size = New System.Drawing.Size(129, 25)
        Me.CheckBox_LG.TabIndex = 10
        Me.CheckBox_LG.Text = "启用LG求解器"
        Me.CheckBox_LG.UseVisualStyleBackColor = true
        '
        'NumericUpDown_nbirdNum
        '
        Me.NumericUpDown_nbirdNum.Location = New System.Drawing.Point(88, 27)
        Me.NumericUpDown_nbirdNum.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown_nbirdNum.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown_nbirdNum.Name = "NumericUpDown_nbirdNum"
        Me.NumericUpDown_nbirdNum.Size = New System.Drawing.Size(177, 29)
        Me.NumericUpDown_nbirdNum.TabIndex = 7
        Me.NumericUpDown_nbirdNum.Value = New Decimal(New Integer() {90, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(8, 29)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 21)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "种群数量"
        '
        'TextBox_error
        '
        Me.TextBox_error.Location = New System.Drawing.Point(88, 152)
        Me.TextBox_error.Name = "TextBox_error"
        Me.TextBox_error.Size = New System.Drawing.Size(177, 29)
        Me.TextBox_error.TabIndex = 5
        Me.TextBox_error.Text = "1E-12"
        '
        'Label_error
        '
        Me.Label_error.AutoSize = true
        Me.Label_error.Location = New System.Drawing.Point(8, 155)
        Me.Label_error.Name = "Label_error"
        Me.Label_error.Size = New System.Drawing.Size(74, 21)
        Me.Label_error.TabIndex = 4
        Me.Label_error.Text = "终止误差"
        '
        'NumericUpDown_IterNum
        '
        Me.NumericUpDown_IterNum.Location = New System.Drawing.Point(88, 69)
        Me.NumericUpDown_IterNum.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_IterNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_IterNum.Name = "NumericUpDown_IterNum"
        Me.NumericUpDown_IterNum.Size = New System.Drawing.Size(177, 29)
        Me.NumericUpDown_IterNum.TabIndex = 3
        Me.NumericUpDown_IterNum.Value = New Decimal(New Integer() {10000, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(8, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 21)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "迭代次数"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导出ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(181, 52)
        '
        '导出ToolStripMenuItem
        '
        Me.导出ToolStripMenuItem.Name = "导出ToolStripMenuItem"
        Me.导出ToolStripMenuItem.Size = New System.Drawing.Size(180, 26)
        Me.导出ToolStripMenuItem.Text = "导出"
        '
        'FormPDFFun
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10!, 21!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1209, 748)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormPDFFun"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "概率统计"
        Me.TabControl1.ResumeLayout(false)
        Me.TabPage1.ResumeLayout(false)
        Me.TabPage1.PerformLayout
        Me.SplitContainer1.Panel1.ResumeLayout(false)
        Me.SplitContainer1.Panel2.ResumeLayout(false)
        CType(Me.SplitContainer1,System.ComponentModel.ISupportInitialize).EndInit
        Me.SplitContainer1.ResumeLayout(false)
        Me.TabPage2.ResumeLayout(false)
        Me.ContextMenuStrip1.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        CType(Me.NumericUpDown_threadNum,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.NumericUpDown_nbirdNum,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.NumericUpDown_IterNum,System.ComponentModel.ISupportInitialize).EndInit
        Me.ContextMenuStrip2.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents WebBrowser_ As WebBrowser
    Friend WithEvents ComboBox_data As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ListView_ As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label_error As Label
    Friend WithEvents NumericUpDown_IterNum As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents NumericUpDown_nbirdNum As NumericUpDown
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox_error As TextBox
    Friend WithEvents CheckBox_SWO2 As CheckBox
    Friend WithEvents CheckBox_SWO As CheckBox
    Friend WithEvents CheckBox_SC_Slow As CheckBox
    Friend WithEvents CheckBox_SC_Fast As CheckBox
    Friend WithEvents CheckBox_Run As CheckBox
    Friend WithEvents CheckBox_GTO As CheckBox
    Friend WithEvents CheckBox_LG2 As CheckBox
    Friend WithEvents CheckBox_LG As CheckBox
    Friend WithEvents ProgressBar_Process As ProgressBar
    Friend WithEvents ListView_res As ListView
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents Button_Solve As Button
    Friend WithEvents Button_Stop As Button
    Friend WithEvents NumericUpDown_threadNum As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 查看ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DrawCurve_ As TalteVio.DrawCurve
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents 导出ToolStripMenuItem As ToolStripMenuItem
End Class
