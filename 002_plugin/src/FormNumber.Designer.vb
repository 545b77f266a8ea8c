Partial Class FormNumber
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNumber))
        Me.ContextMenuStrip13 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.粘贴ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip11 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.粘贴ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tool_Plugin = New System.Windows.Forms.ToolStripMenuItem()
        Me.添加ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RichTextBox_math1 = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox_express = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox3 = New System.Windows.Forms.RichTextBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.Panel_Key = New System.Windows.Forms.Panel()
        Me.Button_Trans = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label_Jiantou = New System.Windows.Forms.Label()
        Me.RichTextBox_HighlightFunction = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox_Note = New System.Windows.Forms.RichTextBox()
        Me.ToolStrip_Main = New System.Windows.Forms.ToolStrip()
        Me.ToolStripComboBox_Type = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButton_代码编辑 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_randSolver = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_SpecilFit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_优化 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Prog = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Net = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_FIR = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_提取数据 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_FEM = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_查找 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.命令历史ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.查看ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.系统变量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.显示全部变量ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空全部变量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem_Tutorials = New System.Windows.Forms.ToolStripMenuItem()
        Me.停止ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.多峰拟合ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.分段多项式拟合ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.单位换算ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnitDLess = New System.Windows.Forms.ToolStripMenuItem()
        Me.串口调试ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_web = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.贷款计算 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.在线计算ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MathicsToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MathWorldToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripSeparator()
        Me.选项设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关于程序ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListBox_Command = New System.Windows.Forms.ListBox()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip13.SuspendLayout()
        Me.ContextMenuStrip11.SuspendLayout()
        Me.Panel_Key.SuspendLayout()
        Me.ToolStrip_Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip13
        '
        Me.ContextMenuStrip13.BackColor = System.Drawing.SystemColors.Control
        Me.ContextMenuStrip13.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip13.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip13.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.粘贴ToolStripMenuItem12, Me.复制ToolStripMenuItem12, Me.剪切ToolStripMenuItem12, Me.全选ToolStripMenuItem12, Me.清空ToolStripMenuItem12, Me.ToolStripSeparator2, Me.ToolStripMenuItem2})
        Me.ContextMenuStrip13.Name = "ContextMenuStrip13"
        Me.ContextMenuStrip13.Size = New System.Drawing.Size(135, 154)
        '
        '粘贴ToolStripMenuItem12
        '
        Me.粘贴ToolStripMenuItem12.Name = "粘贴ToolStripMenuItem12"
        Me.粘贴ToolStripMenuItem12.Size = New System.Drawing.Size(134, 24)
        Me.粘贴ToolStripMenuItem12.Text = "粘贴"
        '
        '复制ToolStripMenuItem12
        '
        Me.复制ToolStripMenuItem12.Name = "复制ToolStripMenuItem12"
        Me.复制ToolStripMenuItem12.Size = New System.Drawing.Size(134, 24)
        Me.复制ToolStripMenuItem12.Text = "复制"
        '
        '剪切ToolStripMenuItem12
        '
        Me.剪切ToolStripMenuItem12.Name = "剪切ToolStripMenuItem12"
        Me.剪切ToolStripMenuItem12.Size = New System.Drawing.Size(134, 24)
        Me.剪切ToolStripMenuItem12.Text = "剪切"
        '
        '全选ToolStripMenuItem12
        '
        Me.全选ToolStripMenuItem12.Name = "全选ToolStripMenuItem12"
        Me.全选ToolStripMenuItem12.Size = New System.Drawing.Size(134, 24)
        Me.全选ToolStripMenuItem12.Text = "全选"
        '
        '清空ToolStripMenuItem12
        '
        Me.清空ToolStripMenuItem12.Name = "清空ToolStripMenuItem12"
        Me.清空ToolStripMenuItem12.Size = New System.Drawing.Size(134, 24)
        Me.清空ToolStripMenuItem12.Text = "清空"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(131, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(134, 24)
        Me.ToolStripMenuItem2.Text = "命令帮助"
        '
        'ContextMenuStrip11
        '
        Me.ContextMenuStrip11.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip11.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip11.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.粘贴ToolStripMenuItem10, Me.复制ToolStripMenuItem10, Me.剪切ToolStripMenuItem10, Me.全选ToolStripMenuItem10, Me.清空ToolStripMenuItem10, Me.ToolStripSeparator1, Me.ToolStripMenuItem18, Me.ToolStripMenuItem19, Me.Tool_Plugin, Me.ToolStripMenuItem10})
        Me.ContextMenuStrip11.Name = "ContextMenuStrip11"
        Me.ContextMenuStrip11.Size = New System.Drawing.Size(135, 226)
        '
        '粘贴ToolStripMenuItem10
        '
        Me.粘贴ToolStripMenuItem10.Name = "粘贴ToolStripMenuItem10"
        Me.粘贴ToolStripMenuItem10.Size = New System.Drawing.Size(134, 24)
        Me.粘贴ToolStripMenuItem10.Text = "粘贴"
        '
        '复制ToolStripMenuItem10
        '
        Me.复制ToolStripMenuItem10.Name = "复制ToolStripMenuItem10"
        Me.复制ToolStripMenuItem10.Size = New System.Drawing.Size(134, 24)
        Me.复制ToolStripMenuItem10.Text = "复制"
        '
        '剪切ToolStripMenuItem10
        '
        Me.剪切ToolStripMenuItem10.Name = "剪切ToolStripMenuItem10"
        Me.剪切ToolStripMenuItem10.Size = New System.Drawing.Size(134, 24)
        Me.剪切ToolStripMenuItem10.Text = "剪切"
        '
        '全选ToolStripMenuItem10
        '
        Me.全选ToolStripMenuItem10.Name = "全选ToolStripMenuItem10"
        Me.全选ToolStripMenuItem10.Size = New System.Drawing.Size(134, 24)
        Me.全选ToolStripMenuItem10.Text = "全选"
        '
        '清空ToolStripMenuItem10
        '
        Me.清空ToolStripMenuItem10.Name = "清空ToolStripMenuItem10"
        Me.清空ToolStripMenuItem10.Size = New System.Drawing.Size(134, 24)
        Me.清空ToolStripMenuItem10.Text = "清空"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(131, 6)
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(134, 24)
        Me.ToolStripMenuItem18.Text = "打开"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(134, 24)
        Me.ToolStripMenuItem19.Text = "保存"
        Me.ToolStripMenuItem19.ToolTipText = "1、保存所选文本." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2、如果所选文本为空,保存本窗口所见文本."
        '
        'Tool_Plugin
        '
        Me.Tool_Plugin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.添加ToolStripMenuItem})
        Me.Tool_Plugin.Name = "Tool_Plugin"
        Me.Tool_Plugin.Size = New System.Drawing.Size(134, 24)
        Me.Tool_Plugin.Text = "插件"
        '
        '添加ToolStripMenuItem
        '
        Me.添加ToolStripMenuItem.Name = "添加ToolStripMenuItem"
        Me.添加ToolStripMenuItem.Size = New System.Drawing.Size(128, 24)
        Me.添加ToolStripMenuItem.Text = "添加……"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(134, 24)
        Me.ToolStripMenuItem10.Text = "命令帮助"
        Me.ToolStripMenuItem10.ToolTipText = "打开帮助文本"
        '
        'RichTextBox_math1
        '
        Me.RichTextBox_math1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_math1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RichTextBox_math1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_math1.ContextMenuStrip = Me.ContextMenuStrip11
        Me.RichTextBox_math1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_math1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_math1.Location = New System.Drawing.Point(29, 48)
        Me.RichTextBox_math1.Margin = New System.Windows.Forms.Padding(4)
        Me.RichTextBox_math1.Name = "RichTextBox_math1"
        Me.RichTextBox_math1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RichTextBox_math1.Size = New System.Drawing.Size(1020, 417)
        Me.RichTextBox_math1.TabIndex = 5
        Me.RichTextBox_math1.Text = ""
        '
        'RichTextBox_express
        '
        Me.RichTextBox_express.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_express.BackColor = System.Drawing.Color.White
        Me.RichTextBox_express.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_express.ContextMenuStrip = Me.ContextMenuStrip13
        Me.RichTextBox_express.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_express.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_express.Location = New System.Drawing.Point(368, 155)
        Me.RichTextBox_express.Margin = New System.Windows.Forms.Padding(4)
        Me.RichTextBox_express.Name = "RichTextBox_express"
        Me.RichTextBox_express.Size = New System.Drawing.Size(339, 65)
        Me.RichTextBox_express.TabIndex = 7
        Me.RichTextBox_express.Text = ""
        Me.RichTextBox_express.Visible = False
        '
        'RichTextBox3
        '
        Me.RichTextBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.RichTextBox3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox3.ContextMenuStrip = Me.ContextMenuStrip11
        Me.RichTextBox3.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.RichTextBox3.Location = New System.Drawing.Point(0, 48)
        Me.RichTextBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.RichTextBox3.Name = "RichTextBox3"
        Me.RichTextBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RichTextBox3.Size = New System.Drawing.Size(29, 417)
        Me.RichTextBox3.TabIndex = 10
        Me.RichTextBox3.Text = ""
        '
        'ListBox1
        '
        Me.ListBox1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ForeColor = System.Drawing.Color.Black
        Me.ListBox1.ItemHeight = 20
        Me.ListBox1.Location = New System.Drawing.Point(289, 289)
        Me.ListBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(186, 4)
        Me.ListBox1.TabIndex = 15
        Me.ListBox1.Visible = False
        '
        'ListBox2
        '
        Me.ListBox2.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.ForeColor = System.Drawing.Color.Black
        Me.ListBox2.ItemHeight = 20
        Me.ListBox2.Location = New System.Drawing.Point(259, 209)
        Me.ListBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(186, 4)
        Me.ListBox2.TabIndex = 16
        Me.ListBox2.Visible = False
        '
        'Panel_Key
        '
        Me.Panel_Key.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Key.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel_Key.Controls.Add(Me.Button_Trans)
        Me.Panel_Key.Controls.Add(Me.Button3)
        Me.Panel_Key.Controls.Add(Me.Button2)
        Me.Panel_Key.Location = New System.Drawing.Point(523, 324)
        Me.Panel_Key.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel_Key.Name = "Panel_Key"
        Me.Panel_Key.Size = New System.Drawing.Size(526, 144)
        Me.Panel_Key.TabIndex = 19
        '
        'Button_Trans
        '
        Me.Button_Trans.FlatAppearance.BorderSize = 0
        Me.Button_Trans.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightGray
        Me.Button_Trans.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button_Trans.ForeColor = System.Drawing.Color.Black
        Me.Button_Trans.Location = New System.Drawing.Point(315, 107)
        Me.Button_Trans.Margin = New System.Windows.Forms.Padding(4)
        Me.Button_Trans.Name = "Button_Trans"
        Me.Button_Trans.Size = New System.Drawing.Size(36, 36)
        Me.Button_Trans.TabIndex = 8
        Me.Button_Trans.Text = "U/d"
        Me.Button_Trans.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightGray
        Me.Button3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button3.ForeColor = System.Drawing.Color.Black
        Me.Button3.Location = New System.Drawing.Point(350, 107)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(106, 36)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "Enter"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightGray
        Me.Button2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button2.ForeColor = System.Drawing.Color.Black
        Me.Button2.Location = New System.Drawing.Point(490, 37)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(36, 106)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "←"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label_Jiantou
        '
        Me.Label_Jiantou.AutoSize = True
        Me.Label_Jiantou.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label_Jiantou.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label_Jiantou.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_Jiantou.ForeColor = System.Drawing.Color.Maroon
        Me.Label_Jiantou.Location = New System.Drawing.Point(0, 53)
        Me.Label_Jiantou.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Jiantou.Name = "Label_Jiantou"
        Me.Label_Jiantou.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label_Jiantou.Size = New System.Drawing.Size(24, 16)
        Me.Label_Jiantou.TabIndex = 20
        Me.Label_Jiantou.Text = "→"
        '
        'RichTextBox_HighlightFunction
        '
        Me.RichTextBox_HighlightFunction.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_HighlightFunction.Location = New System.Drawing.Point(463, 231)
        Me.RichTextBox_HighlightFunction.Margin = New System.Windows.Forms.Padding(4)
        Me.RichTextBox_HighlightFunction.Name = "RichTextBox_HighlightFunction"
        Me.RichTextBox_HighlightFunction.Size = New System.Drawing.Size(118, 182)
        Me.RichTextBox_HighlightFunction.TabIndex = 21
        Me.RichTextBox_HighlightFunction.Text = ""
        Me.RichTextBox_HighlightFunction.Visible = False
        Me.RichTextBox_HighlightFunction.WordWrap = False
        '
        'RichTextBox_Note
        '
        Me.RichTextBox_Note.BackColor = System.Drawing.SystemColors.ControlLight
        Me.RichTextBox_Note.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Note.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_Note.ForeColor = System.Drawing.Color.ForestGreen
        Me.RichTextBox_Note.Location = New System.Drawing.Point(502, 170)
        Me.RichTextBox_Note.Margin = New System.Windows.Forms.Padding(4)
        Me.RichTextBox_Note.Name = "RichTextBox_Note"
        Me.RichTextBox_Note.Size = New System.Drawing.Size(604, 360)
        Me.RichTextBox_Note.TabIndex = 22
        Me.RichTextBox_Note.Text = ""
        Me.RichTextBox_Note.Visible = False
        Me.RichTextBox_Note.WordWrap = False
        '
        'ToolStrip_Main
        '
        Me.ToolStrip_Main.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip_Main.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip_Main.Font = New System.Drawing.Font("Microsoft YaHei UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolStrip_Main.ImageScalingSize = New System.Drawing.Size(40, 40)
        Me.ToolStrip_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox_Type, Me.ToolStripButton_代码编辑, Me.ToolStripButton1, Me.ToolStripButton_randSolver, Me.ToolStripButton_SpecilFit, Me.ToolStripButton_优化, Me.ToolStripButton_Prog, Me.ToolStripButton_Net, Me.ToolStripButton3, Me.ToolStripButton_FIR, Me.ToolStripButton_提取数据, Me.ToolStripButton_FEM, Me.ToolStripButton_查找, Me.ToolStripSeparator4, Me.ToolStripDropDownButton1})
        Me.ToolStrip_Main.Location = New System.Drawing.Point(2, 2)
        Me.ToolStrip_Main.Name = "ToolStrip_Main"
        Me.ToolStrip_Main.Size = New System.Drawing.Size(732, 47)
        Me.ToolStrip_Main.TabIndex = 0
        Me.ToolStrip_Main.Text = "ToolStrip1"
        '
        'ToolStripComboBox_Type
        '
        Me.ToolStripComboBox_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox_Type.Font = New System.Drawing.Font("微软雅黑", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolStripComboBox_Type.Items.AddRange(New Object() {"矩阵运算", "算式解析"})
        Me.ToolStripComboBox_Type.Name = "ToolStripComboBox_Type"
        Me.ToolStripComboBox_Type.Size = New System.Drawing.Size(100, 47)
        '
        'ToolStripButton_代码编辑
        '
        Me.ToolStripButton_代码编辑.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_代码编辑.Image = CType(resources.GetObject("ToolStripButton_代码编辑.Image"), System.Drawing.Image)
        Me.ToolStripButton_代码编辑.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_代码编辑.Name = "ToolStripButton_代码编辑"
        Me.ToolStripButton_代码编辑.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_代码编辑.Text = "代码编辑"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton1.Text = "执行代码"
        '
        'ToolStripButton_randSolver
        '
        Me.ToolStripButton_randSolver.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_randSolver.Image = CType(resources.GetObject("ToolStripButton_randSolver.Image"), System.Drawing.Image)
        Me.ToolStripButton_randSolver.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_randSolver.Name = "ToolStripButton_randSolver"
        Me.ToolStripButton_randSolver.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_randSolver.Text = "启发式优化"
        '
        'ToolStripButton_SpecilFit
        '
        Me.ToolStripButton_SpecilFit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_SpecilFit.Image = CType(resources.GetObject("ToolStripButton_SpecilFit.Image"), System.Drawing.Image)
        Me.ToolStripButton_SpecilFit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_SpecilFit.Name = "ToolStripButton_SpecilFit"
        Me.ToolStripButton_SpecilFit.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_SpecilFit.Text = "常规优化"
        Me.ToolStripButton_SpecilFit.ToolTipText = "常规优化"
        '
        'ToolStripButton_优化
        '
        Me.ToolStripButton_优化.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_优化.Image = CType(resources.GetObject("ToolStripButton_优化.Image"), System.Drawing.Image)
        Me.ToolStripButton_优化.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_优化.Name = "ToolStripButton_优化"
        Me.ToolStripButton_优化.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_优化.Text = "数值优化"
        '
        'ToolStripButton_Prog
        '
        Me.ToolStripButton_Prog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Prog.Image = CType(resources.GetObject("ToolStripButton_Prog.Image"), System.Drawing.Image)
        Me.ToolStripButton_Prog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Prog.Name = "ToolStripButton_Prog"
        Me.ToolStripButton_Prog.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_Prog.Text = "规划求解"
        '
        'ToolStripButton_Net
        '
        Me.ToolStripButton_Net.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Net.Image = CType(resources.GetObject("ToolStripButton_Net.Image"), System.Drawing.Image)
        Me.ToolStripButton_Net.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Net.Name = "ToolStripButton_Net"
        Me.ToolStripButton_Net.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_Net.ToolTipText = "网络模型"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton3.Text = "公式搜索"
        '
        'ToolStripButton_FIR
        '
        Me.ToolStripButton_FIR.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_FIR.Image = CType(resources.GetObject("ToolStripButton_FIR.Image"), System.Drawing.Image)
        Me.ToolStripButton_FIR.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_FIR.Name = "ToolStripButton_FIR"
        Me.ToolStripButton_FIR.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_FIR.Text = "滤波器设计"
        '
        'ToolStripButton_提取数据
        '
        Me.ToolStripButton_提取数据.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_提取数据.Image = CType(resources.GetObject("ToolStripButton_提取数据.Image"), System.Drawing.Image)
        Me.ToolStripButton_提取数据.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_提取数据.Name = "ToolStripButton_提取数据"
        Me.ToolStripButton_提取数据.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_提取数据.Text = "提取数据"
        Me.ToolStripButton_提取数据.ToolTipText = "曲线数据提取"
        '
        'ToolStripButton_FEM
        '
        Me.ToolStripButton_FEM.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_FEM.Image = CType(resources.GetObject("ToolStripButton_FEM.Image"), System.Drawing.Image)
        Me.ToolStripButton_FEM.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_FEM.Name = "ToolStripButton_FEM"
        Me.ToolStripButton_FEM.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_FEM.Text = "力学仿真"
        '
        'ToolStripButton_查找
        '
        Me.ToolStripButton_查找.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_查找.Image = CType(resources.GetObject("ToolStripButton_查找.Image"), System.Drawing.Image)
        Me.ToolStripButton_查找.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_查找.Name = "ToolStripButton_查找"
        Me.ToolStripButton_查找.Size = New System.Drawing.Size(44, 44)
        Me.ToolStripButton_查找.Text = "文本查找替换"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 47)
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.命令历史ToolStripMenuItem, Me.系统变量ToolStripMenuItem, Me.ToolStripMenuItem6, Me.ToolStripMenuItem_Tutorials, Me.ToolStripMenuItem12, Me.ToolStripMenuItem16, Me.ToolStripMenuItem15, Me.ToolStripMenuItem17, Me.ToolStripMenuItem4, Me.ToolStripMenuItem9, Me.ToolStripMenuItem7, Me.单位换算ToolStripMenuItem, Me.UnitDLess, Me.串口调试ToolStripMenuItem, Me.ToolStripMenuItem_web, Me.ToolStripMenuItem11, Me.ToolStripMenuItem20, Me.贷款计算, Me.ToolStripMenuItem5, Me.ToolStripMenuItem3, Me.在线计算ToolStripMenuItem, Me.ToolStripMenuItem21, Me.选项设置ToolStripMenuItem, Me.关于程序ToolStripMenuItem})
        Me.ToolStripDropDownButton1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(53, 44)
        Me.ToolStripDropDownButton1.Text = "更多..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem1.Text = "命令帮助"
        Me.ToolStripMenuItem1.ToolTipText = "一些程序的命令解释说明"
        '
        '命令历史ToolStripMenuItem
        '
        Me.命令历史ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.查看ToolStripMenuItem1, Me.清空ToolStripMenuItem2})
        Me.命令历史ToolStripMenuItem.Name = "命令历史ToolStripMenuItem"
        Me.命令历史ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.命令历史ToolStripMenuItem.Text = "命令历史"
        Me.命令历史ToolStripMenuItem.ToolTipText = "查看/删除 输入过的命令"
        '
        '查看ToolStripMenuItem1
        '
        Me.查看ToolStripMenuItem1.Name = "查看ToolStripMenuItem1"
        Me.查看ToolStripMenuItem1.Size = New System.Drawing.Size(106, 24)
        Me.查看ToolStripMenuItem1.Text = "查看"
        '
        '清空ToolStripMenuItem2
        '
        Me.清空ToolStripMenuItem2.Name = "清空ToolStripMenuItem2"
        Me.清空ToolStripMenuItem2.Size = New System.Drawing.Size(106, 24)
        Me.清空ToolStripMenuItem2.Text = "清空"
        '
        '系统变量ToolStripMenuItem
        '
        Me.系统变量ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导入ToolStripMenuItem2, Me.导出ToolStripMenuItem2, Me.显示全部变量ToolStripMenuItem2, Me.清空全部变量ToolStripMenuItem})
        Me.系统变量ToolStripMenuItem.Name = "系统变量ToolStripMenuItem"
        Me.系统变量ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.系统变量ToolStripMenuItem.Text = "系统变量"
        '
        '导入ToolStripMenuItem2
        '
        Me.导入ToolStripMenuItem2.Name = "导入ToolStripMenuItem2"
        Me.导入ToolStripMenuItem2.Size = New System.Drawing.Size(162, 24)
        Me.导入ToolStripMenuItem2.Text = "导入"
        '
        '导出ToolStripMenuItem2
        '
        Me.导出ToolStripMenuItem2.Name = "导出ToolStripMenuItem2"
        Me.导出ToolStripMenuItem2.Size = New System.Drawing.Size(162, 24)
        Me.导出ToolStripMenuItem2.Text = "导出"
        '
        '显示全部变量ToolStripMenuItem2
        '
        Me.显示全部变量ToolStripMenuItem2.Name = "显示全部变量ToolStripMenuItem2"
        Me.显示全部变量ToolStripMenuItem2.Size = New System.Drawing.Size(162, 24)
        Me.显示全部变量ToolStripMenuItem2.Text = "显示全部变量"
        '
        '清空全部变量ToolStripMenuItem
        '
        Me.清空全部变量ToolStripMenuItem.Name = "清空全部变量ToolStripMenuItem"
        Me.清空全部变量ToolStripMenuItem.Size = New System.Drawing.Size(162, 24)
        Me.清空全部变量ToolStripMenuItem.Text = "清空全部变量"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(177, 6)
        '
        'ToolStripMenuItem_Tutorials
        '
        Me.ToolStripMenuItem_Tutorials.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.停止ToolStripMenuItem, Me.ToolStripMenuItem8})
        Me.ToolStripMenuItem_Tutorials.Name = "ToolStripMenuItem_Tutorials"
        Me.ToolStripMenuItem_Tutorials.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem_Tutorials.Text = "使用教程"
        '
        '停止ToolStripMenuItem
        '
        Me.停止ToolStripMenuItem.Name = "停止ToolStripMenuItem"
        Me.停止ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.停止ToolStripMenuItem.Text = "停止"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(103, 6)
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.多峰拟合ToolStripMenuItem, Me.分段多项式拟合ToolStripMenuItem})
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem12.Text = "特殊拟合"
        Me.ToolStripMenuItem12.ToolTipText = "一些内置函数拟合"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(195, 24)
        Me.ToolStripMenuItem13.Text = "2D椭圆拟合"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(195, 24)
        Me.ToolStripMenuItem14.Text = "3D椭球拟合"
        '
        '多峰拟合ToolStripMenuItem
        '
        Me.多峰拟合ToolStripMenuItem.Name = "多峰拟合ToolStripMenuItem"
        Me.多峰拟合ToolStripMenuItem.Size = New System.Drawing.Size(195, 24)
        Me.多峰拟合ToolStripMenuItem.Text = "2D振动-多峰拟合"
        '
        '分段多项式拟合ToolStripMenuItem
        '
        Me.分段多项式拟合ToolStripMenuItem.Name = "分段多项式拟合ToolStripMenuItem"
        Me.分段多项式拟合ToolStripMenuItem.Size = New System.Drawing.Size(195, 24)
        Me.分段多项式拟合ToolStripMenuItem.Text = "2D分段多项式拟合"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem16.Text = "股票观察"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem15.Text = "概率统计"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem17.Text = "核密估计"
        Me.ToolStripMenuItem17.ToolTipText = "核密度估计"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem4.Text = "图像处理"
        Me.ToolStripMenuItem4.ToolTipText = "简单进行图形一些修正"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem9.Text = "颜色标签"
        Me.ToolStripMenuItem9.ToolTipText = "可针对一些颜色分类问题进行标签提取"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem7.Text = "思维图形"
        Me.ToolStripMenuItem7.ToolTipText = "知识分类整理"
        '
        '单位换算ToolStripMenuItem
        '
        Me.单位换算ToolStripMenuItem.Name = "单位换算ToolStripMenuItem"
        Me.单位换算ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.单位换算ToolStripMenuItem.Text = "单位换算"
        '
        'UnitDLess
        '
        Me.UnitDLess.Name = "UnitDLess"
        Me.UnitDLess.Size = New System.Drawing.Size(180, 24)
        Me.UnitDLess.Text = "单位量纲"
        '
        '串口调试ToolStripMenuItem
        '
        Me.串口调试ToolStripMenuItem.Name = "串口调试ToolStripMenuItem"
        Me.串口调试ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.串口调试ToolStripMenuItem.Text = "串口调试"
        Me.串口调试ToolStripMenuItem.ToolTipText = "简单串口调试"
        '
        'ToolStripMenuItem_web
        '
        Me.ToolStripMenuItem_web.Name = "ToolStripMenuItem_web"
        Me.ToolStripMenuItem_web.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem_web.Text = "网络调试"
        Me.ToolStripMenuItem_web.ToolTipText = "简单的网络访问功能测试"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem11.Text = "网格调试"
        Me.ToolStripMenuItem11.ToolTipText = "二维网格调试"
        '
        '贷款计算
        '
        Me.贷款计算.Name = "贷款计算"
        Me.贷款计算.Size = New System.Drawing.Size(180, 24)
        Me.贷款计算.Text = "贷款计算"
        Me.贷款计算.ToolTipText = "1、常规的贷款计算." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2、由于舍入原因，一些小数点后可能有差异，因此总数可能有几块的差异"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem5.Text = "查找替换"
        Me.ToolStripMenuItem5.ToolTipText = "批量文件内容查找替换"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem3.Text = "数独游戏"
        Me.ToolStripMenuItem3.ToolTipText = "简单九宫格数独游戏,放松使用"
        '
        '在线计算ToolStripMenuItem
        '
        Me.在线计算ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MathicsToolStripMenuItem2, Me.MathWorldToolStripMenuItem1})
        Me.在线计算ToolStripMenuItem.Name = "在线计算ToolStripMenuItem"
        Me.在线计算ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.在线计算ToolStripMenuItem.Text = "在线计算"
        Me.在线计算ToolStripMenuItem.ToolTipText = "在线计算软件"
        '
        'MathicsToolStripMenuItem2
        '
        Me.MathicsToolStripMenuItem2.Name = "MathicsToolStripMenuItem2"
        Me.MathicsToolStripMenuItem2.Size = New System.Drawing.Size(155, 24)
        Me.MathicsToolStripMenuItem2.Text = "Mathics"
        '
        'MathWorldToolStripMenuItem1
        '
        Me.MathWorldToolStripMenuItem1.Name = "MathWorldToolStripMenuItem1"
        Me.MathWorldToolStripMenuItem1.Size = New System.Drawing.Size(155, 24)
        Me.MathWorldToolStripMenuItem1.Text = "MathWorld"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(177, 6)
        '
        '选项设置ToolStripMenuItem
        '
        Me.选项设置ToolStripMenuItem.Name = "选项设置ToolStripMenuItem"
        Me.选项设置ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.选项设置ToolStripMenuItem.Text = "选项设置"
        Me.选项设置ToolStripMenuItem.ToolTipText = "一些基本参数设置"
        '
        '关于程序ToolStripMenuItem
        '
        Me.关于程序ToolStripMenuItem.Name = "关于程序ToolStripMenuItem"
        Me.关于程序ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.关于程序ToolStripMenuItem.Text = "关于程序"
        '
        'ListBox_Command
        '
        Me.ListBox_Command.BackColor = System.Drawing.Color.LightGray
        Me.ListBox_Command.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListBox_Command.FormattingEnabled = True
        Me.ListBox_Command.ForeColor = System.Drawing.Color.Black
        Me.ListBox_Command.ItemHeight = 21
        Me.ListBox_Command.Location = New System.Drawing.Point(47, 170)
        Me.ListBox_Command.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBox_Command.Name = "ListBox_Command"
        Me.ListBox_Command.Size = New System.Drawing.Size(447, 4)
        Me.ListBox_Command.TabIndex = 23
        Me.ListBox_Command.Visible = False
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem20.Text = "窗口捕获"
        '
        'FormNumber
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1049, 468)
        Me.Controls.Add(Me.ListBox_Command)
        Me.Controls.Add(Me.ToolStrip_Main)
        Me.Controls.Add(Me.RichTextBox_Note)
        Me.Controls.Add(Me.RichTextBox_HighlightFunction)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Panel_Key)
        Me.Controls.Add(Me.Label_Jiantou)
        Me.Controls.Add(Me.RichTextBox_math1)
        Me.Controls.Add(Me.RichTextBox_express)
        Me.Controls.Add(Me.RichTextBox3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ForeColor = System.Drawing.Color.Transparent
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormNumber"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MathSword"
        Me.ContextMenuStrip13.ResumeLayout(False)
        Me.ContextMenuStrip11.ResumeLayout(False)
        Me.Panel_Key.ResumeLayout(False)
        Me.ToolStrip_Main.ResumeLayout(False)
        Me.ToolStrip_Main.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
