<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDimensionless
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDimensionless))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox_Length = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Weight = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBox_Match = New System.Windows.Forms.CheckBox()
        Me.ComboBox_K = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBox_A = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox_Mol = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Temp = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Time = New System.Windows.Forms.ComboBox()
        Me.ComboBox_0 = New System.Windows.Forms.ComboBox()
        Me.TextBox_0 = New System.Windows.Forms.TextBox()
        Me.Label_0 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(8, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 21)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "长度"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label3.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(8, 69)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 21)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "质量"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label4.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(8, 105)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 21)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "时间"
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label5.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(255, 34)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 21)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "温度"
        '
        'ComboBox_Length
        '
        Me.ComboBox_Length.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Length.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ComboBox_Length.FormattingEnabled = true
        Me.ComboBox_Length.Location = New System.Drawing.Point(54, 30)
        Me.ComboBox_Length.Name = "ComboBox_Length"
        Me.ComboBox_Length.Size = New System.Drawing.Size(161, 28)
        Me.ComboBox_Length.TabIndex = 24
        '
        'ComboBox_Weight
        '
        Me.ComboBox_Weight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Weight.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ComboBox_Weight.FormattingEnabled = true
        Me.ComboBox_Weight.Location = New System.Drawing.Point(54, 66)
        Me.ComboBox_Weight.Name = "ComboBox_Weight"
        Me.ComboBox_Weight.Size = New System.Drawing.Size(161, 28)
        Me.ComboBox_Weight.TabIndex = 25
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox_Match)
        Me.GroupBox1.Controls.Add(Me.ComboBox_K)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ComboBox_A)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Mol)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Temp)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Time)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Weight)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Length)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(746, 142)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "国际基本单位"
        '
        'CheckBox_Match
        '
        Me.CheckBox_Match.AutoSize = true
        Me.CheckBox_Match.Checked = true
        Me.CheckBox_Match.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Match.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.CheckBox_Match.Location = New System.Drawing.Point(655, 106)
        Me.CheckBox_Match.Name = "CheckBox_Match"
        Me.CheckBox_Match.Size = New System.Drawing.Size(84, 24)
        Me.CheckBox_Match.TabIndex = 34
        Me.CheckBox_Match.Text = "自动匹配"
        Me.CheckBox_Match.UseVisualStyleBackColor = true
        '
        'ComboBox_K
        '
        Me.ComboBox_K.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_K.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ComboBox_K.FormattingEnabled = true
        Me.ComboBox_K.Location = New System.Drawing.Point(573, 66)
        Me.ComboBox_K.Name = "ComboBox_K"
        Me.ComboBox_K.Size = New System.Drawing.Size(161, 28)
        Me.ComboBox_K.TabIndex = 33
        '
        'Label8
        '
        Me.Label8.AutoSize = true
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label8.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(495, 70)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 21)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "发光强度"
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label7.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(495, 33)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 21)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "物质的量"
        '
        'ComboBox_A
        '
        Me.ComboBox_A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_A.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ComboBox_A.FormattingEnabled = true
        Me.ComboBox_A.Location = New System.Drawing.Point(301, 66)
        Me.ComboBox_A.Name = "ComboBox_A"
        Me.ComboBox_A.Size = New System.Drawing.Size(161, 28)
        Me.ComboBox_A.TabIndex = 30
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label6.Font = New System.Drawing.Font("微软雅黑", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(255, 69)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 21)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "电流"
        '
        'ComboBox_Mol
        '
        Me.ComboBox_Mol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Mol.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ComboBox_Mol.FormattingEnabled = true
        Me.ComboBox_Mol.Location = New System.Drawing.Point(573, 30)
        Me.ComboBox_Mol.Name = "ComboBox_Mol"
        Me.ComboBox_Mol.Size = New System.Drawing.Size(161, 28)
        Me.ComboBox_Mol.TabIndex = 28
        '
        'ComboBox_Temp
        '
        Me.ComboBox_Temp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Temp.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ComboBox_Temp.FormattingEnabled = true
        Me.ComboBox_Temp.Items.AddRange(New Object() {"°C(摄氏度)"})
        Me.ComboBox_Temp.Location = New System.Drawing.Point(301, 30)
        Me.ComboBox_Temp.Name = "ComboBox_Temp"
        Me.ComboBox_Temp.Size = New System.Drawing.Size(161, 28)
        Me.ComboBox_Temp.TabIndex = 27
        '
        'ComboBox_Time
        '
        Me.ComboBox_Time.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Time.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ComboBox_Time.FormattingEnabled = true
        Me.ComboBox_Time.Location = New System.Drawing.Point(54, 102)
        Me.ComboBox_Time.Name = "ComboBox_Time"
        Me.ComboBox_Time.Size = New System.Drawing.Size(161, 28)
        Me.ComboBox_Time.TabIndex = 26
        '
        'ComboBox_0
        '
        Me.ComboBox_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_0.Font = New System.Drawing.Font("微软雅黑", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ComboBox_0.FormattingEnabled = true
        Me.ComboBox_0.Location = New System.Drawing.Point(229, 155)
        Me.ComboBox_0.Name = "ComboBox_0"
        Me.ComboBox_0.Size = New System.Drawing.Size(83, 25)
        Me.ComboBox_0.TabIndex = 25
        '
        'TextBox_0
        '
        Me.TextBox_0.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.TextBox_0.Location = New System.Drawing.Point(66, 155)
        Me.TextBox_0.Name = "TextBox_0"
        Me.TextBox_0.Size = New System.Drawing.Size(161, 26)
        Me.TextBox_0.TabIndex = 26
        Me.TextBox_0.Text = "12356"
        '
        'Label_0
        '
        Me.Label_0.AutoSize = true
        Me.Label_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_0.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_0.ForeColor = System.Drawing.Color.Black
        Me.Label_0.Location = New System.Drawing.Point(12, 158)
        Me.Label_0.Name = "Label_0"
        Me.Label_0.Size = New System.Drawing.Size(51, 20)
        Me.Label_0.TabIndex = 27
        Me.Label_0.Text = "渗透率"
        '
        'FormDimensionless
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(770, 570)
        Me.Controls.Add(Me.Label_0)
        Me.Controls.Add(Me.TextBox_0)
        Me.Controls.Add(Me.ComboBox_0)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "FormDimensionless"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "单位量纲"
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Length As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Weight As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_K As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_A As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Mol As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Temp As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Time As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_0 As ComboBox
    Friend WithEvents TextBox_0 As TextBox
    Friend WithEvents Label_0 As Label
    Friend WithEvents CheckBox_Match As CheckBox
End Class
