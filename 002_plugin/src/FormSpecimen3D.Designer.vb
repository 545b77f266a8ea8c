<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSpecimen3D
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSpecimen3D))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_Angle1 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_Angle2 = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button_TopColor = New System.Windows.Forms.Button()
        Me.Button_FillColor = New System.Windows.Forms.Button()
        Me.CheckBox_DispColorBar = New System.Windows.Forms.CheckBox()
        Me.Button_save = New System.Windows.Forms.Button()
        Me.CheckBox_dispZ = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown_FontSize = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Angle1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Angle2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_FontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 5)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(805, 717)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(817, 14)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "俯视角"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(817, 55)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "方位角"
        '
        'NumericUpDown_Angle1
        '
        Me.NumericUpDown_Angle1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_Angle1.Font = New System.Drawing.Font("微软雅黑", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_Angle1.Location = New System.Drawing.Point(898, 10)
        Me.NumericUpDown_Angle1.Maximum = New Decimal(New Integer() {181, 0, 0, 0})
        Me.NumericUpDown_Angle1.Minimum = New Decimal(New Integer() {181, 0, 0, -2147483648})
        Me.NumericUpDown_Angle1.Name = "NumericUpDown_Angle1"
        Me.NumericUpDown_Angle1.Size = New System.Drawing.Size(157, 33)
        Me.NumericUpDown_Angle1.TabIndex = 3
        '
        'NumericUpDown_Angle2
        '
        Me.NumericUpDown_Angle2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_Angle2.Font = New System.Drawing.Font("微软雅黑", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_Angle2.Location = New System.Drawing.Point(898, 53)
        Me.NumericUpDown_Angle2.Maximum = New Decimal(New Integer() {181, 0, 0, 0})
        Me.NumericUpDown_Angle2.Minimum = New Decimal(New Integer() {181, 0, 0, -2147483648})
        Me.NumericUpDown_Angle2.Name = "NumericUpDown_Angle2"
        Me.NumericUpDown_Angle2.Size = New System.Drawing.Size(157, 33)
        Me.NumericUpDown_Angle2.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(817, 148)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 21)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "顶部颜色"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(817, 193)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 21)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "区域颜色"
        '
        'Button_TopColor
        '
        Me.Button_TopColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_TopColor.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Button_TopColor.FlatAppearance.BorderSize = 0
        Me.Button_TopColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_TopColor.Location = New System.Drawing.Point(898, 139)
        Me.Button_TopColor.Name = "Button_TopColor"
        Me.Button_TopColor.Size = New System.Drawing.Size(157, 39)
        Me.Button_TopColor.TabIndex = 7
        Me.Button_TopColor.UseVisualStyleBackColor = False
        '
        'Button_FillColor
        '
        Me.Button_FillColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_FillColor.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Button_FillColor.FlatAppearance.BorderSize = 0
        Me.Button_FillColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_FillColor.Location = New System.Drawing.Point(898, 184)
        Me.Button_FillColor.Name = "Button_FillColor"
        Me.Button_FillColor.Size = New System.Drawing.Size(157, 39)
        Me.Button_FillColor.TabIndex = 8
        Me.Button_FillColor.UseVisualStyleBackColor = False
        '
        'CheckBox_DispColorBar
        '
        Me.CheckBox_DispColorBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_DispColorBar.AutoSize = True
        Me.CheckBox_DispColorBar.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox_DispColorBar.Location = New System.Drawing.Point(898, 266)
        Me.CheckBox_DispColorBar.Name = "CheckBox_DispColorBar"
        Me.CheckBox_DispColorBar.Size = New System.Drawing.Size(109, 25)
        Me.CheckBox_DispColorBar.TabIndex = 9
        Me.CheckBox_DispColorBar.Text = "显示颜色柱"
        Me.CheckBox_DispColorBar.UseVisualStyleBackColor = True
        '
        'Button_save
        '
        Me.Button_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_save.Location = New System.Drawing.Point(898, 673)
        Me.Button_save.Name = "Button_save"
        Me.Button_save.Size = New System.Drawing.Size(157, 39)
        Me.Button_save.TabIndex = 10
        Me.Button_save.Text = "保存图像"
        Me.Button_save.UseVisualStyleBackColor = True
        '
        'CheckBox_dispZ
        '
        Me.CheckBox_dispZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_dispZ.AutoSize = True
        Me.CheckBox_dispZ.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox_dispZ.Location = New System.Drawing.Point(905, 235)
        Me.CheckBox_dispZ.Name = "CheckBox_dispZ"
        Me.CheckBox_dispZ.Size = New System.Drawing.Size(101, 25)
        Me.CheckBox_dispZ.TabIndex = 11
        Me.CheckBox_dispZ.Text = "显示z方向"
        Me.CheckBox_dispZ.UseVisualStyleBackColor = True
        '
        'NumericUpDown_FontSize
        '
        Me.NumericUpDown_FontSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_FontSize.Font = New System.Drawing.Font("微软雅黑", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_FontSize.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_FontSize.Location = New System.Drawing.Point(898, 96)
        Me.NumericUpDown_FontSize.Maximum = New Decimal(New Integer() {36, 0, 0, 0})
        Me.NumericUpDown_FontSize.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_FontSize.Name = "NumericUpDown_FontSize"
        Me.NumericUpDown_FontSize.Size = New System.Drawing.Size(157, 33)
        Me.NumericUpDown_FontSize.TabIndex = 12
        Me.NumericUpDown_FontSize.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(817, 101)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 21)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "点尺寸"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Location = New System.Drawing.Point(821, 297)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(230, 370)
        Me.Panel1.TabIndex = 14
        '
        'FormSpecimen3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1063, 724)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.NumericUpDown_FontSize)
        Me.Controls.Add(Me.CheckBox_dispZ)
        Me.Controls.Add(Me.Button_save)
        Me.Controls.Add(Me.CheckBox_DispColorBar)
        Me.Controls.Add(Me.Button_FillColor)
        Me.Controls.Add(Me.Button_TopColor)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NumericUpDown_Angle2)
        Me.Controls.Add(Me.NumericUpDown_Angle1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormSpecimen3D"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "3D试件"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Angle1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Angle2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_FontSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_Angle1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_Angle2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button_TopColor As System.Windows.Forms.Button
    Friend WithEvents Button_FillColor As System.Windows.Forms.Button
    Friend WithEvents CheckBox_DispColorBar As System.Windows.Forms.CheckBox
    Friend WithEvents Button_save As System.Windows.Forms.Button
    Friend WithEvents CheckBox_dispZ As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown_FontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
