<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSVM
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_x = New System.Windows.Forms.ComboBox()
        Me.ComboBox_y = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox_damp = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboBox_Type = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_a = New System.Windows.Forms.TextBox()
        Me.TextBox_b = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox_c = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NumericUpDown_m = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_n = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.NumericUpDown_R = New System.Windows.Forms.NumericUpDown()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDown_m, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_n, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_R, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(299, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "输入"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(299, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 21)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "输出"
        '
        'ComboBox_x
        '
        Me.ComboBox_x.FormattingEnabled = True
        Me.ComboBox_x.Location = New System.Drawing.Point(379, 24)
        Me.ComboBox_x.Name = "ComboBox_x"
        Me.ComboBox_x.Size = New System.Drawing.Size(184, 29)
        Me.ComboBox_x.TabIndex = 2
        '
        'ComboBox_y
        '
        Me.ComboBox_y.FormattingEnabled = True
        Me.ComboBox_y.Location = New System.Drawing.Point(379, 65)
        Me.ComboBox_y.Name = "ComboBox_y"
        Me.ComboBox_y.Size = New System.Drawing.Size(184, 29)
        Me.ComboBox_y.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(299, 109)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 21)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "惩罚系数"
        '
        'TextBox_damp
        '
        Me.TextBox_damp.Location = New System.Drawing.Point(379, 106)
        Me.TextBox_damp.Name = "TextBox_damp"
        Me.TextBox_damp.Size = New System.Drawing.Size(184, 29)
        Me.TextBox_damp.TabIndex = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox_c)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.TextBox_b)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TextBox_a)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Type)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(263, 198)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "核函数"
        '
        'ComboBox_Type
        '
        Me.ComboBox_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Type.FormattingEnabled = True
        Me.ComboBox_Type.Items.AddRange(New Object() {"Cauchy   ", "Circular ", "Exp      ", "Gauss    ", "InvMQuad ", "Line     ", "MQuad    ", "Poly     ", "RQuad    ", "Sigmod   ", "Spherical"})
        Me.ComboBox_Type.Location = New System.Drawing.Point(67, 28)
        Me.ComboBox_Type.Name = "ComboBox_Type"
        Me.ComboBox_Type.Size = New System.Drawing.Size(178, 29)
        Me.ComboBox_Type.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 21)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "类型"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 70)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 21)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "a"
        '
        'TextBox_a
        '
        Me.TextBox_a.Location = New System.Drawing.Point(67, 70)
        Me.TextBox_a.Name = "TextBox_a"
        Me.TextBox_a.Size = New System.Drawing.Size(178, 29)
        Me.TextBox_a.TabIndex = 11
        '
        'TextBox_b
        '
        Me.TextBox_b.Location = New System.Drawing.Point(67, 112)
        Me.TextBox_b.Name = "TextBox_b"
        Me.TextBox_b.Size = New System.Drawing.Size(178, 29)
        Me.TextBox_b.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(20, 21)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "b"
        '
        'TextBox_c
        '
        Me.TextBox_c.Location = New System.Drawing.Point(67, 154)
        Me.TextBox_c.Name = "TextBox_c"
        Me.TextBox_c.Size = New System.Drawing.Size(178, 29)
        Me.TextBox_c.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 154)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 21)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "c"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(603, 27)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(138, 21)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "目标更新次数上限"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(604, 68)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(138, 21)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "变量更新次数上限"
        '
        'NumericUpDown_m
        '
        Me.NumericUpDown_m.Location = New System.Drawing.Point(749, 24)
        Me.NumericUpDown_m.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_m.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_m.Name = "NumericUpDown_m"
        Me.NumericUpDown_m.Size = New System.Drawing.Size(157, 29)
        Me.NumericUpDown_m.TabIndex = 11
        Me.NumericUpDown_m.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'NumericUpDown_n
        '
        Me.NumericUpDown_n.Location = New System.Drawing.Point(748, 66)
        Me.NumericUpDown_n.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_n.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_n.Name = "NumericUpDown_n"
        Me.NumericUpDown_n.Size = New System.Drawing.Size(158, 29)
        Me.NumericUpDown_n.TabIndex = 12
        Me.NumericUpDown_n.Value = New Decimal(New Integer() {10000, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(604, 109)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(146, 21)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "停止迭代正确率(%)"
        '
        'NumericUpDown_R
        '
        Me.NumericUpDown_R.Location = New System.Drawing.Point(748, 106)
        Me.NumericUpDown_R.Name = "NumericUpDown_R"
        Me.NumericUpDown_R.Size = New System.Drawing.Size(158, 29)
        Me.NumericUpDown_R.TabIndex = 18
        Me.NumericUpDown_R.Value = New Decimal(New Integer() {99, 0, 0, 0})
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(715, 177)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 33)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "计算"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(818, 177)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 33)
        Me.Button2.TabIndex = 20
        Me.Button2.Text = "终止"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(12, 216)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(894, 269)
        Me.RichTextBox1.TabIndex = 21
        Me.RichTextBox1.Text = ""
        '
        'FormSVM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(919, 497)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.NumericUpDown_R)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.NumericUpDown_n)
        Me.Controls.Add(Me.NumericUpDown_m)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TextBox_damp)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox_y)
        Me.Controls.Add(Me.ComboBox_x)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.Name = "FormSVM"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormSVM"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDown_m, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_n, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_R, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboBox_x As ComboBox
    Friend WithEvents ComboBox_y As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox_damp As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboBox_Type As ComboBox
    Friend WithEvents TextBox_c As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBox_b As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox_a As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents NumericUpDown_m As NumericUpDown
    Friend WithEvents NumericUpDown_n As NumericUpDown
    Friend WithEvents Label11 As Label
    Friend WithEvents NumericUpDown_R As NumericUpDown
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents RichTextBox1 As RichTextBox
End Class
