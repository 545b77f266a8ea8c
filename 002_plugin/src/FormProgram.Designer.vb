<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormProgram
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormProgram))
        Me.ContextMenuStrip_RightKey = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关闭ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.打开ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.另存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.存到文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.存为变量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.命令行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VBNETToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem_Run = New System.Windows.Forms.ToolStripMenuItem()
        Me.测试ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer_VBNET = New System.Windows.Forms.SplitContainer()
        Me.ListBox_Code = New System.Windows.Forms.ListBox()
        Me.RichTextBox_Note = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox_Code = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox_Result = New System.Windows.Forms.RichTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton_Open = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Save = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_SaveVar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_run = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripComboBox_Type = New System.Windows.Forms.ToolStripComboBox()
        Me.ContextMenuStrip_RightKey.SuspendLayout()
        CType(Me.SplitContainer_VBNET, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_VBNET.Panel1.SuspendLayout()
        Me.SplitContainer_VBNET.Panel2.SuspendLayout()
        Me.SplitContainer_VBNET.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip_RightKey
        '
        Me.ContextMenuStrip_RightKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip_RightKey.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.粘贴ToolStripMenuItem, Me.复制ToolStripMenuItem, Me.剪切ToolStripMenuItem, Me.全选ToolStripMenuItem, Me.清空ToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripMenuItem8, Me.ToolStripSeparator2, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripSeparator1, Me.打开ToolStripMenuItem, Me.另存ToolStripMenuItem, Me.ToolStripMenuItem3, Me.ToolStripMenuItem2, Me.ToolStripMenuItem_Run, Me.测试ToolStripMenuItem})
        Me.ContextMenuStrip_RightKey.Name = "ContextMenuStrip_RightKey"
        Me.ContextMenuStrip_RightKey.Size = New System.Drawing.Size(133, 374)
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem, Me.关闭ToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem1.Text = "命令提示"
        '
        '开启ToolStripMenuItem
        '
        Me.开启ToolStripMenuItem.Name = "开启ToolStripMenuItem"
        Me.开启ToolStripMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.开启ToolStripMenuItem.Text = "开启"
        '
        '关闭ToolStripMenuItem
        '
        Me.关闭ToolStripMenuItem.Name = "关闭ToolStripMenuItem"
        Me.关闭ToolStripMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.关闭ToolStripMenuItem.Text = "关闭"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem8.Text = "命令帮助"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(129, 6)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem6.Text = "添加空格"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem7.Text = "移除空格"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem4.Text = "添加注释"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem5.Text = "移除注释"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(129, 6)
        '
        '打开ToolStripMenuItem
        '
        Me.打开ToolStripMenuItem.Name = "打开ToolStripMenuItem"
        Me.打开ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.打开ToolStripMenuItem.Text = "打开"
        '
        '另存ToolStripMenuItem
        '
        Me.另存ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.存到文件ToolStripMenuItem, Me.存为变量ToolStripMenuItem})
        Me.另存ToolStripMenuItem.Name = "另存ToolStripMenuItem"
        Me.另存ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.另存ToolStripMenuItem.Text = "另存"
        '
        '存到文件ToolStripMenuItem
        '
        Me.存到文件ToolStripMenuItem.Name = "存到文件ToolStripMenuItem"
        Me.存到文件ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.存到文件ToolStripMenuItem.Text = "存到文件"
        '
        '存为变量ToolStripMenuItem
        '
        Me.存为变量ToolStripMenuItem.Name = "存为变量ToolStripMenuItem"
        Me.存为变量ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.存为变量ToolStripMenuItem.Text = "存为变量"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.命令行ToolStripMenuItem, Me.VBNETToolStripMenuItem})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem3.Text = "模式"
        '
        '命令行ToolStripMenuItem
        '
        Me.命令行ToolStripMenuItem.Enabled = False
        Me.命令行ToolStripMenuItem.Name = "命令行ToolStripMenuItem"
        Me.命令行ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.命令行ToolStripMenuItem.Text = "程序语言"
        '
        'VBNETToolStripMenuItem
        '
        Me.VBNETToolStripMenuItem.Name = "VBNETToolStripMenuItem"
        Me.VBNETToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.VBNETToolStripMenuItem.Text = "VB.NET"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(129, 6)
        '
        'ToolStripMenuItem_Run
        '
        Me.ToolStripMenuItem_Run.Name = "ToolStripMenuItem_Run"
        Me.ToolStripMenuItem_Run.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem_Run.Text = "运行(F9)"
        '
        '测试ToolStripMenuItem
        '
        Me.测试ToolStripMenuItem.Name = "测试ToolStripMenuItem"
        Me.测试ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.测试ToolStripMenuItem.Text = "测试(F9)"
        Me.测试ToolStripMenuItem.Visible = False
        '
        'SplitContainer_VBNET
        '
        Me.SplitContainer_VBNET.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer_VBNET.Location = New System.Drawing.Point(0, 40)
        Me.SplitContainer_VBNET.Name = "SplitContainer_VBNET"
        Me.SplitContainer_VBNET.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer_VBNET.Panel1
        '
        Me.SplitContainer_VBNET.Panel1.BackColor = System.Drawing.Color.Silver
        Me.SplitContainer_VBNET.Panel1.Controls.Add(Me.ListBox_Code)
        Me.SplitContainer_VBNET.Panel1.Controls.Add(Me.RichTextBox_Note)
        Me.SplitContainer_VBNET.Panel1.Controls.Add(Me.RichTextBox_Code)
        '
        'SplitContainer_VBNET.Panel2
        '
        Me.SplitContainer_VBNET.Panel2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SplitContainer_VBNET.Panel2.Controls.Add(Me.RichTextBox_Result)
        Me.SplitContainer_VBNET.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer_VBNET.Size = New System.Drawing.Size(900, 608)
        Me.SplitContainer_VBNET.SplitterDistance = 428
        Me.SplitContainer_VBNET.TabIndex = 17
        '
        'ListBox_Code
        '
        Me.ListBox_Code.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListBox_Code.FormattingEnabled = True
        Me.ListBox_Code.ItemHeight = 16
        Me.ListBox_Code.Location = New System.Drawing.Point(322, 204)
        Me.ListBox_Code.Name = "ListBox_Code"
        Me.ListBox_Code.Size = New System.Drawing.Size(256, 20)
        Me.ListBox_Code.TabIndex = 21
        Me.ListBox_Code.Visible = False
        '
        'RichTextBox_Note
        '
        Me.RichTextBox_Note.BackColor = System.Drawing.Color.Red
        Me.RichTextBox_Note.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Note.Location = New System.Drawing.Point(369, 152)
        Me.RichTextBox_Note.Name = "RichTextBox_Note"
        Me.RichTextBox_Note.Size = New System.Drawing.Size(162, 125)
        Me.RichTextBox_Note.TabIndex = 20
        Me.RichTextBox_Note.Text = ""
        '
        'RichTextBox_Code
        '
        Me.RichTextBox_Code.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Code.ContextMenuStrip = Me.ContextMenuStrip_RightKey
        Me.RichTextBox_Code.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Code.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_Code.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox_Code.Name = "RichTextBox_Code"
        Me.RichTextBox_Code.Size = New System.Drawing.Size(900, 428)
        Me.RichTextBox_Code.TabIndex = 11
        Me.RichTextBox_Code.Text = ""
        Me.RichTextBox_Code.WordWrap = False
        '
        'RichTextBox_Result
        '
        Me.RichTextBox_Result.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Result.BackColor = System.Drawing.Color.Gainsboro
        Me.RichTextBox_Result.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Result.Location = New System.Drawing.Point(7, 25)
        Me.RichTextBox_Result.Name = "RichTextBox_Result"
        Me.RichTextBox_Result.ReadOnly = True
        Me.RichTextBox_Result.Size = New System.Drawing.Size(888, 149)
        Me.RichTextBox_Result.TabIndex = 14
        Me.RichTextBox_Result.Text = ""
        Me.RichTextBox_Result.WordWrap = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "输出窗口"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_Open, Me.ToolStripButton_Save, Me.ToolStripButton_SaveVar, Me.ToolStripButton_run, Me.ToolStripComboBox_Type})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(900, 37)
        Me.ToolStrip1.TabIndex = 18
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton_Open
        '
        Me.ToolStripButton_Open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Open.Image = CType(resources.GetObject("ToolStripButton_Open.Image"), System.Drawing.Image)
        Me.ToolStripButton_Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Open.Name = "ToolStripButton_Open"
        Me.ToolStripButton_Open.Size = New System.Drawing.Size(34, 34)
        Me.ToolStripButton_Open.Text = "打开"
        '
        'ToolStripButton_Save
        '
        Me.ToolStripButton_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Save.Image = CType(resources.GetObject("ToolStripButton_Save.Image"), System.Drawing.Image)
        Me.ToolStripButton_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Save.Name = "ToolStripButton_Save"
        Me.ToolStripButton_Save.Size = New System.Drawing.Size(34, 34)
        Me.ToolStripButton_Save.Text = "另存为文件"
        '
        'ToolStripButton_SaveVar
        '
        Me.ToolStripButton_SaveVar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_SaveVar.Image = CType(resources.GetObject("ToolStripButton_SaveVar.Image"), System.Drawing.Image)
        Me.ToolStripButton_SaveVar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_SaveVar.Name = "ToolStripButton_SaveVar"
        Me.ToolStripButton_SaveVar.Size = New System.Drawing.Size(34, 34)
        Me.ToolStripButton_SaveVar.Text = "另存为变量"
        '
        'ToolStripButton_run
        '
        Me.ToolStripButton_run.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_run.Image = CType(resources.GetObject("ToolStripButton_run.Image"), System.Drawing.Image)
        Me.ToolStripButton_run.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_run.Name = "ToolStripButton_run"
        Me.ToolStripButton_run.Size = New System.Drawing.Size(34, 34)
        Me.ToolStripButton_run.Text = "执行"
        '
        'ToolStripComboBox_Type
        '
        Me.ToolStripComboBox_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox_Type.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolStripComboBox_Type.Items.AddRange(New Object() {"程序语言", "VB.NET"})
        Me.ToolStripComboBox_Type.Name = "ToolStripComboBox_Type"
        Me.ToolStripComboBox_Type.Size = New System.Drawing.Size(121, 37)
        '
        'FormProgram
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(900, 650)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.SplitContainer_VBNET)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.Name = "FormProgram"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "代码编辑"
        Me.ContextMenuStrip_RightKey.ResumeLayout(False)
        Me.SplitContainer_VBNET.Panel1.ResumeLayout(False)
        Me.SplitContainer_VBNET.Panel2.ResumeLayout(False)
        Me.SplitContainer_VBNET.Panel2.PerformLayout()
        CType(Me.SplitContainer_VBNET, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_VBNET.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuStrip_RightKey As ContextMenuStrip
    Friend WithEvents 粘贴ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 打开ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 另存ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents 测试ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SplitContainer_VBNET As SplitContainer
    Friend WithEvents RichTextBox_Code As RichTextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents 命令行ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VBNETToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_Run As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 关闭ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 存到文件ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 存为变量ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton_Open As ToolStripButton
    Friend WithEvents ToolStripButton_Save As ToolStripButton
    Friend WithEvents ToolStripButton_run As ToolStripButton
    Friend WithEvents ToolStripComboBox_Type As ToolStripComboBox
    Friend WithEvents ToolStripButton_SaveVar As ToolStripButton
    Friend WithEvents ListBox_Code As ListBox
    Friend WithEvents RichTextBox_Note As RichTextBox
    Friend WithEvents RichTextBox_Result As RichTextBox
End Class
