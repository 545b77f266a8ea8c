<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Reg
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Reg))
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RichTextBox_Reg = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Apply = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.打开ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.自动换行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.另存为变量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.另存为符号变量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.RichTextBox_Text = New System.Windows.Forms.RichTextBox()
        Me.TabControl_Main = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ListView_Reg = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.RichTextBox_Rep = New System.Windows.Forms.RichTextBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Rep = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RichTextBox_inter = New System.Windows.Forms.RichTextBox()
        Me.TabPage_Select = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_To = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_From = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton_ByIndex = New System.Windows.Forms.RadioButton()
        Me.RadioButton_ByLineN = New System.Windows.Forms.RadioButton()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl_Main.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage_Select.SuspendLayout()
        CType(Me.NumericUpDown_To, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_From, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label5.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(8, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 20)
        Me.Label5.TabIndex = 105
        Me.Label5.Text = "正则表达式"
        '
        'RichTextBox_Reg
        '
        Me.RichTextBox_Reg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Reg.ContextMenuStrip = Me.ContextMenuStrip2
        Me.RichTextBox_Reg.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_Reg.Location = New System.Drawing.Point(11, 40)
        Me.RichTextBox_Reg.Name = "RichTextBox_Reg"
        Me.RichTextBox_Reg.Size = New System.Drawing.Size(878, 75)
        Me.RichTextBox_Reg.TabIndex = 106
        Me.RichTextBox_Reg.Text = ""
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem1, Me.粘贴ToolStripMenuItem1, Me.剪切ToolStripMenuItem, Me.全选ToolStripMenuItem1, Me.清空ToolStripMenuItem1})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(107, 124)
        '
        '复制ToolStripMenuItem1
        '
        Me.复制ToolStripMenuItem1.Name = "复制ToolStripMenuItem1"
        Me.复制ToolStripMenuItem1.Size = New System.Drawing.Size(106, 24)
        Me.复制ToolStripMenuItem1.Text = "复制"
        '
        '粘贴ToolStripMenuItem1
        '
        Me.粘贴ToolStripMenuItem1.Name = "粘贴ToolStripMenuItem1"
        Me.粘贴ToolStripMenuItem1.Size = New System.Drawing.Size(106, 24)
        Me.粘贴ToolStripMenuItem1.Text = "粘贴"
        '
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        '全选ToolStripMenuItem1
        '
        Me.全选ToolStripMenuItem1.Name = "全选ToolStripMenuItem1"
        Me.全选ToolStripMenuItem1.Size = New System.Drawing.Size(106, 24)
        Me.全选ToolStripMenuItem1.Text = "全选"
        '
        '清空ToolStripMenuItem1
        '
        Me.清空ToolStripMenuItem1.Name = "清空ToolStripMenuItem1"
        Me.清空ToolStripMenuItem1.Size = New System.Drawing.Size(106, 24)
        Me.清空ToolStripMenuItem1.Text = "清空"
        '
        'Button_Apply
        '
        Me.Button_Apply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Apply.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Apply.Location = New System.Drawing.Point(817, 567)
        Me.Button_Apply.Name = "Button_Apply"
        Me.Button_Apply.Size = New System.Drawing.Size(75, 29)
        Me.Button_Apply.TabIndex = 107
        Me.Button_Apply.Text = "应用"
        Me.Button_Apply.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.打开ToolStripMenuItem, Me.保存ToolStripMenuItem, Me.ToolStripMenuItem1, Me.复制ToolStripMenuItem, Me.粘贴ToolStripMenuItem, Me.ToolStripMenuItem2, Me.全选ToolStripMenuItem, Me.清空ToolStripMenuItem, Me.ToolStripSeparator1, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.自动换行ToolStripMenuItem, Me.ToolStripMenuItem4, Me.另存为变量ToolStripMenuItem, Me.另存为符号变量ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(181, 380)
        '
        '打开ToolStripMenuItem
        '
        Me.打开ToolStripMenuItem.Name = "打开ToolStripMenuItem"
        Me.打开ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.打开ToolStripMenuItem.Text = "打开"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(177, 6)
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem2.Text = "剪切"
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem5.Text = "转大写"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem6.Text = "转小写"
        '
        '自动换行ToolStripMenuItem
        '
        Me.自动换行ToolStripMenuItem.Name = "自动换行ToolStripMenuItem"
        Me.自动换行ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.自动换行ToolStripMenuItem.Text = "自动换行"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(177, 6)
        '
        '另存为变量ToolStripMenuItem
        '
        Me.另存为变量ToolStripMenuItem.Name = "另存为变量ToolStripMenuItem"
        Me.另存为变量ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.另存为变量ToolStripMenuItem.Text = "另存为矩阵变量"
        Me.另存为变量ToolStripMenuItem.ToolTipText = "保存所选文本为矩阵变量"
        '
        '另存为符号变量ToolStripMenuItem
        '
        Me.另存为符号变量ToolStripMenuItem.Name = "另存为符号变量ToolStripMenuItem"
        Me.另存为符号变量ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.另存为符号变量ToolStripMenuItem.Text = "另存为符号变量"
        Me.另存为符号变量ToolStripMenuItem.ToolTipText = "保存所选文本为符号变量"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 121)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.RichTextBox_Text)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl_Main)
        Me.SplitContainer1.Size = New System.Drawing.Size(880, 440)
        Me.SplitContainer1.SplitterDistance = 546
        Me.SplitContainer1.TabIndex = 110
        '
        'RichTextBox_Text
        '
        Me.RichTextBox_Text.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Text.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_Text.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_Text.Location = New System.Drawing.Point(3, 3)
        Me.RichTextBox_Text.Name = "RichTextBox_Text"
        Me.RichTextBox_Text.Size = New System.Drawing.Size(541, 430)
        Me.RichTextBox_Text.TabIndex = 109
        Me.RichTextBox_Text.Text = "此处为原文本"
        '
        'TabControl_Main
        '
        Me.TabControl_Main.Controls.Add(Me.TabPage1)
        Me.TabControl_Main.Controls.Add(Me.TabPage2)
        Me.TabControl_Main.Controls.Add(Me.TabPage3)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Select)
        Me.TabControl_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl_Main.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabControl_Main.ItemSize = New System.Drawing.Size(80, 25)
        Me.TabControl_Main.Location = New System.Drawing.Point(0, 0)
        Me.TabControl_Main.Name = "TabControl_Main"
        Me.TabControl_Main.SelectedIndex = 0
        Me.TabControl_Main.Size = New System.Drawing.Size(330, 440)
        Me.TabControl_Main.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl_Main.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ListView_Reg)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(322, 407)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "查找"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ListView_Reg
        '
        Me.ListView_Reg.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView_Reg.ContextMenuStrip = Me.ContextMenuStrip3
        Me.ListView_Reg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_Reg.FullRowSelect = True
        Me.ListView_Reg.GridLines = True
        Me.ListView_Reg.HideSelection = False
        Me.ListView_Reg.Location = New System.Drawing.Point(3, 3)
        Me.ListView_Reg.Name = "ListView_Reg"
        Me.ListView_Reg.Size = New System.Drawing.Size(316, 401)
        Me.ListView_Reg.TabIndex = 0
        Me.ListView_Reg.UseCompatibleStateImageBehavior = False
        Me.ListView_Reg.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "内容"
        Me.ColumnHeader2.Width = 169
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Index"
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(107, 28)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem3.Text = "复制"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.RichTextBox_Rep)
        Me.TabPage2.Controls.Add(Me.RadioButton1)
        Me.TabPage2.Controls.Add(Me.RadioButton_Rep)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(322, 407)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "替换"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'RichTextBox_Rep
        '
        Me.RichTextBox_Rep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Rep.Location = New System.Drawing.Point(8, 68)
        Me.RichTextBox_Rep.Name = "RichTextBox_Rep"
        Me.RichTextBox_Rep.Size = New System.Drawing.Size(308, 337)
        Me.RichTextBox_Rep.TabIndex = 2
        Me.RichTextBox_Rep.Text = ""
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(8, 38)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(154, 24)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.Text = "使用#s替换匹配文本"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton_Rep
        '
        Me.RadioButton_Rep.AutoSize = True
        Me.RadioButton_Rep.Checked = True
        Me.RadioButton_Rep.Location = New System.Drawing.Point(8, 8)
        Me.RadioButton_Rep.Name = "RadioButton_Rep"
        Me.RadioButton_Rep.Size = New System.Drawing.Size(125, 24)
        Me.RadioButton_Rep.TabIndex = 0
        Me.RadioButton_Rep.TabStop = True
        Me.RadioButton_Rep.Text = "替换为如下文本"
        Me.RadioButton_Rep.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label1)
        Me.TabPage3.Controls.Add(Me.RichTextBox_inter)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(322, 407)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "保留"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(6, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 20)
        Me.Label1.TabIndex = 106
        Me.Label1.Text = "相邻项间隔文本"
        '
        'RichTextBox_inter
        '
        Me.RichTextBox_inter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_inter.Location = New System.Drawing.Point(7, 30)
        Me.RichTextBox_inter.Name = "RichTextBox_inter"
        Me.RichTextBox_inter.Size = New System.Drawing.Size(299, 375)
        Me.RichTextBox_inter.TabIndex = 3
        Me.RichTextBox_inter.Text = ""
        '
        'TabPage_Select
        '
        Me.TabPage_Select.Controls.Add(Me.Label3)
        Me.TabPage_Select.Controls.Add(Me.Label2)
        Me.TabPage_Select.Controls.Add(Me.NumericUpDown_To)
        Me.TabPage_Select.Controls.Add(Me.NumericUpDown_From)
        Me.TabPage_Select.Controls.Add(Me.RadioButton_ByIndex)
        Me.TabPage_Select.Controls.Add(Me.RadioButton_ByLineN)
        Me.TabPage_Select.Location = New System.Drawing.Point(4, 29)
        Me.TabPage_Select.Name = "TabPage_Select"
        Me.TabPage_Select.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Select.Size = New System.Drawing.Size(322, 407)
        Me.TabPage_Select.TabIndex = 3
        Me.TabPage_Select.Text = "选择"
        Me.TabPage_Select.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(35, 113)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "结尾"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "起始"
        '
        'NumericUpDown_To
        '
        Me.NumericUpDown_To.Location = New System.Drawing.Point(94, 111)
        Me.NumericUpDown_To.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.NumericUpDown_To.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_To.Name = "NumericUpDown_To"
        Me.NumericUpDown_To.Size = New System.Drawing.Size(162, 26)
        Me.NumericUpDown_To.TabIndex = 3
        Me.NumericUpDown_To.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown_From
        '
        Me.NumericUpDown_From.Location = New System.Drawing.Point(94, 79)
        Me.NumericUpDown_From.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.NumericUpDown_From.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_From.Name = "NumericUpDown_From"
        Me.NumericUpDown_From.Size = New System.Drawing.Size(162, 26)
        Me.NumericUpDown_From.TabIndex = 2
        Me.NumericUpDown_From.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton_ByIndex
        '
        Me.RadioButton_ByIndex.AutoSize = True
        Me.RadioButton_ByIndex.Location = New System.Drawing.Point(27, 46)
        Me.RadioButton_ByIndex.Name = "RadioButton_ByIndex"
        Me.RadioButton_ByIndex.Size = New System.Drawing.Size(69, 24)
        Me.RadioButton_ByIndex.TabIndex = 1
        Me.RadioButton_ByIndex.Text = "按索引"
        Me.RadioButton_ByIndex.UseVisualStyleBackColor = True
        '
        'RadioButton_ByLineN
        '
        Me.RadioButton_ByLineN.AutoSize = True
        Me.RadioButton_ByLineN.Checked = True
        Me.RadioButton_ByLineN.Location = New System.Drawing.Point(27, 16)
        Me.RadioButton_ByLineN.Name = "RadioButton_ByLineN"
        Me.RadioButton_ByLineN.Size = New System.Drawing.Size(69, 24)
        Me.RadioButton_ByLineN.TabIndex = 0
        Me.RadioButton_ByLineN.TabStop = True
        Me.RadioButton_ByLineN.Text = "按行号"
        Me.RadioButton_ByLineN.UseVisualStyleBackColor = True
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem7.Text = "升序"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem8.Text = "降序"
        '
        'Form_Reg
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Button_Apply)
        Me.Controls.Add(Me.RichTextBox_Reg)
        Me.Controls.Add(Me.Label5)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_Reg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "查找替换"
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl_Main.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage_Select.ResumeLayout(False)
        Me.TabPage_Select.PerformLayout()
        CType(Me.NumericUpDown_To, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_From, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label5 As Label
    Friend WithEvents RichTextBox_Reg As RichTextBox
    Friend WithEvents Button_Apply As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 打开ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents 复制ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents 自动换行ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents RichTextBox_Text As RichTextBox
    Friend WithEvents TabControl_Main As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents ListView_Reg As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents RichTextBox_Rep As RichTextBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton_Rep As RadioButton
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Label1 As Label
    Friend WithEvents RichTextBox_inter As RichTextBox
    Friend WithEvents ContextMenuStrip3 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents TabPage_Select As TabPage
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents NumericUpDown_To As NumericUpDown
    Friend WithEvents NumericUpDown_From As NumericUpDown
    Friend WithEvents RadioButton_ByIndex As RadioButton
    Friend WithEvents RadioButton_ByLineN As RadioButton
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents 另存为变量ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 另存为符号变量ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem5 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As ToolStripMenuItem
End Class
