Partial Class FormMesh
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("坐标")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("变量")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("集合")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3})
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("索引")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("变量")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("集合")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("四面体", New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode6, TreeNode7})
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("索引")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("变量")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("集合")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("六面体", New System.Windows.Forms.TreeNode() {TreeNode9, TreeNode10, TreeNode11})
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("索引")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("变量")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("集合")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("三角形", New System.Windows.Forms.TreeNode() {TreeNode13, TreeNode14, TreeNode15})
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("索引")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node6")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node7")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("四边形", New System.Windows.Forms.TreeNode() {TreeNode17, TreeNode18, TreeNode19})
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("单元", New System.Windows.Forms.TreeNode() {TreeNode8, TreeNode12, TreeNode16, TreeNode20})
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("显示")
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("导出")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("操作")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("极值")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("切片")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMesh))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView_Main = New System.Windows.Forms.TreeView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.导入ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl_Main = New System.Windows.Forms.TabControl()
        Me.TabPage_Disp = New System.Windows.Forms.TabPage()
        Me.Button_Run = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListView_Set = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton_DispElement = New System.Windows.Forms.RadioButton()
        Me.RadioButton_DispNode = New System.Windows.Forms.RadioButton()
        Me.ComboBox_DispVar = New System.Windows.Forms.ComboBox()
        Me.CheckBox_DispGrid = New System.Windows.Forms.CheckBox()
        Me.TabPage_Export = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button_VarRemove = New System.Windows.Forms.Button()
        Me.Button_VarAdd = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ListBox_VarExport = New System.Windows.Forms.ListBox()
        Me.ListBox_VarAll = New System.Windows.Forms.ListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button_SetPartRemove = New System.Windows.Forms.Button()
        Me.Button_SetPartAdd = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListBox_SetPartExport = New System.Windows.Forms.ListBox()
        Me.ListBox_SetPartAll = New System.Windows.Forms.ListBox()
        Me.Button_Export = New System.Windows.Forms.Button()
        Me.TabPage_Set = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox_SetDefine = New System.Windows.Forms.TextBox()
        Me.TextBox_SetName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button_SetPart = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.RadioButton_SetDefine = New System.Windows.Forms.RadioButton()
        Me.RadioButton_SetImport = New System.Windows.Forms.RadioButton()
        Me.ListView_SetPart = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage_Apply = New System.Windows.Forms.TabPage()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Button_Apply = New System.Windows.Forms.Button()
        Me.RichTextBox_Applay_Code = New System.Windows.Forms.RichTextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ListBox_Apply = New System.Windows.Forms.ListBox()
        Me.TabPage_Max = New System.Windows.Forms.TabPage()
        Me.Button_MaxMin = New System.Windows.Forms.Button()
        Me.RichTextBox_Max = New System.Windows.Forms.RichTextBox()
        Me.RadioButton_Min = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Max = New System.Windows.Forms.RadioButton()
        Me.ComboBox_Max_Var = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ListBox_Max_Set = New System.Windows.Forms.ListBox()
        Me.TabPage_Slice = New System.Windows.Forms.TabPage()
        Me.TextBox_SliceName = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Button_Slice = New System.Windows.Forms.Button()
        Me.TextBox_Slice_z3 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBox_Slice_y3 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TextBox_Slice_x3 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TextBox_Slice_z2 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBox_Slice_y2 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox_Slice_x2 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox_Slice_z1 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBox_Slice_y1 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBox_Slice_x1 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ListBox_Slice = New System.Windows.Forms.ListBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TabControl_Main.SuspendLayout()
        Me.TabPage_Disp.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage_Export.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage_Set.SuspendLayout()
        Me.TabPage_Apply.SuspendLayout()
        Me.TabPage_Max.SuspendLayout()
        Me.TabPage_Slice.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView_Main)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl_Main)
        Me.SplitContainer1.Size = New System.Drawing.Size(1012, 588)
        Me.SplitContainer1.SplitterDistance = 253
        Me.SplitContainer1.TabIndex = 0
        '
        'TreeView_Main
        '
        Me.TreeView_Main.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TreeView_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView_Main.Location = New System.Drawing.Point(0, 0)
        Me.TreeView_Main.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TreeView_Main.Name = "TreeView_Main"
        TreeNode1.Name = "Node_Data"
        TreeNode1.Text = "坐标"
        TreeNode2.Name = "Node_Var_Node"
        TreeNode2.Text = "变量"
        TreeNode3.Name = "Node_SetNode"
        TreeNode3.Text = "集合"
        TreeNode4.Name = "Node_Node"
        TreeNode4.Text = "节点"
        TreeNode5.Name = "Node_Data4"
        TreeNode5.Text = "索引"
        TreeNode6.Name = "Node_Var4"
        TreeNode6.Text = "变量"
        TreeNode7.Name = "Node_Set4"
        TreeNode7.Text = "集合"
        TreeNode8.Name = "Node_Element4"
        TreeNode8.Text = "四面体"
        TreeNode9.Name = "Node_Data6"
        TreeNode9.Text = "索引"
        TreeNode10.Name = "Node_Var6"
        TreeNode10.Text = "变量"
        TreeNode11.Name = "Node_Set6"
        TreeNode11.Text = "集合"
        TreeNode12.Name = "Node_Element6"
        TreeNode12.Text = "六面体"
        TreeNode13.Name = "Node_Index_2D_3"
        TreeNode13.Text = "索引"
        TreeNode14.Name = "Node_2D_Var_3"
        TreeNode14.Text = "变量"
        TreeNode15.Name = "Node_2D_Set_3"
        TreeNode15.Text = "集合"
        TreeNode16.Name = "Node_2d_3"
        TreeNode16.Text = "三角形"
        TreeNode17.Name = "Node_Index_2D_4"
        TreeNode17.Text = "索引"
        TreeNode18.Name = "Node6"
        TreeNode18.Text = "Node6"
        TreeNode19.Name = "Node7"
        TreeNode19.Text = "Node7"
        TreeNode20.Name = "Node_2D_4"
        TreeNode20.Text = "四边形"
        TreeNode21.Name = "Node_Element"
        TreeNode21.Text = "单元"
        TreeNode22.Name = "Node_Disp"
        TreeNode22.Text = "显示"
        TreeNode23.Name = "Node_Export"
        TreeNode23.Text = "导出"
        TreeNode24.Name = "Node_Apply"
        TreeNode24.Text = "操作"
        TreeNode25.Name = "Node_Max"
        TreeNode25.Text = "极值"
        TreeNode26.Name = "Node_Slice"
        TreeNode26.Text = "切片"
        Me.TreeView_Main.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode21, TreeNode22, TreeNode23, TreeNode24, TreeNode25, TreeNode26})
        Me.TreeView_Main.ShowNodeToolTips = True
        Me.TreeView_Main.Size = New System.Drawing.Size(253, 588)
        Me.TreeView_Main.TabIndex = 1
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导入ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(107, 28)
        '
        '导入ToolStripMenuItem
        '
        Me.导入ToolStripMenuItem.Name = "导入ToolStripMenuItem"
        Me.导入ToolStripMenuItem.Size = New System.Drawing.Size(106, 24)
        Me.导入ToolStripMenuItem.Text = "导入"
        '
        'TabControl_Main
        '
        Me.TabControl_Main.Controls.Add(Me.TabPage_Disp)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Export)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Set)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Apply)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Max)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Slice)
        Me.TabControl_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl_Main.ItemSize = New System.Drawing.Size(120, 24)
        Me.TabControl_Main.Location = New System.Drawing.Point(0, 0)
        Me.TabControl_Main.Name = "TabControl_Main"
        Me.TabControl_Main.SelectedIndex = 0
        Me.TabControl_Main.Size = New System.Drawing.Size(755, 588)
        Me.TabControl_Main.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl_Main.TabIndex = 0
        '
        'TabPage_Disp
        '
        Me.TabPage_Disp.Controls.Add(Me.Button_Run)
        Me.TabPage_Disp.Controls.Add(Me.Label1)
        Me.TabPage_Disp.Controls.Add(Me.ListView_Set)
        Me.TabPage_Disp.Controls.Add(Me.GroupBox1)
        Me.TabPage_Disp.Location = New System.Drawing.Point(4, 28)
        Me.TabPage_Disp.Name = "TabPage_Disp"
        Me.TabPage_Disp.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Disp.Size = New System.Drawing.Size(747, 556)
        Me.TabPage_Disp.TabIndex = 0
        Me.TabPage_Disp.Text = "显示"
        Me.TabPage_Disp.UseVisualStyleBackColor = True
        '
        'Button_Run
        '
        Me.Button_Run.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Run.Location = New System.Drawing.Point(646, 514)
        Me.Button_Run.Name = "Button_Run"
        Me.Button_Run.Size = New System.Drawing.Size(93, 34)
        Me.Button_Run.TabIndex = 6
        Me.Button_Run.Text = "绘图"
        Me.Button_Run.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "显示部件"
        '
        'ListView_Set
        '
        Me.ListView_Set.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListView_Set.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView_Set.FullRowSelect = True
        Me.ListView_Set.GridLines = True
        Me.ListView_Set.Location = New System.Drawing.Point(15, 33)
        Me.ListView_Set.Name = "ListView_Set"
        Me.ListView_Set.Size = New System.Drawing.Size(267, 402)
        Me.ListView_Set.TabIndex = 1
        Me.ListView_Set.UseCompatibleStateImageBehavior = False
        Me.ListView_Set.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "名称"
        Me.ColumnHeader2.Width = 120
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "类型"
        Me.ColumnHeader3.Width = 80
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.RadioButton_DispElement)
        Me.GroupBox1.Controls.Add(Me.RadioButton_DispNode)
        Me.GroupBox1.Controls.Add(Me.ComboBox_DispVar)
        Me.GroupBox1.Controls.Add(Me.CheckBox_DispGrid)
        Me.GroupBox1.Location = New System.Drawing.Point(288, 22)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(451, 413)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "绘图设置"
        '
        'RadioButton_DispElement
        '
        Me.RadioButton_DispElement.AutoSize = True
        Me.RadioButton_DispElement.Location = New System.Drawing.Point(14, 60)
        Me.RadioButton_DispElement.Name = "RadioButton_DispElement"
        Me.RadioButton_DispElement.Size = New System.Drawing.Size(123, 24)
        Me.RadioButton_DispElement.TabIndex = 6
        Me.RadioButton_DispElement.Text = "显示单元变量"
        Me.RadioButton_DispElement.UseVisualStyleBackColor = True
        '
        'RadioButton_DispNode
        '
        Me.RadioButton_DispNode.AutoSize = True
        Me.RadioButton_DispNode.Checked = True
        Me.RadioButton_DispNode.Location = New System.Drawing.Point(14, 28)
        Me.RadioButton_DispNode.Name = "RadioButton_DispNode"
        Me.RadioButton_DispNode.Size = New System.Drawing.Size(123, 24)
        Me.RadioButton_DispNode.TabIndex = 5
        Me.RadioButton_DispNode.TabStop = True
        Me.RadioButton_DispNode.Text = "显示节点变量"
        Me.RadioButton_DispNode.UseVisualStyleBackColor = True
        '
        'ComboBox_DispVar
        '
        Me.ComboBox_DispVar.FormattingEnabled = True
        Me.ComboBox_DispVar.Location = New System.Drawing.Point(145, 28)
        Me.ComboBox_DispVar.Name = "ComboBox_DispVar"
        Me.ComboBox_DispVar.Size = New System.Drawing.Size(163, 28)
        Me.ComboBox_DispVar.TabIndex = 4
        '
        'CheckBox_DispGrid
        '
        Me.CheckBox_DispGrid.AutoSize = True
        Me.CheckBox_DispGrid.Location = New System.Drawing.Point(14, 94)
        Me.CheckBox_DispGrid.Name = "CheckBox_DispGrid"
        Me.CheckBox_DispGrid.Size = New System.Drawing.Size(108, 24)
        Me.CheckBox_DispGrid.TabIndex = 0
        Me.CheckBox_DispGrid.Text = "显示网格线"
        Me.CheckBox_DispGrid.UseVisualStyleBackColor = True
        '
        'TabPage_Export
        '
        Me.TabPage_Export.Controls.Add(Me.GroupBox3)
        Me.TabPage_Export.Controls.Add(Me.GroupBox2)
        Me.TabPage_Export.Controls.Add(Me.Button_Export)
        Me.TabPage_Export.Location = New System.Drawing.Point(4, 28)
        Me.TabPage_Export.Name = "TabPage_Export"
        Me.TabPage_Export.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Export.Size = New System.Drawing.Size(747, 556)
        Me.TabPage_Export.TabIndex = 1
        Me.TabPage_Export.Text = "导出"
        Me.TabPage_Export.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Button_VarRemove)
        Me.GroupBox3.Controls.Add(Me.Button_VarAdd)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.ListBox_VarExport)
        Me.GroupBox3.Controls.Add(Me.ListBox_VarAll)
        Me.GroupBox3.Location = New System.Drawing.Point(377, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(360, 502)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "导出变量"
        '
        'Button_VarRemove
        '
        Me.Button_VarRemove.Location = New System.Drawing.Point(157, 226)
        Me.Button_VarRemove.Name = "Button_VarRemove"
        Me.Button_VarRemove.Size = New System.Drawing.Size(50, 28)
        Me.Button_VarRemove.TabIndex = 11
        Me.Button_VarRemove.Text = "←"
        Me.Button_VarRemove.UseVisualStyleBackColor = True
        '
        'Button_VarAdd
        '
        Me.Button_VarAdd.Location = New System.Drawing.Point(157, 176)
        Me.Button_VarAdd.Name = "Button_VarAdd"
        Me.Button_VarAdd.Size = New System.Drawing.Size(50, 28)
        Me.Button_VarAdd.TabIndex = 10
        Me.Button_VarAdd.Text = "→"
        Me.Button_VarAdd.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(202, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "导出变量"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 20)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "所有变量"
        '
        'ListBox_VarExport
        '
        Me.ListBox_VarExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ListBox_VarExport.FormattingEnabled = True
        Me.ListBox_VarExport.ItemHeight = 20
        Me.ListBox_VarExport.Location = New System.Drawing.Point(208, 47)
        Me.ListBox_VarExport.Name = "ListBox_VarExport"
        Me.ListBox_VarExport.Size = New System.Drawing.Size(143, 424)
        Me.ListBox_VarExport.TabIndex = 1
        '
        'ListBox_VarAll
        '
        Me.ListBox_VarAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ListBox_VarAll.FormattingEnabled = True
        Me.ListBox_VarAll.ItemHeight = 20
        Me.ListBox_VarAll.Location = New System.Drawing.Point(11, 47)
        Me.ListBox_VarAll.Name = "ListBox_VarAll"
        Me.ListBox_VarAll.Size = New System.Drawing.Size(143, 424)
        Me.ListBox_VarAll.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Button_SetPartRemove)
        Me.GroupBox2.Controls.Add(Me.Button_SetPartAdd)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.ListBox_SetPartExport)
        Me.GroupBox2.Controls.Add(Me.ListBox_SetPartAll)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(360, 502)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "导出集合"
        '
        'Button_SetPartRemove
        '
        Me.Button_SetPartRemove.Location = New System.Drawing.Point(157, 226)
        Me.Button_SetPartRemove.Name = "Button_SetPartRemove"
        Me.Button_SetPartRemove.Size = New System.Drawing.Size(50, 28)
        Me.Button_SetPartRemove.TabIndex = 11
        Me.Button_SetPartRemove.Text = "←"
        Me.Button_SetPartRemove.UseVisualStyleBackColor = True
        '
        'Button_SetPartAdd
        '
        Me.Button_SetPartAdd.Location = New System.Drawing.Point(157, 176)
        Me.Button_SetPartAdd.Name = "Button_SetPartAdd"
        Me.Button_SetPartAdd.Size = New System.Drawing.Size(50, 28)
        Me.Button_SetPartAdd.TabIndex = 10
        Me.Button_SetPartAdd.Text = "→"
        Me.Button_SetPartAdd.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(202, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "导出集合"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "所有集合"
        '
        'ListBox_SetPartExport
        '
        Me.ListBox_SetPartExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ListBox_SetPartExport.FormattingEnabled = True
        Me.ListBox_SetPartExport.ItemHeight = 20
        Me.ListBox_SetPartExport.Location = New System.Drawing.Point(208, 47)
        Me.ListBox_SetPartExport.Name = "ListBox_SetPartExport"
        Me.ListBox_SetPartExport.Size = New System.Drawing.Size(143, 424)
        Me.ListBox_SetPartExport.TabIndex = 1
        '
        'ListBox_SetPartAll
        '
        Me.ListBox_SetPartAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ListBox_SetPartAll.FormattingEnabled = True
        Me.ListBox_SetPartAll.ItemHeight = 20
        Me.ListBox_SetPartAll.Location = New System.Drawing.Point(11, 47)
        Me.ListBox_SetPartAll.Name = "ListBox_SetPartAll"
        Me.ListBox_SetPartAll.Size = New System.Drawing.Size(143, 424)
        Me.ListBox_SetPartAll.TabIndex = 0
        '
        'Button_Export
        '
        Me.Button_Export.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Export.Location = New System.Drawing.Point(646, 514)
        Me.Button_Export.Name = "Button_Export"
        Me.Button_Export.Size = New System.Drawing.Size(93, 34)
        Me.Button_Export.TabIndex = 9
        Me.Button_Export.Text = "导出"
        Me.Button_Export.UseVisualStyleBackColor = True
        '
        'TabPage_Set
        '
        Me.TabPage_Set.Controls.Add(Me.Label11)
        Me.TabPage_Set.Controls.Add(Me.Label10)
        Me.TabPage_Set.Controls.Add(Me.Label9)
        Me.TabPage_Set.Controls.Add(Me.TextBox_SetDefine)
        Me.TabPage_Set.Controls.Add(Me.TextBox_SetName)
        Me.TabPage_Set.Controls.Add(Me.Label8)
        Me.TabPage_Set.Controls.Add(Me.Label7)
        Me.TabPage_Set.Controls.Add(Me.Button_SetPart)
        Me.TabPage_Set.Controls.Add(Me.Label6)
        Me.TabPage_Set.Controls.Add(Me.RadioButton_SetDefine)
        Me.TabPage_Set.Controls.Add(Me.RadioButton_SetImport)
        Me.TabPage_Set.Controls.Add(Me.ListView_SetPart)
        Me.TabPage_Set.Location = New System.Drawing.Point(4, 28)
        Me.TabPage_Set.Name = "TabPage_Set"
        Me.TabPage_Set.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Set.Size = New System.Drawing.Size(747, 556)
        Me.TabPage_Set.TabIndex = 2
        Me.TabPage_Set.Text = "集合"
        Me.TabPage_Set.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(216, 221)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(370, 20)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "3、本操作在所选定的集合中生成满足条件的新集合"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(216, 196)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(468, 20)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "2、除了支持常规的表达式计算，还支持 And、Or等条件判断语句"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(216, 168)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(333, 20)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "1、x,y,z表示3个方向坐标,其它以变量名称命名"
        '
        'TextBox_SetDefine
        '
        Me.TextBox_SetDefine.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_SetDefine.Location = New System.Drawing.Point(220, 254)
        Me.TextBox_SetDefine.Name = "TextBox_SetDefine"
        Me.TextBox_SetDefine.Size = New System.Drawing.Size(512, 26)
        Me.TextBox_SetDefine.TabIndex = 17
        '
        'TextBox_SetName
        '
        Me.TextBox_SetName.Location = New System.Drawing.Point(282, 11)
        Me.TextBox_SetName.Name = "TextBox_SetName"
        Me.TextBox_SetName.Size = New System.Drawing.Size(202, 26)
        Me.TextBox_SetName.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(198, 14)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 20)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "集合名称:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(218, 76)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(237, 20)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "提示:文件里存储需要集合的索引"
        '
        'Button_SetPart
        '
        Me.Button_SetPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_SetPart.Location = New System.Drawing.Point(639, 514)
        Me.Button_SetPart.Name = "Button_SetPart"
        Me.Button_SetPart.Size = New System.Drawing.Size(93, 34)
        Me.Button_SetPart.TabIndex = 13
        Me.Button_SetPart.Text = "导出"
        Me.Button_SetPart.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(216, 143)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 20)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "提示:"
        '
        'RadioButton_SetDefine
        '
        Me.RadioButton_SetDefine.AutoSize = True
        Me.RadioButton_SetDefine.Location = New System.Drawing.Point(202, 119)
        Me.RadioButton_SetDefine.Name = "RadioButton_SetDefine"
        Me.RadioButton_SetDefine.Size = New System.Drawing.Size(91, 24)
        Me.RadioButton_SetDefine.TabIndex = 4
        Me.RadioButton_SetDefine.Text = "条件定义"
        Me.RadioButton_SetDefine.UseVisualStyleBackColor = True
        '
        'RadioButton_SetImport
        '
        Me.RadioButton_SetImport.AutoSize = True
        Me.RadioButton_SetImport.Checked = True
        Me.RadioButton_SetImport.Location = New System.Drawing.Point(202, 50)
        Me.RadioButton_SetImport.Name = "RadioButton_SetImport"
        Me.RadioButton_SetImport.Size = New System.Drawing.Size(91, 24)
        Me.RadioButton_SetImport.TabIndex = 3
        Me.RadioButton_SetImport.TabStop = True
        Me.RadioButton_SetImport.Text = "文件导入"
        Me.RadioButton_SetImport.UseVisualStyleBackColor = True
        '
        'ListView_SetPart
        '
        Me.ListView_SetPart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListView_SetPart.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5})
        Me.ListView_SetPart.FullRowSelect = True
        Me.ListView_SetPart.GridLines = True
        Me.ListView_SetPart.Location = New System.Drawing.Point(6, 6)
        Me.ListView_SetPart.Name = "ListView_SetPart"
        Me.ListView_SetPart.Size = New System.Drawing.Size(190, 542)
        Me.ListView_SetPart.TabIndex = 2
        Me.ListView_SetPart.UseCompatibleStateImageBehavior = False
        Me.ListView_SetPart.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "ID"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "名称"
        Me.ColumnHeader5.Width = 120
        '
        'TabPage_Apply
        '
        Me.TabPage_Apply.Controls.Add(Me.Label15)
        Me.TabPage_Apply.Controls.Add(Me.Label13)
        Me.TabPage_Apply.Controls.Add(Me.Label14)
        Me.TabPage_Apply.Controls.Add(Me.Button_Apply)
        Me.TabPage_Apply.Controls.Add(Me.RichTextBox_Applay_Code)
        Me.TabPage_Apply.Controls.Add(Me.Label12)
        Me.TabPage_Apply.Controls.Add(Me.ListBox_Apply)
        Me.TabPage_Apply.Location = New System.Drawing.Point(4, 28)
        Me.TabPage_Apply.Name = "TabPage_Apply"
        Me.TabPage_Apply.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Apply.Size = New System.Drawing.Size(747, 556)
        Me.TabPage_Apply.TabIndex = 3
        Me.TabPage_Apply.Text = "操作"
        Me.TabPage_Apply.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(186, 92)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(513, 20)
        Me.Label15.TabIndex = 22
        Me.Label15.Text = "3、v(0)表示x坐标,v(1)表示y坐标,v(2)表示z坐标,v(3)表示下面第1个变量..."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(186, 64)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(442, 20)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "2、提供操作函数Fun(v)对集合每个对象进行操作,v为变量数组"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(186, 36)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(203, 20)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "1、本窗口支持VB.NET代码"
        '
        'Button_Apply
        '
        Me.Button_Apply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Apply.Location = New System.Drawing.Point(646, 511)
        Me.Button_Apply.Name = "Button_Apply"
        Me.Button_Apply.Size = New System.Drawing.Size(93, 34)
        Me.Button_Apply.TabIndex = 19
        Me.Button_Apply.Text = "操作"
        Me.Button_Apply.UseVisualStyleBackColor = True
        '
        'RichTextBox_Applay_Code
        '
        Me.RichTextBox_Applay_Code.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Applay_Code.Location = New System.Drawing.Point(186, 114)
        Me.RichTextBox_Applay_Code.Name = "RichTextBox_Applay_Code"
        Me.RichTextBox_Applay_Code.Size = New System.Drawing.Size(553, 391)
        Me.RichTextBox_Applay_Code.TabIndex = 18
        Me.RichTextBox_Applay_Code.Text = "Private Sub Fun(ByRef v() As Double)" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "End Sub"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(11, 13)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(77, 20)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "集合名称:"
        '
        'ListBox_Apply
        '
        Me.ListBox_Apply.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox_Apply.FormattingEnabled = True
        Me.ListBox_Apply.ItemHeight = 20
        Me.ListBox_Apply.Location = New System.Drawing.Point(15, 40)
        Me.ListBox_Apply.Name = "ListBox_Apply"
        Me.ListBox_Apply.Size = New System.Drawing.Size(165, 484)
        Me.ListBox_Apply.TabIndex = 2
        '
        'TabPage_Max
        '
        Me.TabPage_Max.Controls.Add(Me.Button_MaxMin)
        Me.TabPage_Max.Controls.Add(Me.RichTextBox_Max)
        Me.TabPage_Max.Controls.Add(Me.RadioButton_Min)
        Me.TabPage_Max.Controls.Add(Me.RadioButton_Max)
        Me.TabPage_Max.Controls.Add(Me.ComboBox_Max_Var)
        Me.TabPage_Max.Controls.Add(Me.Label17)
        Me.TabPage_Max.Controls.Add(Me.Label16)
        Me.TabPage_Max.Controls.Add(Me.ListBox_Max_Set)
        Me.TabPage_Max.Location = New System.Drawing.Point(4, 28)
        Me.TabPage_Max.Name = "TabPage_Max"
        Me.TabPage_Max.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Max.Size = New System.Drawing.Size(747, 556)
        Me.TabPage_Max.TabIndex = 4
        Me.TabPage_Max.Text = "极值"
        Me.TabPage_Max.UseVisualStyleBackColor = True
        '
        'Button_MaxMin
        '
        Me.Button_MaxMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_MaxMin.Location = New System.Drawing.Point(646, 514)
        Me.Button_MaxMin.Name = "Button_MaxMin"
        Me.Button_MaxMin.Size = New System.Drawing.Size(93, 34)
        Me.Button_MaxMin.TabIndex = 10
        Me.Button_MaxMin.Text = "查找"
        Me.Button_MaxMin.UseVisualStyleBackColor = True
        '
        'RichTextBox_Max
        '
        Me.RichTextBox_Max.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Max.Location = New System.Drawing.Point(238, 117)
        Me.RichTextBox_Max.Name = "RichTextBox_Max"
        Me.RichTextBox_Max.Size = New System.Drawing.Size(501, 384)
        Me.RichTextBox_Max.TabIndex = 9
        Me.RichTextBox_Max.Text = ""
        '
        'RadioButton_Min
        '
        Me.RadioButton_Min.AutoSize = True
        Me.RadioButton_Min.Location = New System.Drawing.Point(344, 76)
        Me.RadioButton_Min.Name = "RadioButton_Min"
        Me.RadioButton_Min.Size = New System.Drawing.Size(75, 24)
        Me.RadioButton_Min.TabIndex = 8
        Me.RadioButton_Min.Text = "最小值"
        Me.RadioButton_Min.UseVisualStyleBackColor = True
        '
        'RadioButton_Max
        '
        Me.RadioButton_Max.AutoSize = True
        Me.RadioButton_Max.Checked = True
        Me.RadioButton_Max.Location = New System.Drawing.Point(238, 76)
        Me.RadioButton_Max.Name = "RadioButton_Max"
        Me.RadioButton_Max.Size = New System.Drawing.Size(75, 24)
        Me.RadioButton_Max.TabIndex = 7
        Me.RadioButton_Max.TabStop = True
        Me.RadioButton_Max.Text = "最大值"
        Me.RadioButton_Max.UseVisualStyleBackColor = True
        '
        'ComboBox_Max_Var
        '
        Me.ComboBox_Max_Var.FormattingEnabled = True
        Me.ComboBox_Max_Var.Location = New System.Drawing.Point(238, 31)
        Me.ComboBox_Max_Var.Name = "ComboBox_Max_Var"
        Me.ComboBox_Max_Var.Size = New System.Drawing.Size(167, 28)
        Me.ComboBox_Max_Var.TabIndex = 6
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(234, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(73, 20)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "极值变量"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(13, 9)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(73, 20)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "所有集合"
        '
        'ListBox_Max_Set
        '
        Me.ListBox_Max_Set.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox_Max_Set.FormattingEnabled = True
        Me.ListBox_Max_Set.ItemHeight = 20
        Me.ListBox_Max_Set.Location = New System.Drawing.Point(17, 31)
        Me.ListBox_Max_Set.Name = "ListBox_Max_Set"
        Me.ListBox_Max_Set.Size = New System.Drawing.Size(184, 504)
        Me.ListBox_Max_Set.TabIndex = 3
        '
        'TabPage_Slice
        '
        Me.TabPage_Slice.Controls.Add(Me.TextBox_SliceName)
        Me.TabPage_Slice.Controls.Add(Me.Label28)
        Me.TabPage_Slice.Controls.Add(Me.Button_Slice)
        Me.TabPage_Slice.Controls.Add(Me.TextBox_Slice_z3)
        Me.TabPage_Slice.Controls.Add(Me.Label25)
        Me.TabPage_Slice.Controls.Add(Me.TextBox_Slice_y3)
        Me.TabPage_Slice.Controls.Add(Me.Label26)
        Me.TabPage_Slice.Controls.Add(Me.TextBox_Slice_x3)
        Me.TabPage_Slice.Controls.Add(Me.Label27)
        Me.TabPage_Slice.Controls.Add(Me.TextBox_Slice_z2)
        Me.TabPage_Slice.Controls.Add(Me.Label20)
        Me.TabPage_Slice.Controls.Add(Me.TextBox_Slice_y2)
        Me.TabPage_Slice.Controls.Add(Me.Label21)
        Me.TabPage_Slice.Controls.Add(Me.TextBox_Slice_x2)
        Me.TabPage_Slice.Controls.Add(Me.Label24)
        Me.TabPage_Slice.Controls.Add(Me.TextBox_Slice_z1)
        Me.TabPage_Slice.Controls.Add(Me.Label23)
        Me.TabPage_Slice.Controls.Add(Me.TextBox_Slice_y1)
        Me.TabPage_Slice.Controls.Add(Me.Label22)
        Me.TabPage_Slice.Controls.Add(Me.TextBox_Slice_x1)
        Me.TabPage_Slice.Controls.Add(Me.Label19)
        Me.TabPage_Slice.Controls.Add(Me.Label18)
        Me.TabPage_Slice.Controls.Add(Me.ListBox_Slice)
        Me.TabPage_Slice.Location = New System.Drawing.Point(4, 28)
        Me.TabPage_Slice.Name = "TabPage_Slice"
        Me.TabPage_Slice.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Slice.Size = New System.Drawing.Size(747, 556)
        Me.TabPage_Slice.TabIndex = 5
        Me.TabPage_Slice.Text = "切片"
        Me.TabPage_Slice.UseVisualStyleBackColor = True
        '
        'TextBox_SliceName
        '
        Me.TextBox_SliceName.Location = New System.Drawing.Point(283, 177)
        Me.TextBox_SliceName.Name = "TextBox_SliceName"
        Me.TextBox_SliceName.Size = New System.Drawing.Size(147, 26)
        Me.TextBox_SliceName.TabIndex = 29
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(220, 180)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(57, 20)
        Me.Label28.TabIndex = 28
        Me.Label28.Text = "名称："
        '
        'Button_Slice
        '
        Me.Button_Slice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Slice.Location = New System.Drawing.Point(631, 514)
        Me.Button_Slice.Name = "Button_Slice"
        Me.Button_Slice.Size = New System.Drawing.Size(93, 34)
        Me.Button_Slice.TabIndex = 27
        Me.Button_Slice.Text = "执行"
        Me.Button_Slice.UseVisualStyleBackColor = True
        '
        'TextBox_Slice_z3
        '
        Me.TextBox_Slice_z3.Location = New System.Drawing.Point(604, 126)
        Me.TextBox_Slice_z3.Name = "TextBox_Slice_z3"
        Me.TextBox_Slice_z3.Size = New System.Drawing.Size(120, 26)
        Me.TextBox_Slice_z3.TabIndex = 26
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(580, 131)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(26, 20)
        Me.Label25.TabIndex = 25
        Me.Label25.Text = "z3"
        '
        'TextBox_Slice_y3
        '
        Me.TextBox_Slice_y3.Location = New System.Drawing.Point(428, 126)
        Me.TextBox_Slice_y3.Name = "TextBox_Slice_y3"
        Me.TextBox_Slice_y3.Size = New System.Drawing.Size(120, 26)
        Me.TextBox_Slice_y3.TabIndex = 24
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(402, 131)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(25, 20)
        Me.Label26.TabIndex = 23
        Me.Label26.Text = "y3"
        '
        'TextBox_Slice_x3
        '
        Me.TextBox_Slice_x3.Location = New System.Drawing.Point(247, 125)
        Me.TextBox_Slice_x3.Name = "TextBox_Slice_x3"
        Me.TextBox_Slice_x3.Size = New System.Drawing.Size(120, 26)
        Me.TextBox_Slice_x3.TabIndex = 22
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(220, 130)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(25, 20)
        Me.Label27.TabIndex = 21
        Me.Label27.Text = "x3"
        '
        'TextBox_Slice_z2
        '
        Me.TextBox_Slice_z2.Location = New System.Drawing.Point(604, 79)
        Me.TextBox_Slice_z2.Name = "TextBox_Slice_z2"
        Me.TextBox_Slice_z2.Size = New System.Drawing.Size(120, 26)
        Me.TextBox_Slice_z2.TabIndex = 20
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(580, 84)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(26, 20)
        Me.Label20.TabIndex = 19
        Me.Label20.Text = "z2"
        '
        'TextBox_Slice_y2
        '
        Me.TextBox_Slice_y2.Location = New System.Drawing.Point(428, 79)
        Me.TextBox_Slice_y2.Name = "TextBox_Slice_y2"
        Me.TextBox_Slice_y2.Size = New System.Drawing.Size(120, 26)
        Me.TextBox_Slice_y2.TabIndex = 18
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(402, 84)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(25, 20)
        Me.Label21.TabIndex = 17
        Me.Label21.Text = "y2"
        '
        'TextBox_Slice_x2
        '
        Me.TextBox_Slice_x2.Location = New System.Drawing.Point(247, 78)
        Me.TextBox_Slice_x2.Name = "TextBox_Slice_x2"
        Me.TextBox_Slice_x2.Size = New System.Drawing.Size(120, 26)
        Me.TextBox_Slice_x2.TabIndex = 16
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(220, 83)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(25, 20)
        Me.Label24.TabIndex = 15
        Me.Label24.Text = "x2"
        '
        'TextBox_Slice_z1
        '
        Me.TextBox_Slice_z1.Location = New System.Drawing.Point(604, 34)
        Me.TextBox_Slice_z1.Name = "TextBox_Slice_z1"
        Me.TextBox_Slice_z1.Size = New System.Drawing.Size(120, 26)
        Me.TextBox_Slice_z1.TabIndex = 14
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(580, 39)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(26, 20)
        Me.Label23.TabIndex = 13
        Me.Label23.Text = "z1"
        '
        'TextBox_Slice_y1
        '
        Me.TextBox_Slice_y1.Location = New System.Drawing.Point(428, 34)
        Me.TextBox_Slice_y1.Name = "TextBox_Slice_y1"
        Me.TextBox_Slice_y1.Size = New System.Drawing.Size(120, 26)
        Me.TextBox_Slice_y1.TabIndex = 12
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(402, 39)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(25, 20)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "y1"
        '
        'TextBox_Slice_x1
        '
        Me.TextBox_Slice_x1.Location = New System.Drawing.Point(247, 33)
        Me.TextBox_Slice_x1.Name = "TextBox_Slice_x1"
        Me.TextBox_Slice_x1.Size = New System.Drawing.Size(120, 26)
        Me.TextBox_Slice_x1.TabIndex = 10
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(220, 38)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(25, 20)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "x1"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(13, 10)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(73, 20)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = "所有集合"
        '
        'ListBox_Slice
        '
        Me.ListBox_Slice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox_Slice.FormattingEnabled = True
        Me.ListBox_Slice.ItemHeight = 20
        Me.ListBox_Slice.Location = New System.Drawing.Point(17, 32)
        Me.ListBox_Slice.Name = "ListBox_Slice"
        Me.ListBox_Slice.Size = New System.Drawing.Size(184, 504)
        Me.ListBox_Slice.TabIndex = 5
        '
        'FormMesh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1012, 588)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormMesh"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mesh处理"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TabControl_Main.ResumeLayout(False)
        Me.TabPage_Disp.ResumeLayout(False)
        Me.TabPage_Disp.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage_Export.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage_Set.ResumeLayout(False)
        Me.TabPage_Set.PerformLayout()
        Me.TabPage_Apply.ResumeLayout(False)
        Me.TabPage_Apply.PerformLayout()
        Me.TabPage_Max.ResumeLayout(False)
        Me.TabPage_Max.PerformLayout()
        Me.TabPage_Slice.ResumeLayout(False)
        Me.TabPage_Slice.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
