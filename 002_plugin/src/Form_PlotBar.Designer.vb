Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_PlotBar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_PlotBar))
        Me.PictureBox_obj = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.背景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.标题ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.放大ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.缩小ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.位置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.名称ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.标签ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.名称ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.标签ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.线形ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.线宽ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.直线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.点线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.短线段ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.长线段ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.线段点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.PictureBox_obj, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox_obj
        '
        Me.PictureBox_obj.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox_obj.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox_obj.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_obj.Name = "PictureBox_obj"
        Me.PictureBox_obj.Size = New System.Drawing.Size(830, 510)
        Me.PictureBox_obj.TabIndex = 0
        Me.PictureBox_obj.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.背景ToolStripMenuItem, Me.颜色ToolStripMenuItem, Me.ToolStripMenuItem9, Me.ToolStripMenuItem5, Me.ToolStripMenuItem4, Me.ToolStripMenuItem3, Me.ToolStripMenuItem8, Me.ToolStripMenuItem7, Me.ToolStripMenuItem6, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.保存ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 268)
        '
        '背景ToolStripMenuItem
        '
        Me.背景ToolStripMenuItem.Name = "背景ToolStripMenuItem"
        Me.背景ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.背景ToolStripMenuItem.Text = "背景"
        '
        '颜色ToolStripMenuItem
        '
        Me.颜色ToolStripMenuItem.Name = "颜色ToolStripMenuItem"
        Me.颜色ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.颜色ToolStripMenuItem.Text = "颜色"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem5.Text = "边框"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.刻度ToolStripMenuItem, Me.标题ToolStripMenuItem})
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem4.Text = "字体"
        '
        '刻度ToolStripMenuItem
        '
        Me.刻度ToolStripMenuItem.Name = "刻度ToolStripMenuItem"
        Me.刻度ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.刻度ToolStripMenuItem.Text = "刻度"
        '
        '标题ToolStripMenuItem
        '
        Me.标题ToolStripMenuItem.Name = "标题ToolStripMenuItem"
        Me.标题ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.标题ToolStripMenuItem.Text = "标题"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem3.Text = "标题"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem8.Text = "标签"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.放大ToolStripMenuItem, Me.缩小ToolStripMenuItem})
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem7.Text = "柱宽"
        '
        '放大ToolStripMenuItem
        '
        Me.放大ToolStripMenuItem.Name = "放大ToolStripMenuItem"
        Me.放大ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.放大ToolStripMenuItem.Text = "放大"
        '
        '缩小ToolStripMenuItem
        '
        Me.缩小ToolStripMenuItem.Name = "缩小ToolStripMenuItem"
        Me.缩小ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.缩小ToolStripMenuItem.Text = "缩小"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.位置ToolStripMenuItem, Me.颜色ToolStripMenuItem1})
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem6.Text = "界线"
        '
        '位置ToolStripMenuItem
        '
        Me.位置ToolStripMenuItem.Name = "位置ToolStripMenuItem"
        Me.位置ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.位置ToolStripMenuItem.Text = "位置"
        '
        '颜色ToolStripMenuItem1
        '
        Me.颜色ToolStripMenuItem1.Name = "颜色ToolStripMenuItem1"
        Me.颜色ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.颜色ToolStripMenuItem1.Text = "颜色"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.名称ToolStripMenuItem, Me.标签ToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem1.Text = "横轴"
        '
        '名称ToolStripMenuItem
        '
        Me.名称ToolStripMenuItem.Name = "名称ToolStripMenuItem"
        Me.名称ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.名称ToolStripMenuItem.Text = "名称"
        '
        '标签ToolStripMenuItem
        '
        Me.标签ToolStripMenuItem.Name = "标签ToolStripMenuItem"
        Me.标签ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.标签ToolStripMenuItem.Text = "标签"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.名称ToolStripMenuItem1, Me.标签ToolStripMenuItem1})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem2.Text = "纵轴"
        '
        '名称ToolStripMenuItem1
        '
        Me.名称ToolStripMenuItem1.Name = "名称ToolStripMenuItem1"
        Me.名称ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.名称ToolStripMenuItem1.Text = "名称"
        '
        '标签ToolStripMenuItem1
        '
        Me.标签ToolStripMenuItem1.Name = "标签ToolStripMenuItem1"
        Me.标签ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.标签ToolStripMenuItem1.Text = "标签"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏ToolStripMenuItem, Me.颜色ToolStripMenuItem2, Me.线形ToolStripMenuItem, Me.线宽ToolStripMenuItem})
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem9.Text = "网格"
        '
        '隐藏ToolStripMenuItem
        '
        Me.隐藏ToolStripMenuItem.Name = "隐藏ToolStripMenuItem"
        Me.隐藏ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.隐藏ToolStripMenuItem.Text = "隐藏"
        '
        '颜色ToolStripMenuItem2
        '
        Me.颜色ToolStripMenuItem2.Name = "颜色ToolStripMenuItem2"
        Me.颜色ToolStripMenuItem2.Size = New System.Drawing.Size(180, 22)
        Me.颜色ToolStripMenuItem2.Text = "颜色"
        '
        '线形ToolStripMenuItem
        '
        Me.线形ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.直线ToolStripMenuItem, Me.点线ToolStripMenuItem, Me.短线段ToolStripMenuItem, Me.长线段ToolStripMenuItem, Me.线段点ToolStripMenuItem})
        Me.线形ToolStripMenuItem.Name = "线形ToolStripMenuItem"
        Me.线形ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.线形ToolStripMenuItem.Text = "线形"
        '
        '线宽ToolStripMenuItem
        '
        Me.线宽ToolStripMenuItem.Name = "线宽ToolStripMenuItem"
        Me.线宽ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.线宽ToolStripMenuItem.Text = "线宽"
        '
        '直线ToolStripMenuItem
        '
        Me.直线ToolStripMenuItem.Name = "直线ToolStripMenuItem"
        Me.直线ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.直线ToolStripMenuItem.Text = "实线"
        '
        '点线ToolStripMenuItem
        '
        Me.点线ToolStripMenuItem.Enabled = False
        Me.点线ToolStripMenuItem.Name = "点线ToolStripMenuItem"
        Me.点线ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.点线ToolStripMenuItem.Text = "点线"
        '
        '短线段ToolStripMenuItem
        '
        Me.短线段ToolStripMenuItem.Name = "短线段ToolStripMenuItem"
        Me.短线段ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.短线段ToolStripMenuItem.Text = "短线段"
        '
        '长线段ToolStripMenuItem
        '
        Me.长线段ToolStripMenuItem.Name = "长线段ToolStripMenuItem"
        Me.长线段ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.长线段ToolStripMenuItem.Text = "长线段"
        '
        '线段点ToolStripMenuItem
        '
        Me.线段点ToolStripMenuItem.Name = "线段点ToolStripMenuItem"
        Me.线段点ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.线段点ToolStripMenuItem.Text = "线段点"
        '
        'Form_PlotBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(830, 510)
        Me.Controls.Add(Me.PictureBox_obj)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_PlotBar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "绘图"
        CType(Me.PictureBox_obj, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox_obj As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 背景ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 名称ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 标签ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 名称ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 标签ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 位置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 放大ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 缩小ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 刻度ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 标题ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 隐藏ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 线形ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 线宽ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 直线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 点线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 短线段ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 长线段ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 线段点ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
