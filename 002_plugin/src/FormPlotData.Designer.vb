Partial Class FormPlotData
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPlotData))
        Me.Panel_Image = New System.Windows.Forms.Panel()
        Me.PictureBox_obj = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.线宽ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.鼠标取点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.启用ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.取点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_point1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_point2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator()
        Me.颜色拾取ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关闭ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.鼠标跟随ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.搜索起点ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.应用ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.取消ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_x1 = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDown_y1 = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_x1 = New System.Windows.Forms.TextBox()
        Me.TextBox_y1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.NumericUpDown_x2 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_y2 = New System.Windows.Forms.NumericUpDown()
        Me.TextBox_x2 = New System.Windows.Forms.TextBox()
        Me.TextBox_y2 = New System.Windows.Forms.TextBox()
        Me.ListView_data = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.移除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.上移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.到IDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.间隔ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.绘制曲线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.线宽ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.折线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.据点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.大小ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.获取数据ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.像素值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.参照值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入数据ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.NumericUpDown_x3 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_y3 = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.NumericUpDown_x_Int = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_y_int = New System.Windows.Forms.NumericUpDown()
        Me.Button_x = New System.Windows.Forms.Button()
        Me.Button_y = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label_Color = New System.Windows.Forms.Label()
        Me.RadioButton_Mouse = New System.Windows.Forms.RadioButton()
        Me.RadioButton_SelectID = New System.Windows.Forms.RadioButton()
        Me.CheckBox_Draw = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Append = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton_open = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_paste = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSplitButton_zoom = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.重置ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSplitButton_image = New System.Windows.Forms.ToolStripSplitButton()
        Me.灰度图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.二值图ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.二值图阈值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton_line = New System.Windows.Forms.ToolStripDropDownButton()
        Me.颜色容差ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.最大差值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.亮度权重ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.色调权重ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.饱和度权重ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.获取数据ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.获取ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.间隔值ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.范围值ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton_rect = New System.Windows.Forms.ToolStripButton()
        Me.Panel_Image.SuspendLayout()
        CType(Me.PictureBox_obj, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.NumericUpDown_x1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_y1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_x2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_y2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip2.SuspendLayout()
        CType(Me.NumericUpDown_x3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_y3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_x_Int, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_y_int, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Image
        '
        Me.Panel_Image.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Image.AutoScroll = True
        Me.Panel_Image.BackColor = System.Drawing.Color.Silver
        Me.Panel_Image.Controls.Add(Me.PictureBox_obj)
        Me.Panel_Image.Location = New System.Drawing.Point(308, 42)
        Me.Panel_Image.Name = "Panel_Image"
        Me.Panel_Image.Size = New System.Drawing.Size(742, 698)
        Me.Panel_Image.TabIndex = 19
        '
        'PictureBox_obj
        '
        Me.PictureBox_obj.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox_obj.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_obj.Name = "PictureBox_obj"
        Me.PictureBox_obj.Size = New System.Drawing.Size(0, 0)
        Me.PictureBox_obj.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_obj.TabIndex = 0
        Me.PictureBox_obj.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem22, Me.ToolStripMenuItem3, Me.鼠标取点ToolStripMenuItem, Me.ToolStripMenuItem_point1, Me.ToolStripMenuItem_point2, Me.ToolStripMenuItem13, Me.颜色拾取ToolStripMenuItem, Me.搜索起点ToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(143, 160)
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.颜色ToolStripMenuItem1, Me.线宽ToolStripMenuItem1})
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem22.Text = "十字标"
        '
        '颜色ToolStripMenuItem1
        '
        Me.颜色ToolStripMenuItem1.Name = "颜色ToolStripMenuItem1"
        Me.颜色ToolStripMenuItem1.Size = New System.Drawing.Size(106, 24)
        Me.颜色ToolStripMenuItem1.Text = "颜色"
        '
        '线宽ToolStripMenuItem1
        '
        Me.线宽ToolStripMenuItem1.Name = "线宽ToolStripMenuItem1"
        Me.线宽ToolStripMenuItem1.Size = New System.Drawing.Size(106, 24)
        Me.线宽ToolStripMenuItem1.Text = "线宽"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(177, 6)
        '
        '鼠标取点ToolStripMenuItem
        '
        Me.鼠标取点ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.启用ToolStripMenuItem, Me.ToolStripMenuItem23, Me.取点ToolStripMenuItem})
        Me.鼠标取点ToolStripMenuItem.Name = "鼠标取点ToolStripMenuItem"
        Me.鼠标取点ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.鼠标取点ToolStripMenuItem.Text = "鼠标取点"
        '
        '启用ToolStripMenuItem
        '
        Me.启用ToolStripMenuItem.Name = "启用ToolStripMenuItem"
        Me.启用ToolStripMenuItem.Size = New System.Drawing.Size(135, 24)
        Me.启用ToolStripMenuItem.Text = "开启"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(135, 24)
        Me.ToolStripMenuItem23.Text = "取点/F1"
        Me.ToolStripMenuItem23.ToolTipText = "按横坐标大小排列提取"
        '
        '取点ToolStripMenuItem
        '
        Me.取点ToolStripMenuItem.Name = "取点ToolStripMenuItem"
        Me.取点ToolStripMenuItem.Size = New System.Drawing.Size(135, 24)
        Me.取点ToolStripMenuItem.Text = "取点2/F2"
        Me.取点ToolStripMenuItem.ToolTipText = "将取的点添加到最后"
        '
        'ToolStripMenuItem_point1
        '
        Me.ToolStripMenuItem_point1.Name = "ToolStripMenuItem_point1"
        Me.ToolStripMenuItem_point1.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem_point1.Text = "置参照点1"
        '
        'ToolStripMenuItem_point2
        '
        Me.ToolStripMenuItem_point2.Name = "ToolStripMenuItem_point2"
        Me.ToolStripMenuItem_point2.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem_point2.Text = "置参照点2"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(177, 6)
        '
        '颜色拾取ToolStripMenuItem
        '
        Me.颜色拾取ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem, Me.关闭ToolStripMenuItem1, Me.鼠标跟随ToolStripMenuItem})
        Me.颜色拾取ToolStripMenuItem.Name = "颜色拾取ToolStripMenuItem"
        Me.颜色拾取ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.颜色拾取ToolStripMenuItem.Text = "颜色拾取"
        '
        '开启ToolStripMenuItem
        '
        Me.开启ToolStripMenuItem.Name = "开启ToolStripMenuItem"
        Me.开启ToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.开启ToolStripMenuItem.Text = "开启"
        '
        '关闭ToolStripMenuItem1
        '
        Me.关闭ToolStripMenuItem1.Name = "关闭ToolStripMenuItem1"
        Me.关闭ToolStripMenuItem1.Size = New System.Drawing.Size(134, 24)
        Me.关闭ToolStripMenuItem1.Text = "关闭"
        '
        '鼠标跟随ToolStripMenuItem
        '
        Me.鼠标跟随ToolStripMenuItem.Name = "鼠标跟随ToolStripMenuItem"
        Me.鼠标跟随ToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.鼠标跟随ToolStripMenuItem.Text = "鼠标跟随"
        '
        '搜索起点ToolStripMenuItem1
        '
        Me.搜索起点ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.应用ToolStripMenuItem, Me.取消ToolStripMenuItem, Me.颜色ToolStripMenuItem3})
        Me.搜索起点ToolStripMenuItem1.Name = "搜索起点ToolStripMenuItem1"
        Me.搜索起点ToolStripMenuItem1.Size = New System.Drawing.Size(180, 24)
        Me.搜索起点ToolStripMenuItem1.Text = "搜索起点"
        '
        '应用ToolStripMenuItem
        '
        Me.应用ToolStripMenuItem.Name = "应用ToolStripMenuItem"
        Me.应用ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.应用ToolStripMenuItem.Text = "应用"
        '
        '取消ToolStripMenuItem
        '
        Me.取消ToolStripMenuItem.Name = "取消ToolStripMenuItem"
        Me.取消ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.取消ToolStripMenuItem.Text = "取消"
        '
        '颜色ToolStripMenuItem3
        '
        Me.颜色ToolStripMenuItem3.Name = "颜色ToolStripMenuItem3"
        Me.颜色ToolStripMenuItem3.Size = New System.Drawing.Size(180, 24)
        Me.颜色ToolStripMenuItem3.Text = "颜色"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 20)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "参照点1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 20)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "x(像素):"
        '
        'NumericUpDown_x1
        '
        Me.NumericUpDown_x1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_x1.Location = New System.Drawing.Point(68, 79)
        Me.NumericUpDown_x1.Name = "NumericUpDown_x1"
        Me.NumericUpDown_x1.Size = New System.Drawing.Size(77, 25)
        Me.NumericUpDown_x1.TabIndex = 22
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 116)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 20)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "y(像素):"
        '
        'NumericUpDown_y1
        '
        Me.NumericUpDown_y1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_y1.Location = New System.Drawing.Point(68, 114)
        Me.NumericUpDown_y1.Name = "NumericUpDown_y1"
        Me.NumericUpDown_y1.Size = New System.Drawing.Size(77, 25)
        Me.NumericUpDown_y1.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 20)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "x(实值):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(1, 187)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 20)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "y(实值):"
        '
        'TextBox_x1
        '
        Me.TextBox_x1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_x1.Location = New System.Drawing.Point(68, 149)
        Me.TextBox_x1.Name = "TextBox_x1"
        Me.TextBox_x1.Size = New System.Drawing.Size(77, 25)
        Me.TextBox_x1.TabIndex = 27
        Me.TextBox_x1.Text = "0"
        '
        'TextBox_y1
        '
        Me.TextBox_y1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_y1.Location = New System.Drawing.Point(68, 184)
        Me.TextBox_y1.Name = "TextBox_y1"
        Me.TextBox_y1.Size = New System.Drawing.Size(77, 25)
        Me.TextBox_y1.TabIndex = 28
        Me.TextBox_y1.Text = "0"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(159, 47)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 20)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "参照点2"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(159, 83)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 20)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "x(像素):"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(159, 116)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(57, 20)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "y(像素):"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(159, 152)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 20)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "x(实值):"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(159, 187)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 20)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "y(实值):"
        '
        'NumericUpDown_x2
        '
        Me.NumericUpDown_x2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_x2.Location = New System.Drawing.Point(225, 79)
        Me.NumericUpDown_x2.Name = "NumericUpDown_x2"
        Me.NumericUpDown_x2.Size = New System.Drawing.Size(77, 25)
        Me.NumericUpDown_x2.TabIndex = 34
        '
        'NumericUpDown_y2
        '
        Me.NumericUpDown_y2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_y2.Location = New System.Drawing.Point(225, 114)
        Me.NumericUpDown_y2.Name = "NumericUpDown_y2"
        Me.NumericUpDown_y2.Size = New System.Drawing.Size(77, 25)
        Me.NumericUpDown_y2.TabIndex = 35
        '
        'TextBox_x2
        '
        Me.TextBox_x2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_x2.Location = New System.Drawing.Point(225, 149)
        Me.TextBox_x2.Name = "TextBox_x2"
        Me.TextBox_x2.Size = New System.Drawing.Size(77, 25)
        Me.TextBox_x2.TabIndex = 36
        Me.TextBox_x2.Text = "0"
        '
        'TextBox_y2
        '
        Me.TextBox_y2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_y2.Location = New System.Drawing.Point(225, 184)
        Me.TextBox_y2.Name = "TextBox_y2"
        Me.TextBox_y2.Size = New System.Drawing.Size(77, 25)
        Me.TextBox_y2.TabIndex = 37
        Me.TextBox_y2.Text = "0"
        '
        'ListView_data
        '
        Me.ListView_data.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListView_data.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView_data.ContextMenuStrip = Me.ContextMenuStrip2
        Me.ListView_data.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_data.FullRowSelect = True
        Me.ListView_data.GridLines = True
        Me.ListView_data.HideSelection = False
        Me.ListView_data.Location = New System.Drawing.Point(6, 452)
        Me.ListView_data.Name = "ListView_data"
        Me.ListView_data.Size = New System.Drawing.Size(297, 288)
        Me.ListView_data.TabIndex = 39
        Me.ListView_data.UseCompatibleStateImageBehavior = False
        Me.ListView_data.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "x(像素)"
        Me.ColumnHeader2.Width = 111
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "y(像素)"
        Me.ColumnHeader3.Width = 111
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.移除ToolStripMenuItem, Me.清空ToolStripMenuItem, Me.ToolStripMenuItem24, Me.上移ToolStripMenuItem, Me.ToolStripMenuItem18, Me.ToolStripMenuItem2, Me.绘制曲线ToolStripMenuItem, Me.ToolStripMenuItem21, Me.获取数据ToolStripMenuItem, Me.导入数据ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(135, 226)
        '
        '移除ToolStripMenuItem
        '
        Me.移除ToolStripMenuItem.Name = "移除ToolStripMenuItem"
        Me.移除ToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.移除ToolStripMenuItem.Text = "移除"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(134, 24)
        Me.ToolStripMenuItem24.Text = "复制"
        '
        '上移ToolStripMenuItem
        '
        Me.上移ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.到IDToolStripMenuItem, Me.间隔ToolStripMenuItem})
        Me.上移ToolStripMenuItem.Name = "上移ToolStripMenuItem"
        Me.上移ToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.上移ToolStripMenuItem.Text = "移动"
        '
        '到IDToolStripMenuItem
        '
        Me.到IDToolStripMenuItem.Name = "到IDToolStripMenuItem"
        Me.到IDToolStripMenuItem.Size = New System.Drawing.Size(107, 24)
        Me.到IDToolStripMenuItem.Text = "到ID"
        '
        '间隔ToolStripMenuItem
        '
        Me.间隔ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.设置ToolStripMenuItem})
        Me.间隔ToolStripMenuItem.Name = "间隔ToolStripMenuItem"
        Me.间隔ToolStripMenuItem.Size = New System.Drawing.Size(107, 24)
        Me.间隔ToolStripMenuItem.Text = "间隔"
        '
        '设置ToolStripMenuItem
        '
        Me.设置ToolStripMenuItem.Name = "设置ToolStripMenuItem"
        Me.设置ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.设置ToolStripMenuItem.Text = "设置"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(134, 24)
        Me.ToolStripMenuItem18.Text = "插入"
        Me.ToolStripMenuItem18.ToolTipText = "插入【鼠标当前值】"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(131, 6)
        '
        '绘制曲线ToolStripMenuItem
        '
        Me.绘制曲线ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.绘制ToolStripMenuItem, Me.颜色ToolStripMenuItem, Me.线宽ToolStripMenuItem, Me.折线ToolStripMenuItem, Me.据点ToolStripMenuItem})
        Me.绘制曲线ToolStripMenuItem.Name = "绘制曲线ToolStripMenuItem"
        Me.绘制曲线ToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.绘制曲线ToolStripMenuItem.Text = "绘制曲线"
        '
        '绘制ToolStripMenuItem
        '
        Me.绘制ToolStripMenuItem.Name = "绘制ToolStripMenuItem"
        Me.绘制ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.绘制ToolStripMenuItem.Text = "绘制"
        '
        '颜色ToolStripMenuItem
        '
        Me.颜色ToolStripMenuItem.Name = "颜色ToolStripMenuItem"
        Me.颜色ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.颜色ToolStripMenuItem.Text = "颜色"
        '
        '线宽ToolStripMenuItem
        '
        Me.线宽ToolStripMenuItem.Name = "线宽ToolStripMenuItem"
        Me.线宽ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.线宽ToolStripMenuItem.Text = "线宽"
        '
        '折线ToolStripMenuItem
        '
        Me.折线ToolStripMenuItem.Name = "折线ToolStripMenuItem"
        Me.折线ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.折线ToolStripMenuItem.Text = "折线"
        '
        '据点ToolStripMenuItem
        '
        Me.据点ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏ToolStripMenuItem, Me.颜色ToolStripMenuItem2, Me.大小ToolStripMenuItem})
        Me.据点ToolStripMenuItem.Name = "据点ToolStripMenuItem"
        Me.据点ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.据点ToolStripMenuItem.Text = "据点"
        '
        '隐藏ToolStripMenuItem
        '
        Me.隐藏ToolStripMenuItem.Name = "隐藏ToolStripMenuItem"
        Me.隐藏ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.隐藏ToolStripMenuItem.Text = "隐藏"
        '
        '颜色ToolStripMenuItem2
        '
        Me.颜色ToolStripMenuItem2.Name = "颜色ToolStripMenuItem2"
        Me.颜色ToolStripMenuItem2.Size = New System.Drawing.Size(106, 24)
        Me.颜色ToolStripMenuItem2.Text = "颜色"
        '
        '大小ToolStripMenuItem
        '
        Me.大小ToolStripMenuItem.Name = "大小ToolStripMenuItem"
        Me.大小ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.大小ToolStripMenuItem.Text = "大小"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(134, 24)
        Me.ToolStripMenuItem21.Text = "取当前值"
        Me.ToolStripMenuItem21.ToolTipText = "将所选值更改为【鼠标当前值】"
        '
        '获取数据ToolStripMenuItem
        '
        Me.获取数据ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.像素值ToolStripMenuItem, Me.ToolStripMenuItem15, Me.参照值ToolStripMenuItem})
        Me.获取数据ToolStripMenuItem.Name = "获取数据ToolStripMenuItem"
        Me.获取数据ToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.获取数据ToolStripMenuItem.Text = "导出数据"
        '
        '像素值ToolStripMenuItem
        '
        Me.像素值ToolStripMenuItem.Name = "像素值ToolStripMenuItem"
        Me.像素值ToolStripMenuItem.Size = New System.Drawing.Size(128, 24)
        Me.像素值ToolStripMenuItem.Text = "像素值"
        Me.像素值ToolStripMenuItem.ToolTipText = "直接导出列表框的数据"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(128, 24)
        Me.ToolStripMenuItem15.Text = "像素值2"
        Me.ToolStripMenuItem15.ToolTipText = "把y方向的数据进行反向后导出"
        '
        '参照值ToolStripMenuItem
        '
        Me.参照值ToolStripMenuItem.Name = "参照值ToolStripMenuItem"
        Me.参照值ToolStripMenuItem.Size = New System.Drawing.Size(128, 24)
        Me.参照值ToolStripMenuItem.Text = "参照值"
        Me.参照值ToolStripMenuItem.ToolTipText = "根据参照点计算出的数据坐标值"
        '
        '导入数据ToolStripMenuItem
        '
        Me.导入数据ToolStripMenuItem.Name = "导入数据ToolStripMenuItem"
        Me.导入数据ToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.导入数据ToolStripMenuItem.Text = "导入数据"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(-1, 223)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 20)
        Me.Label11.TabIndex = 40
        Me.Label11.Text = "鼠标当前值"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(3, 248)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(57, 20)
        Me.Label12.TabIndex = 41
        Me.Label12.Text = "x(像素):"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(160, 248)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(57, 20)
        Me.Label13.TabIndex = 43
        Me.Label13.Text = "y(像素):"
        '
        'NumericUpDown_x3
        '
        Me.NumericUpDown_x3.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_x3.Location = New System.Drawing.Point(68, 245)
        Me.NumericUpDown_x3.Name = "NumericUpDown_x3"
        Me.NumericUpDown_x3.Size = New System.Drawing.Size(77, 25)
        Me.NumericUpDown_x3.TabIndex = 50
        '
        'NumericUpDown_y3
        '
        Me.NumericUpDown_y3.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_y3.Location = New System.Drawing.Point(225, 245)
        Me.NumericUpDown_y3.Name = "NumericUpDown_y3"
        Me.NumericUpDown_y3.Size = New System.Drawing.Size(77, 25)
        Me.NumericUpDown_y3.TabIndex = 51
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(1, 319)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(75, 20)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "x变化间隔:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(0, 357)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(75, 20)
        Me.Label15.TabIndex = 54
        Me.Label15.Text = "y变化间隔:"
        '
        'NumericUpDown_x_Int
        '
        Me.NumericUpDown_x_Int.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_x_Int.Location = New System.Drawing.Point(90, 316)
        Me.NumericUpDown_x_Int.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.NumericUpDown_x_Int.Minimum = New Decimal(New Integer() {40, 0, 0, -2147483648})
        Me.NumericUpDown_x_Int.Name = "NumericUpDown_x_Int"
        Me.NumericUpDown_x_Int.Size = New System.Drawing.Size(95, 25)
        Me.NumericUpDown_x_Int.TabIndex = 55
        Me.NumericUpDown_x_Int.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown_y_int
        '
        Me.NumericUpDown_y_int.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_y_int.Location = New System.Drawing.Point(90, 355)
        Me.NumericUpDown_y_int.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.NumericUpDown_y_int.Minimum = New Decimal(New Integer() {40, 0, 0, -2147483648})
        Me.NumericUpDown_y_int.Name = "NumericUpDown_y_int"
        Me.NumericUpDown_y_int.Size = New System.Drawing.Size(95, 25)
        Me.NumericUpDown_y_int.TabIndex = 56
        Me.NumericUpDown_y_int.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button_x
        '
        Me.Button_x.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_x.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_x.Location = New System.Drawing.Point(191, 316)
        Me.Button_x.Name = "Button_x"
        Me.Button_x.Size = New System.Drawing.Size(32, 32)
        Me.Button_x.TabIndex = 57
        Me.Button_x.Text = "─"
        Me.Button_x.UseVisualStyleBackColor = False
        '
        'Button_y
        '
        Me.Button_y.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_y.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_y.Location = New System.Drawing.Point(191, 354)
        Me.Button_y.Name = "Button_y"
        Me.Button_y.Size = New System.Drawing.Size(32, 32)
        Me.Button_y.TabIndex = 58
        Me.Button_y.Text = "│"
        Me.Button_y.UseVisualStyleBackColor = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(-2, 400)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(76, 20)
        Me.Label16.TabIndex = 60
        Me.Label16.Text = " 曲线颜色 :"
        '
        'Label_Color
        '
        Me.Label_Color.AutoSize = True
        Me.Label_Color.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label_Color.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Color.Location = New System.Drawing.Point(88, 403)
        Me.Label_Color.Name = "Label_Color"
        Me.Label_Color.Size = New System.Drawing.Size(111, 20)
        Me.Label_Color.TabIndex = 61
        Me.Label_Color.Tag = "                                         "
        Me.Label_Color.Text = ".                        ."
        '
        'RadioButton_Mouse
        '
        Me.RadioButton_Mouse.AutoSize = True
        Me.RadioButton_Mouse.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Mouse.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton_Mouse.Location = New System.Drawing.Point(6, 286)
        Me.RadioButton_Mouse.Name = "RadioButton_Mouse"
        Me.RadioButton_Mouse.Size = New System.Drawing.Size(97, 24)
        Me.RadioButton_Mouse.TabIndex = 65
        Me.RadioButton_Mouse.Text = "鼠标当前值"
        Me.RadioButton_Mouse.UseVisualStyleBackColor = False
        '
        'RadioButton_SelectID
        '
        Me.RadioButton_SelectID.AutoSize = True
        Me.RadioButton_SelectID.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_SelectID.Checked = True
        Me.RadioButton_SelectID.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton_SelectID.Location = New System.Drawing.Point(115, 286)
        Me.RadioButton_SelectID.Name = "RadioButton_SelectID"
        Me.RadioButton_SelectID.Size = New System.Drawing.Size(97, 24)
        Me.RadioButton_SelectID.TabIndex = 66
        Me.RadioButton_SelectID.TabStop = True
        Me.RadioButton_SelectID.Text = "当前所选值"
        Me.RadioButton_SelectID.UseVisualStyleBackColor = False
        '
        'CheckBox_Draw
        '
        Me.CheckBox_Draw.AutoSize = True
        Me.CheckBox_Draw.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox_Draw.Checked = True
        Me.CheckBox_Draw.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Draw.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_Draw.Location = New System.Drawing.Point(226, 288)
        Me.CheckBox_Draw.Name = "CheckBox_Draw"
        Me.CheckBox_Draw.Size = New System.Drawing.Size(56, 24)
        Me.CheckBox_Draw.TabIndex = 67
        Me.CheckBox_Draw.Text = "绘图"
        Me.CheckBox_Draw.UseVisualStyleBackColor = False
        '
        'CheckBox_Append
        '
        Me.CheckBox_Append.AutoSize = True
        Me.CheckBox_Append.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox_Append.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_Append.Location = New System.Drawing.Point(7, 427)
        Me.CheckBox_Append.Name = "CheckBox_Append"
        Me.CheckBox_Append.Size = New System.Drawing.Size(182, 24)
        Me.CheckBox_Append.TabIndex = 68
        Me.CheckBox_Append.Text = "获取数据时在列表后追加"
        Me.CheckBox_Append.UseVisualStyleBackColor = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(34, 34)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_open, Me.ToolStripButton_paste, Me.ToolStripSeparator1, Me.ToolStripSplitButton_zoom, Me.ToolStripSplitButton_image, Me.ToolStripDropDownButton_line, Me.ToolStripButton_rect})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1050, 40)
        Me.ToolStrip1.TabIndex = 69
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton_open
        '
        Me.ToolStripButton_open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_open.Name = "ToolStripButton_open"
        Me.ToolStripButton_open.Size = New System.Drawing.Size(23, 37)
        Me.ToolStripButton_open.Text = "打开"
        '
        'ToolStripButton_paste
        '
        Me.ToolStripButton_paste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_paste.Image = CType(resources.GetObject("ToolStripButton_paste.Image"), System.Drawing.Image)
        Me.ToolStripButton_paste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_paste.Name = "ToolStripButton_paste"
        Me.ToolStripButton_paste.Size = New System.Drawing.Size(38, 37)
        Me.ToolStripButton_paste.Text = "粘贴"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 40)
        '
        'ToolStripSplitButton_zoom
        '
        Me.ToolStripSplitButton_zoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButton_zoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem26, Me.ToolStripMenuItem27, Me.ToolStripMenuItem28, Me.ToolStripMenuItem29, Me.ToolStripMenuItem6, Me.ToolStripMenuItem30, Me.ToolStripMenuItem31, Me.ToolStripMenuItem32, Me.ToolStripMenuItem33, Me.ToolStripMenuItem7, Me.ToolStripMenuItem4, Me.重置ToolStripMenuItem1})
        Me.ToolStripSplitButton_zoom.Image = CType(resources.GetObject("ToolStripSplitButton_zoom.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton_zoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton_zoom.Name = "ToolStripSplitButton_zoom"
        Me.ToolStripSplitButton_zoom.Size = New System.Drawing.Size(50, 37)
        Me.ToolStripSplitButton_zoom.Text = "缩放"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem26.Text = "+5%"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem27.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem27.Text = "+10%"
        '
        'ToolStripMenuItem28
        '
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        Me.ToolStripMenuItem28.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem28.Text = "+15%"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem29.Text = "+20%"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem6.Text = "+50%"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem30.Text = "-5%"
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem31.Text = "-10%"
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        Me.ToolStripMenuItem32.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem32.Text = "-15%"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem33.Text = "-20%"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(116, 24)
        Me.ToolStripMenuItem7.Text = "-50%"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(113, 6)
        '
        '重置ToolStripMenuItem1
        '
        Me.重置ToolStripMenuItem1.Name = "重置ToolStripMenuItem1"
        Me.重置ToolStripMenuItem1.Size = New System.Drawing.Size(116, 24)
        Me.重置ToolStripMenuItem1.Text = "重置"
        '
        'ToolStripSplitButton_image
        '
        Me.ToolStripSplitButton_image.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButton_image.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.灰度图ToolStripMenuItem, Me.ToolStripMenuItem5, Me.二值图ToolStripMenuItem1, Me.二值图阈值ToolStripMenuItem})
        Me.ToolStripSplitButton_image.Image = CType(resources.GetObject("ToolStripSplitButton_image.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton_image.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton_image.Name = "ToolStripSplitButton_image"
        Me.ToolStripSplitButton_image.Size = New System.Drawing.Size(50, 37)
        Me.ToolStripSplitButton_image.Text = "图像处理"
        '
        '灰度图ToolStripMenuItem
        '
        Me.灰度图ToolStripMenuItem.Name = "灰度图ToolStripMenuItem"
        Me.灰度图ToolStripMenuItem.Size = New System.Drawing.Size(162, 24)
        Me.灰度图ToolStripMenuItem.Text = "灰度图"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(159, 6)
        '
        '二值图ToolStripMenuItem1
        '
        Me.二值图ToolStripMenuItem1.Name = "二值图ToolStripMenuItem1"
        Me.二值图ToolStripMenuItem1.Size = New System.Drawing.Size(162, 24)
        Me.二值图ToolStripMenuItem1.Text = "二值图"
        '
        '二值图阈值ToolStripMenuItem
        '
        Me.二值图阈值ToolStripMenuItem.Name = "二值图阈值ToolStripMenuItem"
        Me.二值图阈值ToolStripMenuItem.Size = New System.Drawing.Size(162, 24)
        Me.二值图阈值ToolStripMenuItem.Text = "二值图分隔值"
        '
        'ToolStripDropDownButton_line
        '
        Me.ToolStripDropDownButton_line.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton_line.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.颜色容差ToolStripMenuItem, Me.获取数据ToolStripMenuItem2})
        Me.ToolStripDropDownButton_line.Image = CType(resources.GetObject("ToolStripDropDownButton_line.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton_line.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton_line.Name = "ToolStripDropDownButton_line"
        Me.ToolStripDropDownButton_line.Size = New System.Drawing.Size(47, 37)
        Me.ToolStripDropDownButton_line.Text = "曲线跟踪"
        '
        '颜色容差ToolStripMenuItem
        '
        Me.颜色容差ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.最大差值ToolStripMenuItem, Me.亮度权重ToolStripMenuItem1, Me.色调权重ToolStripMenuItem1, Me.饱和度权重ToolStripMenuItem1})
        Me.颜色容差ToolStripMenuItem.Name = "颜色容差ToolStripMenuItem"
        Me.颜色容差ToolStripMenuItem.Size = New System.Drawing.Size(134, 24)
        Me.颜色容差ToolStripMenuItem.Text = "颜色容差"
        '
        '最大差值ToolStripMenuItem
        '
        Me.最大差值ToolStripMenuItem.Name = "最大差值ToolStripMenuItem"
        Me.最大差值ToolStripMenuItem.Size = New System.Drawing.Size(148, 24)
        Me.最大差值ToolStripMenuItem.Text = "最大差值"
        '
        '亮度权重ToolStripMenuItem1
        '
        Me.亮度权重ToolStripMenuItem1.Name = "亮度权重ToolStripMenuItem1"
        Me.亮度权重ToolStripMenuItem1.Size = New System.Drawing.Size(148, 24)
        Me.亮度权重ToolStripMenuItem1.Text = "亮度权重"
        '
        '色调权重ToolStripMenuItem1
        '
        Me.色调权重ToolStripMenuItem1.Name = "色调权重ToolStripMenuItem1"
        Me.色调权重ToolStripMenuItem1.Size = New System.Drawing.Size(148, 24)
        Me.色调权重ToolStripMenuItem1.Text = "色调权重"
        '
        '饱和度权重ToolStripMenuItem1
        '
        Me.饱和度权重ToolStripMenuItem1.Name = "饱和度权重ToolStripMenuItem1"
        Me.饱和度权重ToolStripMenuItem1.Size = New System.Drawing.Size(148, 24)
        Me.饱和度权重ToolStripMenuItem1.Text = "饱和度权重"
        '
        '获取数据ToolStripMenuItem2
        '
        Me.获取数据ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.获取ToolStripMenuItem, Me.ToolStripMenuItem1, Me.间隔值ToolStripMenuItem1, Me.范围值ToolStripMenuItem1})
        Me.获取数据ToolStripMenuItem2.Name = "获取数据ToolStripMenuItem2"
        Me.获取数据ToolStripMenuItem2.Size = New System.Drawing.Size(134, 24)
        Me.获取数据ToolStripMenuItem2.Text = "获取数据"
        '
        '获取ToolStripMenuItem
        '
        Me.获取ToolStripMenuItem.Name = "获取ToolStripMenuItem"
        Me.获取ToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.获取ToolStripMenuItem.Text = "获取"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(117, 6)
        '
        '间隔值ToolStripMenuItem1
        '
        Me.间隔值ToolStripMenuItem1.Name = "间隔值ToolStripMenuItem1"
        Me.间隔值ToolStripMenuItem1.Size = New System.Drawing.Size(120, 24)
        Me.间隔值ToolStripMenuItem1.Text = "间隔值"
        '
        '范围值ToolStripMenuItem1
        '
        Me.范围值ToolStripMenuItem1.Name = "范围值ToolStripMenuItem1"
        Me.范围值ToolStripMenuItem1.Size = New System.Drawing.Size(120, 24)
        Me.范围值ToolStripMenuItem1.Text = "范围值"
        '
        'ToolStripButton_rect
        '
        Me.ToolStripButton_rect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_rect.Image = CType(resources.GetObject("ToolStripButton_rect.Image"), System.Drawing.Image)
        Me.ToolStripButton_rect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_rect.Name = "ToolStripButton_rect"
        Me.ToolStripButton_rect.Size = New System.Drawing.Size(38, 37)
        Me.ToolStripButton_rect.Text = "选择区域"
        '
        'FormPlotData
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1050, 750)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.CheckBox_Append)
        Me.Controls.Add(Me.RadioButton_SelectID)
        Me.Controls.Add(Me.RadioButton_Mouse)
        Me.Controls.Add(Me.CheckBox_Draw)
        Me.Controls.Add(Me.Label_Color)
        Me.Controls.Add(Me.Button_y)
        Me.Controls.Add(Me.Button_x)
        Me.Controls.Add(Me.NumericUpDown_y_int)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.NumericUpDown_x_Int)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.NumericUpDown_y3)
        Me.Controls.Add(Me.NumericUpDown_x3)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.ListView_data)
        Me.Controls.Add(Me.TextBox_y2)
        Me.Controls.Add(Me.TextBox_x2)
        Me.Controls.Add(Me.NumericUpDown_y2)
        Me.Controls.Add(Me.NumericUpDown_x2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox_y1)
        Me.Controls.Add(Me.TextBox_x1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NumericUpDown_y1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NumericUpDown_x1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel_Image)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormPlotData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数据提取"
        Me.Panel_Image.ResumeLayout(False)
        Me.Panel_Image.PerformLayout()
        CType(Me.PictureBox_obj, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.NumericUpDown_x1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_y1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_x2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_y2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip2.ResumeLayout(False)
        CType(Me.NumericUpDown_x3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_y3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_x_Int, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_y_int, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
