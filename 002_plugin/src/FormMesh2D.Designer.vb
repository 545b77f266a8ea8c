<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMesh2D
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMesh2D))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.导入节点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入节点ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入三角形单元ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出节点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出单元ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.图像ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.放大ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.缩小ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.节点直线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.输入ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.输入坐标数值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.说明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox_image = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.获取当前节点IDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.获取当前单元IDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.倍数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.显示范围ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox_image, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导入节点ToolStripMenuItem, Me.图像ToolStripMenuItem, Me.绘图ToolStripMenuItem, Me.说明ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1333, 28)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        '导入节点ToolStripMenuItem
        '
        Me.导入节点ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导入节点ToolStripMenuItem1, Me.导入三角形单元ToolStripMenuItem, Me.导出节点ToolStripMenuItem, Me.导出单元ToolStripMenuItem})
        Me.导入节点ToolStripMenuItem.Name = "导入节点ToolStripMenuItem"
        Me.导入节点ToolStripMenuItem.Size = New System.Drawing.Size(51, 24)
        Me.导入节点ToolStripMenuItem.Text = "文件"
        '
        '导入节点ToolStripMenuItem1
        '
        Me.导入节点ToolStripMenuItem1.Name = "导入节点ToolStripMenuItem1"
        Me.导入节点ToolStripMenuItem1.Size = New System.Drawing.Size(183, 24)
        Me.导入节点ToolStripMenuItem1.Text = "导入节点"
        '
        '导入三角形单元ToolStripMenuItem
        '
        Me.导入三角形单元ToolStripMenuItem.Name = "导入三角形单元ToolStripMenuItem"
        Me.导入三角形单元ToolStripMenuItem.Size = New System.Drawing.Size(183, 24)
        Me.导入三角形单元ToolStripMenuItem.Text = "导入三角形单元"
        '
        '导出节点ToolStripMenuItem
        '
        Me.导出节点ToolStripMenuItem.Name = "导出节点ToolStripMenuItem"
        Me.导出节点ToolStripMenuItem.Size = New System.Drawing.Size(183, 24)
        Me.导出节点ToolStripMenuItem.Text = "导出节点"
        '
        '导出单元ToolStripMenuItem
        '
        Me.导出单元ToolStripMenuItem.Name = "导出单元ToolStripMenuItem"
        Me.导出单元ToolStripMenuItem.Size = New System.Drawing.Size(183, 24)
        Me.导出单元ToolStripMenuItem.Text = "导出单元"
        '
        '图像ToolStripMenuItem
        '
        Me.图像ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.放大ToolStripMenuItem, Me.缩小ToolStripMenuItem, Me.倍数ToolStripMenuItem, Me.ToolStripMenuItem1, Me.显示范围ToolStripMenuItem})
        Me.图像ToolStripMenuItem.Name = "图像ToolStripMenuItem"
        Me.图像ToolStripMenuItem.Size = New System.Drawing.Size(51, 24)
        Me.图像ToolStripMenuItem.Text = "图像"
        '
        '放大ToolStripMenuItem
        '
        Me.放大ToolStripMenuItem.Name = "放大ToolStripMenuItem"
        Me.放大ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.放大ToolStripMenuItem.Text = "放大"
        '
        '缩小ToolStripMenuItem
        '
        Me.缩小ToolStripMenuItem.Name = "缩小ToolStripMenuItem"
        Me.缩小ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.缩小ToolStripMenuItem.Text = "缩小"
        '
        '绘图ToolStripMenuItem
        '
        Me.绘图ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.节点直线ToolStripMenuItem})
        Me.绘图ToolStripMenuItem.Name = "绘图ToolStripMenuItem"
        Me.绘图ToolStripMenuItem.Size = New System.Drawing.Size(51, 24)
        Me.绘图ToolStripMenuItem.Text = "绘图"
        '
        '节点直线ToolStripMenuItem
        '
        Me.节点直线ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.清空ToolStripMenuItem, Me.颜色ToolStripMenuItem, Me.输入ToolStripMenuItem, Me.输入坐标数值ToolStripMenuItem})
        Me.节点直线ToolStripMenuItem.Name = "节点直线ToolStripMenuItem"
        Me.节点直线ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.节点直线ToolStripMenuItem.Text = "节点直线"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        '颜色ToolStripMenuItem
        '
        Me.颜色ToolStripMenuItem.Name = "颜色ToolStripMenuItem"
        Me.颜色ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.颜色ToolStripMenuItem.Text = "颜色"
        '
        '输入ToolStripMenuItem
        '
        Me.输入ToolStripMenuItem.Name = "输入ToolStripMenuItem"
        Me.输入ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.输入ToolStripMenuItem.Text = "输入节点索引"
        Me.输入ToolStripMenuItem.ToolTipText = "输入多个节点,每个节点号以逗号分隔"
        '
        '输入坐标数值ToolStripMenuItem
        '
        Me.输入坐标数值ToolStripMenuItem.Name = "输入坐标数值ToolStripMenuItem"
        Me.输入坐标数值ToolStripMenuItem.Size = New System.Drawing.Size(168, 24)
        Me.输入坐标数值ToolStripMenuItem.Text = "输入坐标数值"
        Me.输入坐标数值ToolStripMenuItem.ToolTipText = "输入多个坐标值,坐标值以逗号分隔"
        '
        '说明ToolStripMenuItem
        '
        Me.说明ToolStripMenuItem.Name = "说明ToolStripMenuItem"
        Me.说明ToolStripMenuItem.Size = New System.Drawing.Size(51, 24)
        Me.说明ToolStripMenuItem.Text = "说明"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.PictureBox_image)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1333, 830)
        Me.Panel1.TabIndex = 1
        '
        'PictureBox_image
        '
        Me.PictureBox_image.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox_image.Location = New System.Drawing.Point(1, 1)
        Me.PictureBox_image.Name = "PictureBox_image"
        Me.PictureBox_image.Size = New System.Drawing.Size(463, 317)
        Me.PictureBox_image.TabIndex = 0
        Me.PictureBox_image.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.获取当前节点IDToolStripMenuItem, Me.获取当前单元IDToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(184, 52)
        '
        '获取当前节点IDToolStripMenuItem
        '
        Me.获取当前节点IDToolStripMenuItem.Name = "获取当前节点IDToolStripMenuItem"
        Me.获取当前节点IDToolStripMenuItem.Size = New System.Drawing.Size(183, 24)
        Me.获取当前节点IDToolStripMenuItem.Text = "获取当前节点ID"
        '
        '获取当前单元IDToolStripMenuItem
        '
        Me.获取当前单元IDToolStripMenuItem.Name = "获取当前单元IDToolStripMenuItem"
        Me.获取当前单元IDToolStripMenuItem.Size = New System.Drawing.Size(183, 24)
        Me.获取当前单元IDToolStripMenuItem.Text = "获取当前单元ID"
        '
        '倍数ToolStripMenuItem
        '
        Me.倍数ToolStripMenuItem.Name = "倍数ToolStripMenuItem"
        Me.倍数ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.倍数ToolStripMenuItem.Text = "倍数"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(177, 6)
        '
        '显示范围ToolStripMenuItem
        '
        Me.显示范围ToolStripMenuItem.Name = "显示范围ToolStripMenuItem"
        Me.显示范围ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.显示范围ToolStripMenuItem.Text = "显示范围"
        '
        'FormMesh2D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1333, 858)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormMesh2D"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "二维网格"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox_image, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents 导入节点ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导入节点ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导入三角形单元ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出节点ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出单元ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 图像ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 放大ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 缩小ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox_image As System.Windows.Forms.PictureBox
    Friend WithEvents 说明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 获取当前节点IDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 获取当前单元IDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 绘图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 节点直线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 输入ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 输入坐标数值ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 倍数ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 显示范围ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
