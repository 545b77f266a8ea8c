Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormES
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FormES))
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出全部ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_Stop = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label_searchNum = New System.Windows.Forms.Label()
        Me.Label_matchNum = New System.Windows.Forms.Label()
        Me.Label_error = New System.Windows.Forms.Label()
        Me.Label_r = New System.Windows.Forms.Label()
        Me.Label_time = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ListView_result = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RichTextBox_res = New System.Windows.Forms.RichTextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label_varNum = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ComboBox_x = New System.Windows.Forms.ComboBox()
        Me.ComboBox_y = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComboBox_Error = New System.Windows.Forms.ComboBox()
        Me.ComboBox_r = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.NumericUpDown_start = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_end = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox_fun = New System.Windows.Forms.GroupBox()
        Me.Panel_fun = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.全选ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.反选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全不选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.仅四则运算开启ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.仅四则运算关闭ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumericUpDown_thread = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Button_Search = New System.Windows.Forms.Button()
        Me.NumericUpDown_selectNum = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.CheckBox_show = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Implicit = New System.Windows.Forms.CheckBox()
        Me.Button_define = New System.Windows.Forms.Button()
        Me.四则运算最高次数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.NumericUpDown_start, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_end, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_fun.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        CType(Me.NumericUpDown_thread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_selectNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.导出全部ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(139, 52)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem1.Text = "查看图形"
        '
        '导出全部ToolStripMenuItem
        '
        Me.导出全部ToolStripMenuItem.Name = "导出全部ToolStripMenuItem"
        Me.导出全部ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.导出全部ToolStripMenuItem.Text = "导出全部"
        '
        'Button_Stop
        '
        Me.Button_Stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Stop.Location = New System.Drawing.Point(797, 500)
        Me.Button_Stop.Name = "Button_Stop"
        Me.Button_Stop.Size = New System.Drawing.Size(75, 33)
        Me.Button_Stop.TabIndex = 1
        Me.Button_Stop.Text = "停止"
        Me.Button_Stop.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 507)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "搜索数量："
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 543)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "匹配数量："
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(183, 507)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "最佳误差："
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(183, 543)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 20)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "最佳系数："
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(414, 507)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "耗时(s)："
        '
        'Label_searchNum
        '
        Me.Label_searchNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_searchNum.AutoSize = True
        Me.Label_searchNum.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_searchNum.Location = New System.Drawing.Point(75, 507)
        Me.Label_searchNum.Name = "Label_searchNum"
        Me.Label_searchNum.Size = New System.Drawing.Size(17, 20)
        Me.Label_searchNum.TabIndex = 7
        Me.Label_searchNum.Text = "0"
        '
        'Label_matchNum
        '
        Me.Label_matchNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_matchNum.AutoSize = True
        Me.Label_matchNum.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_matchNum.Location = New System.Drawing.Point(75, 543)
        Me.Label_matchNum.Name = "Label_matchNum"
        Me.Label_matchNum.Size = New System.Drawing.Size(17, 20)
        Me.Label_matchNum.TabIndex = 8
        Me.Label_matchNum.Text = "0"
        '
        'Label_error
        '
        Me.Label_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_error.AutoSize = True
        Me.Label_error.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_error.Location = New System.Drawing.Point(254, 507)
        Me.Label_error.Name = "Label_error"
        Me.Label_error.Size = New System.Drawing.Size(49, 20)
        Me.Label_error.TabIndex = 9
        Me.Label_error.Text = "1e300"
        '
        'Label_r
        '
        Me.Label_r.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_r.AutoSize = True
        Me.Label_r.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_r.Location = New System.Drawing.Point(254, 543)
        Me.Label_r.Name = "Label_r"
        Me.Label_r.Size = New System.Drawing.Size(28, 20)
        Me.Label_r.TabIndex = 10
        Me.Label_r.Text = "0.0"
        '
        'Label_time
        '
        Me.Label_time.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_time.AutoSize = True
        Me.Label_time.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_time.Location = New System.Drawing.Point(475, 507)
        Me.Label_time.Name = "Label_time"
        Me.Label_time.Size = New System.Drawing.Size(17, 20)
        Me.Label_time.TabIndex = 11
        Me.Label_time.Text = "0"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem, Me.ToolStripMenuItem2, Me.全选ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(109, 76)
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem2.Text = "剪切"
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(206, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView_result)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.RichTextBox_res)
        Me.SplitContainer1.Size = New System.Drawing.Size(674, 480)
        Me.SplitContainer1.SplitterDistance = 259
        Me.SplitContainer1.TabIndex = 13
        '
        'ListView_result
        '
        Me.ListView_result.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView_result.ContextMenuStrip = Me.ContextMenuStrip2
        Me.ListView_result.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_result.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListView_result.FullRowSelect = True
        Me.ListView_result.GridLines = True
        Me.ListView_result.HideSelection = False
        Me.ListView_result.Location = New System.Drawing.Point(0, 0)
        Me.ListView_result.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ListView_result.MultiSelect = False
        Me.ListView_result.Name = "ListView_result"
        Me.ListView_result.Size = New System.Drawing.Size(674, 259)
        Me.ListView_result.TabIndex = 1
        Me.ListView_result.UseCompatibleStateImageBehavior = False
        Me.ListView_result.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        Me.ColumnHeader1.Width = 76
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "变量数"
        Me.ColumnHeader2.Width = 89
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "误差平方和"
        Me.ColumnHeader3.Width = 200
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "R相关系数"
        Me.ColumnHeader4.Width = 163
        '
        'RichTextBox_res
        '
        Me.RichTextBox_res.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_res.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_res.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox_res.Name = "RichTextBox_res"
        Me.RichTextBox_res.Size = New System.Drawing.Size(674, 217)
        Me.RichTextBox_res.TabIndex = 13
        Me.RichTextBox_res.Text = ""
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(414, 543)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 20)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "变量数："
        '
        'Label_varNum
        '
        Me.Label_varNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_varNum.AutoSize = True
        Me.Label_varNum.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_varNum.Location = New System.Drawing.Point(475, 543)
        Me.Label_varNum.Name = "Label_varNum"
        Me.Label_varNum.Size = New System.Drawing.Size(17, 20)
        Me.Label_varNum.TabIndex = 15
        Me.Label_varNum.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(76, 20)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "自变量 x："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(76, 20)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "因变量 y："
        '
        'ComboBox_x
        '
        Me.ComboBox_x.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_x.FormattingEnabled = True
        Me.ComboBox_x.Location = New System.Drawing.Point(79, 12)
        Me.ComboBox_x.Name = "ComboBox_x"
        Me.ComboBox_x.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_x.TabIndex = 18
        '
        'ComboBox_y
        '
        Me.ComboBox_y.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_y.FormattingEnabled = True
        Me.ComboBox_y.Location = New System.Drawing.Point(79, 48)
        Me.ComboBox_y.Name = "ComboBox_y"
        Me.ComboBox_y.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_y.TabIndex = 19
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(5, 88)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 20)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "限制误差："
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(5, 124)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(79, 20)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "限制系数："
        '
        'ComboBox_Error
        '
        Me.ComboBox_Error.FormattingEnabled = True
        Me.ComboBox_Error.Items.AddRange(New Object() {"0.0", "0.1", "1.0", "10", "1e2", "1e3", "1e4", "1e-16", "1e-32"})
        Me.ComboBox_Error.Location = New System.Drawing.Point(79, 84)
        Me.ComboBox_Error.Name = "ComboBox_Error"
        Me.ComboBox_Error.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_Error.TabIndex = 22
        '
        'ComboBox_r
        '
        Me.ComboBox_r.FormattingEnabled = True
        Me.ComboBox_r.Items.AddRange(New Object() {"1.0", "0.99", "0.98", "0.9", "0.8", "0.6"})
        Me.ComboBox_r.Location = New System.Drawing.Point(79, 120)
        Me.ComboBox_r.Name = "ComboBox_r"
        Me.ComboBox_r.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_r.TabIndex = 23
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(5, 195)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 20)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "结束变量："
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(5, 159)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(79, 20)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "起始变量："
        '
        'NumericUpDown_start
        '
        Me.NumericUpDown_start.Location = New System.Drawing.Point(79, 156)
        Me.NumericUpDown_start.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown_start.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_start.Name = "NumericUpDown_start"
        Me.NumericUpDown_start.Size = New System.Drawing.Size(120, 26)
        Me.NumericUpDown_start.TabIndex = 26
        Me.NumericUpDown_start.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'NumericUpDown_end
        '
        Me.NumericUpDown_end.Location = New System.Drawing.Point(79, 192)
        Me.NumericUpDown_end.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown_end.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_end.Name = "NumericUpDown_end"
        Me.NumericUpDown_end.Size = New System.Drawing.Size(120, 26)
        Me.NumericUpDown_end.TabIndex = 27
        Me.NumericUpDown_end.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'GroupBox_fun
        '
        Me.GroupBox_fun.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_fun.Controls.Add(Me.Panel_fun)
        Me.GroupBox_fun.Location = New System.Drawing.Point(9, 294)
        Me.GroupBox_fun.Name = "GroupBox_fun"
        Me.GroupBox_fun.Size = New System.Drawing.Size(190, 189)
        Me.GroupBox_fun.TabIndex = 28
        Me.GroupBox_fun.TabStop = False
        Me.GroupBox_fun.Text = "可用函数"
        '
        'Panel_fun
        '
        Me.Panel_fun.AutoScroll = True
        Me.Panel_fun.BackColor = System.Drawing.Color.White
        Me.Panel_fun.ContextMenuStrip = Me.ContextMenuStrip3
        Me.Panel_fun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_fun.Location = New System.Drawing.Point(3, 22)
        Me.Panel_fun.Name = "Panel_fun"
        Me.Panel_fun.Size = New System.Drawing.Size(184, 164)
        Me.Panel_fun.TabIndex = 0
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.全选ToolStripMenuItem1, Me.反选ToolStripMenuItem, Me.全不选ToolStripMenuItem, Me.ToolStripMenuItem3, Me.仅四则运算开启ToolStripMenuItem, Me.仅四则运算关闭ToolStripMenuItem, Me.四则运算最高次数ToolStripMenuItem})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(199, 176)
        '
        '全选ToolStripMenuItem1
        '
        Me.全选ToolStripMenuItem1.Name = "全选ToolStripMenuItem1"
        Me.全选ToolStripMenuItem1.Size = New System.Drawing.Size(198, 24)
        Me.全选ToolStripMenuItem1.Text = "全选"
        '
        '反选ToolStripMenuItem
        '
        Me.反选ToolStripMenuItem.Name = "反选ToolStripMenuItem"
        Me.反选ToolStripMenuItem.Size = New System.Drawing.Size(198, 24)
        Me.反选ToolStripMenuItem.Text = "反选"
        '
        '全不选ToolStripMenuItem
        '
        Me.全不选ToolStripMenuItem.Name = "全不选ToolStripMenuItem"
        Me.全不选ToolStripMenuItem.Size = New System.Drawing.Size(198, 24)
        Me.全不选ToolStripMenuItem.Text = "全不选"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(195, 6)
        '
        '仅四则运算开启ToolStripMenuItem
        '
        Me.仅四则运算开启ToolStripMenuItem.Name = "仅四则运算开启ToolStripMenuItem"
        Me.仅四则运算开启ToolStripMenuItem.Size = New System.Drawing.Size(198, 24)
        Me.仅四则运算开启ToolStripMenuItem.Text = "仅四则运算-开启"
        '
        '仅四则运算关闭ToolStripMenuItem
        '
        Me.仅四则运算关闭ToolStripMenuItem.Enabled = False
        Me.仅四则运算关闭ToolStripMenuItem.Name = "仅四则运算关闭ToolStripMenuItem"
        Me.仅四则运算关闭ToolStripMenuItem.Size = New System.Drawing.Size(198, 24)
        Me.仅四则运算关闭ToolStripMenuItem.Text = "仅四则运算-关闭"
        '
        'NumericUpDown_thread
        '
        Me.NumericUpDown_thread.Location = New System.Drawing.Point(79, 228)
        Me.NumericUpDown_thread.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.NumericUpDown_thread.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_thread.Name = "NumericUpDown_thread"
        Me.NumericUpDown_thread.Size = New System.Drawing.Size(120, 26)
        Me.NumericUpDown_thread.TabIndex = 30
        Me.NumericUpDown_thread.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(5, 231)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(79, 20)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "开启线程："
        '
        'Button_Search
        '
        Me.Button_Search.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Search.Location = New System.Drawing.Point(705, 500)
        Me.Button_Search.Name = "Button_Search"
        Me.Button_Search.Size = New System.Drawing.Size(75, 33)
        Me.Button_Search.TabIndex = 31
        Me.Button_Search.Text = "搜索"
        Me.Button_Search.UseVisualStyleBackColor = True
        '
        'NumericUpDown_selectNum
        '
        Me.NumericUpDown_selectNum.Location = New System.Drawing.Point(79, 262)
        Me.NumericUpDown_selectNum.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown_selectNum.Name = "NumericUpDown_selectNum"
        Me.NumericUpDown_selectNum.Size = New System.Drawing.Size(120, 26)
        Me.NumericUpDown_selectNum.TabIndex = 33
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(5, 265)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(79, 20)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "随机数量："
        '
        'CheckBox_show
        '
        Me.CheckBox_show.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_show.AutoSize = True
        Me.CheckBox_show.Checked = True
        Me.CheckBox_show.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_show.Location = New System.Drawing.Point(593, 506)
        Me.CheckBox_show.Name = "CheckBox_show"
        Me.CheckBox_show.Size = New System.Drawing.Size(70, 24)
        Me.CheckBox_show.TabIndex = 34
        Me.CheckBox_show.Text = "显函数"
        Me.CheckBox_show.UseVisualStyleBackColor = True
        '
        'CheckBox_Implicit
        '
        Me.CheckBox_Implicit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_Implicit.AutoSize = True
        Me.CheckBox_Implicit.Checked = True
        Me.CheckBox_Implicit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Implicit.Location = New System.Drawing.Point(593, 539)
        Me.CheckBox_Implicit.Name = "CheckBox_Implicit"
        Me.CheckBox_Implicit.Size = New System.Drawing.Size(70, 24)
        Me.CheckBox_Implicit.TabIndex = 35
        Me.CheckBox_Implicit.Text = "隐函数"
        Me.CheckBox_Implicit.UseVisualStyleBackColor = True
        '
        'Button_define
        '
        Me.Button_define.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_define.Location = New System.Drawing.Point(705, 537)
        Me.Button_define.Name = "Button_define"
        Me.Button_define.Size = New System.Drawing.Size(171, 33)
        Me.Button_define.TabIndex = 36
        Me.Button_define.Text = "特殊函数拟合"
        Me.Button_define.UseVisualStyleBackColor = True
        '
        '四则运算最高次数ToolStripMenuItem
        '
        Me.四则运算最高次数ToolStripMenuItem.Name = "四则运算最高次数ToolStripMenuItem"
        Me.四则运算最高次数ToolStripMenuItem.Size = New System.Drawing.Size(198, 24)
        Me.四则运算最高次数ToolStripMenuItem.Text = "四则运算最高次数"
        '
        'FormES
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 575)
        Me.Controls.Add(Me.Button_define)
        Me.Controls.Add(Me.CheckBox_Implicit)
        Me.Controls.Add(Me.CheckBox_show)
        Me.Controls.Add(Me.NumericUpDown_selectNum)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Button_Search)
        Me.Controls.Add(Me.NumericUpDown_thread)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.GroupBox_fun)
        Me.Controls.Add(Me.NumericUpDown_end)
        Me.Controls.Add(Me.NumericUpDown_start)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ComboBox_r)
        Me.Controls.Add(Me.ComboBox_Error)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ComboBox_y)
        Me.Controls.Add(Me.ComboBox_x)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label_varNum)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Label_time)
        Me.Controls.Add(Me.Label_r)
        Me.Controls.Add(Me.Label_error)
        Me.Controls.Add(Me.Label_matchNum)
        Me.Controls.Add(Me.Label_searchNum)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_Stop)
        Me.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormES"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "公式搜索"
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.NumericUpDown_start, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_end, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_fun.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        CType(Me.NumericUpDown_thread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_selectNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button_Stop As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label_searchNum As Label
    Friend WithEvents Label_matchNum As Label
    Friend WithEvents Label_error As Label
    Friend WithEvents Label_r As Label
    Friend WithEvents Label_time As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents 导出全部ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ListView_result As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents RichTextBox_res As RichTextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label_varNum As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents ComboBox_x As ComboBox
    Friend WithEvents ComboBox_y As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents ComboBox_Error As ComboBox
    Friend WithEvents ComboBox_r As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents NumericUpDown_start As NumericUpDown
    Friend WithEvents NumericUpDown_end As NumericUpDown
    Friend WithEvents GroupBox_fun As GroupBox
    Friend WithEvents Panel_fun As Panel
    Friend WithEvents NumericUpDown_thread As NumericUpDown
    Friend WithEvents Label13 As Label
    Friend WithEvents Button_Search As Button
    Friend WithEvents ContextMenuStrip3 As ContextMenuStrip
    Friend WithEvents 全选ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 反选ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 全不选ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NumericUpDown_selectNum As NumericUpDown
    Friend WithEvents Label14 As Label
    Friend WithEvents CheckBox_show As CheckBox
    Friend WithEvents CheckBox_Implicit As CheckBox
    Friend WithEvents Button_define As Button
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents 仅四则运算开启ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 仅四则运算关闭ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 四则运算最高次数ToolStripMenuItem As ToolStripMenuItem
End Class
