<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormUnitConversion
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormUnitConversion))
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox_16 = New System.Windows.Forms.TextBox()
        Me.Label_16 = New System.Windows.Forms.Label()
        Me.Label_10 = New System.Windows.Forms.Label()
        Me.TextBox_10 = New System.Windows.Forms.TextBox()
        Me.Label_2 = New System.Windows.Forms.Label()
        Me.TextBox_2 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"温度", "蒸汽", "进制"})
        Me.ComboBox1.Location = New System.Drawing.Point(20, 9)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(205, 29)
        Me.ComboBox1.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(222, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(158, 21)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "面价牛顿/压力(MPa)"
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(20, 49)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(205, 29)
        Me.TextBox1.TabIndex = 17
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(2, 39)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(766, 4)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        '
        'TextBox_16
        '
        Me.TextBox_16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_16.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox_16.Location = New System.Drawing.Point(19, 147)
        Me.TextBox_16.Name = "TextBox_16"
        Me.TextBox_16.Size = New System.Drawing.Size(739, 29)
        Me.TextBox_16.TabIndex = 19
        '
        'Label_16
        '
        Me.Label_16.AutoSize = True
        Me.Label_16.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_16.Location = New System.Drawing.Point(16, 123)
        Me.Label_16.Name = "Label_16"
        Me.Label_16.Size = New System.Drawing.Size(60, 21)
        Me.Label_16.TabIndex = 20
        Me.Label_16.Text = "16进制"
        '
        'Label_10
        '
        Me.Label_10.AutoSize = True
        Me.Label_10.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_10.Location = New System.Drawing.Point(16, 184)
        Me.Label_10.Name = "Label_10"
        Me.Label_10.Size = New System.Drawing.Size(60, 21)
        Me.Label_10.TabIndex = 22
        Me.Label_10.Text = "10进制"
        '
        'TextBox_10
        '
        Me.TextBox_10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_10.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox_10.Location = New System.Drawing.Point(19, 208)
        Me.TextBox_10.Name = "TextBox_10"
        Me.TextBox_10.Size = New System.Drawing.Size(739, 29)
        Me.TextBox_10.TabIndex = 21
        '
        'Label_2
        '
        Me.Label_2.AutoSize = True
        Me.Label_2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_2.Location = New System.Drawing.Point(17, 245)
        Me.Label_2.Name = "Label_2"
        Me.Label_2.Size = New System.Drawing.Size(51, 21)
        Me.Label_2.TabIndex = 24
        Me.Label_2.Text = "2进制"
        '
        'TextBox_2
        '
        Me.TextBox_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox_2.Location = New System.Drawing.Point(19, 269)
        Me.TextBox_2.Name = "TextBox_2"
        Me.TextBox_2.Size = New System.Drawing.Size(739, 29)
        Me.TextBox_2.TabIndex = 23
        '
        'FormUnitConversion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(770, 570)
        Me.Controls.Add(Me.Label_2)
        Me.Controls.Add(Me.TextBox_2)
        Me.Controls.Add(Me.Label_10)
        Me.Controls.Add(Me.TextBox_10)
        Me.Controls.Add(Me.Label_16)
        Me.Controls.Add(Me.TextBox_16)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormUnitConversion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "单位换算"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TextBox_16 As TextBox
    Friend WithEvents Label_16 As Label
    Friend WithEvents Label_10 As Label
    Friend WithEvents TextBox_10 As TextBox
    Friend WithEvents Label_2 As Label
    Friend WithEvents TextBox_2 As TextBox
End Class
