Partial Class DrawCurve
    Inherits System.Windows.Forms.UserControl

    'Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ContextMenuStripM = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.曲线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator()
        Me.颜色ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.线宽ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.标签ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.背景ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.透明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.线长ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.线型ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.直线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.点线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.段线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.长段线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.线宽ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.背景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.坐标轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘图区ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全置透明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全置一致ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.标题ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.文本ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.新建ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.撤销ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.线宽ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.黑白ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.光亮ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全白ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全黑ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.横坐标轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.长间距ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.短间距ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.X轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.文本ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.格式ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.数值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.时分ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.月日ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.年月ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.时分秒ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.日时分ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.年月日ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.年月日时分ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.起始位置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.坐标间隔ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Y轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.文本ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.起始位置ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.坐标间隔ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Y2轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.文本ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.起始位置ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.坐标间隔ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStrip窗口尺寸 = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出数据ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_Main = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStripM.SuspendLayout()
        CType(Me.P_Main, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStripM
        '
        Me.ContextMenuStripM.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStripM.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.曲线ToolStripMenuItem, Me.ToolStripMenuItem14, Me.标签ToolStripMenuItem, Me.ToolStripMenuItem3, Me.背景ToolStripMenuItem, Me.标题ToolStripMenuItem, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem11, Me.ToolStripMenuItem10, Me.横坐标轴ToolStripMenuItem, Me.ToolStripMenuItem13, Me.ToolStripMenuItem12, Me.ToolStripMenuItem1, Me.ToolStrip窗口尺寸, Me.保存ToolStripMenuItem, Me.导出数据ToolStripMenuItem})
        Me.ContextMenuStripM.Name = "ContextMenuStripM"
        Me.ContextMenuStripM.Size = New System.Drawing.Size(181, 416)
        '
        '曲线ToolStripMenuItem
        '
        Me.曲线ToolStripMenuItem.Name = "曲线ToolStripMenuItem"
        Me.曲线ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.曲线ToolStripMenuItem.Text = "曲线"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem2, Me.ToolStripMenuItem17, Me.颜色ToolStripMenuItem6, Me.线宽ToolStripMenuItem2})
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem14.Text = "刻值"
        '
        '开启ToolStripMenuItem2
        '
        Me.开启ToolStripMenuItem2.Name = "开启ToolStripMenuItem2"
        Me.开启ToolStripMenuItem2.Size = New System.Drawing.Size(180, 24)
        Me.开启ToolStripMenuItem2.Text = "开启"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(177, 6)
        '
        '颜色ToolStripMenuItem6
        '
        Me.颜色ToolStripMenuItem6.Name = "颜色ToolStripMenuItem6"
        Me.颜色ToolStripMenuItem6.Size = New System.Drawing.Size(180, 24)
        Me.颜色ToolStripMenuItem6.Text = "颜色"
        '
        '线宽ToolStripMenuItem2
        '
        Me.线宽ToolStripMenuItem2.Name = "线宽ToolStripMenuItem2"
        Me.线宽ToolStripMenuItem2.Size = New System.Drawing.Size(180, 24)
        Me.线宽ToolStripMenuItem2.Text = "线宽"
        '
        '标签ToolStripMenuItem
        '
        Me.标签ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.显示ToolStripMenuItem, Me.背景ToolStripMenuItem1, Me.线长ToolStripMenuItem, Me.字体ToolStripMenuItem, Me.颜色ToolStripMenuItem})
        Me.标签ToolStripMenuItem.Name = "标签ToolStripMenuItem"
        Me.标签ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.标签ToolStripMenuItem.Text = "标签"
        '
        '显示ToolStripMenuItem
        '
        Me.显示ToolStripMenuItem.Name = "显示ToolStripMenuItem"
        Me.显示ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.显示ToolStripMenuItem.Text = "显示"
        '
        '背景ToolStripMenuItem1
        '
        Me.背景ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.设置ToolStripMenuItem, Me.透明ToolStripMenuItem})
        Me.背景ToolStripMenuItem1.Name = "背景ToolStripMenuItem1"
        Me.背景ToolStripMenuItem1.Size = New System.Drawing.Size(180, 24)
        Me.背景ToolStripMenuItem1.Text = "背景"
        '
        '设置ToolStripMenuItem
        '
        Me.设置ToolStripMenuItem.Name = "设置ToolStripMenuItem"
        Me.设置ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.设置ToolStripMenuItem.Text = "设置"
        '
        '透明ToolStripMenuItem
        '
        Me.透明ToolStripMenuItem.Name = "透明ToolStripMenuItem"
        Me.透明ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.透明ToolStripMenuItem.Text = "透明"
        '
        '线长ToolStripMenuItem
        '
        Me.线长ToolStripMenuItem.Name = "线长ToolStripMenuItem"
        Me.线长ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.线长ToolStripMenuItem.Text = "线长"
        '
        '字体ToolStripMenuItem
        '
        Me.字体ToolStripMenuItem.Name = "字体ToolStripMenuItem"
        Me.字体ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.字体ToolStripMenuItem.Text = "字体"
        '
        '颜色ToolStripMenuItem
        '
        Me.颜色ToolStripMenuItem.Name = "颜色ToolStripMenuItem"
        Me.颜色ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.颜色ToolStripMenuItem.Text = "颜色"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏ToolStripMenuItem, Me.颜色ToolStripMenuItem4, Me.线型ToolStripMenuItem, Me.线宽ToolStripMenuItem})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem3.Text = "网格"
        '
        '隐藏ToolStripMenuItem
        '
        Me.隐藏ToolStripMenuItem.Name = "隐藏ToolStripMenuItem"
        Me.隐藏ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.隐藏ToolStripMenuItem.Text = "隐藏"
        '
        '颜色ToolStripMenuItem4
        '
        Me.颜色ToolStripMenuItem4.Name = "颜色ToolStripMenuItem4"
        Me.颜色ToolStripMenuItem4.Size = New System.Drawing.Size(108, 24)
        Me.颜色ToolStripMenuItem4.Text = "颜色"
        '
        '线型ToolStripMenuItem
        '
        Me.线型ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.直线ToolStripMenuItem, Me.点线ToolStripMenuItem, Me.ToolStripMenuItem4, Me.段线ToolStripMenuItem, Me.长段线ToolStripMenuItem})
        Me.线型ToolStripMenuItem.Name = "线型ToolStripMenuItem"
        Me.线型ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.线型ToolStripMenuItem.Text = "线型"
        '
        '直线ToolStripMenuItem
        '
        Me.直线ToolStripMenuItem.Name = "直线ToolStripMenuItem"
        Me.直线ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.直线ToolStripMenuItem.Text = "实线"
        '
        '点线ToolStripMenuItem
        '
        Me.点线ToolStripMenuItem.Name = "点线ToolStripMenuItem"
        Me.点线ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.点线ToolStripMenuItem.Text = "点线"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Enabled = False
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(123, 24)
        Me.ToolStripMenuItem4.Text = "短线段"
        '
        '段线ToolStripMenuItem
        '
        Me.段线ToolStripMenuItem.Name = "段线ToolStripMenuItem"
        Me.段线ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.段线ToolStripMenuItem.Text = "长段线"
        '
        '长段线ToolStripMenuItem
        '
        Me.长段线ToolStripMenuItem.Name = "长段线ToolStripMenuItem"
        Me.长段线ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.长段线ToolStripMenuItem.Text = "线段点"
        '
        '线宽ToolStripMenuItem
        '
        Me.线宽ToolStripMenuItem.Name = "线宽ToolStripMenuItem"
        Me.线宽ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.线宽ToolStripMenuItem.Text = "线宽"
        '
        '背景ToolStripMenuItem
        '
        Me.背景ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.坐标轴ToolStripMenuItem, Me.绘图区ToolStripMenuItem, Me.全置透明ToolStripMenuItem, Me.全置一致ToolStripMenuItem})
        Me.背景ToolStripMenuItem.Name = "背景ToolStripMenuItem"
        Me.背景ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.背景ToolStripMenuItem.Text = "背景"
        '
        '坐标轴ToolStripMenuItem
        '
        Me.坐标轴ToolStripMenuItem.Name = "坐标轴ToolStripMenuItem"
        Me.坐标轴ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.坐标轴ToolStripMenuItem.Text = "坐标轴"
        '
        '绘图区ToolStripMenuItem
        '
        Me.绘图区ToolStripMenuItem.Name = "绘图区ToolStripMenuItem"
        Me.绘图区ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.绘图区ToolStripMenuItem.Text = "绘图区"
        '
        '全置透明ToolStripMenuItem
        '
        Me.全置透明ToolStripMenuItem.Name = "全置透明ToolStripMenuItem"
        Me.全置透明ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.全置透明ToolStripMenuItem.Text = "全置透明"
        '
        '全置一致ToolStripMenuItem
        '
        Me.全置一致ToolStripMenuItem.Name = "全置一致ToolStripMenuItem"
        Me.全置一致ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.全置一致ToolStripMenuItem.Text = "全置一致"
        '
        '标题ToolStripMenuItem
        '
        Me.标题ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem5, Me.文本ToolStripMenuItem, Me.颜色ToolStripMenuItem1, Me.字体ToolStripMenuItem1})
        Me.标题ToolStripMenuItem.Name = "标题ToolStripMenuItem"
        Me.标题ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.标题ToolStripMenuItem.Text = "标题"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem5.Text = "隐藏"
        '
        '文本ToolStripMenuItem
        '
        Me.文本ToolStripMenuItem.Name = "文本ToolStripMenuItem"
        Me.文本ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.文本ToolStripMenuItem.Text = "文本"
        '
        '颜色ToolStripMenuItem1
        '
        Me.颜色ToolStripMenuItem1.Name = "颜色ToolStripMenuItem1"
        Me.颜色ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.颜色ToolStripMenuItem1.Text = "颜色"
        '
        '字体ToolStripMenuItem1
        '
        Me.字体ToolStripMenuItem1.Name = "字体ToolStripMenuItem1"
        Me.字体ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.字体ToolStripMenuItem1.Text = "字体"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏ToolStripMenuItem1})
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem6.Text = "边框"
        '
        '隐藏ToolStripMenuItem1
        '
        Me.隐藏ToolStripMenuItem1.Name = "隐藏ToolStripMenuItem1"
        Me.隐藏ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.隐藏ToolStripMenuItem1.Text = "隐藏"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem, Me.新建ToolStripMenuItem, Me.ToolStripMenuItem8, Me.清空ToolStripMenuItem, Me.ToolStripMenuItem9})
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem7.Text = "选区"
        Me.ToolStripMenuItem7.ToolTipText = "创建一个区域,然后对这个区域数据进行处理。"
        '
        '开启ToolStripMenuItem
        '
        Me.开启ToolStripMenuItem.Name = "开启ToolStripMenuItem"
        Me.开启ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.开启ToolStripMenuItem.Text = "开启"
        '
        '新建ToolStripMenuItem
        '
        Me.新建ToolStripMenuItem.Name = "新建ToolStripMenuItem"
        Me.新建ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.新建ToolStripMenuItem.Text = "新建"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(177, 6)
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(177, 6)
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem1, Me.撤销ToolStripMenuItem, Me.清空ToolStripMenuItem1, Me.颜色ToolStripMenuItem5, Me.线宽ToolStripMenuItem1})
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem11.Text = "路径"
        Me.ToolStripMenuItem11.ToolTipText = "设置一条曲线数据可参考的路径"
        '
        '开启ToolStripMenuItem1
        '
        Me.开启ToolStripMenuItem1.Name = "开启ToolStripMenuItem1"
        Me.开启ToolStripMenuItem1.Size = New System.Drawing.Size(180, 24)
        Me.开启ToolStripMenuItem1.Text = "开启"
        '
        '撤销ToolStripMenuItem
        '
        Me.撤销ToolStripMenuItem.Name = "撤销ToolStripMenuItem"
        Me.撤销ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.撤销ToolStripMenuItem.Text = "撤销"
        '
        '清空ToolStripMenuItem1
        '
        Me.清空ToolStripMenuItem1.Name = "清空ToolStripMenuItem1"
        Me.清空ToolStripMenuItem1.Size = New System.Drawing.Size(180, 24)
        Me.清空ToolStripMenuItem1.Text = "清空"
        '
        '颜色ToolStripMenuItem5
        '
        Me.颜色ToolStripMenuItem5.Name = "颜色ToolStripMenuItem5"
        Me.颜色ToolStripMenuItem5.Size = New System.Drawing.Size(180, 24)
        Me.颜色ToolStripMenuItem5.Text = "颜色"
        '
        '线宽ToolStripMenuItem1
        '
        Me.线宽ToolStripMenuItem1.Name = "线宽ToolStripMenuItem1"
        Me.线宽ToolStripMenuItem1.Size = New System.Drawing.Size(180, 24)
        Me.线宽ToolStripMenuItem1.Text = "线宽"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.黑白ToolStripMenuItem, Me.光亮ToolStripMenuItem, Me.全白ToolStripMenuItem, Me.全黑ToolStripMenuItem})
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem10.Text = "风格"
        '
        '黑白ToolStripMenuItem
        '
        Me.黑白ToolStripMenuItem.Name = "黑白ToolStripMenuItem"
        Me.黑白ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.黑白ToolStripMenuItem.Text = "黑白"
        '
        '光亮ToolStripMenuItem
        '
        Me.光亮ToolStripMenuItem.Name = "光亮ToolStripMenuItem"
        Me.光亮ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.光亮ToolStripMenuItem.Text = "光亮"
        '
        '全白ToolStripMenuItem
        '
        Me.全白ToolStripMenuItem.Enabled = False
        Me.全白ToolStripMenuItem.Name = "全白ToolStripMenuItem"
        Me.全白ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.全白ToolStripMenuItem.Text = "全白"
        '
        '全黑ToolStripMenuItem
        '
        Me.全黑ToolStripMenuItem.Name = "全黑ToolStripMenuItem"
        Me.全黑ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.全黑ToolStripMenuItem.Text = "全黑"
        '
        '横坐标轴ToolStripMenuItem
        '
        Me.横坐标轴ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.字体ToolStripMenuItem2, Me.颜色ToolStripMenuItem2, Me.ToolStripMenuItem2, Me.刻度ToolStripMenuItem, Me.X轴ToolStripMenuItem, Me.Y轴ToolStripMenuItem, Me.Y2轴ToolStripMenuItem})
        Me.横坐标轴ToolStripMenuItem.Name = "横坐标轴ToolStripMenuItem"
        Me.横坐标轴ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.横坐标轴ToolStripMenuItem.Text = "坐标轴"
        '
        '字体ToolStripMenuItem2
        '
        Me.字体ToolStripMenuItem2.Name = "字体ToolStripMenuItem2"
        Me.字体ToolStripMenuItem2.Size = New System.Drawing.Size(111, 24)
        Me.字体ToolStripMenuItem2.Text = "字体"
        '
        '颜色ToolStripMenuItem2
        '
        Me.颜色ToolStripMenuItem2.Name = "颜色ToolStripMenuItem2"
        Me.颜色ToolStripMenuItem2.Size = New System.Drawing.Size(111, 24)
        Me.颜色ToolStripMenuItem2.Text = "颜色"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(111, 24)
        Me.ToolStripMenuItem2.Text = "线宽"
        '
        '刻度ToolStripMenuItem
        '
        Me.刻度ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.字体ToolStripMenuItem3, Me.颜色ToolStripMenuItem3, Me.长间距ToolStripMenuItem, Me.短间距ToolStripMenuItem})
        Me.刻度ToolStripMenuItem.Name = "刻度ToolStripMenuItem"
        Me.刻度ToolStripMenuItem.Size = New System.Drawing.Size(111, 24)
        Me.刻度ToolStripMenuItem.Text = "刻度"
        '
        '字体ToolStripMenuItem3
        '
        Me.字体ToolStripMenuItem3.Name = "字体ToolStripMenuItem3"
        Me.字体ToolStripMenuItem3.Size = New System.Drawing.Size(123, 24)
        Me.字体ToolStripMenuItem3.Text = "字体"
        '
        '颜色ToolStripMenuItem3
        '
        Me.颜色ToolStripMenuItem3.Name = "颜色ToolStripMenuItem3"
        Me.颜色ToolStripMenuItem3.Size = New System.Drawing.Size(123, 24)
        Me.颜色ToolStripMenuItem3.Text = "颜色"
        '
        '长间距ToolStripMenuItem
        '
        Me.长间距ToolStripMenuItem.Name = "长间距ToolStripMenuItem"
        Me.长间距ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.长间距ToolStripMenuItem.Text = "长间距"
        '
        '短间距ToolStripMenuItem
        '
        Me.短间距ToolStripMenuItem.Name = "短间距ToolStripMenuItem"
        Me.短间距ToolStripMenuItem.Size = New System.Drawing.Size(123, 24)
        Me.短间距ToolStripMenuItem.Text = "短间距"
        '
        'X轴ToolStripMenuItem
        '
        Me.X轴ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏ToolStripMenuItem2, Me.文本ToolStripMenuItem1, Me.格式ToolStripMenuItem, Me.起始位置ToolStripMenuItem, Me.坐标间隔ToolStripMenuItem})
        Me.X轴ToolStripMenuItem.Name = "X轴ToolStripMenuItem"
        Me.X轴ToolStripMenuItem.Size = New System.Drawing.Size(111, 24)
        Me.X轴ToolStripMenuItem.Text = "X轴"
        '
        '隐藏ToolStripMenuItem2
        '
        Me.隐藏ToolStripMenuItem2.Name = "隐藏ToolStripMenuItem2"
        Me.隐藏ToolStripMenuItem2.Size = New System.Drawing.Size(138, 24)
        Me.隐藏ToolStripMenuItem2.Text = "隐藏"
        '
        '文本ToolStripMenuItem1
        '
        Me.文本ToolStripMenuItem1.Name = "文本ToolStripMenuItem1"
        Me.文本ToolStripMenuItem1.Size = New System.Drawing.Size(138, 24)
        Me.文本ToolStripMenuItem1.Text = "文本"
        '
        '格式ToolStripMenuItem
        '
        Me.格式ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.数值ToolStripMenuItem, Me.时分ToolStripMenuItem, Me.月日ToolStripMenuItem, Me.年月ToolStripMenuItem, Me.时分秒ToolStripMenuItem, Me.日时分ToolStripMenuItem, Me.年月日ToolStripMenuItem, Me.年月日时分ToolStripMenuItem})
        Me.格式ToolStripMenuItem.Name = "格式ToolStripMenuItem"
        Me.格式ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.格式ToolStripMenuItem.Text = "格式"
        '
        '数值ToolStripMenuItem
        '
        Me.数值ToolStripMenuItem.Enabled = False
        Me.数值ToolStripMenuItem.Name = "数值ToolStripMenuItem"
        Me.数值ToolStripMenuItem.Size = New System.Drawing.Size(173, 24)
        Me.数值ToolStripMenuItem.Text = "数值"
        '
        '时分ToolStripMenuItem
        '
        Me.时分ToolStripMenuItem.Name = "时分ToolStripMenuItem"
        Me.时分ToolStripMenuItem.Size = New System.Drawing.Size(173, 24)
        Me.时分ToolStripMenuItem.Text = "时:分"
        '
        '月日ToolStripMenuItem
        '
        Me.月日ToolStripMenuItem.Name = "月日ToolStripMenuItem"
        Me.月日ToolStripMenuItem.Size = New System.Drawing.Size(173, 24)
        Me.月日ToolStripMenuItem.Text = "月/日"
        '
        '年月ToolStripMenuItem
        '
        Me.年月ToolStripMenuItem.Name = "年月ToolStripMenuItem"
        Me.年月ToolStripMenuItem.Size = New System.Drawing.Size(173, 24)
        Me.年月ToolStripMenuItem.Text = "年/月"
        '
        '时分秒ToolStripMenuItem
        '
        Me.时分秒ToolStripMenuItem.Name = "时分秒ToolStripMenuItem"
        Me.时分秒ToolStripMenuItem.Size = New System.Drawing.Size(173, 24)
        Me.时分秒ToolStripMenuItem.Text = "时:分:秒"
        '
        '日时分ToolStripMenuItem
        '
        Me.日时分ToolStripMenuItem.Name = "日时分ToolStripMenuItem"
        Me.日时分ToolStripMenuItem.Size = New System.Drawing.Size(173, 24)
        Me.日时分ToolStripMenuItem.Text = "日 时:分"
        '
        '年月日ToolStripMenuItem
        '
        Me.年月日ToolStripMenuItem.Name = "年月日ToolStripMenuItem"
        Me.年月日ToolStripMenuItem.Size = New System.Drawing.Size(173, 24)
        Me.年月日ToolStripMenuItem.Text = "年/月/日"
        '
        '年月日时分ToolStripMenuItem
        '
        Me.年月日时分ToolStripMenuItem.Name = "年月日时分ToolStripMenuItem"
        Me.年月日时分ToolStripMenuItem.Size = New System.Drawing.Size(173, 24)
        Me.年月日时分ToolStripMenuItem.Text = "年/月/日 时:分"
        '
        '起始位置ToolStripMenuItem
        '
        Me.起始位置ToolStripMenuItem.Name = "起始位置ToolStripMenuItem"
        Me.起始位置ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.起始位置ToolStripMenuItem.Text = "起始位置"
        '
        '坐标间隔ToolStripMenuItem
        '
        Me.坐标间隔ToolStripMenuItem.Name = "坐标间隔ToolStripMenuItem"
        Me.坐标间隔ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.坐标间隔ToolStripMenuItem.Text = "坐标间隔"
        '
        'Y轴ToolStripMenuItem
        '
        Me.Y轴ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏ToolStripMenuItem3, Me.文本ToolStripMenuItem2, Me.起始位置ToolStripMenuItem1, Me.坐标间隔ToolStripMenuItem1})
        Me.Y轴ToolStripMenuItem.Name = "Y轴ToolStripMenuItem"
        Me.Y轴ToolStripMenuItem.Size = New System.Drawing.Size(111, 24)
        Me.Y轴ToolStripMenuItem.Text = "Y轴"
        '
        '隐藏ToolStripMenuItem3
        '
        Me.隐藏ToolStripMenuItem3.Name = "隐藏ToolStripMenuItem3"
        Me.隐藏ToolStripMenuItem3.Size = New System.Drawing.Size(138, 24)
        Me.隐藏ToolStripMenuItem3.Text = "隐藏"
        '
        '文本ToolStripMenuItem2
        '
        Me.文本ToolStripMenuItem2.Name = "文本ToolStripMenuItem2"
        Me.文本ToolStripMenuItem2.Size = New System.Drawing.Size(138, 24)
        Me.文本ToolStripMenuItem2.Text = "文本"
        '
        '起始位置ToolStripMenuItem1
        '
        Me.起始位置ToolStripMenuItem1.Name = "起始位置ToolStripMenuItem1"
        Me.起始位置ToolStripMenuItem1.Size = New System.Drawing.Size(138, 24)
        Me.起始位置ToolStripMenuItem1.Text = "起始位置"
        '
        '坐标间隔ToolStripMenuItem1
        '
        Me.坐标间隔ToolStripMenuItem1.Name = "坐标间隔ToolStripMenuItem1"
        Me.坐标间隔ToolStripMenuItem1.Size = New System.Drawing.Size(138, 24)
        Me.坐标间隔ToolStripMenuItem1.Text = "坐标间隔"
        '
        'Y2轴ToolStripMenuItem
        '
        Me.Y2轴ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏ToolStripMenuItem4, Me.文本ToolStripMenuItem3, Me.起始位置ToolStripMenuItem2, Me.坐标间隔ToolStripMenuItem2})
        Me.Y2轴ToolStripMenuItem.Name = "Y2轴ToolStripMenuItem"
        Me.Y2轴ToolStripMenuItem.Size = New System.Drawing.Size(111, 24)
        Me.Y2轴ToolStripMenuItem.Text = "Y2轴"
        '
        '隐藏ToolStripMenuItem4
        '
        Me.隐藏ToolStripMenuItem4.Name = "隐藏ToolStripMenuItem4"
        Me.隐藏ToolStripMenuItem4.Size = New System.Drawing.Size(138, 24)
        Me.隐藏ToolStripMenuItem4.Text = "隐藏"
        '
        '文本ToolStripMenuItem3
        '
        Me.文本ToolStripMenuItem3.Name = "文本ToolStripMenuItem3"
        Me.文本ToolStripMenuItem3.Size = New System.Drawing.Size(138, 24)
        Me.文本ToolStripMenuItem3.Text = "文本"
        '
        '起始位置ToolStripMenuItem2
        '
        Me.起始位置ToolStripMenuItem2.Name = "起始位置ToolStripMenuItem2"
        Me.起始位置ToolStripMenuItem2.Size = New System.Drawing.Size(138, 24)
        Me.起始位置ToolStripMenuItem2.Text = "起始位置"
        '
        '坐标间隔ToolStripMenuItem2
        '
        Me.坐标间隔ToolStripMenuItem2.Name = "坐标间隔ToolStripMenuItem2"
        Me.坐标间隔ToolStripMenuItem2.Size = New System.Drawing.Size(138, 24)
        Me.坐标间隔ToolStripMenuItem2.Text = "坐标间隔"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem15})
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem13.Text = "左右平移"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Enabled = False
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(90, 24)
        Me.ToolStripMenuItem15.Text = "..."
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem16})
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem12.Text = "上下平移"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Enabled = False
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(90, 24)
        Me.ToolStripMenuItem16.Text = "..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(177, 6)
        '
        'ToolStrip窗口尺寸
        '
        Me.ToolStrip窗口尺寸.Name = "ToolStrip窗口尺寸"
        Me.ToolStrip窗口尺寸.Size = New System.Drawing.Size(180, 24)
        Me.ToolStrip窗口尺寸.Text = "窗口尺寸"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.保存ToolStripMenuItem.Text = "保存图像"
        '
        '导出数据ToolStripMenuItem
        '
        Me.导出数据ToolStripMenuItem.Name = "导出数据ToolStripMenuItem"
        Me.导出数据ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.导出数据ToolStripMenuItem.Text = "导出数据"
        '
        'P_Main
        '
        Me.P_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P_Main.Location = New System.Drawing.Point(0, 0)
        Me.P_Main.Name = "P_Main"
        Me.P_Main.Size = New System.Drawing.Size(637, 496)
        Me.P_Main.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.P_Main.TabIndex = 1
        Me.P_Main.TabStop = False
        '
        'DrawCurve
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = Me.ContextMenuStripM
        Me.Controls.Add(Me.P_Main)
        Me.Name = "DrawCurve"
        Me.Size = New System.Drawing.Size(637, 496)
        Me.ContextMenuStripM.ResumeLayout(False)
        CType(Me.P_Main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
