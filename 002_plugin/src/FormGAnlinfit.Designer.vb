Partial Class FormGAnlinfit
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGAnlinfit))
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBox_Express = New System.Windows.Forms.ComboBox()
        Me.RichTextBox_Code = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Run = New System.Windows.Forms.Button()
        Me.Button_Stop = New System.Windows.Forms.Button()
        Me.Button_Export = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label_MinEr = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label_Error = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label_Loop = New System.Windows.Forms.Label()
        Me.CheckBox_C = New System.Windows.Forms.CheckBox()
        Me.ComboBox_DllPath = New System.Windows.Forms.ComboBox()
        Me.ComboBox_SolveProblem = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ComboBox_Penalt = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.NumericUpDown_MMax = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboBox_SolveE = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ComboBox_Error = New System.Windows.Forms.ComboBox()
        Me.NumericUpDown_LoopSum2 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_LoopSum = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_Nbird = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComboBox_SolveType = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox_aMin = New System.Windows.Forms.ComboBox()
        Me.ComboBox_a_Max = New System.Windows.Forms.ComboBox()
        Me.ComboBox_a0 = New System.Windows.Forms.ComboBox()
        Me.ComboBox_x = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox_x_Name = New System.Windows.Forms.ComboBox()
        Me.ComboBox_a_Name = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RichTextBox_Limit = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ComboBox_CostFun = New System.Windows.Forms.ComboBox()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDown_MMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_LoopSum2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_LoopSum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Nbird, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.Location = New System.Drawing.Point(2, 385)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 20)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "目标表达式"
        '
        'ComboBox_Express
        '
        Me.ComboBox_Express.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Express.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox_Express.FormattingEnabled = True
        Me.ComboBox_Express.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_Express.Location = New System.Drawing.Point(94, 382)
        Me.ComboBox_Express.Name = "ComboBox_Express"
        Me.ComboBox_Express.Size = New System.Drawing.Size(466, 29)
        Me.ComboBox_Express.TabIndex = 13
        '
        'RichTextBox_Code
        '
        Me.RichTextBox_Code.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Code.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_Code.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_Code.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_Code.Location = New System.Drawing.Point(6, 415)
        Me.RichTextBox_Code.Name = "RichTextBox_Code"
        Me.RichTextBox_Code.Size = New System.Drawing.Size(554, 191)
        Me.RichTextBox_Code.TabIndex = 22
        Me.RichTextBox_Code.Text = "'自定义函数代码区,仅支持VB.NET代码"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem, Me.粘贴ToolStripMenuItem, Me.剪切ToolStripMenuItem, Me.全选ToolStripMenuItem, Me.清空ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(107, 124)
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'Button_Run
        '
        Me.Button_Run.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Run.BackColor = System.Drawing.Color.Transparent
        Me.Button_Run.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Run.Location = New System.Drawing.Point(572, 489)
        Me.Button_Run.Name = "Button_Run"
        Me.Button_Run.Size = New System.Drawing.Size(224, 35)
        Me.Button_Run.TabIndex = 29
        Me.Button_Run.Text = "求解"
        Me.Button_Run.UseVisualStyleBackColor = False
        '
        'Button_Stop
        '
        Me.Button_Stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Stop.BackColor = System.Drawing.Color.Transparent
        Me.Button_Stop.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Stop.Location = New System.Drawing.Point(572, 530)
        Me.Button_Stop.Name = "Button_Stop"
        Me.Button_Stop.Size = New System.Drawing.Size(224, 35)
        Me.Button_Stop.TabIndex = 30
        Me.Button_Stop.Text = "终止"
        Me.Button_Stop.UseVisualStyleBackColor = False
        '
        'Button_Export
        '
        Me.Button_Export.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Export.BackColor = System.Drawing.Color.Transparent
        Me.Button_Export.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Export.Location = New System.Drawing.Point(572, 571)
        Me.Button_Export.Name = "Button_Export"
        Me.Button_Export.Size = New System.Drawing.Size(224, 35)
        Me.Button_Export.TabIndex = 31
        Me.Button_Export.Text = "导出"
        Me.Button_Export.UseVisualStyleBackColor = False
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.Location = New System.Drawing.Point(568, 392)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(49, 20)
        Me.Label15.TabIndex = 32
        Me.Label15.Text = "MinEr"
        '
        'Label_MinEr
        '
        Me.Label_MinEr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_MinEr.AutoSize = True
        Me.Label_MinEr.BackColor = System.Drawing.Color.Transparent
        Me.Label_MinEr.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_MinEr.ForeColor = System.Drawing.Color.Maroon
        Me.Label_MinEr.Location = New System.Drawing.Point(568, 411)
        Me.Label_MinEr.Name = "Label_MinEr"
        Me.Label_MinEr.Size = New System.Drawing.Size(28, 20)
        Me.Label_MinEr.TabIndex = 33
        Me.Label_MinEr.Text = "0.0"
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label16.Location = New System.Drawing.Point(568, 435)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(41, 20)
        Me.Label16.TabIndex = 34
        Me.Label16.Text = "Error"
        '
        'Label_Error
        '
        Me.Label_Error.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Error.AutoSize = True
        Me.Label_Error.BackColor = System.Drawing.Color.Transparent
        Me.Label_Error.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_Error.ForeColor = System.Drawing.Color.Maroon
        Me.Label_Error.Location = New System.Drawing.Point(568, 454)
        Me.Label_Error.Name = "Label_Error"
        Me.Label_Error.Size = New System.Drawing.Size(28, 20)
        Me.Label_Error.TabIndex = 35
        Me.Label_Error.Text = "0.0"
        '
        'Label19
        '
        Me.Label19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label19.Location = New System.Drawing.Point(568, 349)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(43, 20)
        Me.Label19.TabIndex = 37
        Me.Label19.Text = "Loop"
        '
        'Label_Loop
        '
        Me.Label_Loop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Loop.AutoSize = True
        Me.Label_Loop.BackColor = System.Drawing.Color.Transparent
        Me.Label_Loop.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_Loop.ForeColor = System.Drawing.Color.Maroon
        Me.Label_Loop.Location = New System.Drawing.Point(568, 366)
        Me.Label_Loop.Name = "Label_Loop"
        Me.Label_Loop.Size = New System.Drawing.Size(17, 20)
        Me.Label_Loop.TabIndex = 38
        Me.Label_Loop.Text = "0"
        '
        'CheckBox_C
        '
        Me.CheckBox_C.AutoSize = True
        Me.CheckBox_C.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox_C.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox_C.Location = New System.Drawing.Point(6, 351)
        Me.CheckBox_C.Name = "CheckBox_C"
        Me.CheckBox_C.Size = New System.Drawing.Size(75, 24)
        Me.CheckBox_C.TabIndex = 43
        Me.CheckBox_C.Text = "Dll接口"
        Me.CheckBox_C.UseVisualStyleBackColor = False
        '
        'ComboBox_DllPath
        '
        Me.ComboBox_DllPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_DllPath.Enabled = False
        Me.ComboBox_DllPath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_DllPath.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox_DllPath.FormattingEnabled = True
        Me.ComboBox_DllPath.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_DllPath.Items.AddRange(New Object() {"..."})
        Me.ComboBox_DllPath.Location = New System.Drawing.Point(94, 349)
        Me.ComboBox_DllPath.Name = "ComboBox_DllPath"
        Me.ComboBox_DllPath.Size = New System.Drawing.Size(466, 29)
        Me.ComboBox_DllPath.TabIndex = 44
        '
        'ComboBox_SolveProblem
        '
        Me.ComboBox_SolveProblem.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_SolveProblem.FormattingEnabled = True
        Me.ComboBox_SolveProblem.Items.AddRange(New Object() {"数据拟合", "方程求解", "数据规划"})
        Me.ComboBox_SolveProblem.Location = New System.Drawing.Point(130, 11)
        Me.ComboBox_SolveProblem.Name = "ComboBox_SolveProblem"
        Me.ComboBox_SolveProblem.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_SolveProblem.TabIndex = 49
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label17.Location = New System.Drawing.Point(30, 14)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(65, 20)
        Me.Label17.TabIndex = 50
        Me.Label17.Text = "求解类型"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.ComboBox_Penalt)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_MMax)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.ComboBox_SolveE)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.ComboBox_Error)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_LoopSum2)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_LoopSum)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_Nbird)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.ComboBox_SolveType)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.ComboBox_aMin)
        Me.GroupBox2.Controls.Add(Me.ComboBox_a_Max)
        Me.GroupBox2.Controls.Add(Me.ComboBox_a0)
        Me.GroupBox2.Controls.Add(Me.ComboBox_x)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.ComboBox_x_Name)
        Me.GroupBox2.Controls.Add(Me.ComboBox_a_Name)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(6, 44)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(554, 298)
        Me.GroupBox2.TabIndex = 52
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "参数设置"
        '
        'ComboBox_Penalt
        '
        Me.ComboBox_Penalt.FormattingEnabled = True
        Me.ComboBox_Penalt.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_Penalt.Items.AddRange(New Object() {"1E3", "1E4", "1E5", "1E6"})
        Me.ComboBox_Penalt.Location = New System.Drawing.Point(124, 251)
        Me.ComboBox_Penalt.Name = "ComboBox_Penalt"
        Me.ComboBox_Penalt.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_Penalt.TabIndex = 71
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(0, 254)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(107, 20)
        Me.Label20.TabIndex = 70
        Me.Label20.Text = "惩罚函数因子值"
        '
        'NumericUpDown_MMax
        '
        Me.NumericUpDown_MMax.Location = New System.Drawing.Point(393, 100)
        Me.NumericUpDown_MMax.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_MMax.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_MMax.Name = "NumericUpDown_MMax"
        Me.NumericUpDown_MMax.Size = New System.Drawing.Size(155, 26)
        Me.NumericUpDown_MMax.TabIndex = 69
        Me.NumericUpDown_MMax.Value = New Decimal(New Integer() {32, 0, 0, 0})
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(314, 105)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 20)
        Me.Label14.TabIndex = 68
        Me.Label14.Text = "效率因子"
        '
        'ComboBox_SolveE
        '
        Me.ComboBox_SolveE.FormattingEnabled = True
        Me.ComboBox_SolveE.Items.AddRange(New Object() {"平方根算法", "全选主元素", "自阻尼平方根算法"})
        Me.ComboBox_SolveE.Location = New System.Drawing.Point(393, 64)
        Me.ComboBox_SolveE.Name = "ComboBox_SolveE"
        Me.ComboBox_SolveE.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_SolveE.TabIndex = 67
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(314, 67)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 20)
        Me.Label13.TabIndex = 66
        Me.Label13.Text = "方程求解"
        '
        'ComboBox_Error
        '
        Me.ComboBox_Error.FormattingEnabled = True
        Me.ComboBox_Error.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_Error.Items.AddRange(New Object() {"1E-12", "1E-18", "1E-32", "0"})
        Me.ComboBox_Error.Location = New System.Drawing.Point(393, 216)
        Me.ComboBox_Error.Name = "ComboBox_Error"
        Me.ComboBox_Error.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_Error.TabIndex = 65
        '
        'NumericUpDown_LoopSum2
        '
        Me.NumericUpDown_LoopSum2.Location = New System.Drawing.Point(393, 252)
        Me.NumericUpDown_LoopSum2.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown_LoopSum2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_LoopSum2.Name = "NumericUpDown_LoopSum2"
        Me.NumericUpDown_LoopSum2.Size = New System.Drawing.Size(155, 26)
        Me.NumericUpDown_LoopSum2.TabIndex = 64
        Me.NumericUpDown_LoopSum2.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'NumericUpDown_LoopSum
        '
        Me.NumericUpDown_LoopSum.Location = New System.Drawing.Point(393, 178)
        Me.NumericUpDown_LoopSum.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_LoopSum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_LoopSum.Name = "NumericUpDown_LoopSum"
        Me.NumericUpDown_LoopSum.Size = New System.Drawing.Size(155, 26)
        Me.NumericUpDown_LoopSum.TabIndex = 63
        Me.NumericUpDown_LoopSum.Value = New Decimal(New Integer() {3000, 0, 0, 0})
        '
        'NumericUpDown_Nbird
        '
        Me.NumericUpDown_Nbird.Location = New System.Drawing.Point(393, 141)
        Me.NumericUpDown_Nbird.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_Nbird.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_Nbird.Name = "NumericUpDown_Nbird"
        Me.NumericUpDown_Nbird.Size = New System.Drawing.Size(155, 26)
        Me.NumericUpDown_Nbird.TabIndex = 62
        Me.NumericUpDown_Nbird.Value = New Decimal(New Integer() {200, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(314, 257)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 20)
        Me.Label12.TabIndex = 61
        Me.Label12.Text = "迭代次数"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(314, 143)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 20)
        Me.Label11.TabIndex = 60
        Me.Label11.Text = "种群数量"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(314, 219)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 20)
        Me.Label10.TabIndex = 59
        Me.Label10.Text = "控制误差"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(314, 181)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 20)
        Me.Label9.TabIndex = 58
        Me.Label9.Text = "循环次数"
        '
        'ComboBox_SolveType
        '
        Me.ComboBox_SolveType.FormattingEnabled = True
        Me.ComboBox_SolveType.Items.AddRange(New Object() {"种群", "梯度", "梯度2", "麦夸特", "麦夸特2", "ASG", "ASG2", "种群+梯度", "种群+梯度2", "种群+麦夸特", "种群+麦夸特2", "种群+ASG", "种群+ASG2"})
        Me.ComboBox_SolveType.Location = New System.Drawing.Point(393, 26)
        Me.ComboBox_SolveType.Name = "ComboBox_SolveType"
        Me.ComboBox_SolveType.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_SolveType.TabIndex = 57
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(314, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 20)
        Me.Label8.TabIndex = 44
        Me.Label8.Text = "求解算法"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(0, 218)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(107, 20)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "求解变量最小值"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(0, 180)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(107, 20)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "求解变量最大值"
        '
        'ComboBox_aMin
        '
        Me.ComboBox_aMin.FormattingEnabled = True
        Me.ComboBox_aMin.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_aMin.Items.AddRange(New Object() {"-1000"})
        Me.ComboBox_aMin.Location = New System.Drawing.Point(124, 215)
        Me.ComboBox_aMin.Name = "ComboBox_aMin"
        Me.ComboBox_aMin.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_aMin.TabIndex = 21
        '
        'ComboBox_a_Max
        '
        Me.ComboBox_a_Max.FormattingEnabled = True
        Me.ComboBox_a_Max.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_a_Max.Items.AddRange(New Object() {"1000"})
        Me.ComboBox_a_Max.Location = New System.Drawing.Point(124, 177)
        Me.ComboBox_a_Max.Name = "ComboBox_a_Max"
        Me.ComboBox_a_Max.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_a_Max.TabIndex = 20
        '
        'ComboBox_a0
        '
        Me.ComboBox_a0.FormattingEnabled = True
        Me.ComboBox_a0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_a0.Items.AddRange(New Object() {"..."})
        Me.ComboBox_a0.Location = New System.Drawing.Point(124, 139)
        Me.ComboBox_a0.Name = "ComboBox_a0"
        Me.ComboBox_a0.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_a0.TabIndex = 19
        '
        'ComboBox_x
        '
        Me.ComboBox_x.FormattingEnabled = True
        Me.ComboBox_x.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_x.Location = New System.Drawing.Point(124, 63)
        Me.ComboBox_x.Name = "ComboBox_x"
        Me.ComboBox_x.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_x.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(0, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 20)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "已知变量数据"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(0, 142)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(107, 20)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "求解变量初始值"
        '
        'ComboBox_x_Name
        '
        Me.ComboBox_x_Name.FormattingEnabled = True
        Me.ComboBox_x_Name.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_x_Name.Items.AddRange(New Object() {"x,y"})
        Me.ComboBox_x_Name.Location = New System.Drawing.Point(124, 25)
        Me.ComboBox_x_Name.Name = "ComboBox_x_Name"
        Me.ComboBox_x_Name.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_x_Name.TabIndex = 15
        '
        'ComboBox_a_Name
        '
        Me.ComboBox_a_Name.FormattingEnabled = True
        Me.ComboBox_a_Name.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ComboBox_a_Name.Items.AddRange(New Object() {"a", "a,b", "a,b,c", "a,b,c,d", "x", "x,y", "x,y,z"})
        Me.ComboBox_a_Name.Location = New System.Drawing.Point(124, 101)
        Me.ComboBox_a_Name.Name = "ComboBox_a_Name"
        Me.ComboBox_a_Name.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_a_Name.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(0, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 20)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "已知变量名称"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(0, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 20)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "求解变量名称"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.RichTextBox_Limit)
        Me.GroupBox1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(566, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 298)
        Me.GroupBox1.TabIndex = 51
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "限制条件"
        '
        'RichTextBox_Limit
        '
        Me.RichTextBox_Limit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Limit.ContextMenuStrip = Me.ContextMenuStrip2
        Me.RichTextBox_Limit.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_Limit.Location = New System.Drawing.Point(6, 25)
        Me.RichTextBox_Limit.Name = "RichTextBox_Limit"
        Me.RichTextBox_Limit.Size = New System.Drawing.Size(217, 268)
        Me.RichTextBox_Limit.TabIndex = 53
        Me.RichTextBox_Limit.Text = ""
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(107, 124)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem1.Text = "复制"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem2.Text = "粘贴"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem3.Text = "剪切"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem4.Text = "全选"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem5.Text = "清空"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label21.Location = New System.Drawing.Point(321, 15)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(65, 20)
        Me.Label21.TabIndex = 53
        Me.Label21.Text = "评价函数"
        '
        'ComboBox_CostFun
        '
        Me.ComboBox_CostFun.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox_CostFun.FormattingEnabled = True
        Me.ComboBox_CostFun.Location = New System.Drawing.Point(399, 11)
        Me.ComboBox_CostFun.Name = "ComboBox_CostFun"
        Me.ComboBox_CostFun.Size = New System.Drawing.Size(155, 28)
        Me.ComboBox_CostFun.TabIndex = 54
        '
        'FormGAnlinfit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(805, 618)
        Me.Controls.Add(Me.ComboBox_CostFun)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.ComboBox_SolveProblem)
        Me.Controls.Add(Me.ComboBox_DllPath)
        Me.Controls.Add(Me.CheckBox_C)
        Me.Controls.Add(Me.Label_Loop)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label_Error)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label_MinEr)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Button_Export)
        Me.Controls.Add(Me.Button_Stop)
        Me.Controls.Add(Me.Button_Run)
        Me.Controls.Add(Me.RichTextBox_Code)
        Me.Controls.Add(Me.ComboBox_Express)
        Me.Controls.Add(Me.Label7)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormGAnlinfit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数值优化"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericUpDown_MMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_LoopSum2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_LoopSum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Nbird, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
