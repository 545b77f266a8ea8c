<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSpecialFit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSpecialFit))
        Me.Button_Run = New System.Windows.Forms.Button()
        Me.Button_Stop = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label_MinError = New System.Windows.Forms.Label()
        Me.Label_CurrentError = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RichTextBox_Code = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.情空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.打开ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.另存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.说明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.格式化ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBox_Fun = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_LoopSum = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RichTextBox_Cout = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ListBox_Tip = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label_IterSum = New System.Windows.Forms.Label()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Run
        '
        Me.Button_Run.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Run.BackColor = System.Drawing.Color.Transparent
        Me.Button_Run.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Run.Location = New System.Drawing.Point(708, 492)
        Me.Button_Run.Name = "Button_Run"
        Me.Button_Run.Size = New System.Drawing.Size(156, 35)
        Me.Button_Run.TabIndex = 75
        Me.Button_Run.Text = "求解"
        Me.Button_Run.UseVisualStyleBackColor = False
        '
        'Button_Stop
        '
        Me.Button_Stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Stop.BackColor = System.Drawing.Color.Transparent
        Me.Button_Stop.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Stop.Location = New System.Drawing.Point(708, 536)
        Me.Button_Stop.Name = "Button_Stop"
        Me.Button_Stop.Size = New System.Drawing.Size(156, 35)
        Me.Button_Stop.TabIndex = 76
        Me.Button_Stop.Text = "终止"
        Me.Button_Stop.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(416, 453)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 21)
        Me.Label4.TabIndex = 82
        Me.Label4.Text = "最小误差:"
        '
        'Label_MinError
        '
        Me.Label_MinError.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_MinError.AutoSize = True
        Me.Label_MinError.BackColor = System.Drawing.Color.Transparent
        Me.Label_MinError.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_MinError.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_MinError.Location = New System.Drawing.Point(492, 454)
        Me.Label_MinError.Name = "Label_MinError"
        Me.Label_MinError.Size = New System.Drawing.Size(18, 20)
        Me.Label_MinError.TabIndex = 83
        Me.Label_MinError.Text = "..."
        '
        'Label_CurrentError
        '
        Me.Label_CurrentError.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_CurrentError.AutoSize = True
        Me.Label_CurrentError.BackColor = System.Drawing.Color.Transparent
        Me.Label_CurrentError.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_CurrentError.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_CurrentError.Location = New System.Drawing.Point(492, 483)
        Me.Label_CurrentError.Name = "Label_CurrentError"
        Me.Label_CurrentError.Size = New System.Drawing.Size(18, 20)
        Me.Label_CurrentError.TabIndex = 85
        Me.Label_CurrentError.Text = "..."
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(416, 483)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 21)
        Me.Label7.TabIndex = 84
        Me.Label7.Text = "当前误差:"
        '
        'RichTextBox_Code
        '
        Me.RichTextBox_Code.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Code.ContextMenuStrip = Me.ContextMenuStrip2
        Me.RichTextBox_Code.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_Code.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_Code.Location = New System.Drawing.Point(10, 7)
        Me.RichTextBox_Code.Name = "RichTextBox_Code"
        Me.RichTextBox_Code.Size = New System.Drawing.Size(854, 439)
        Me.RichTextBox_Code.TabIndex = 90
        Me.RichTextBox_Code.Text = ""
        Me.RichTextBox_Code.WordWrap = False
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem1, Me.剪切ToolStripMenuItem, Me.粘贴ToolStripMenuItem, Me.全选ToolStripMenuItem1, Me.情空ToolStripMenuItem, Me.ToolStripMenuItem1, Me.打开ToolStripMenuItem, Me.另存ToolStripMenuItem, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.说明ToolStripMenuItem, Me.格式化ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(121, 256)
        '
        '复制ToolStripMenuItem1
        '
        Me.复制ToolStripMenuItem1.Name = "复制ToolStripMenuItem1"
        Me.复制ToolStripMenuItem1.Size = New System.Drawing.Size(120, 24)
        Me.复制ToolStripMenuItem1.Text = "复制"
        '
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        '全选ToolStripMenuItem1
        '
        Me.全选ToolStripMenuItem1.Name = "全选ToolStripMenuItem1"
        Me.全选ToolStripMenuItem1.Size = New System.Drawing.Size(120, 24)
        Me.全选ToolStripMenuItem1.Text = "全选"
        '
        '情空ToolStripMenuItem
        '
        Me.情空ToolStripMenuItem.Name = "情空ToolStripMenuItem"
        Me.情空ToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.情空ToolStripMenuItem.Text = "清空"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(117, 6)
        '
        '打开ToolStripMenuItem
        '
        Me.打开ToolStripMenuItem.Name = "打开ToolStripMenuItem"
        Me.打开ToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.打开ToolStripMenuItem.Text = "打开"
        '
        '另存ToolStripMenuItem
        '
        Me.另存ToolStripMenuItem.Name = "另存ToolStripMenuItem"
        Me.另存ToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.另存ToolStripMenuItem.Text = "另存"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(117, 6)
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(120, 24)
        Me.ToolStripMenuItem4.Text = "字体"
        Me.ToolStripMenuItem4.ToolTipText = "主要为演示设置"
        '
        '说明ToolStripMenuItem
        '
        Me.说明ToolStripMenuItem.Name = "说明ToolStripMenuItem"
        Me.说明ToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.说明ToolStripMenuItem.Text = "说明"
        '
        '格式化ToolStripMenuItem
        '
        Me.格式化ToolStripMenuItem.Name = "格式化ToolStripMenuItem"
        Me.格式化ToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.格式化ToolStripMenuItem.Text = "格式化"
        Me.格式化ToolStripMenuItem.ToolTipText = "1. 对规划问题的约束条件进行格式化" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2. 先复制文本到剪贴板,然后格式化成功后可以粘贴" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3. 每个约束条件以逗号或者分号或者换行符进行分隔"
        '
        'ComboBox_Fun
        '
        Me.ComboBox_Fun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Fun.FormattingEnabled = True
        Me.ComboBox_Fun.Location = New System.Drawing.Point(708, 452)
        Me.ComboBox_Fun.Name = "ComboBox_Fun"
        Me.ComboBox_Fun.Size = New System.Drawing.Size(156, 29)
        Me.ComboBox_Fun.TabIndex = 91
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(660, 453)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 21)
        Me.Label1.TabIndex = 92
        Me.Label1.Text = "模板"
        '
        'Label_LoopSum
        '
        Me.Label_LoopSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_LoopSum.AutoSize = True
        Me.Label_LoopSum.BackColor = System.Drawing.Color.Transparent
        Me.Label_LoopSum.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_LoopSum.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_LoopSum.Location = New System.Drawing.Point(492, 514)
        Me.Label_LoopSum.Name = "Label_LoopSum"
        Me.Label_LoopSum.Size = New System.Drawing.Size(18, 20)
        Me.Label_LoopSum.TabIndex = 94
        Me.Label_LoopSum.Text = "..."
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(416, 514)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 21)
        Me.Label3.TabIndex = 93
        Me.Label3.Text = "循环次数:"
        '
        'RichTextBox_Cout
        '
        Me.RichTextBox_Cout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Cout.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_Cout.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBox_Cout.Location = New System.Drawing.Point(10, 454)
        Me.RichTextBox_Cout.Name = "RichTextBox_Cout"
        Me.RichTextBox_Cout.ReadOnly = True
        Me.RichTextBox_Cout.Size = New System.Drawing.Size(400, 117)
        Me.RichTextBox_Cout.TabIndex = 95
        Me.RichTextBox_Cout.Text = ""
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripSeparator1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(107, 82)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem2.Text = "复制"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem5.Text = "全选"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(106, 24)
        Me.ToolStripMenuItem6.Text = "清空"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(103, 6)
        '
        'ListBox_Tip
        '
        Me.ListBox_Tip.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListBox_Tip.FormattingEnabled = True
        Me.ListBox_Tip.ItemHeight = 20
        Me.ListBox_Tip.Location = New System.Drawing.Point(304, 122)
        Me.ListBox_Tip.Name = "ListBox_Tip"
        Me.ListBox_Tip.Size = New System.Drawing.Size(298, 84)
        Me.ListBox_Tip.TabIndex = 96
        Me.ListBox_Tip.Visible = False
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(416, 546)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 21)
        Me.Label5.TabIndex = 87
        Me.Label5.Text = "迭代次数:"
        '
        'Label_IterSum
        '
        Me.Label_IterSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_IterSum.AutoSize = True
        Me.Label_IterSum.BackColor = System.Drawing.Color.Transparent
        Me.Label_IterSum.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_IterSum.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_IterSum.Location = New System.Drawing.Point(492, 546)
        Me.Label_IterSum.Name = "Label_IterSum"
        Me.Label_IterSum.Size = New System.Drawing.Size(18, 20)
        Me.Label_IterSum.TabIndex = 88
        Me.Label_IterSum.Text = "..."
        '
        'FormSpecialFit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(876, 576)
        Me.Controls.Add(Me.ListBox_Tip)
        Me.Controls.Add(Me.RichTextBox_Cout)
        Me.Controls.Add(Me.Label_LoopSum)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox_Fun)
        Me.Controls.Add(Me.RichTextBox_Code)
        Me.Controls.Add(Me.Label_IterSum)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label_CurrentError)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label_MinError)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button_Stop)
        Me.Controls.Add(Me.Button_Run)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormSpecialFit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "常规优化"
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Run As System.Windows.Forms.Button
    Friend WithEvents Button_Stop As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label_MinError As System.Windows.Forms.Label
    Friend WithEvents Label_CurrentError As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents RichTextBox_Code As System.Windows.Forms.RichTextBox
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 情空ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 打开ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 另存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox_Fun As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_LoopSum As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RichTextBox_Cout As System.Windows.Forms.RichTextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ListBox_Tip As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label_IterSum As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 说明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 格式化ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
End Class
