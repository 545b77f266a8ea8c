Partial Class FormPS
    Inherits System.Windows.Forms.Form

    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPS))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label_Layer = New System.Windows.Forms.Label()
        Me.GroupBox_DrawLayer = New System.Windows.Forms.GroupBox()
        Me.ListView_Layer = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.隐藏ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.上移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.下移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.移除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.其它ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator()
        Me.紧横向缩放ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.紧纵向缩放ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.纵横向缩放ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.其它ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.重命名ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem54 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.追加ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox_Color = New System.Windows.Forms.GroupBox()
        Me.CheckBox_T = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Color = New System.Windows.Forms.CheckBox()
        Me.Button_Color = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox_PS = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.拾取ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.选区ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.取消ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.矩形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.多边形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem55 = New System.Windows.Forms.ToolStripSeparator()
        Me.比例矩形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem56 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.长宽比ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.寸照ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.寸照ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem57 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem58 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem59 = New System.Windows.Forms.ToolStripMenuItem()
        Me.A3纸张ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.A4纸张ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.A5纸张ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.黄金分割ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.文本ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.直线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.倾角ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.折线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripSeparator()
        Me.闭合折线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.曲线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripSeparator()
        Me.闭合曲线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem49 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.纵横比ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.填充ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.表格ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.行数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.列数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem42 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.中间半径ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.两端半径ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.箭头ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.尖长ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.角度ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem41 = New System.Windows.Forms.ToolStripSeparator()
        Me.直线箭头ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.曲线箭头ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.曲线箭头ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.完毕绘制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem51 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem52 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.形状ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.圆形ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem53 = New System.Windows.Forms.ToolStripMenuItem()
        Me.正方形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.三角形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.大小ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem44 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.半径ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem43 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.角度ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripSeparator()
        Me.线宽ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem34 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem35 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem36 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem47 = New System.Windows.Forms.ToolStripMenuItem()
        Me.闭合图形填充ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem38 = New System.Windows.Forms.ToolStripMenuItem()
        Me.距离ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.角度ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.圆形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.显示圆ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem48 = New System.Windows.Forms.ToolStripSeparator()
        Me.比率ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem45 = New System.Windows.Forms.ToolStripMenuItem()
        Me.替换当前颜色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.替换非当前颜色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.替换颜色容差ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.选取颜色为替换色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.选取颜色为被替换色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem46 = New System.Windows.Forms.ToolStripMenuItem()
        Me.黑白ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.执行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.参数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.填充ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem60 = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏截屏ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.直接截屏ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.上一帧ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.下一帧ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.显示坐标ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.证件制图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.新建ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.另存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.追加ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox_DrawLayer.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.GroupBox_Color.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox_PS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 30)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label_Layer)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox_DrawLayer)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox_Color)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(867, 540)
        Me.SplitContainer1.SplitterDistance = 170
        Me.SplitContainer1.TabIndex = 0
        '
        'Label_Layer
        '
        Me.Label_Layer.AutoSize = True
        Me.Label_Layer.Location = New System.Drawing.Point(7, 86)
        Me.Label_Layer.Name = "Label_Layer"
        Me.Label_Layer.Size = New System.Drawing.Size(59, 12)
        Me.Label_Layer.TabIndex = 3
        Me.Label_Layer.Text = "当前层ID:"
        '
        'GroupBox_DrawLayer
        '
        Me.GroupBox_DrawLayer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox_DrawLayer.BackColor = System.Drawing.SystemColors.ControlDark
        Me.GroupBox_DrawLayer.Controls.Add(Me.ListView_Layer)
        Me.GroupBox_DrawLayer.Location = New System.Drawing.Point(5, 109)
        Me.GroupBox_DrawLayer.Name = "GroupBox_DrawLayer"
        Me.GroupBox_DrawLayer.Size = New System.Drawing.Size(160, 428)
        Me.GroupBox_DrawLayer.TabIndex = 1
        Me.GroupBox_DrawLayer.TabStop = False
        Me.GroupBox_DrawLayer.Text = "图层"
        '
        'ListView_Layer
        '
        Me.ListView_Layer.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView_Layer.ContextMenuStrip = Me.ContextMenuStrip2
        Me.ListView_Layer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_Layer.FullRowSelect = True
        Me.ListView_Layer.GridLines = True
        Me.ListView_Layer.HideSelection = False
        Me.ListView_Layer.Location = New System.Drawing.Point(3, 17)
        Me.ListView_Layer.MultiSelect = False
        Me.ListView_Layer.Name = "ListView_Layer"
        Me.ListView_Layer.Size = New System.Drawing.Size(154, 408)
        Me.ListView_Layer.TabIndex = 2
        Me.ListView_Layer.UseCompatibleStateImageBehavior = False
        Me.ListView_Layer.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        Me.ColumnHeader1.Width = 41
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "名称"
        Me.ColumnHeader2.Width = 57
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "可见"
        Me.ColumnHeader3.Width = 43
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏ToolStripMenuItem, Me.上移ToolStripMenuItem, Me.下移ToolStripMenuItem, Me.移除ToolStripMenuItem, Me.ToolStripMenuItem4, Me.ToolStripMenuItem11, Me.ToolStripMenuItem19, Me.重命名ToolStripMenuItem, Me.ToolStripMenuItem54, Me.ToolStripMenuItem7, Me.追加ToolStripMenuItem1})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(136, 250)
        '
        '隐藏ToolStripMenuItem
        '
        Me.隐藏ToolStripMenuItem.Name = "隐藏ToolStripMenuItem"
        Me.隐藏ToolStripMenuItem.Size = New System.Drawing.Size(135, 24)
        Me.隐藏ToolStripMenuItem.Text = "隐藏"
        '
        '上移ToolStripMenuItem
        '
        Me.上移ToolStripMenuItem.Name = "上移ToolStripMenuItem"
        Me.上移ToolStripMenuItem.Size = New System.Drawing.Size(135, 24)
        Me.上移ToolStripMenuItem.Text = "上移"
        '
        '下移ToolStripMenuItem
        '
        Me.下移ToolStripMenuItem.Name = "下移ToolStripMenuItem"
        Me.下移ToolStripMenuItem.Size = New System.Drawing.Size(135, 24)
        Me.下移ToolStripMenuItem.Text = "下移"
        '
        '移除ToolStripMenuItem
        '
        Me.移除ToolStripMenuItem.Name = "移除ToolStripMenuItem"
        Me.移除ToolStripMenuItem.Size = New System.Drawing.Size(135, 24)
        Me.移除ToolStripMenuItem.Text = "移除"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(135, 24)
        Me.ToolStripMenuItem4.Text = "位置"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16, Me.ToolStripMenuItem17, Me.ToolStripMenuItem18, Me.其它ToolStripMenuItem, Me.ToolStripMenuItem12, Me.紧横向缩放ToolStripMenuItem, Me.紧纵向缩放ToolStripMenuItem, Me.纵横向缩放ToolStripMenuItem})
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(135, 24)
        Me.ToolStripMenuItem11.Text = "缩放"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(153, 24)
        Me.ToolStripMenuItem13.Text = "200%"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(153, 24)
        Me.ToolStripMenuItem14.Text = "150%"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(153, 24)
        Me.ToolStripMenuItem15.Text = "125%"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(153, 24)
        Me.ToolStripMenuItem16.Text = "80%"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(153, 24)
        Me.ToolStripMenuItem17.Text = "67%"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(153, 24)
        Me.ToolStripMenuItem18.Text = "50%"
        '
        '其它ToolStripMenuItem
        '
        Me.其它ToolStripMenuItem.Name = "其它ToolStripMenuItem"
        Me.其它ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.其它ToolStripMenuItem.Text = "其它"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(150, 6)
        '
        '紧横向缩放ToolStripMenuItem
        '
        Me.紧横向缩放ToolStripMenuItem.Name = "紧横向缩放ToolStripMenuItem"
        Me.紧横向缩放ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.紧横向缩放ToolStripMenuItem.Text = "仅横向缩放"
        '
        '紧纵向缩放ToolStripMenuItem
        '
        Me.紧纵向缩放ToolStripMenuItem.Name = "紧纵向缩放ToolStripMenuItem"
        Me.紧纵向缩放ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.紧纵向缩放ToolStripMenuItem.Text = "仅纵向缩放"
        '
        '纵横向缩放ToolStripMenuItem
        '
        Me.纵横向缩放ToolStripMenuItem.Enabled = False
        Me.纵横向缩放ToolStripMenuItem.Name = "纵横向缩放ToolStripMenuItem"
        Me.纵横向缩放ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.纵横向缩放ToolStripMenuItem.Text = "纵横向缩放"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem21, Me.ToolStripMenuItem22, Me.ToolStripMenuItem23, Me.ToolStripMenuItem24, Me.ToolStripMenuItem25, Me.ToolStripMenuItem26, Me.ToolStripMenuItem27, Me.其它ToolStripMenuItem1})
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(135, 24)
        Me.ToolStripMenuItem19.Text = "旋转"
        Me.ToolStripMenuItem19.ToolTipText = "以图像中心顺时针旋转/角度"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem21.Text = "90"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem22.Text = "60"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem23.Text = "45"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem24.Text = "30"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem25.Text = "15"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem26.Text = "5"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem27.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem27.Text = "1"
        '
        '其它ToolStripMenuItem1
        '
        Me.其它ToolStripMenuItem1.Name = "其它ToolStripMenuItem1"
        Me.其它ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.其它ToolStripMenuItem1.Text = "其它"
        '
        '重命名ToolStripMenuItem
        '
        Me.重命名ToolStripMenuItem.Name = "重命名ToolStripMenuItem"
        Me.重命名ToolStripMenuItem.Size = New System.Drawing.Size(135, 24)
        Me.重命名ToolStripMenuItem.Text = "重命名"
        '
        'ToolStripMenuItem54
        '
        Me.ToolStripMenuItem54.Name = "ToolStripMenuItem54"
        Me.ToolStripMenuItem54.Size = New System.Drawing.Size(135, 24)
        Me.ToolStripMenuItem54.Text = "另存为..."
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(132, 6)
        '
        '追加ToolStripMenuItem1
        '
        Me.追加ToolStripMenuItem1.Name = "追加ToolStripMenuItem1"
        Me.追加ToolStripMenuItem1.Size = New System.Drawing.Size(135, 24)
        Me.追加ToolStripMenuItem1.Text = "追加"
        '
        'GroupBox_Color
        '
        Me.GroupBox_Color.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox_Color.BackColor = System.Drawing.SystemColors.ControlDark
        Me.GroupBox_Color.Controls.Add(Me.CheckBox_T)
        Me.GroupBox_Color.Controls.Add(Me.CheckBox_Color)
        Me.GroupBox_Color.Controls.Add(Me.Button_Color)
        Me.GroupBox_Color.Location = New System.Drawing.Point(5, 4)
        Me.GroupBox_Color.Name = "GroupBox_Color"
        Me.GroupBox_Color.Size = New System.Drawing.Size(160, 72)
        Me.GroupBox_Color.TabIndex = 0
        Me.GroupBox_Color.TabStop = False
        Me.GroupBox_Color.Text = "颜色"
        '
        'CheckBox_T
        '
        Me.CheckBox_T.AutoSize = True
        Me.CheckBox_T.Location = New System.Drawing.Point(87, 24)
        Me.CheckBox_T.Name = "CheckBox_T"
        Me.CheckBox_T.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox_T.TabIndex = 3
        Me.CheckBox_T.Text = "透明"
        Me.CheckBox_T.UseVisualStyleBackColor = True
        '
        'CheckBox_Color
        '
        Me.CheckBox_Color.AutoSize = True
        Me.CheckBox_Color.Location = New System.Drawing.Point(87, 46)
        Me.CheckBox_Color.Name = "CheckBox_Color"
        Me.CheckBox_Color.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox_Color.TabIndex = 2
        Me.CheckBox_Color.Text = "拾取"
        Me.CheckBox_Color.UseVisualStyleBackColor = True
        '
        'Button_Color
        '
        Me.Button_Color.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Button_Color.FlatAppearance.BorderSize = 0
        Me.Button_Color.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Color.Location = New System.Drawing.Point(6, 20)
        Me.Button_Color.Name = "Button_Color"
        Me.Button_Color.Size = New System.Drawing.Size(75, 42)
        Me.Button_Color.TabIndex = 0
        Me.Button_Color.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.Gray
        Me.Panel1.Controls.Add(Me.PictureBox_PS)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(693, 540)
        Me.Panel1.TabIndex = 0
        '
        'PictureBox_PS
        '
        Me.PictureBox_PS.BackColor = System.Drawing.Color.Silver
        Me.PictureBox_PS.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox_PS.Location = New System.Drawing.Point(1, 1)
        Me.PictureBox_PS.Name = "PictureBox_PS"
        Me.PictureBox_PS.Size = New System.Drawing.Size(584, 446)
        Me.PictureBox_PS.TabIndex = 0
        Me.PictureBox_PS.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.拾取ToolStripMenuItem, Me.选区ToolStripMenuItem, Me.ToolStripMenuItem8, Me.ToolStripMenuItem38, Me.ToolStripMenuItem45, Me.ToolStripMenuItem46, Me.填充ToolStripMenuItem, Me.ToolStripMenuItem6, Me.ToolStripMenuItem40, Me.ToolStripMenuItem1, Me.ToolStripMenuItem60, Me.ToolStripMenuItem5, Me.上一帧ToolStripMenuItem, Me.下一帧ToolStripMenuItem, Me.ToolStripMenuItem9, Me.显示坐标ToolStripMenuItem, Me.证件制图ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(139, 376)
        '
        '拾取ToolStripMenuItem
        '
        Me.拾取ToolStripMenuItem.Name = "拾取ToolStripMenuItem"
        Me.拾取ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.拾取ToolStripMenuItem.Text = "拾取"
        Me.拾取ToolStripMenuItem.ToolTipText = "拾取当前颜色"
        '
        '选区ToolStripMenuItem
        '
        Me.选区ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.取消ToolStripMenuItem, Me.ToolStripMenuItem3, Me.矩形ToolStripMenuItem, Me.多边形ToolStripMenuItem, Me.ToolStripMenuItem55, Me.比例矩形ToolStripMenuItem})
        Me.选区ToolStripMenuItem.Name = "选区ToolStripMenuItem"
        Me.选区ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.选区ToolStripMenuItem.Text = "选区"
        Me.选区ToolStripMenuItem.ToolTipText = "2,4,6,8可以移动,ESC可以退出,单击可选择"
        '
        '取消ToolStripMenuItem
        '
        Me.取消ToolStripMenuItem.Name = "取消ToolStripMenuItem"
        Me.取消ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.取消ToolStripMenuItem.Text = "取消"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(135, 6)
        '
        '矩形ToolStripMenuItem
        '
        Me.矩形ToolStripMenuItem.Name = "矩形ToolStripMenuItem"
        Me.矩形ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.矩形ToolStripMenuItem.Text = "矩形"
        '
        '多边形ToolStripMenuItem
        '
        Me.多边形ToolStripMenuItem.Name = "多边形ToolStripMenuItem"
        Me.多边形ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.多边形ToolStripMenuItem.Text = "多边形"
        Me.多边形ToolStripMenuItem.ToolTipText = "按F2结束选择"
        '
        'ToolStripMenuItem55
        '
        Me.ToolStripMenuItem55.Name = "ToolStripMenuItem55"
        Me.ToolStripMenuItem55.Size = New System.Drawing.Size(135, 6)
        '
        '比例矩形ToolStripMenuItem
        '
        Me.比例矩形ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem56, Me.ToolStripSeparator2, Me.长宽比ToolStripMenuItem, Me.寸照ToolStripMenuItem, Me.寸照ToolStripMenuItem1, Me.ToolStripMenuItem57, Me.ToolStripMenuItem58, Me.ToolStripMenuItem59, Me.A3纸张ToolStripMenuItem, Me.A4纸张ToolStripMenuItem, Me.A5纸张ToolStripMenuItem, Me.黄金分割ToolStripMenuItem})
        Me.比例矩形ToolStripMenuItem.Name = "比例矩形ToolStripMenuItem"
        Me.比例矩形ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.比例矩形ToolStripMenuItem.Text = "比例矩形"
        '
        'ToolStripMenuItem56
        '
        Me.ToolStripMenuItem56.Name = "ToolStripMenuItem56"
        Me.ToolStripMenuItem56.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem56.Text = "开启"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(135, 6)
        '
        '长宽比ToolStripMenuItem
        '
        Me.长宽比ToolStripMenuItem.Name = "长宽比ToolStripMenuItem"
        Me.长宽比ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.长宽比ToolStripMenuItem.Text = "高宽比"
        '
        '寸照ToolStripMenuItem
        '
        Me.寸照ToolStripMenuItem.Name = "寸照ToolStripMenuItem"
        Me.寸照ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.寸照ToolStripMenuItem.Text = "1寸照"
        '
        '寸照ToolStripMenuItem1
        '
        Me.寸照ToolStripMenuItem1.Name = "寸照ToolStripMenuItem1"
        Me.寸照ToolStripMenuItem1.Size = New System.Drawing.Size(138, 24)
        Me.寸照ToolStripMenuItem1.Text = "2寸照"
        '
        'ToolStripMenuItem57
        '
        Me.ToolStripMenuItem57.Name = "ToolStripMenuItem57"
        Me.ToolStripMenuItem57.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem57.Text = "5寸照"
        '
        'ToolStripMenuItem58
        '
        Me.ToolStripMenuItem58.Name = "ToolStripMenuItem58"
        Me.ToolStripMenuItem58.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem58.Text = "6寸照"
        '
        'ToolStripMenuItem59
        '
        Me.ToolStripMenuItem59.Name = "ToolStripMenuItem59"
        Me.ToolStripMenuItem59.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem59.Text = "大1寸"
        '
        'A3纸张ToolStripMenuItem
        '
        Me.A3纸张ToolStripMenuItem.Name = "A3纸张ToolStripMenuItem"
        Me.A3纸张ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.A3纸张ToolStripMenuItem.Text = "A3纸张"
        '
        'A4纸张ToolStripMenuItem
        '
        Me.A4纸张ToolStripMenuItem.Name = "A4纸张ToolStripMenuItem"
        Me.A4纸张ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.A4纸张ToolStripMenuItem.Text = "A4纸张"
        '
        'A5纸张ToolStripMenuItem
        '
        Me.A5纸张ToolStripMenuItem.Name = "A5纸张ToolStripMenuItem"
        Me.A5纸张ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.A5纸张ToolStripMenuItem.Text = "A5纸张"
        '
        '黄金分割ToolStripMenuItem
        '
        Me.黄金分割ToolStripMenuItem.Name = "黄金分割ToolStripMenuItem"
        Me.黄金分割ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.黄金分割ToolStripMenuItem.Text = "黄金分割"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.文本ToolStripMenuItem1, Me.直线ToolStripMenuItem, Me.折线ToolStripMenuItem, Me.曲线ToolStripMenuItem, Me.ToolStripMenuItem49, Me.ToolStripMenuItem29, Me.ToolStripMenuItem39, Me.ToolStripMenuItem37, Me.ToolStripMenuItem10, Me.表格ToolStripMenuItem, Me.ToolStripMenuItem42, Me.箭头ToolStripMenuItem, Me.ToolStripMenuItem51, Me.ToolStripMenuItem52, Me.ToolStripMenuItem44, Me.ToolStripMenuItem43, Me.ToolStripMenuItem30, Me.线宽ToolStripMenuItem3, Me.ToolStripMenuItem31, Me.ToolStripMenuItem47, Me.闭合图形填充ToolStripMenuItem})
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem8.Text = "绘制"
        '
        '文本ToolStripMenuItem1
        '
        Me.文本ToolStripMenuItem1.Name = "文本ToolStripMenuItem1"
        Me.文本ToolStripMenuItem1.Size = New System.Drawing.Size(168, 24)
        Me.文本ToolStripMenuItem1.Text = "文本"
        '
        '直线ToolStripMenuItem
        '
        Me.直线ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem, Me.倾角ToolStripMenuItem})
        Me.直线ToolStripMenuItem.Name = "直线ToolStripMenuItem"
        Me.直线ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.直线ToolStripMenuItem.Text = "直线"
        '
        '开启ToolStripMenuItem
        '
        Me.开启ToolStripMenuItem.Name = "开启ToolStripMenuItem"
        Me.开启ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem.Text = "开启"
        '
        '倾角ToolStripMenuItem
        '
        Me.倾角ToolStripMenuItem.Name = "倾角ToolStripMenuItem"
        Me.倾角ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.倾角ToolStripMenuItem.Text = "倾角"
        '
        '折线ToolStripMenuItem
        '
        Me.折线ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem1, Me.ToolStripMenuItem20, Me.闭合折线ToolStripMenuItem})
        Me.折线ToolStripMenuItem.Name = "折线ToolStripMenuItem"
        Me.折线ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.折线ToolStripMenuItem.Text = "折线"
        '
        '开启ToolStripMenuItem1
        '
        Me.开启ToolStripMenuItem1.Name = "开启ToolStripMenuItem1"
        Me.开启ToolStripMenuItem1.Size = New System.Drawing.Size(138, 24)
        Me.开启ToolStripMenuItem1.Text = "开启"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(135, 6)
        '
        '闭合折线ToolStripMenuItem
        '
        Me.闭合折线ToolStripMenuItem.Name = "闭合折线ToolStripMenuItem"
        Me.闭合折线ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.闭合折线ToolStripMenuItem.Text = "闭合折线"
        '
        '曲线ToolStripMenuItem
        '
        Me.曲线ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem2, Me.ToolStripMenuItem28, Me.闭合曲线ToolStripMenuItem})
        Me.曲线ToolStripMenuItem.Name = "曲线ToolStripMenuItem"
        Me.曲线ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.曲线ToolStripMenuItem.Text = "曲线"
        '
        '开启ToolStripMenuItem2
        '
        Me.开启ToolStripMenuItem2.Name = "开启ToolStripMenuItem2"
        Me.开启ToolStripMenuItem2.Size = New System.Drawing.Size(138, 24)
        Me.开启ToolStripMenuItem2.Text = "开启"
        '
        'ToolStripMenuItem28
        '
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        Me.ToolStripMenuItem28.Size = New System.Drawing.Size(135, 6)
        '
        '闭合曲线ToolStripMenuItem
        '
        Me.闭合曲线ToolStripMenuItem.Name = "闭合曲线ToolStripMenuItem"
        Me.闭合曲线ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.闭合曲线ToolStripMenuItem.Text = "闭合曲线"
        '
        'ToolStripMenuItem49
        '
        Me.ToolStripMenuItem49.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem15})
        Me.ToolStripMenuItem49.Name = "ToolStripMenuItem49"
        Me.ToolStripMenuItem49.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem49.Text = "正圆"
        Me.ToolStripMenuItem49.ToolTipText = "选择圆上3个点"
        '
        '开启ToolStripMenuItem15
        '
        Me.开启ToolStripMenuItem15.Name = "开启ToolStripMenuItem15"
        Me.开启ToolStripMenuItem15.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem15.Text = "开启"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem4, Me.纵横比ToolStripMenuItem})
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem29.Text = "椭圆"
        '
        '开启ToolStripMenuItem4
        '
        Me.开启ToolStripMenuItem4.Name = "开启ToolStripMenuItem4"
        Me.开启ToolStripMenuItem4.Size = New System.Drawing.Size(123, 24)
        Me.开启ToolStripMenuItem4.Text = "开启"
        '
        '纵横比ToolStripMenuItem
        '
        Me.纵横比ToolStripMenuItem.Name = "纵横比ToolStripMenuItem"
        Me.纵横比ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.纵横比ToolStripMenuItem.Text = "纵横比"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem10, Me.填充ToolStripMenuItem1})
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem39.Text = "扇形"
        '
        '开启ToolStripMenuItem10
        '
        Me.开启ToolStripMenuItem10.Name = "开启ToolStripMenuItem10"
        Me.开启ToolStripMenuItem10.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem10.Text = "开启"
        '
        '填充ToolStripMenuItem1
        '
        Me.填充ToolStripMenuItem1.Name = "填充ToolStripMenuItem1"
        Me.填充ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.填充ToolStripMenuItem1.Text = "填充"
        '
        'ToolStripMenuItem37
        '
        Me.ToolStripMenuItem37.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem7})
        Me.ToolStripMenuItem37.Name = "ToolStripMenuItem37"
        Me.ToolStripMenuItem37.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem37.Text = "矩形"
        '
        '开启ToolStripMenuItem7
        '
        Me.开启ToolStripMenuItem7.Name = "开启ToolStripMenuItem7"
        Me.开启ToolStripMenuItem7.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem7.Text = "开启"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem6})
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem10.Text = "菱形"
        '
        '开启ToolStripMenuItem6
        '
        Me.开启ToolStripMenuItem6.Name = "开启ToolStripMenuItem6"
        Me.开启ToolStripMenuItem6.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem6.Text = "开启"
        '
        '表格ToolStripMenuItem
        '
        Me.表格ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem3, Me.行数ToolStripMenuItem, Me.列数ToolStripMenuItem})
        Me.表格ToolStripMenuItem.Name = "表格ToolStripMenuItem"
        Me.表格ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.表格ToolStripMenuItem.Text = "表格"
        '
        '开启ToolStripMenuItem3
        '
        Me.开启ToolStripMenuItem3.Name = "开启ToolStripMenuItem3"
        Me.开启ToolStripMenuItem3.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem3.Text = "开启"
        '
        '行数ToolStripMenuItem
        '
        Me.行数ToolStripMenuItem.Name = "行数ToolStripMenuItem"
        Me.行数ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.行数ToolStripMenuItem.Text = "行数"
        '
        '列数ToolStripMenuItem
        '
        Me.列数ToolStripMenuItem.Name = "列数ToolStripMenuItem"
        Me.列数ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.列数ToolStripMenuItem.Text = "列数"
        '
        'ToolStripMenuItem42
        '
        Me.ToolStripMenuItem42.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem11, Me.中间半径ToolStripMenuItem, Me.两端半径ToolStripMenuItem})
        Me.ToolStripMenuItem42.Name = "ToolStripMenuItem42"
        Me.ToolStripMenuItem42.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem42.Text = "括号"
        '
        '开启ToolStripMenuItem11
        '
        Me.开启ToolStripMenuItem11.Name = "开启ToolStripMenuItem11"
        Me.开启ToolStripMenuItem11.Size = New System.Drawing.Size(138, 24)
        Me.开启ToolStripMenuItem11.Text = "开启"
        '
        '中间半径ToolStripMenuItem
        '
        Me.中间半径ToolStripMenuItem.Name = "中间半径ToolStripMenuItem"
        Me.中间半径ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.中间半径ToolStripMenuItem.Text = "中间半径"
        '
        '两端半径ToolStripMenuItem
        '
        Me.两端半径ToolStripMenuItem.Name = "两端半径ToolStripMenuItem"
        Me.两端半径ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.两端半径ToolStripMenuItem.Text = "两端半径"
        '
        '箭头ToolStripMenuItem
        '
        Me.箭头ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem5, Me.尖长ToolStripMenuItem, Me.角度ToolStripMenuItem, Me.ToolStripMenuItem41, Me.直线箭头ToolStripMenuItem, Me.曲线箭头ToolStripMenuItem, Me.曲线箭头ToolStripMenuItem1, Me.完毕绘制ToolStripMenuItem})
        Me.箭头ToolStripMenuItem.Name = "箭头ToolStripMenuItem"
        Me.箭头ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.箭头ToolStripMenuItem.Text = "箭头"
        '
        '开启ToolStripMenuItem5
        '
        Me.开启ToolStripMenuItem5.Name = "开启ToolStripMenuItem5"
        Me.开启ToolStripMenuItem5.Size = New System.Drawing.Size(138, 24)
        Me.开启ToolStripMenuItem5.Text = "开启"
        '
        '尖长ToolStripMenuItem
        '
        Me.尖长ToolStripMenuItem.Name = "尖长ToolStripMenuItem"
        Me.尖长ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.尖长ToolStripMenuItem.Text = "尖长"
        '
        '角度ToolStripMenuItem
        '
        Me.角度ToolStripMenuItem.Name = "角度ToolStripMenuItem"
        Me.角度ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.角度ToolStripMenuItem.Text = "角度"
        '
        'ToolStripMenuItem41
        '
        Me.ToolStripMenuItem41.Name = "ToolStripMenuItem41"
        Me.ToolStripMenuItem41.Size = New System.Drawing.Size(135, 6)
        '
        '直线箭头ToolStripMenuItem
        '
        Me.直线箭头ToolStripMenuItem.Enabled = False
        Me.直线箭头ToolStripMenuItem.Name = "直线箭头ToolStripMenuItem"
        Me.直线箭头ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.直线箭头ToolStripMenuItem.Text = "直线箭头"
        '
        '曲线箭头ToolStripMenuItem
        '
        Me.曲线箭头ToolStripMenuItem.Name = "曲线箭头ToolStripMenuItem"
        Me.曲线箭头ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.曲线箭头ToolStripMenuItem.Text = "折线箭头"
        '
        '曲线箭头ToolStripMenuItem1
        '
        Me.曲线箭头ToolStripMenuItem1.Name = "曲线箭头ToolStripMenuItem1"
        Me.曲线箭头ToolStripMenuItem1.Size = New System.Drawing.Size(138, 24)
        Me.曲线箭头ToolStripMenuItem1.Text = "曲线箭头"
        '
        '完毕绘制ToolStripMenuItem
        '
        Me.完毕绘制ToolStripMenuItem.Name = "完毕绘制ToolStripMenuItem"
        Me.完毕绘制ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.完毕绘制ToolStripMenuItem.Text = "完毕绘制"
        '
        'ToolStripMenuItem51
        '
        Me.ToolStripMenuItem51.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem16})
        Me.ToolStripMenuItem51.Name = "ToolStripMenuItem51"
        Me.ToolStripMenuItem51.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem51.Text = "画笔"
        '
        '开启ToolStripMenuItem16
        '
        Me.开启ToolStripMenuItem16.Name = "开启ToolStripMenuItem16"
        Me.开启ToolStripMenuItem16.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem16.Text = "开启"
        '
        'ToolStripMenuItem52
        '
        Me.ToolStripMenuItem52.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem17, Me.形状ToolStripMenuItem, Me.大小ToolStripMenuItem})
        Me.ToolStripMenuItem52.Name = "ToolStripMenuItem52"
        Me.ToolStripMenuItem52.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem52.Text = "据点"
        '
        '开启ToolStripMenuItem17
        '
        Me.开启ToolStripMenuItem17.Name = "开启ToolStripMenuItem17"
        Me.开启ToolStripMenuItem17.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem17.Text = "开启"
        '
        '形状ToolStripMenuItem
        '
        Me.形状ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.圆形ToolStripMenuItem1, Me.ToolStripMenuItem53, Me.正方形ToolStripMenuItem, Me.三角形ToolStripMenuItem})
        Me.形状ToolStripMenuItem.Name = "形状ToolStripMenuItem"
        Me.形状ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.形状ToolStripMenuItem.Text = "形状"
        '
        '圆形ToolStripMenuItem1
        '
        Me.圆形ToolStripMenuItem1.Name = "圆形ToolStripMenuItem1"
        Me.圆形ToolStripMenuItem1.Size = New System.Drawing.Size(123, 24)
        Me.圆形ToolStripMenuItem1.Text = "圆形"
        '
        'ToolStripMenuItem53
        '
        Me.ToolStripMenuItem53.Name = "ToolStripMenuItem53"
        Me.ToolStripMenuItem53.Size = New System.Drawing.Size(123, 24)
        Me.ToolStripMenuItem53.Text = "菱形"
        '
        '正方形ToolStripMenuItem
        '
        Me.正方形ToolStripMenuItem.Name = "正方形ToolStripMenuItem"
        Me.正方形ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.正方形ToolStripMenuItem.Text = "正方形"
        '
        '三角形ToolStripMenuItem
        '
        Me.三角形ToolStripMenuItem.Name = "三角形ToolStripMenuItem"
        Me.三角形ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.三角形ToolStripMenuItem.Text = "三角形"
        '
        '大小ToolStripMenuItem
        '
        Me.大小ToolStripMenuItem.Name = "大小ToolStripMenuItem"
        Me.大小ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.大小ToolStripMenuItem.Text = "大小"
        '
        'ToolStripMenuItem44
        '
        Me.ToolStripMenuItem44.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem13, Me.半径ToolStripMenuItem})
        Me.ToolStripMenuItem44.Name = "ToolStripMenuItem44"
        Me.ToolStripMenuItem44.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem44.Text = "倒角四边形"
        '
        '开启ToolStripMenuItem13
        '
        Me.开启ToolStripMenuItem13.Name = "开启ToolStripMenuItem13"
        Me.开启ToolStripMenuItem13.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem13.Text = "开启"
        '
        '半径ToolStripMenuItem
        '
        Me.半径ToolStripMenuItem.Name = "半径ToolStripMenuItem"
        Me.半径ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.半径ToolStripMenuItem.Text = "半径"
        '
        'ToolStripMenuItem43
        '
        Me.ToolStripMenuItem43.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem12, Me.角度ToolStripMenuItem2})
        Me.ToolStripMenuItem43.Name = "ToolStripMenuItem43"
        Me.ToolStripMenuItem43.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem43.Text = "平行四边形"
        '
        '开启ToolStripMenuItem12
        '
        Me.开启ToolStripMenuItem12.Name = "开启ToolStripMenuItem12"
        Me.开启ToolStripMenuItem12.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem12.Text = "开启"
        '
        '角度ToolStripMenuItem2
        '
        Me.角度ToolStripMenuItem2.Name = "角度ToolStripMenuItem2"
        Me.角度ToolStripMenuItem2.Size = New System.Drawing.Size(108, 24)
        Me.角度ToolStripMenuItem2.Text = "角度"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(165, 6)
        '
        '线宽ToolStripMenuItem3
        '
        Me.线宽ToolStripMenuItem3.Name = "线宽ToolStripMenuItem3"
        Me.线宽ToolStripMenuItem3.Size = New System.Drawing.Size(168, 24)
        Me.线宽ToolStripMenuItem3.Text = "线宽"
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem32, Me.ToolStripMenuItem33, Me.ToolStripMenuItem34, Me.ToolStripMenuItem35, Me.ToolStripMenuItem36})
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem31.Text = "线形"
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        Me.ToolStripMenuItem32.Size = New System.Drawing.Size(117, 24)
        Me.ToolStripMenuItem32.Text = "直线"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(117, 24)
        Me.ToolStripMenuItem33.Text = "点点"
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.Name = "ToolStripMenuItem34"
        Me.ToolStripMenuItem34.Size = New System.Drawing.Size(117, 24)
        Me.ToolStripMenuItem34.Text = "点线"
        '
        'ToolStripMenuItem35
        '
        Me.ToolStripMenuItem35.Name = "ToolStripMenuItem35"
        Me.ToolStripMenuItem35.Size = New System.Drawing.Size(117, 24)
        Me.ToolStripMenuItem35.Text = "线段"
        '
        'ToolStripMenuItem36
        '
        Me.ToolStripMenuItem36.Name = "ToolStripMenuItem36"
        Me.ToolStripMenuItem36.Size = New System.Drawing.Size(117, 24)
        Me.ToolStripMenuItem36.Text = "线段2"
        '
        'ToolStripMenuItem47
        '
        Me.ToolStripMenuItem47.Name = "ToolStripMenuItem47"
        Me.ToolStripMenuItem47.Size = New System.Drawing.Size(168, 24)
        Me.ToolStripMenuItem47.Text = "透明度"
        '
        '闭合图形填充ToolStripMenuItem
        '
        Me.闭合图形填充ToolStripMenuItem.Name = "闭合图形填充ToolStripMenuItem"
        Me.闭合图形填充ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.闭合图形填充ToolStripMenuItem.Text = "闭合图形填充"
        '
        'ToolStripMenuItem38
        '
        Me.ToolStripMenuItem38.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.距离ToolStripMenuItem, Me.角度ToolStripMenuItem1, Me.圆形ToolStripMenuItem, Me.ToolStripMenuItem50, Me.ToolStripMenuItem48, Me.比率ToolStripMenuItem1})
        Me.ToolStripMenuItem38.Name = "ToolStripMenuItem38"
        Me.ToolStripMenuItem38.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem38.Text = "测量"
        '
        '距离ToolStripMenuItem
        '
        Me.距离ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem8})
        Me.距离ToolStripMenuItem.Name = "距离ToolStripMenuItem"
        Me.距离ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.距离ToolStripMenuItem.Text = "距离"
        '
        '开启ToolStripMenuItem8
        '
        Me.开启ToolStripMenuItem8.Name = "开启ToolStripMenuItem8"
        Me.开启ToolStripMenuItem8.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem8.Text = "开启"
        '
        '角度ToolStripMenuItem1
        '
        Me.角度ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem9})
        Me.角度ToolStripMenuItem1.Name = "角度ToolStripMenuItem1"
        Me.角度ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.角度ToolStripMenuItem1.Text = "角度"
        '
        '开启ToolStripMenuItem9
        '
        Me.开启ToolStripMenuItem9.Name = "开启ToolStripMenuItem9"
        Me.开启ToolStripMenuItem9.Size = New System.Drawing.Size(108, 24)
        Me.开启ToolStripMenuItem9.Text = "开启"
        '
        '圆形ToolStripMenuItem
        '
        Me.圆形ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem14, Me.显示圆ToolStripMenuItem})
        Me.圆形ToolStripMenuItem.Name = "圆形ToolStripMenuItem"
        Me.圆形ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.圆形ToolStripMenuItem.Text = "圆形"
        Me.圆形ToolStripMenuItem.ToolTipText = "选择圆上的3个点"
        '
        '开启ToolStripMenuItem14
        '
        Me.开启ToolStripMenuItem14.Name = "开启ToolStripMenuItem14"
        Me.开启ToolStripMenuItem14.Size = New System.Drawing.Size(123, 24)
        Me.开启ToolStripMenuItem14.Text = "开启"
        '
        '显示圆ToolStripMenuItem
        '
        Me.显示圆ToolStripMenuItem.Name = "显示圆ToolStripMenuItem"
        Me.显示圆ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.显示圆ToolStripMenuItem.Text = "显示圆"
        '
        'ToolStripMenuItem50
        '
        Me.ToolStripMenuItem50.Name = "ToolStripMenuItem50"
        Me.ToolStripMenuItem50.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem50.Text = "统计"
        Me.ToolStripMenuItem50.ToolTipText = "统计和颜色一致的像素点个数"
        '
        'ToolStripMenuItem48
        '
        Me.ToolStripMenuItem48.Name = "ToolStripMenuItem48"
        Me.ToolStripMenuItem48.Size = New System.Drawing.Size(105, 6)
        '
        '比率ToolStripMenuItem1
        '
        Me.比率ToolStripMenuItem1.Name = "比率ToolStripMenuItem1"
        Me.比率ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.比率ToolStripMenuItem1.Text = "比率"
        Me.比率ToolStripMenuItem1.ToolTipText = "比率 = 实际值 / 1像素"
        '
        'ToolStripMenuItem45
        '
        Me.ToolStripMenuItem45.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.替换当前颜色ToolStripMenuItem, Me.替换非当前颜色ToolStripMenuItem, Me.ToolStripSeparator1, Me.替换颜色容差ToolStripMenuItem, Me.选取颜色为替换色ToolStripMenuItem, Me.选取颜色为被替换色ToolStripMenuItem})
        Me.ToolStripMenuItem45.Name = "ToolStripMenuItem45"
        Me.ToolStripMenuItem45.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem45.Text = "替换"
        '
        '替换当前颜色ToolStripMenuItem
        '
        Me.替换当前颜色ToolStripMenuItem.Name = "替换当前颜色ToolStripMenuItem"
        Me.替换当前颜色ToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.替换当前颜色ToolStripMenuItem.Text = "替换当前颜色"
        '
        '替换非当前颜色ToolStripMenuItem
        '
        Me.替换非当前颜色ToolStripMenuItem.Name = "替换非当前颜色ToolStripMenuItem"
        Me.替换非当前颜色ToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.替换非当前颜色ToolStripMenuItem.Text = "替换非当前颜色"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(220, 6)
        '
        '替换颜色容差ToolStripMenuItem
        '
        Me.替换颜色容差ToolStripMenuItem.Name = "替换颜色容差ToolStripMenuItem"
        Me.替换颜色容差ToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.替换颜色容差ToolStripMenuItem.Text = "替换颜色容差"
        '
        '选取颜色为替换色ToolStripMenuItem
        '
        Me.选取颜色为替换色ToolStripMenuItem.Name = "选取颜色为替换色ToolStripMenuItem"
        Me.选取颜色为替换色ToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.选取颜色为替换色ToolStripMenuItem.Text = "选取[颜色]为替换色"
        Me.选取颜色为替换色ToolStripMenuItem.ToolTipText = "以当前窗口左上角[颜色]为替换色"
        '
        '选取颜色为被替换色ToolStripMenuItem
        '
        Me.选取颜色为被替换色ToolStripMenuItem.Name = "选取颜色为被替换色ToolStripMenuItem"
        Me.选取颜色为被替换色ToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.选取颜色为被替换色ToolStripMenuItem.Text = "选取[颜色]为被替换色"
        Me.选取颜色为被替换色ToolStripMenuItem.ToolTipText = "以当前窗口左上角[颜色]为被替换色"
        '
        'ToolStripMenuItem46
        '
        Me.ToolStripMenuItem46.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.黑白ToolStripMenuItem})
        Me.ToolStripMenuItem46.Name = "ToolStripMenuItem46"
        Me.ToolStripMenuItem46.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem46.Text = "更多"
        '
        '黑白ToolStripMenuItem
        '
        Me.黑白ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.执行ToolStripMenuItem, Me.参数ToolStripMenuItem})
        Me.黑白ToolStripMenuItem.Name = "黑白ToolStripMenuItem"
        Me.黑白ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.黑白ToolStripMenuItem.Text = "灰度图"
        '
        '执行ToolStripMenuItem
        '
        Me.执行ToolStripMenuItem.Name = "执行ToolStripMenuItem"
        Me.执行ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.执行ToolStripMenuItem.Text = "执行"
        '
        '参数ToolStripMenuItem
        '
        Me.参数ToolStripMenuItem.Name = "参数ToolStripMenuItem"
        Me.参数ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.参数ToolStripMenuItem.Text = "参数"
        '
        '填充ToolStripMenuItem
        '
        Me.填充ToolStripMenuItem.Name = "填充ToolStripMenuItem"
        Me.填充ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.填充ToolStripMenuItem.Text = "填充"
        Me.填充ToolStripMenuItem.ToolTipText = "对选区填充指定颜色"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem6.Text = "剪切"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        Me.ToolStripMenuItem40.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem40.Text = "复制"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem1.Text = "粘贴"
        '
        'ToolStripMenuItem60
        '
        Me.ToolStripMenuItem60.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏截屏ToolStripMenuItem, Me.直接截屏ToolStripMenuItem})
        Me.ToolStripMenuItem60.Name = "ToolStripMenuItem60"
        Me.ToolStripMenuItem60.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem60.Text = "截屏"
        '
        '隐藏截屏ToolStripMenuItem
        '
        Me.隐藏截屏ToolStripMenuItem.Name = "隐藏截屏ToolStripMenuItem"
        Me.隐藏截屏ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.隐藏截屏ToolStripMenuItem.Text = "隐藏截屏"
        '
        '直接截屏ToolStripMenuItem
        '
        Me.直接截屏ToolStripMenuItem.Name = "直接截屏ToolStripMenuItem"
        Me.直接截屏ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.直接截屏ToolStripMenuItem.Text = "直接截屏"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(135, 6)
        '
        '上一帧ToolStripMenuItem
        '
        Me.上一帧ToolStripMenuItem.Name = "上一帧ToolStripMenuItem"
        Me.上一帧ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.上一帧ToolStripMenuItem.Text = "上一步"
        Me.上一帧ToolStripMenuItem.ToolTipText = "F1"
        '
        '下一帧ToolStripMenuItem
        '
        Me.下一帧ToolStripMenuItem.Name = "下一帧ToolStripMenuItem"
        Me.下一帧ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.下一帧ToolStripMenuItem.Text = "下一步"
        Me.下一帧ToolStripMenuItem.ToolTipText = "F3"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(135, 6)
        '
        '显示坐标ToolStripMenuItem
        '
        Me.显示坐标ToolStripMenuItem.Name = "显示坐标ToolStripMenuItem"
        Me.显示坐标ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.显示坐标ToolStripMenuItem.Text = "显示坐标"
        Me.显示坐标ToolStripMenuItem.ToolTipText = "查看鼠标坐标,ESC退出"
        '
        '证件制图ToolStripMenuItem
        '
        Me.证件制图ToolStripMenuItem.Name = "证件制图ToolStripMenuItem"
        Me.证件制图ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.证件制图ToolStripMenuItem.Text = "证件制图"
        Me.证件制图ToolStripMenuItem.ToolTipText = "一些标准证件截图"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.文件ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(867, 28)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        '文件ToolStripMenuItem
        '
        Me.文件ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新建ToolStripMenuItem, Me.打开ToolStripMenuItem1, Me.另存ToolStripMenuItem, Me.ToolStripMenuItem2, Me.追加ToolStripMenuItem})
        Me.文件ToolStripMenuItem.Name = "文件ToolStripMenuItem"
        Me.文件ToolStripMenuItem.Size = New System.Drawing.Size(51, 24)
        Me.文件ToolStripMenuItem.Text = "文件"
        '
        '新建ToolStripMenuItem
        '
        Me.新建ToolStripMenuItem.Name = "新建ToolStripMenuItem"
        Me.新建ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.新建ToolStripMenuItem.Text = "新建"
        '
        '打开ToolStripMenuItem1
        '
        Me.打开ToolStripMenuItem1.Name = "打开ToolStripMenuItem1"
        Me.打开ToolStripMenuItem1.Size = New System.Drawing.Size(180, 24)
        Me.打开ToolStripMenuItem1.Text = "打开"
        '
        '另存ToolStripMenuItem
        '
        Me.另存ToolStripMenuItem.Name = "另存ToolStripMenuItem"
        Me.另存ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.另存ToolStripMenuItem.Text = "另存"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(177, 6)
        '
        '追加ToolStripMenuItem
        '
        Me.追加ToolStripMenuItem.Name = "追加ToolStripMenuItem"
        Me.追加ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.追加ToolStripMenuItem.Text = "追加"
        '
        'FormPS
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(867, 571)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormPS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "图像处理"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox_DrawLayer.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.GroupBox_Color.ResumeLayout(False)
        Me.GroupBox_Color.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox_PS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
