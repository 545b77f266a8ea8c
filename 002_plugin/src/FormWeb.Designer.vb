<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWeb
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
        Me.ComboBox_Method = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_time = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox_tryNum = New System.Windows.Forms.ComboBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.RadioButton0 = New System.Windows.Forms.RadioButton()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.RadioButton16 = New System.Windows.Forms.RadioButton()
        Me.RichTextBox_input = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RichTextBox_res = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox_links = New System.Windows.Forms.ComboBox()
        Me.Button_run = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button_Stop = New System.Windows.Forms.Button()
        Me.CheckBox_res16 = New System.Windows.Forms.CheckBox()
        Me.Label_disp = New System.Windows.Forms.Label()
        Me.CheckBox_append = New System.Windows.Forms.CheckBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBox_Method
        '
        Me.ComboBox_Method.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Method.FormattingEnabled = True
        Me.ComboBox_Method.Items.AddRange(New Object() {"HTTP: GET", "HTTP: POST", "TCP", "Web"})
        Me.ComboBox_Method.Location = New System.Drawing.Point(92, 9)
        Me.ComboBox_Method.Name = "ComboBox_Method"
        Me.ComboBox_Method.Size = New System.Drawing.Size(168, 29)
        Me.ComboBox_Method.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "访问方式"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "最大超时"
        '
        'ComboBox_time
        '
        Me.ComboBox_time.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_time.FormattingEnabled = True
        Me.ComboBox_time.Items.AddRange(New Object() {"10ms", "50ms", "100ms", "500ms", "1000ms", "2000ms", "3000ms", "5000ms", "10000ms", "50000ms", "100000ms", "500000ms", "1200000ms"})
        Me.ComboBox_time.Location = New System.Drawing.Point(92, 52)
        Me.ComboBox_time.Name = "ComboBox_time"
        Me.ComboBox_time.Size = New System.Drawing.Size(168, 29)
        Me.ComboBox_time.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 21)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "尝试次数"
        '
        'ComboBox_tryNum
        '
        Me.ComboBox_tryNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_tryNum.FormattingEnabled = True
        Me.ComboBox_tryNum.Items.AddRange(New Object() {"1", "5", "10", "100", "1000", "10000", "100000", "10000000", "0"})
        Me.ComboBox_tryNum.Location = New System.Drawing.Point(92, 94)
        Me.ComboBox_tryNum.Name = "ComboBox_tryNum"
        Me.ComboBox_tryNum.Size = New System.Drawing.Size(168, 29)
        Me.ComboBox_tryNum.TabIndex = 6
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 174)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.RadioButton0)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RadioButton10)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RadioButton16)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RichTextBox_input)
        Me.SplitContainer1.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.RichTextBox_res)
        Me.SplitContainer1.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplitContainer1.Size = New System.Drawing.Size(1074, 427)
        Me.SplitContainer1.SplitterDistance = 135
        Me.SplitContainer1.TabIndex = 7
        '
        'RadioButton0
        '
        Me.RadioButton0.AutoSize = True
        Me.RadioButton0.Checked = True
        Me.RadioButton0.Location = New System.Drawing.Point(313, 6)
        Me.RadioButton0.Name = "RadioButton0"
        Me.RadioButton0.Size = New System.Drawing.Size(60, 25)
        Me.RadioButton0.TabIndex = 3
        Me.RadioButton0.TabStop = True
        Me.RadioButton0.Text = "文本"
        Me.RadioButton0.UseVisualStyleBackColor = True
        '
        'RadioButton10
        '
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Location = New System.Drawing.Point(156, 6)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Size = New System.Drawing.Size(110, 25)
        Me.RadioButton10.TabIndex = 2
        Me.RadioButton10.Text = "10进制字节"
        Me.RadioButton10.UseVisualStyleBackColor = True
        '
        'RadioButton16
        '
        Me.RadioButton16.AutoSize = True
        Me.RadioButton16.Location = New System.Drawing.Point(4, 6)
        Me.RadioButton16.Name = "RadioButton16"
        Me.RadioButton16.Size = New System.Drawing.Size(110, 25)
        Me.RadioButton16.TabIndex = 1
        Me.RadioButton16.Text = "16进制字节"
        Me.RadioButton16.UseVisualStyleBackColor = True
        '
        'RichTextBox_input
        '
        Me.RichTextBox_input.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_input.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_input.Location = New System.Drawing.Point(4, 37)
        Me.RichTextBox_input.Name = "RichTextBox_input"
        Me.RichTextBox_input.Size = New System.Drawing.Size(1065, 91)
        Me.RichTextBox_input.TabIndex = 0
        Me.RichTextBox_input.Text = ""
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem, Me.粘贴ToolStripMenuItem, Me.剪切ToolStripMenuItem, Me.清空ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(109, 100)
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'RichTextBox_res
        '
        Me.RichTextBox_res.ContextMenuStrip = Me.ContextMenuStrip2
        Me.RichTextBox_res.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_res.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox_res.Name = "RichTextBox_res"
        Me.RichTextBox_res.Size = New System.Drawing.Size(1074, 288)
        Me.RichTextBox_res.TabIndex = 1
        Me.RichTextBox_res.Text = ""
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(109, 100)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem1.Text = "复制"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem2.Text = "粘贴"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem3.Text = "剪切"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem4.Text = "清空"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 139)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 21)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "访问链接"
        '
        'ComboBox_links
        '
        Me.ComboBox_links.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_links.FormattingEnabled = True
        Me.ComboBox_links.Items.AddRange(New Object() {"http://www.baidu.com:80"})
        Me.ComboBox_links.Location = New System.Drawing.Point(92, 136)
        Me.ComboBox_links.Name = "ComboBox_links"
        Me.ComboBox_links.Size = New System.Drawing.Size(994, 29)
        Me.ComboBox_links.TabIndex = 9
        '
        'Button_run
        '
        Me.Button_run.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_run.Location = New System.Drawing.Point(1000, 607)
        Me.Button_run.Name = "Button_run"
        Me.Button_run.Size = New System.Drawing.Size(86, 32)
        Me.Button_run.TabIndex = 10
        Me.Button_run.Text = "执行"
        Me.Button_run.UseVisualStyleBackColor = True
        '
        'Button_Stop
        '
        Me.Button_Stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Stop.Location = New System.Drawing.Point(899, 608)
        Me.Button_Stop.Name = "Button_Stop"
        Me.Button_Stop.Size = New System.Drawing.Size(86, 32)
        Me.Button_Stop.TabIndex = 11
        Me.Button_Stop.Text = "停止"
        Me.Button_Stop.UseVisualStyleBackColor = True
        '
        'CheckBox_res16
        '
        Me.CheckBox_res16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_res16.AutoSize = True
        Me.CheckBox_res16.Location = New System.Drawing.Point(12, 612)
        Me.CheckBox_res16.Name = "CheckBox_res16"
        Me.CheckBox_res16.Size = New System.Drawing.Size(223, 25)
        Me.CheckBox_res16.TabIndex = 12
        Me.CheckBox_res16.Text = "返回结果以16进制字节表示"
        Me.CheckBox_res16.UseVisualStyleBackColor = True
        '
        'Label_disp
        '
        Me.Label_disp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_disp.AutoSize = True
        Me.Label_disp.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_disp.Location = New System.Drawing.Point(394, 613)
        Me.Label_disp.Name = "Label_disp"
        Me.Label_disp.Size = New System.Drawing.Size(22, 21)
        Me.Label_disp.TabIndex = 13
        Me.Label_disp.Text = "..."
        '
        'CheckBox_append
        '
        Me.CheckBox_append.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_append.AutoSize = True
        Me.CheckBox_append.Location = New System.Drawing.Point(273, 612)
        Me.CheckBox_append.Name = "CheckBox_append"
        Me.CheckBox_append.Size = New System.Drawing.Size(93, 25)
        Me.CheckBox_append.TabIndex = 14
        Me.CheckBox_append.Text = "结果追加"
        Me.CheckBox_append.UseVisualStyleBackColor = True
        '
        'FormWeb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1090, 651)
        Me.Controls.Add(Me.CheckBox_append)
        Me.Controls.Add(Me.Label_disp)
        Me.Controls.Add(Me.CheckBox_res16)
        Me.Controls.Add(Me.Button_Stop)
        Me.Controls.Add(Me.Button_run)
        Me.Controls.Add(Me.ComboBox_links)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ComboBox_tryNum)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox_time)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox_Method)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormWeb"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "网络调试"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComboBox_Method As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboBox_time As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ComboBox_tryNum As ComboBox
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents RadioButton0 As RadioButton
    Friend WithEvents RadioButton10 As RadioButton
    Friend WithEvents RadioButton16 As RadioButton
    Friend WithEvents RichTextBox_input As RichTextBox
    Friend WithEvents RichTextBox_res As RichTextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboBox_links As ComboBox
    Friend WithEvents Button_run As Button
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Button_Stop As Button
    Friend WithEvents CheckBox_res16 As CheckBox
    Friend WithEvents Label_disp As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents CheckBox_append As CheckBox
End Class
