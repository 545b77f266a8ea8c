<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormProg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormProg))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.RichTextBox_Code = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.情况ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.随机案例ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.文本换行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RichTextBox_Res = New System.Windows.Forms.RichTextBox()
        Me.Button_Solve = New System.Windows.Forms.Button()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 41)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.RichTextBox_Code)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.RichTextBox_Res)
        Me.SplitContainer1.Size = New System.Drawing.Size(1047, 675)
        Me.SplitContainer1.SplitterDistance = 504
        Me.SplitContainer1.TabIndex = 2
        '
        'RichTextBox_Code
        '
        Me.RichTextBox_Code.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_Code.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Code.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_Code.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox_Code.Name = "RichTextBox_Code"
        Me.RichTextBox_Code.Size = New System.Drawing.Size(1047, 504)
        Me.RichTextBox_Code.TabIndex = 0
        Me.RichTextBox_Code.Text = resources.GetString("RichTextBox_Code.Text")
        Me.RichTextBox_Code.WordWrap = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem, Me.粘贴ToolStripMenuItem, Me.剪切ToolStripMenuItem, Me.全选ToolStripMenuItem, Me.情况ToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripMenuItem3, Me.保存ToolStripMenuItem, Me.ToolStripMenuItem2, Me.随机案例ToolStripMenuItem, Me.文本换行ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(181, 254)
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
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        '情况ToolStripMenuItem
        '
        Me.情况ToolStripMenuItem.Name = "情况ToolStripMenuItem"
        Me.情况ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.情况ToolStripMenuItem.Text = "清空"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(177, 6)
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(177, 6)
        '
        '随机案例ToolStripMenuItem
        '
        Me.随机案例ToolStripMenuItem.Name = "随机案例ToolStripMenuItem"
        Me.随机案例ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.随机案例ToolStripMenuItem.Text = "随机案例"
        Me.随机案例ToolStripMenuItem.ToolTipText = "随机产生一些测试问题"
        '
        '文本换行ToolStripMenuItem
        '
        Me.文本换行ToolStripMenuItem.Name = "文本换行ToolStripMenuItem"
        Me.文本换行ToolStripMenuItem.Size = New System.Drawing.Size(180, 24)
        Me.文本换行ToolStripMenuItem.Text = "文本换行"
        '
        'RichTextBox_Res
        '
        Me.RichTextBox_Res.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Res.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox_Res.Name = "RichTextBox_Res"
        Me.RichTextBox_Res.Size = New System.Drawing.Size(1047, 167)
        Me.RichTextBox_Res.TabIndex = 1
        Me.RichTextBox_Res.Text = ""
        '
        'Button_Solve
        '
        Me.Button_Solve.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Solve.Location = New System.Drawing.Point(976, 7)
        Me.Button_Solve.Name = "Button_Solve"
        Me.Button_Solve.Size = New System.Drawing.Size(75, 28)
        Me.Button_Solve.TabIndex = 3
        Me.Button_Solve.Text = "求解"
        Me.Button_Solve.UseVisualStyleBackColor = True
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(180, 24)
        Me.ToolStripMenuItem3.Text = "打开"
        '
        'FormProg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1055, 718)
        Me.Controls.Add(Me.Button_Solve)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormProg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "规划求解"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents RichTextBox_Code As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox_Res As System.Windows.Forms.RichTextBox
    Friend WithEvents Button_Solve As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 情况ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 随机案例ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 文本换行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
End Class
