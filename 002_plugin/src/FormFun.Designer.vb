Partial Class FormFun
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。 
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFun))
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.CheckBox_IsFormula = New System.Windows.Forms.CheckBox()
        Me.ComboBox_FitType = New System.Windows.Forms.ComboBox()
        Me.NumericUpDown_CloseN = New System.Windows.Forms.NumericUpDown()
        Me.RichTextBox_Express = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.NumericUpDown_Fun_Sum = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ComboBox_Error = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboBox_R2 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ComboBox_y = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ComboBox_x = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_PiPeiN = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label_MinEror = New System.Windows.Forms.Label()
        Me.Label_MinError = New System.Windows.Forms.Label()
        Me.Label_Current_Error = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label_Var = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.NumericUpDown_Down = New System.Windows.Forms.NumericUpDown()
        Me.Label_NN = New System.Windows.Forms.Label()
        Me.Label_BestR2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NumericUpDown_MethodN = New System.Windows.Forms.NumericUpDown()
        Me.Label_R2 = New System.Windows.Forms.Label()
        Me.Label_N = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NumericUpDown_UP = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Button_Stop = New System.Windows.Forms.Button()
        Me.Button_Run = New System.Windows.Forms.Button()
        Me.ListView_obj = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Draw = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Fun_2 = New System.Windows.Forms.TabPage()
        Me.CheckBox_x_softplus = New System.Windows.Forms.CheckBox()
        Me.CheckBox_x_Softsign = New System.Windows.Forms.CheckBox()
        Me.CheckBox_x_swish = New System.Windows.Forms.CheckBox()
        Me.CheckBox_x_Sigmoid = New System.Windows.Forms.CheckBox()
        Me.CheckBox_exp_x2 = New System.Windows.Forms.CheckBox()
        Me.ComboBox_Min_X = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Max_X = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox_MinX = New System.Windows.Forms.ComboBox()
        Me.ComboBox_MaxX = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox_ReDo_X = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.CheckBox_Abs = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Sign = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Exp = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Ln = New System.Windows.Forms.CheckBox()
        Me.CheckBox1_ACot = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Acoth = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Cot = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Coth = New System.Windows.Forms.CheckBox()
        Me.CheckBox_ATan = New System.Windows.Forms.CheckBox()
        Me.CheckBox_ATanh = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Tan = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Tanh = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Acos = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Acosh = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Cos = New System.Windows.Forms.CheckBox()
        Me.CheckBox_cosh = New System.Windows.Forms.CheckBox()
        Me.CheckBox_ASin = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Asinh = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Sin = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Sinh = New System.Windows.Forms.CheckBox()
        Me.CheckBox_1_x_3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_1_x_2_5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_1_x_1_5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_1_x_2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_1_x_0_5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_1_x = New System.Windows.Forms.CheckBox()
        Me.CheckBox_x_3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_x_2_5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_x_1_5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_x_2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_x_0_5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_x = New System.Windows.Forms.CheckBox()
        Me.Button_Min = New System.Windows.Forms.Button()
        Me.Button_Close = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.NumericUpDown_CloseN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip2.SuspendLayout()
        CType(Me.NumericUpDown_Fun_Sum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Down, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_MethodN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_UP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Fun_2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label18.Font = New System.Drawing.Font("微软雅黑", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(12, 9)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(88, 25)
        Me.Label18.TabIndex = 51
        Me.Label18.Text = "公式搜索"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.Fun_2)
        Me.TabControl1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(2, 37)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(938, 610)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 52
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.CheckBox_IsFormula)
        Me.TabPage1.Controls.Add(Me.ComboBox_FitType)
        Me.TabPage1.Controls.Add(Me.NumericUpDown_CloseN)
        Me.TabPage1.Controls.Add(Me.RichTextBox_Express)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.NumericUpDown_Fun_Sum)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.ComboBox_Error)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.ComboBox_R2)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.ComboBox_y)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.ComboBox_x)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label_PiPeiN)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.Label_MinEror)
        Me.TabPage1.Controls.Add(Me.Label_MinError)
        Me.TabPage1.Controls.Add(Me.Label_Current_Error)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label_Var)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.NumericUpDown_Down)
        Me.TabPage1.Controls.Add(Me.Label_NN)
        Me.TabPage1.Controls.Add(Me.Label_BestR2)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.NumericUpDown_MethodN)
        Me.TabPage1.Controls.Add(Me.Label_R2)
        Me.TabPage1.Controls.Add(Me.Label_N)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.NumericUpDown_UP)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Button_Stop)
        Me.TabPage1.Controls.Add(Me.Button_Run)
        Me.TabPage1.Controls.Add(Me.ListView_obj)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(930, 577)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "函数匹配"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'CheckBox_IsFormula
        '
        Me.CheckBox_IsFormula.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_IsFormula.AutoSize = True
        Me.CheckBox_IsFormula.Location = New System.Drawing.Point(189, 543)
        Me.CheckBox_IsFormula.Name = "CheckBox_IsFormula"
        Me.CheckBox_IsFormula.Size = New System.Drawing.Size(156, 24)
        Me.CheckBox_IsFormula.TabIndex = 143
        Me.CheckBox_IsFormula.Text = "调用FormulaSearch"
        Me.CheckBox_IsFormula.UseVisualStyleBackColor = True
        '
        'ComboBox_FitType
        '
        Me.ComboBox_FitType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_FitType.FormattingEnabled = True
        Me.ComboBox_FitType.Items.AddRange(New Object() {"1、多维常规函数匹配 y=f(x1,x2,...) ", "2、多维常规函数匹配 y=g(x1,x2,...) ", "3、多维闭合曲线匹配 1=f(x1,x2,...)", "4、二维闭合曲线匹配 0=y^2+y*f(x,n)+f(x,m)", "5、0与1阈值函数匹配 y=0 or 1 ->f(x)"})
        Me.ComboBox_FitType.Location = New System.Drawing.Point(442, 539)
        Me.ComboBox_FitType.Name = "ComboBox_FitType"
        Me.ComboBox_FitType.Size = New System.Drawing.Size(309, 28)
        Me.ComboBox_FitType.TabIndex = 142
        '
        'NumericUpDown_CloseN
        '
        Me.NumericUpDown_CloseN.Location = New System.Drawing.Point(74, 7)
        Me.NumericUpDown_CloseN.Maximum = New Decimal(New Integer() {64, 0, 0, 0})
        Me.NumericUpDown_CloseN.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_CloseN.Name = "NumericUpDown_CloseN"
        Me.NumericUpDown_CloseN.Size = New System.Drawing.Size(112, 26)
        Me.NumericUpDown_CloseN.TabIndex = 141
        Me.NumericUpDown_CloseN.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'RichTextBox_Express
        '
        Me.RichTextBox_Express.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Express.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RichTextBox_Express.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RichTextBox_Express.ContextMenuStrip = Me.ContextMenuStrip2
        Me.RichTextBox_Express.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_Express.Location = New System.Drawing.Point(189, 305)
        Me.RichTextBox_Express.Name = "RichTextBox_Express"
        Me.RichTextBox_Express.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTextBox_Express.Size = New System.Drawing.Size(734, 225)
        Me.RichTextBox_Express.TabIndex = 140
        Me.RichTextBox_Express.Text = "结果不理想,可尝试FormulaSearch、FormulaAutoSearch函数!"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.粘贴ToolStripMenuItem, Me.剪切ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(107, 76)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem1.Text = "复制"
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
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(4, 300)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(184, 4)
        Me.GroupBox3.TabIndex = 139
        Me.GroupBox3.TabStop = False
        '
        'NumericUpDown_Fun_Sum
        '
        Me.NumericUpDown_Fun_Sum.Location = New System.Drawing.Point(74, 160)
        Me.NumericUpDown_Fun_Sum.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.NumericUpDown_Fun_Sum.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_Fun_Sum.Name = "NumericUpDown_Fun_Sum"
        Me.NumericUpDown_Fun_Sum.Size = New System.Drawing.Size(112, 26)
        Me.NumericUpDown_Fun_Sum.TabIndex = 138
        Me.NumericUpDown_Fun_Sum.Value = New Decimal(New Integer() {999999999, 0, 0, 0})
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label20.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(4, 163)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(65, 20)
        Me.Label20.TabIndex = 137
        Me.Label20.Text = "查找公式"
        '
        'ComboBox_Error
        '
        Me.ComboBox_Error.FormattingEnabled = True
        Me.ComboBox_Error.Items.AddRange(New Object() {"1e-18", "1e-16", "1e-14", "1e-12", "1e-10", "1e-8", "1e-6", "1e-3", "1", "10", "100", "1000", "1e4", "1e300"})
        Me.ComboBox_Error.Location = New System.Drawing.Point(74, 85)
        Me.ComboBox_Error.Name = "ComboBox_Error"
        Me.ComboBox_Error.Size = New System.Drawing.Size(112, 28)
        Me.ComboBox_Error.TabIndex = 136
        Me.ComboBox_Error.Text = "10"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label17.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(4, 88)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(65, 20)
        Me.Label17.TabIndex = 135
        Me.Label17.Text = "误差上限"
        '
        'ComboBox_R2
        '
        Me.ComboBox_R2.FormattingEnabled = True
        Me.ComboBox_R2.Items.AddRange(New Object() {"0.99", "0.98", "0.97", "0.96", "0.95", "0.90", "0.85", "0.80", "0.75", "0.70", "0.65", "0.60", "0"})
        Me.ComboBox_R2.Location = New System.Drawing.Point(74, 123)
        Me.ComboBox_R2.Name = "ComboBox_R2"
        Me.ComboBox_R2.Size = New System.Drawing.Size(112, 28)
        Me.ComboBox_R2.TabIndex = 134
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label19.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(4, 126)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(64, 20)
        Me.Label19.TabIndex = 133
        Me.Label19.Text = "R^2下限"
        '
        'ComboBox_y
        '
        Me.ComboBox_y.FormattingEnabled = True
        Me.ComboBox_y.Location = New System.Drawing.Point(74, 6)
        Me.ComboBox_y.Name = "ComboBox_y"
        Me.ComboBox_y.Size = New System.Drawing.Size(112, 28)
        Me.ComboBox_y.TabIndex = 132
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(3, 75)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(184, 4)
        Me.GroupBox2.TabIndex = 131
        Me.GroupBox2.TabStop = False
        '
        'ComboBox_x
        '
        Me.ComboBox_x.FormattingEnabled = True
        Me.ComboBox_x.Location = New System.Drawing.Point(74, 41)
        Me.ComboBox_x.Name = "ComboBox_x"
        Me.ComboBox_x.Size = New System.Drawing.Size(112, 28)
        Me.ComboBox_x.TabIndex = 130
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label15.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(6, 44)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(62, 20)
        Me.Label15.TabIndex = 129
        Me.Label15.Text = "自变量 x"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 20)
        Me.Label1.TabIndex = 128
        Me.Label1.Text = "因变量 y"
        '
        'Label_PiPeiN
        '
        Me.Label_PiPeiN.AutoSize = True
        Me.Label_PiPeiN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_PiPeiN.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_PiPeiN.ForeColor = System.Drawing.Color.Maroon
        Me.Label_PiPeiN.Location = New System.Drawing.Point(77, 343)
        Me.Label_PiPeiN.Name = "Label_PiPeiN"
        Me.Label_PiPeiN.Size = New System.Drawing.Size(18, 20)
        Me.Label_PiPeiN.TabIndex = 127
        Me.Label_PiPeiN.Text = "..."
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label14.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(2, 342)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(79, 20)
        Me.Label14.TabIndex = 126
        Me.Label14.Text = "匹配公式："
        '
        'Label_MinEror
        '
        Me.Label_MinEror.AutoSize = True
        Me.Label_MinEror.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_MinEror.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_MinEror.ForeColor = System.Drawing.Color.Maroon
        Me.Label_MinEror.Location = New System.Drawing.Point(4, 503)
        Me.Label_MinEror.Name = "Label_MinEror"
        Me.Label_MinEror.Size = New System.Drawing.Size(18, 20)
        Me.Label_MinEror.TabIndex = 125
        Me.Label_MinEror.Text = "..."
        '
        'Label_MinError
        '
        Me.Label_MinError.AutoSize = True
        Me.Label_MinError.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_MinError.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_MinError.ForeColor = System.Drawing.Color.Black
        Me.Label_MinError.Location = New System.Drawing.Point(2, 483)
        Me.Label_MinError.Name = "Label_MinError"
        Me.Label_MinError.Size = New System.Drawing.Size(79, 20)
        Me.Label_MinError.TabIndex = 124
        Me.Label_MinError.Text = "最小误差："
        '
        'Label_Current_Error
        '
        Me.Label_Current_Error.AutoSize = True
        Me.Label_Current_Error.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_Current_Error.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_Current_Error.ForeColor = System.Drawing.Color.Maroon
        Me.Label_Current_Error.Location = New System.Drawing.Point(4, 421)
        Me.Label_Current_Error.Name = "Label_Current_Error"
        Me.Label_Current_Error.Size = New System.Drawing.Size(18, 20)
        Me.Label_Current_Error.TabIndex = 123
        Me.Label_Current_Error.Text = "..."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label13.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(2, 401)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(79, 20)
        Me.Label13.TabIndex = 122
        Me.Label13.Text = "当前误差："
        '
        'Label_Var
        '
        Me.Label_Var.AutoSize = True
        Me.Label_Var.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_Var.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_Var.ForeColor = System.Drawing.Color.Maroon
        Me.Label_Var.Location = New System.Drawing.Point(74, 373)
        Me.Label_Var.Name = "Label_Var"
        Me.Label_Var.Size = New System.Drawing.Size(18, 20)
        Me.Label_Var.TabIndex = 120
        Me.Label_Var.Text = "..."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label11.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(2, 372)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 20)
        Me.Label11.TabIndex = 119
        Me.Label11.Text = "当前变量："
        '
        'NumericUpDown_Down
        '
        Me.NumericUpDown_Down.Location = New System.Drawing.Point(74, 268)
        Me.NumericUpDown_Down.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_Down.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_Down.Name = "NumericUpDown_Down"
        Me.NumericUpDown_Down.Size = New System.Drawing.Size(112, 26)
        Me.NumericUpDown_Down.TabIndex = 118
        Me.NumericUpDown_Down.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label_NN
        '
        Me.Label_NN.AutoSize = True
        Me.Label_NN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_NN.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_NN.ForeColor = System.Drawing.Color.Black
        Me.Label_NN.Location = New System.Drawing.Point(4, 270)
        Me.Label_NN.Name = "Label_NN"
        Me.Label_NN.Size = New System.Drawing.Size(65, 20)
        Me.Label_NN.TabIndex = 117
        Me.Label_NN.Text = "变量下限"
        '
        'Label_BestR2
        '
        Me.Label_BestR2.AutoSize = True
        Me.Label_BestR2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_BestR2.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_BestR2.ForeColor = System.Drawing.Color.Maroon
        Me.Label_BestR2.Location = New System.Drawing.Point(4, 546)
        Me.Label_BestR2.Name = "Label_BestR2"
        Me.Label_BestR2.Size = New System.Drawing.Size(18, 20)
        Me.Label_BestR2.TabIndex = 116
        Me.Label_BestR2.Text = "..."
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label7.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(3, 524)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 20)
        Me.Label7.TabIndex = 115
        Me.Label7.Text = "最大R^2："
        '
        'NumericUpDown_MethodN
        '
        Me.NumericUpDown_MethodN.Location = New System.Drawing.Point(74, 196)
        Me.NumericUpDown_MethodN.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown_MethodN.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_MethodN.Name = "NumericUpDown_MethodN"
        Me.NumericUpDown_MethodN.Size = New System.Drawing.Size(112, 26)
        Me.NumericUpDown_MethodN.TabIndex = 114
        Me.NumericUpDown_MethodN.Value = New Decimal(New Integer() {30000, 0, 0, 0})
        '
        'Label_R2
        '
        Me.Label_R2.AutoSize = True
        Me.Label_R2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_R2.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_R2.ForeColor = System.Drawing.Color.Maroon
        Me.Label_R2.Location = New System.Drawing.Point(4, 462)
        Me.Label_R2.Name = "Label_R2"
        Me.Label_R2.Size = New System.Drawing.Size(18, 20)
        Me.Label_R2.TabIndex = 113
        Me.Label_R2.Text = "..."
        '
        'Label_N
        '
        Me.Label_N.AutoSize = True
        Me.Label_N.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_N.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_N.ForeColor = System.Drawing.Color.Maroon
        Me.Label_N.Location = New System.Drawing.Point(76, 316)
        Me.Label_N.Name = "Label_N"
        Me.Label_N.Size = New System.Drawing.Size(18, 20)
        Me.Label_N.TabIndex = 112
        Me.Label_N.Text = "..."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label8.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(3, 442)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 20)
        Me.Label8.TabIndex = 111
        Me.Label8.Text = "当前R^2："
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label9.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(4, 313)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 20)
        Me.Label9.TabIndex = 110
        Me.Label9.Text = "查找公式："
        '
        'NumericUpDown_UP
        '
        Me.NumericUpDown_UP.Location = New System.Drawing.Point(74, 232)
        Me.NumericUpDown_UP.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_UP.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_UP.Name = "NumericUpDown_UP"
        Me.NumericUpDown_UP.Size = New System.Drawing.Size(112, 26)
        Me.NumericUpDown_UP.TabIndex = 109
        Me.NumericUpDown_UP.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label10.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(4, 235)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 20)
        Me.Label10.TabIndex = 108
        Me.Label10.Text = "变量上限"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label12.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(4, 199)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 20)
        Me.Label12.TabIndex = 107
        Me.Label12.Text = "匹配公式"
        '
        'Button_Stop
        '
        Me.Button_Stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Stop.Location = New System.Drawing.Point(757, 536)
        Me.Button_Stop.Name = "Button_Stop"
        Me.Button_Stop.Size = New System.Drawing.Size(80, 32)
        Me.Button_Stop.TabIndex = 106
        Me.Button_Stop.Text = "停止"
        Me.Button_Stop.UseVisualStyleBackColor = True
        '
        'Button_Run
        '
        Me.Button_Run.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Run.Location = New System.Drawing.Point(843, 536)
        Me.Button_Run.Name = "Button_Run"
        Me.Button_Run.Size = New System.Drawing.Size(80, 32)
        Me.Button_Run.TabIndex = 105
        Me.Button_Run.Text = "查找"
        Me.Button_Run.UseVisualStyleBackColor = True
        '
        'ListView_obj
        '
        Me.ListView_obj.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_obj.BackColor = System.Drawing.Color.Gainsboro
        Me.ListView_obj.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader4, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.ListView_obj.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView_obj.FullRowSelect = True
        Me.ListView_obj.GridLines = True
        Me.ListView_obj.HideSelection = False
        Me.ListView_obj.Location = New System.Drawing.Point(189, 6)
        Me.ListView_obj.Name = "ListView_obj"
        Me.ListView_obj.Size = New System.Drawing.Size(734, 297)
        Me.ListView_obj.TabIndex = 65
        Me.ListView_obj.UseCompatibleStateImageBehavior = False
        Me.ListView_obj.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        Me.ColumnHeader1.Width = 49
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "变量"
        Me.ColumnHeader4.Width = 41
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "误差平方和"
        Me.ColumnHeader6.Width = 127
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "R^2"
        Me.ColumnHeader7.Width = 131
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "表达式"
        Me.ColumnHeader8.Width = 364
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem, Me.ToolStripMenuItem_Draw, Me.保存ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(107, 76)
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        'ToolStripMenuItem_Draw
        '
        Me.ToolStripMenuItem_Draw.Name = "ToolStripMenuItem_Draw"
        Me.ToolStripMenuItem_Draw.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem_Draw.Text = "绘图"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        'Fun_2
        '
        Me.Fun_2.Controls.Add(Me.CheckBox_x_softplus)
        Me.Fun_2.Controls.Add(Me.CheckBox_x_Softsign)
        Me.Fun_2.Controls.Add(Me.CheckBox_x_swish)
        Me.Fun_2.Controls.Add(Me.CheckBox_x_Sigmoid)
        Me.Fun_2.Controls.Add(Me.CheckBox_exp_x2)
        Me.Fun_2.Controls.Add(Me.ComboBox_Min_X)
        Me.Fun_2.Controls.Add(Me.ComboBox_Max_X)
        Me.Fun_2.Controls.Add(Me.Label5)
        Me.Fun_2.Controls.Add(Me.Label6)
        Me.Fun_2.Controls.Add(Me.ComboBox_MinX)
        Me.Fun_2.Controls.Add(Me.ComboBox_MaxX)
        Me.Fun_2.Controls.Add(Me.Label4)
        Me.Fun_2.Controls.Add(Me.Label3)
        Me.Fun_2.Controls.Add(Me.ComboBox_ReDo_X)
        Me.Fun_2.Controls.Add(Me.Label2)
        Me.Fun_2.Controls.Add(Me.GroupBox1)
        Me.Fun_2.Controls.Add(Me.Label111)
        Me.Fun_2.Controls.Add(Me.CheckBox_Abs)
        Me.Fun_2.Controls.Add(Me.CheckBox_Sign)
        Me.Fun_2.Controls.Add(Me.CheckBox_Exp)
        Me.Fun_2.Controls.Add(Me.CheckBox_Ln)
        Me.Fun_2.Controls.Add(Me.CheckBox1_ACot)
        Me.Fun_2.Controls.Add(Me.CheckBox_Acoth)
        Me.Fun_2.Controls.Add(Me.CheckBox_Cot)
        Me.Fun_2.Controls.Add(Me.CheckBox_Coth)
        Me.Fun_2.Controls.Add(Me.CheckBox_ATan)
        Me.Fun_2.Controls.Add(Me.CheckBox_ATanh)
        Me.Fun_2.Controls.Add(Me.CheckBox_Tan)
        Me.Fun_2.Controls.Add(Me.CheckBox_Tanh)
        Me.Fun_2.Controls.Add(Me.CheckBox_Acos)
        Me.Fun_2.Controls.Add(Me.CheckBox_Acosh)
        Me.Fun_2.Controls.Add(Me.CheckBox_Cos)
        Me.Fun_2.Controls.Add(Me.CheckBox_cosh)
        Me.Fun_2.Controls.Add(Me.CheckBox_ASin)
        Me.Fun_2.Controls.Add(Me.CheckBox_Asinh)
        Me.Fun_2.Controls.Add(Me.CheckBox_Sin)
        Me.Fun_2.Controls.Add(Me.CheckBox_Sinh)
        Me.Fun_2.Controls.Add(Me.CheckBox_1_x_3)
        Me.Fun_2.Controls.Add(Me.CheckBox_1_x_2_5)
        Me.Fun_2.Controls.Add(Me.CheckBox_1_x_1_5)
        Me.Fun_2.Controls.Add(Me.CheckBox_1_x_2)
        Me.Fun_2.Controls.Add(Me.CheckBox_1_x_0_5)
        Me.Fun_2.Controls.Add(Me.CheckBox_1_x)
        Me.Fun_2.Controls.Add(Me.CheckBox_x_3)
        Me.Fun_2.Controls.Add(Me.CheckBox_x_2_5)
        Me.Fun_2.Controls.Add(Me.CheckBox_x_1_5)
        Me.Fun_2.Controls.Add(Me.CheckBox_x_2)
        Me.Fun_2.Controls.Add(Me.CheckBox_x_0_5)
        Me.Fun_2.Controls.Add(Me.CheckBox_x)
        Me.Fun_2.Location = New System.Drawing.Point(4, 29)
        Me.Fun_2.Name = "Fun_2"
        Me.Fun_2.Padding = New System.Windows.Forms.Padding(3)
        Me.Fun_2.Size = New System.Drawing.Size(930, 577)
        Me.Fun_2.TabIndex = 1
        Me.Fun_2.Text = "参数设置"
        Me.Fun_2.UseVisualStyleBackColor = True
        '
        'CheckBox_x_softplus
        '
        Me.CheckBox_x_softplus.AutoSize = True
        Me.CheckBox_x_softplus.Checked = True
        Me.CheckBox_x_softplus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x_softplus.Location = New System.Drawing.Point(576, 63)
        Me.CheckBox_x_softplus.Name = "CheckBox_x_softplus"
        Me.CheckBox_x_softplus.Size = New System.Drawing.Size(100, 24)
        Me.CheckBox_x_softplus.TabIndex = 67
        Me.CheckBox_x_softplus.Text = "SoftPlus(x)"
        Me.CheckBox_x_softplus.UseVisualStyleBackColor = True
        '
        'CheckBox_x_Softsign
        '
        Me.CheckBox_x_Softsign.AutoSize = True
        Me.CheckBox_x_Softsign.Checked = True
        Me.CheckBox_x_Softsign.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x_Softsign.Location = New System.Drawing.Point(576, 33)
        Me.CheckBox_x_Softsign.Name = "CheckBox_x_Softsign"
        Me.CheckBox_x_Softsign.Size = New System.Drawing.Size(100, 24)
        Me.CheckBox_x_Softsign.TabIndex = 66
        Me.CheckBox_x_Softsign.Text = "Softsign(x)"
        Me.CheckBox_x_Softsign.UseVisualStyleBackColor = True
        '
        'CheckBox_x_swish
        '
        Me.CheckBox_x_swish.AutoSize = True
        Me.CheckBox_x_swish.Checked = True
        Me.CheckBox_x_swish.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x_swish.Location = New System.Drawing.Point(576, 123)
        Me.CheckBox_x_swish.Name = "CheckBox_x_swish"
        Me.CheckBox_x_swish.Size = New System.Drawing.Size(83, 24)
        Me.CheckBox_x_swish.TabIndex = 65
        Me.CheckBox_x_swish.Text = "Swish(x)"
        Me.CheckBox_x_swish.UseVisualStyleBackColor = True
        '
        'CheckBox_x_Sigmoid
        '
        Me.CheckBox_x_Sigmoid.AutoSize = True
        Me.CheckBox_x_Sigmoid.Checked = True
        Me.CheckBox_x_Sigmoid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x_Sigmoid.Location = New System.Drawing.Point(576, 93)
        Me.CheckBox_x_Sigmoid.Name = "CheckBox_x_Sigmoid"
        Me.CheckBox_x_Sigmoid.Size = New System.Drawing.Size(101, 24)
        Me.CheckBox_x_Sigmoid.TabIndex = 64
        Me.CheckBox_x_Sigmoid.Text = "Sigmoid(x)"
        Me.CheckBox_x_Sigmoid.UseVisualStyleBackColor = True
        '
        'CheckBox_exp_x2
        '
        Me.CheckBox_exp_x2.AutoSize = True
        Me.CheckBox_exp_x2.Checked = True
        Me.CheckBox_exp_x2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_exp_x2.Location = New System.Drawing.Point(200, 183)
        Me.CheckBox_exp_x2.Name = "CheckBox_exp_x2"
        Me.CheckBox_exp_x2.Size = New System.Drawing.Size(93, 24)
        Me.CheckBox_exp_x2.TabIndex = 63
        Me.CheckBox_exp_x2.Text = "exp(-x^2)"
        Me.CheckBox_exp_x2.UseVisualStyleBackColor = True
        '
        'ComboBox_Min_X
        '
        Me.ComboBox_Min_X.FormattingEnabled = True
        Me.ComboBox_Min_X.Items.AddRange(New Object() {"-100", "-1000", "-1E4"})
        Me.ComboBox_Min_X.Location = New System.Drawing.Point(96, 384)
        Me.ComboBox_Min_X.Name = "ComboBox_Min_X"
        Me.ComboBox_Min_X.Size = New System.Drawing.Size(129, 28)
        Me.ComboBox_Min_X.TabIndex = 62
        '
        'ComboBox_Max_X
        '
        Me.ComboBox_Max_X.FormattingEnabled = True
        Me.ComboBox_Max_X.Items.AddRange(New Object() {"100", "1000", "1E4"})
        Me.ComboBox_Max_X.Location = New System.Drawing.Point(96, 348)
        Me.ComboBox_Max_X.Name = "ComboBox_Max_X"
        Me.ComboBox_Max_X.Size = New System.Drawing.Size(129, 28)
        Me.ComboBox_Max_X.TabIndex = 61
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 388)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 20)
        Me.Label5.TabIndex = 60
        Me.Label5.Text = "参照最小值:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 351)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 20)
        Me.Label6.TabIndex = 59
        Me.Label6.Text = "参照最大值:"
        '
        'ComboBox_MinX
        '
        Me.ComboBox_MinX.FormattingEnabled = True
        Me.ComboBox_MinX.Items.AddRange(New Object() {"-1", "-1.5707963267949", "-3.14159265358979", "0"})
        Me.ComboBox_MinX.Location = New System.Drawing.Point(96, 314)
        Me.ComboBox_MinX.Name = "ComboBox_MinX"
        Me.ComboBox_MinX.Size = New System.Drawing.Size(129, 28)
        Me.ComboBox_MinX.TabIndex = 58
        '
        'ComboBox_MaxX
        '
        Me.ComboBox_MaxX.FormattingEnabled = True
        Me.ComboBox_MaxX.Items.AddRange(New Object() {"1", "1.5707963267949", "3.14159265358979", "0"})
        Me.ComboBox_MaxX.Location = New System.Drawing.Point(96, 278)
        Me.ComboBox_MaxX.Name = "ComboBox_MaxX"
        Me.ComboBox_MaxX.Size = New System.Drawing.Size(129, 28)
        Me.ComboBox_MaxX.TabIndex = 57
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 318)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 20)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "映射最小值:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 281)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 20)
        Me.Label3.TabIndex = 55
        Me.Label3.Text = "映射最大值:"
        '
        'ComboBox_ReDo_X
        '
        Me.ComboBox_ReDo_X.FormattingEnabled = True
        Me.ComboBox_ReDo_X.Items.AddRange(New Object() {"1、自动处理", "2、最大最小线性映射", "3、最大最小x^2映射", "4、参照区间线性映射", "5、参照区间x^2映射"})
        Me.ComboBox_ReDo_X.Location = New System.Drawing.Point(12, 243)
        Me.ComboBox_ReDo_X.Name = "ComboBox_ReDo_X"
        Me.ComboBox_ReDo_X.Size = New System.Drawing.Size(213, 28)
        Me.ComboBox_ReDo_X.TabIndex = 54
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 220)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 20)
        Me.Label2.TabIndex = 53
        Me.Label2.Text = "变量预处理:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 213)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(922, 4)
        Me.GroupBox1.TabIndex = 52
        Me.GroupBox1.TabStop = False
        '
        'Label111
        '
        Me.Label111.AutoSize = True
        Me.Label111.Location = New System.Drawing.Point(8, 10)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(68, 20)
        Me.Label111.TabIndex = 34
        Me.Label111.Text = "基本函数:"
        '
        'CheckBox_Abs
        '
        Me.CheckBox_Abs.AutoSize = True
        Me.CheckBox_Abs.Checked = True
        Me.CheckBox_Abs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Abs.Location = New System.Drawing.Point(294, 153)
        Me.CheckBox_Abs.Name = "CheckBox_Abs"
        Me.CheckBox_Abs.Size = New System.Drawing.Size(70, 24)
        Me.CheckBox_Abs.TabIndex = 33
        Me.CheckBox_Abs.Text = "Abs(x)"
        Me.CheckBox_Abs.UseVisualStyleBackColor = True
        '
        'CheckBox_Sign
        '
        Me.CheckBox_Sign.AutoSize = True
        Me.CheckBox_Sign.Location = New System.Drawing.Point(576, 153)
        Me.CheckBox_Sign.Name = "CheckBox_Sign"
        Me.CheckBox_Sign.Size = New System.Drawing.Size(75, 24)
        Me.CheckBox_Sign.TabIndex = 32
        Me.CheckBox_Sign.Text = "Sign(x)"
        Me.CheckBox_Sign.UseVisualStyleBackColor = True
        '
        'CheckBox_Exp
        '
        Me.CheckBox_Exp.AutoSize = True
        Me.CheckBox_Exp.Checked = True
        Me.CheckBox_Exp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Exp.Location = New System.Drawing.Point(200, 153)
        Me.CheckBox_Exp.Name = "CheckBox_Exp"
        Me.CheckBox_Exp.Size = New System.Drawing.Size(69, 24)
        Me.CheckBox_Exp.TabIndex = 31
        Me.CheckBox_Exp.Text = "exp(x)"
        Me.CheckBox_Exp.UseVisualStyleBackColor = True
        '
        'CheckBox_Ln
        '
        Me.CheckBox_Ln.AutoSize = True
        Me.CheckBox_Ln.Checked = True
        Me.CheckBox_Ln.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Ln.Location = New System.Drawing.Point(294, 183)
        Me.CheckBox_Ln.Name = "CheckBox_Ln"
        Me.CheckBox_Ln.Size = New System.Drawing.Size(58, 24)
        Me.CheckBox_Ln.TabIndex = 30
        Me.CheckBox_Ln.Text = "ln(x)"
        Me.CheckBox_Ln.UseVisualStyleBackColor = True
        '
        'CheckBox1_ACot
        '
        Me.CheckBox1_ACot.AutoSize = True
        Me.CheckBox1_ACot.Checked = True
        Me.CheckBox1_ACot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1_ACot.Location = New System.Drawing.Point(482, 93)
        Me.CheckBox1_ACot.Name = "CheckBox1_ACot"
        Me.CheckBox1_ACot.Size = New System.Drawing.Size(76, 24)
        Me.CheckBox1_ACot.TabIndex = 29
        Me.CheckBox1_ACot.Text = "Acot(x)"
        Me.CheckBox1_ACot.UseVisualStyleBackColor = True
        '
        'CheckBox_Acoth
        '
        Me.CheckBox_Acoth.AutoSize = True
        Me.CheckBox_Acoth.Checked = True
        Me.CheckBox_Acoth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Acoth.Location = New System.Drawing.Point(482, 123)
        Me.CheckBox_Acoth.Name = "CheckBox_Acoth"
        Me.CheckBox_Acoth.Size = New System.Drawing.Size(85, 24)
        Me.CheckBox_Acoth.TabIndex = 28
        Me.CheckBox_Acoth.Text = "Acoth(x)"
        Me.CheckBox_Acoth.UseVisualStyleBackColor = True
        '
        'CheckBox_Cot
        '
        Me.CheckBox_Cot.AutoSize = True
        Me.CheckBox_Cot.Checked = True
        Me.CheckBox_Cot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Cot.Location = New System.Drawing.Point(482, 33)
        Me.CheckBox_Cot.Name = "CheckBox_Cot"
        Me.CheckBox_Cot.Size = New System.Drawing.Size(68, 24)
        Me.CheckBox_Cot.TabIndex = 27
        Me.CheckBox_Cot.Text = "Cot(x)"
        Me.CheckBox_Cot.UseVisualStyleBackColor = True
        '
        'CheckBox_Coth
        '
        Me.CheckBox_Coth.AutoSize = True
        Me.CheckBox_Coth.Checked = True
        Me.CheckBox_Coth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Coth.Location = New System.Drawing.Point(482, 63)
        Me.CheckBox_Coth.Name = "CheckBox_Coth"
        Me.CheckBox_Coth.Size = New System.Drawing.Size(77, 24)
        Me.CheckBox_Coth.TabIndex = 26
        Me.CheckBox_Coth.Text = "Coth(x)"
        Me.CheckBox_Coth.UseVisualStyleBackColor = True
        '
        'CheckBox_ATan
        '
        Me.CheckBox_ATan.AutoSize = True
        Me.CheckBox_ATan.Checked = True
        Me.CheckBox_ATan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_ATan.Location = New System.Drawing.Point(388, 93)
        Me.CheckBox_ATan.Name = "CheckBox_ATan"
        Me.CheckBox_ATan.Size = New System.Drawing.Size(77, 24)
        Me.CheckBox_ATan.TabIndex = 25
        Me.CheckBox_ATan.Text = "Atan(x)"
        Me.CheckBox_ATan.UseVisualStyleBackColor = True
        '
        'CheckBox_ATanh
        '
        Me.CheckBox_ATanh.AutoSize = True
        Me.CheckBox_ATanh.Checked = True
        Me.CheckBox_ATanh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_ATanh.Location = New System.Drawing.Point(388, 123)
        Me.CheckBox_ATanh.Name = "CheckBox_ATanh"
        Me.CheckBox_ATanh.Size = New System.Drawing.Size(86, 24)
        Me.CheckBox_ATanh.TabIndex = 24
        Me.CheckBox_ATanh.Text = "Atanh(x)"
        Me.CheckBox_ATanh.UseVisualStyleBackColor = True
        '
        'CheckBox_Tan
        '
        Me.CheckBox_Tan.AutoSize = True
        Me.CheckBox_Tan.Checked = True
        Me.CheckBox_Tan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Tan.Location = New System.Drawing.Point(388, 33)
        Me.CheckBox_Tan.Name = "CheckBox_Tan"
        Me.CheckBox_Tan.Size = New System.Drawing.Size(70, 24)
        Me.CheckBox_Tan.TabIndex = 23
        Me.CheckBox_Tan.Text = "Tan(x)"
        Me.CheckBox_Tan.UseVisualStyleBackColor = True
        '
        'CheckBox_Tanh
        '
        Me.CheckBox_Tanh.AutoSize = True
        Me.CheckBox_Tanh.Checked = True
        Me.CheckBox_Tanh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Tanh.Location = New System.Drawing.Point(388, 63)
        Me.CheckBox_Tanh.Name = "CheckBox_Tanh"
        Me.CheckBox_Tanh.Size = New System.Drawing.Size(79, 24)
        Me.CheckBox_Tanh.TabIndex = 22
        Me.CheckBox_Tanh.Text = "Tanh(x)"
        Me.CheckBox_Tanh.UseVisualStyleBackColor = True
        '
        'CheckBox_Acos
        '
        Me.CheckBox_Acos.AutoSize = True
        Me.CheckBox_Acos.Checked = True
        Me.CheckBox_Acos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Acos.Location = New System.Drawing.Point(294, 93)
        Me.CheckBox_Acos.Name = "CheckBox_Acos"
        Me.CheckBox_Acos.Size = New System.Drawing.Size(77, 24)
        Me.CheckBox_Acos.TabIndex = 21
        Me.CheckBox_Acos.Text = "Acos(x)"
        Me.CheckBox_Acos.UseVisualStyleBackColor = True
        '
        'CheckBox_Acosh
        '
        Me.CheckBox_Acosh.AutoSize = True
        Me.CheckBox_Acosh.Checked = True
        Me.CheckBox_Acosh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Acosh.Location = New System.Drawing.Point(294, 123)
        Me.CheckBox_Acosh.Name = "CheckBox_Acosh"
        Me.CheckBox_Acosh.Size = New System.Drawing.Size(86, 24)
        Me.CheckBox_Acosh.TabIndex = 20
        Me.CheckBox_Acosh.Text = "Acosh(x)"
        Me.CheckBox_Acosh.UseVisualStyleBackColor = True
        '
        'CheckBox_Cos
        '
        Me.CheckBox_Cos.AutoSize = True
        Me.CheckBox_Cos.Checked = True
        Me.CheckBox_Cos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Cos.Location = New System.Drawing.Point(294, 33)
        Me.CheckBox_Cos.Name = "CheckBox_Cos"
        Me.CheckBox_Cos.Size = New System.Drawing.Size(69, 24)
        Me.CheckBox_Cos.TabIndex = 19
        Me.CheckBox_Cos.Text = "Cos(x)"
        Me.CheckBox_Cos.UseVisualStyleBackColor = True
        '
        'CheckBox_cosh
        '
        Me.CheckBox_cosh.AutoSize = True
        Me.CheckBox_cosh.Checked = True
        Me.CheckBox_cosh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_cosh.Location = New System.Drawing.Point(294, 63)
        Me.CheckBox_cosh.Name = "CheckBox_cosh"
        Me.CheckBox_cosh.Size = New System.Drawing.Size(78, 24)
        Me.CheckBox_cosh.TabIndex = 18
        Me.CheckBox_cosh.Text = "Cosh(x)"
        Me.CheckBox_cosh.UseVisualStyleBackColor = True
        '
        'CheckBox_ASin
        '
        Me.CheckBox_ASin.AutoSize = True
        Me.CheckBox_ASin.Checked = True
        Me.CheckBox_ASin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_ASin.Location = New System.Drawing.Point(200, 93)
        Me.CheckBox_ASin.Name = "CheckBox_ASin"
        Me.CheckBox_ASin.Size = New System.Drawing.Size(74, 24)
        Me.CheckBox_ASin.TabIndex = 15
        Me.CheckBox_ASin.Text = "Asin(x)"
        Me.CheckBox_ASin.UseVisualStyleBackColor = True
        '
        'CheckBox_Asinh
        '
        Me.CheckBox_Asinh.AutoSize = True
        Me.CheckBox_Asinh.Checked = True
        Me.CheckBox_Asinh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Asinh.Location = New System.Drawing.Point(200, 123)
        Me.CheckBox_Asinh.Name = "CheckBox_Asinh"
        Me.CheckBox_Asinh.Size = New System.Drawing.Size(83, 24)
        Me.CheckBox_Asinh.TabIndex = 14
        Me.CheckBox_Asinh.Text = "Asinh(x)"
        Me.CheckBox_Asinh.UseVisualStyleBackColor = True
        '
        'CheckBox_Sin
        '
        Me.CheckBox_Sin.AutoSize = True
        Me.CheckBox_Sin.Checked = True
        Me.CheckBox_Sin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Sin.Location = New System.Drawing.Point(200, 33)
        Me.CheckBox_Sin.Name = "CheckBox_Sin"
        Me.CheckBox_Sin.Size = New System.Drawing.Size(66, 24)
        Me.CheckBox_Sin.TabIndex = 13
        Me.CheckBox_Sin.Text = "Sin(x)"
        Me.CheckBox_Sin.UseVisualStyleBackColor = True
        '
        'CheckBox_Sinh
        '
        Me.CheckBox_Sinh.AutoSize = True
        Me.CheckBox_Sinh.Checked = True
        Me.CheckBox_Sinh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Sinh.Location = New System.Drawing.Point(200, 63)
        Me.CheckBox_Sinh.Name = "CheckBox_Sinh"
        Me.CheckBox_Sinh.Size = New System.Drawing.Size(75, 24)
        Me.CheckBox_Sinh.TabIndex = 12
        Me.CheckBox_Sinh.Text = "Sinh(x)"
        Me.CheckBox_Sinh.UseVisualStyleBackColor = True
        '
        'CheckBox_1_x_3
        '
        Me.CheckBox_1_x_3.AutoSize = True
        Me.CheckBox_1_x_3.Checked = True
        Me.CheckBox_1_x_3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_1_x_3.Location = New System.Drawing.Point(106, 183)
        Me.CheckBox_1_x_3.Name = "CheckBox_1_x_3"
        Me.CheckBox_1_x_3.Size = New System.Drawing.Size(67, 24)
        Me.CheckBox_1_x_3.TabIndex = 11
        Me.CheckBox_1_x_3.Text = "1/x^3"
        Me.CheckBox_1_x_3.UseVisualStyleBackColor = True
        '
        'CheckBox_1_x_2_5
        '
        Me.CheckBox_1_x_2_5.AutoSize = True
        Me.CheckBox_1_x_2_5.Checked = True
        Me.CheckBox_1_x_2_5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_1_x_2_5.Location = New System.Drawing.Point(106, 153)
        Me.CheckBox_1_x_2_5.Name = "CheckBox_1_x_2_5"
        Me.CheckBox_1_x_2_5.Size = New System.Drawing.Size(78, 24)
        Me.CheckBox_1_x_2_5.TabIndex = 10
        Me.CheckBox_1_x_2_5.Text = "1/x^2.5"
        Me.CheckBox_1_x_2_5.UseVisualStyleBackColor = True
        '
        'CheckBox_1_x_1_5
        '
        Me.CheckBox_1_x_1_5.AutoSize = True
        Me.CheckBox_1_x_1_5.Checked = True
        Me.CheckBox_1_x_1_5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_1_x_1_5.Location = New System.Drawing.Point(106, 93)
        Me.CheckBox_1_x_1_5.Name = "CheckBox_1_x_1_5"
        Me.CheckBox_1_x_1_5.Size = New System.Drawing.Size(78, 24)
        Me.CheckBox_1_x_1_5.TabIndex = 9
        Me.CheckBox_1_x_1_5.Text = "1/x^1.5"
        Me.CheckBox_1_x_1_5.UseVisualStyleBackColor = True
        '
        'CheckBox_1_x_2
        '
        Me.CheckBox_1_x_2.AutoSize = True
        Me.CheckBox_1_x_2.Checked = True
        Me.CheckBox_1_x_2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_1_x_2.Location = New System.Drawing.Point(106, 123)
        Me.CheckBox_1_x_2.Name = "CheckBox_1_x_2"
        Me.CheckBox_1_x_2.Size = New System.Drawing.Size(67, 24)
        Me.CheckBox_1_x_2.TabIndex = 8
        Me.CheckBox_1_x_2.Text = "1/x^2"
        Me.CheckBox_1_x_2.UseVisualStyleBackColor = True
        '
        'CheckBox_1_x_0_5
        '
        Me.CheckBox_1_x_0_5.AutoSize = True
        Me.CheckBox_1_x_0_5.Checked = True
        Me.CheckBox_1_x_0_5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_1_x_0_5.Location = New System.Drawing.Point(106, 33)
        Me.CheckBox_1_x_0_5.Name = "CheckBox_1_x_0_5"
        Me.CheckBox_1_x_0_5.Size = New System.Drawing.Size(78, 24)
        Me.CheckBox_1_x_0_5.TabIndex = 7
        Me.CheckBox_1_x_0_5.Text = "1/x^0.5"
        Me.CheckBox_1_x_0_5.UseVisualStyleBackColor = True
        '
        'CheckBox_1_x
        '
        Me.CheckBox_1_x.AutoSize = True
        Me.CheckBox_1_x.Checked = True
        Me.CheckBox_1_x.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_1_x.Location = New System.Drawing.Point(106, 63)
        Me.CheckBox_1_x.Name = "CheckBox_1_x"
        Me.CheckBox_1_x.Size = New System.Drawing.Size(49, 24)
        Me.CheckBox_1_x.TabIndex = 6
        Me.CheckBox_1_x.Text = "1/x"
        Me.CheckBox_1_x.UseVisualStyleBackColor = True
        '
        'CheckBox_x_3
        '
        Me.CheckBox_x_3.AutoSize = True
        Me.CheckBox_x_3.Checked = True
        Me.CheckBox_x_3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x_3.Location = New System.Drawing.Point(12, 183)
        Me.CheckBox_x_3.Name = "CheckBox_x_3"
        Me.CheckBox_x_3.Size = New System.Drawing.Size(53, 24)
        Me.CheckBox_x_3.TabIndex = 5
        Me.CheckBox_x_3.Text = "x^3"
        Me.CheckBox_x_3.UseVisualStyleBackColor = True
        '
        'CheckBox_x_2_5
        '
        Me.CheckBox_x_2_5.AutoSize = True
        Me.CheckBox_x_2_5.Checked = True
        Me.CheckBox_x_2_5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x_2_5.Location = New System.Drawing.Point(12, 153)
        Me.CheckBox_x_2_5.Name = "CheckBox_x_2_5"
        Me.CheckBox_x_2_5.Size = New System.Drawing.Size(64, 24)
        Me.CheckBox_x_2_5.TabIndex = 4
        Me.CheckBox_x_2_5.Text = "x^2.5"
        Me.CheckBox_x_2_5.UseVisualStyleBackColor = True
        '
        'CheckBox_x_1_5
        '
        Me.CheckBox_x_1_5.AutoSize = True
        Me.CheckBox_x_1_5.Checked = True
        Me.CheckBox_x_1_5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x_1_5.Location = New System.Drawing.Point(12, 93)
        Me.CheckBox_x_1_5.Name = "CheckBox_x_1_5"
        Me.CheckBox_x_1_5.Size = New System.Drawing.Size(64, 24)
        Me.CheckBox_x_1_5.TabIndex = 3
        Me.CheckBox_x_1_5.Text = "x^1.5"
        Me.CheckBox_x_1_5.UseVisualStyleBackColor = True
        '
        'CheckBox_x_2
        '
        Me.CheckBox_x_2.AutoSize = True
        Me.CheckBox_x_2.Checked = True
        Me.CheckBox_x_2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x_2.Location = New System.Drawing.Point(12, 123)
        Me.CheckBox_x_2.Name = "CheckBox_x_2"
        Me.CheckBox_x_2.Size = New System.Drawing.Size(53, 24)
        Me.CheckBox_x_2.TabIndex = 2
        Me.CheckBox_x_2.Text = "x^2"
        Me.CheckBox_x_2.UseVisualStyleBackColor = True
        '
        'CheckBox_x_0_5
        '
        Me.CheckBox_x_0_5.AutoSize = True
        Me.CheckBox_x_0_5.Checked = True
        Me.CheckBox_x_0_5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x_0_5.Location = New System.Drawing.Point(12, 33)
        Me.CheckBox_x_0_5.Name = "CheckBox_x_0_5"
        Me.CheckBox_x_0_5.Size = New System.Drawing.Size(64, 24)
        Me.CheckBox_x_0_5.TabIndex = 1
        Me.CheckBox_x_0_5.Text = "x^0.5"
        Me.CheckBox_x_0_5.UseVisualStyleBackColor = True
        '
        'CheckBox_x
        '
        Me.CheckBox_x.AutoSize = True
        Me.CheckBox_x.Checked = True
        Me.CheckBox_x.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_x.Location = New System.Drawing.Point(12, 63)
        Me.CheckBox_x.Name = "CheckBox_x"
        Me.CheckBox_x.Size = New System.Drawing.Size(35, 24)
        Me.CheckBox_x.TabIndex = 0
        Me.CheckBox_x.Text = "x"
        Me.CheckBox_x.UseVisualStyleBackColor = True
        '
        'Button_Min
        '
        Me.Button_Min.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Min.FlatAppearance.BorderSize = 0
        Me.Button_Min.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button_Min.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button_Min.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Min.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Min.Location = New System.Drawing.Point(860, 0)
        Me.Button_Min.Name = "Button_Min"
        Me.Button_Min.Size = New System.Drawing.Size(40, 40)
        Me.Button_Min.TabIndex = 54
        Me.Button_Min.UseVisualStyleBackColor = True
        '
        'Button_Close
        '
        Me.Button_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Close.FlatAppearance.BorderSize = 0
        Me.Button_Close.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button_Close.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Close.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Close.Location = New System.Drawing.Point(900, 0)
        Me.Button_Close.Name = "Button_Close"
        Me.Button_Close.Size = New System.Drawing.Size(40, 40)
        Me.Button_Close.TabIndex = 53
        Me.Button_Close.UseVisualStyleBackColor = True
        '
        'FormFun
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(940, 650)
        Me.Controls.Add(Me.Button_Min)
        Me.Controls.Add(Me.Button_Close)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label18)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormFun"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "公式搜索"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.NumericUpDown_CloseN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip2.ResumeLayout(False)
        CType(Me.NumericUpDown_Fun_Sum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Down, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_MethodN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_UP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Fun_2.ResumeLayout(False)
        Me.Fun_2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
