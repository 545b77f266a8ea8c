<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGame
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

    '注意:  以下是 Windows 窗体设计器所必需的过程
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGame))
        Me.TextBox_Main = New System.Windows.Forms.TextBox()
        Me.Button_Test = New System.Windows.Forms.Button()
        Me.Button_Solve = New System.Windows.Forms.Button()
        Me.Button_New = New System.Windows.Forms.Button()
        Me.NumericUpDown_n = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label_Time = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button_Redo = New System.Windows.Forms.Button()
        Me.CheckBox_Gauss = New System.Windows.Forms.CheckBox()
        CType(Me.NumericUpDown_n, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox_Main
        '
        Me.TextBox_Main.Location = New System.Drawing.Point(100, 106)
        Me.TextBox_Main.Margin = New System.Windows.Forms.Padding(5)
        Me.TextBox_Main.Name = "TextBox_Main"
        Me.TextBox_Main.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox_Main.Size = New System.Drawing.Size(29, 29)
        Me.TextBox_Main.TabIndex = 0
        Me.TextBox_Main.Text = "1"
        Me.TextBox_Main.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Button_Test
        '
        Me.Button_Test.FlatAppearance.BorderSize = 0
        Me.Button_Test.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button_Test.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button_Test.Location = New System.Drawing.Point(472, 91)
        Me.Button_Test.Name = "Button_Test"
        Me.Button_Test.Size = New System.Drawing.Size(75, 35)
        Me.Button_Test.TabIndex = 13
        Me.Button_Test.Text = "核验"
        Me.Button_Test.UseVisualStyleBackColor = True
        '
        'Button_Solve
        '
        Me.Button_Solve.BackColor = System.Drawing.Color.Transparent
        Me.Button_Solve.FlatAppearance.BorderSize = 0
        Me.Button_Solve.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.Button_Solve.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button_Solve.Location = New System.Drawing.Point(472, 132)
        Me.Button_Solve.Name = "Button_Solve"
        Me.Button_Solve.Size = New System.Drawing.Size(75, 35)
        Me.Button_Solve.TabIndex = 14
        Me.Button_Solve.Text = "求解"
        Me.Button_Solve.UseVisualStyleBackColor = False
        '
        'Button_New
        '
        Me.Button_New.BackColor = System.Drawing.Color.Transparent
        Me.Button_New.FlatAppearance.BorderSize = 0
        Me.Button_New.FlatAppearance.MouseDownBackColor = System.Drawing.Color.RosyBrown
        Me.Button_New.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button_New.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_New.Location = New System.Drawing.Point(472, 9)
        Me.Button_New.Name = "Button_New"
        Me.Button_New.Size = New System.Drawing.Size(75, 35)
        Me.Button_New.TabIndex = 15
        Me.Button_New.Text = "更新"
        Me.Button_New.UseVisualStyleBackColor = False
        '
        'NumericUpDown_n
        '
        Me.NumericUpDown_n.Location = New System.Drawing.Point(474, 179)
        Me.NumericUpDown_n.Maximum = New Decimal(New Integer() {81, 0, 0, 0})
        Me.NumericUpDown_n.Name = "NumericUpDown_n"
        Me.NumericUpDown_n.Size = New System.Drawing.Size(73, 29)
        Me.NumericUpDown_n.TabIndex = 17
        Me.NumericUpDown_n.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(472, 231)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 21)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "时间:"
        '
        'Label_Time
        '
        Me.Label_Time.AutoSize = True
        Me.Label_Time.BackColor = System.Drawing.Color.Transparent
        Me.Label_Time.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label_Time.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_Time.ForeColor = System.Drawing.Color.Maroon
        Me.Label_Time.Location = New System.Drawing.Point(472, 330)
        Me.Label_Time.Name = "Label_Time"
        Me.Label_Time.Size = New System.Drawing.Size(0, 21)
        Me.Label_Time.TabIndex = 21
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Button_Redo
        '
        Me.Button_Redo.BackColor = System.Drawing.Color.Transparent
        Me.Button_Redo.FlatAppearance.BorderSize = 0
        Me.Button_Redo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.Button_Redo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button_Redo.Location = New System.Drawing.Point(472, 50)
        Me.Button_Redo.Name = "Button_Redo"
        Me.Button_Redo.Size = New System.Drawing.Size(75, 35)
        Me.Button_Redo.TabIndex = 22
        Me.Button_Redo.Text = "重置"
        Me.Button_Redo.UseVisualStyleBackColor = False
        '
        'CheckBox_Gauss
        '
        Me.CheckBox_Gauss.AutoSize = True
        Me.CheckBox_Gauss.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox_Gauss.Location = New System.Drawing.Point(476, 283)
        Me.CheckBox_Gauss.Name = "CheckBox_Gauss"
        Me.CheckBox_Gauss.Size = New System.Drawing.Size(56, 24)
        Me.CheckBox_Gauss.TabIndex = 23
        Me.CheckBox_Gauss.Text = "猜测"
        Me.CheckBox_Gauss.UseVisualStyleBackColor = True
        '
        'FormGame
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(563, 477)
        Me.Controls.Add(Me.CheckBox_Gauss)
        Me.Controls.Add(Me.Button_Redo)
        Me.Controls.Add(Me.Label_Time)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NumericUpDown_n)
        Me.Controls.Add(Me.Button_New)
        Me.Controls.Add(Me.Button_Solve)
        Me.Controls.Add(Me.Button_Test)
        Me.Controls.Add(Me.TextBox_Main)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.Name = "FormGame"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数独游戏"
        CType(Me.NumericUpDown_n, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBox_Main As TextBox
    Friend WithEvents Button_Test As Button
    Friend WithEvents Button_Solve As Button
    Friend WithEvents Button_New As Button
    Friend WithEvents NumericUpDown_n As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents Label_Time As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Button_Redo As Button
    Friend WithEvents CheckBox_Gauss As CheckBox
End Class
