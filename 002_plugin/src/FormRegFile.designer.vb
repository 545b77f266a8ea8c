<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRegFile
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
        Me.RichTextBox_Reg = New System.Windows.Forms.RichTextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ListView_File = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.添加ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.移除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开目录ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.保存路径ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制到目录ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl_Main = New System.Windows.Forms.TabControl()
        Me.TabPage_Find = New System.Windows.Forms.TabPage()
        Me.ListView_Reg = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开目录ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存结果ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage_Replace = New System.Windows.Forms.TabPage()
        Me.RichTextBox_Rep = New System.Windows.Forms.RichTextBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Rep = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button_Apply = New System.Windows.Forms.Button()
        Me.ProgressBar_ = New System.Windows.Forms.ProgressBar()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TabControl_Main.SuspendLayout()
        Me.TabPage_Find.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.TabPage_Replace.SuspendLayout()
        Me.SuspendLayout()
        '
        'RichTextBox_Reg
        '
        Me.RichTextBox_Reg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Reg.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_Reg.Location = New System.Drawing.Point(6, 33)
        Me.RichTextBox_Reg.Name = "RichTextBox_Reg"
        Me.RichTextBox_Reg.Size = New System.Drawing.Size(866, 75)
        Me.RichTextBox_Reg.TabIndex = 108
        Me.RichTextBox_Reg.Text = ""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label5.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(3, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 20)
        Me.Label5.TabIndex = 107
        Me.Label5.Text = "正则表达式"
        '
        'ListView_File
        '
        Me.ListView_File.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_File.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.ListView_File.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView_File.FullRowSelect = True
        Me.ListView_File.GridLines = True
        Me.ListView_File.HideSelection = False
        Me.ListView_File.Location = New System.Drawing.Point(6, 143)
        Me.ListView_File.MultiSelect = False
        Me.ListView_File.Name = "ListView_File"
        Me.ListView_File.OwnerDraw = True
        Me.ListView_File.Size = New System.Drawing.Size(527, 382)
        Me.ListView_File.TabIndex = 109
        Me.ListView_File.UseCompatibleStateImageBehavior = False
        Me.ListView_File.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "ID"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "名称"
        Me.ColumnHeader5.Width = 111
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "路径"
        Me.ColumnHeader6.Width = 315
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.添加ToolStripMenuItem, Me.ToolStripMenuItem1, Me.移除ToolStripMenuItem, Me.清空ToolStripMenuItem, Me.打开ToolStripMenuItem, Me.打开目录ToolStripMenuItem1, Me.ToolStripMenuItem3, Me.保存路径ToolStripMenuItem, Me.复制到目录ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(154, 202)
        '
        '添加ToolStripMenuItem
        '
        Me.添加ToolStripMenuItem.Name = "添加ToolStripMenuItem"
        Me.添加ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.添加ToolStripMenuItem.Text = "添加文件"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(153, 24)
        Me.ToolStripMenuItem1.Text = "添加目录"
        '
        '移除ToolStripMenuItem
        '
        Me.移除ToolStripMenuItem.Name = "移除ToolStripMenuItem"
        Me.移除ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.移除ToolStripMenuItem.Text = "移除项目"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.清空ToolStripMenuItem.Text = "清空项目"
        '
        '打开ToolStripMenuItem
        '
        Me.打开ToolStripMenuItem.Name = "打开ToolStripMenuItem"
        Me.打开ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.打开ToolStripMenuItem.Text = "打开文件"
        '
        '打开目录ToolStripMenuItem1
        '
        Me.打开目录ToolStripMenuItem1.Name = "打开目录ToolStripMenuItem1"
        Me.打开目录ToolStripMenuItem1.Size = New System.Drawing.Size(153, 24)
        Me.打开目录ToolStripMenuItem1.Text = "打开目录"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(150, 6)
        '
        '保存路径ToolStripMenuItem
        '
        Me.保存路径ToolStripMenuItem.Name = "保存路径ToolStripMenuItem"
        Me.保存路径ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.保存路径ToolStripMenuItem.Text = "保存路径"
        Me.保存路径ToolStripMenuItem.ToolTipText = "保存所有路径到文本文件"
        '
        '复制到目录ToolStripMenuItem
        '
        Me.复制到目录ToolStripMenuItem.Name = "复制到目录ToolStripMenuItem"
        Me.复制到目录ToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.复制到目录ToolStripMenuItem.Text = "复制到目录"
        Me.复制到目录ToolStripMenuItem.ToolTipText = "将所有文件复制到指定目录"
        '
        'TabControl_Main
        '
        Me.TabControl_Main.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Find)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Replace)
        Me.TabControl_Main.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabControl_Main.ItemSize = New System.Drawing.Size(80, 25)
        Me.TabControl_Main.Location = New System.Drawing.Point(542, 114)
        Me.TabControl_Main.Name = "TabControl_Main"
        Me.TabControl_Main.SelectedIndex = 0
        Me.TabControl_Main.Size = New System.Drawing.Size(330, 414)
        Me.TabControl_Main.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl_Main.TabIndex = 110
        '
        'TabPage_Find
        '
        Me.TabPage_Find.Controls.Add(Me.ListView_Reg)
        Me.TabPage_Find.Location = New System.Drawing.Point(4, 29)
        Me.TabPage_Find.Name = "TabPage_Find"
        Me.TabPage_Find.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Find.Size = New System.Drawing.Size(322, 381)
        Me.TabPage_Find.TabIndex = 0
        Me.TabPage_Find.Text = "查找"
        Me.TabPage_Find.UseVisualStyleBackColor = True
        '
        'ListView_Reg
        '
        Me.ListView_Reg.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView_Reg.ContextMenuStrip = Me.ContextMenuStrip2
        Me.ListView_Reg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_Reg.FullRowSelect = True
        Me.ListView_Reg.GridLines = True
        Me.ListView_Reg.HideSelection = False
        Me.ListView_Reg.Location = New System.Drawing.Point(3, 3)
        Me.ListView_Reg.MultiSelect = False
        Me.ListView_Reg.Name = "ListView_Reg"
        Me.ListView_Reg.Size = New System.Drawing.Size(316, 375)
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
        Me.ColumnHeader3.Text = "文件ID"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.打开目录ToolStripMenuItem, Me.ToolStripMenuItem2, Me.保存结果ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(139, 100)
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem4.Text = "打开文件"
        '
        '打开目录ToolStripMenuItem
        '
        Me.打开目录ToolStripMenuItem.Name = "打开目录ToolStripMenuItem"
        Me.打开目录ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.打开目录ToolStripMenuItem.Text = "打开目录"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(138, 24)
        Me.ToolStripMenuItem2.Text = "复制结果"
        '
        '保存结果ToolStripMenuItem
        '
        Me.保存结果ToolStripMenuItem.Name = "保存结果ToolStripMenuItem"
        Me.保存结果ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.保存结果ToolStripMenuItem.Text = "保存结果"
        '
        'TabPage_Replace
        '
        Me.TabPage_Replace.Controls.Add(Me.RichTextBox_Rep)
        Me.TabPage_Replace.Controls.Add(Me.RadioButton1)
        Me.TabPage_Replace.Controls.Add(Me.RadioButton_Rep)
        Me.TabPage_Replace.Location = New System.Drawing.Point(4, 29)
        Me.TabPage_Replace.Name = "TabPage_Replace"
        Me.TabPage_Replace.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Replace.Size = New System.Drawing.Size(322, 381)
        Me.TabPage_Replace.TabIndex = 1
        Me.TabPage_Replace.Text = "替换"
        Me.TabPage_Replace.UseVisualStyleBackColor = True
        '
        'RichTextBox_Rep
        '
        Me.RichTextBox_Rep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Rep.Location = New System.Drawing.Point(8, 68)
        Me.RichTextBox_Rep.Name = "RichTextBox_Rep"
        Me.RichTextBox_Rep.Size = New System.Drawing.Size(308, 311)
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(5, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 20)
        Me.Label1.TabIndex = 111
        Me.Label1.Text = "文件列表"
        '
        'Button_Apply
        '
        Me.Button_Apply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Apply.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Apply.Location = New System.Drawing.Point(793, 528)
        Me.Button_Apply.Name = "Button_Apply"
        Me.Button_Apply.Size = New System.Drawing.Size(75, 29)
        Me.Button_Apply.TabIndex = 112
        Me.Button_Apply.Text = "应用"
        Me.Button_Apply.UseVisualStyleBackColor = True
        '
        'ProgressBar_
        '
        Me.ProgressBar_.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar_.Location = New System.Drawing.Point(6, 531)
        Me.ProgressBar_.Name = "ProgressBar_"
        Me.ProgressBar_.Size = New System.Drawing.Size(781, 23)
        Me.ProgressBar_.TabIndex = 114
        Me.ProgressBar_.Visible = False
        '
        'FormRegFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(877, 560)
        Me.Controls.Add(Me.ProgressBar_)
        Me.Controls.Add(Me.Button_Apply)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TabControl_Main)
        Me.Controls.Add(Me.ListView_File)
        Me.Controls.Add(Me.RichTextBox_Reg)
        Me.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormRegFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "文件查找替换"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TabControl_Main.ResumeLayout(False)
        Me.TabPage_Find.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.TabPage_Replace.ResumeLayout(False)
        Me.TabPage_Replace.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RichTextBox_Reg As RichTextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents ListView_File As ListView
    Friend WithEvents TabControl_Main As TabControl
    Friend WithEvents TabPage_Find As TabPage
    Friend WithEvents ListView_Reg As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents TabPage_Replace As TabPage
    Friend WithEvents RichTextBox_Rep As RichTextBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton_Rep As RadioButton
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents ColumnHeader6 As ColumnHeader
    Friend WithEvents Label1 As Label
    Friend WithEvents Button_Apply As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 添加ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 移除ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 打开ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ProgressBar_ As ProgressBar
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents 打开目录ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 打开目录ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 保存结果ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents 保存路径ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 复制到目录ToolStripMenuItem As ToolStripMenuItem
End Class
