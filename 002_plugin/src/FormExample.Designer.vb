<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExample
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDown_01Num = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_intNum = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_floatNum = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDown_constraintNum = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox_maxExpress = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_min = New System.Windows.Forms.TextBox()
        Me.TextBox_max = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        CType(Me.NumericUpDown_01Num, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_intNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_floatNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_constraintNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 56)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(106, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "整数变量个数"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 14)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 21)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "01变量个数"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 95)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(122, 21)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "浮点数变量个数"
        '
        'NumericUpDown_01Num
        '
        Me.NumericUpDown_01Num.Location = New System.Drawing.Point(146, 14)
        Me.NumericUpDown_01Num.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.NumericUpDown_01Num.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_01Num.Name = "NumericUpDown_01Num"
        Me.NumericUpDown_01Num.Size = New System.Drawing.Size(132, 29)
        Me.NumericUpDown_01Num.TabIndex = 3
        Me.NumericUpDown_01Num.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'NumericUpDown_intNum
        '
        Me.NumericUpDown_intNum.Location = New System.Drawing.Point(146, 52)
        Me.NumericUpDown_intNum.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.NumericUpDown_intNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_intNum.Name = "NumericUpDown_intNum"
        Me.NumericUpDown_intNum.Size = New System.Drawing.Size(132, 29)
        Me.NumericUpDown_intNum.TabIndex = 4
        Me.NumericUpDown_intNum.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'NumericUpDown_floatNum
        '
        Me.NumericUpDown_floatNum.Location = New System.Drawing.Point(146, 91)
        Me.NumericUpDown_floatNum.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.NumericUpDown_floatNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_floatNum.Name = "NumericUpDown_floatNum"
        Me.NumericUpDown_floatNum.Size = New System.Drawing.Size(132, 29)
        Me.NumericUpDown_floatNum.TabIndex = 5
        Me.NumericUpDown_floatNum.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 136)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 21)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "约束方程个数"
        '
        'NumericUpDown_constraintNum
        '
        Me.NumericUpDown_constraintNum.Location = New System.Drawing.Point(146, 131)
        Me.NumericUpDown_constraintNum.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.NumericUpDown_constraintNum.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_constraintNum.Name = "NumericUpDown_constraintNum"
        Me.NumericUpDown_constraintNum.Size = New System.Drawing.Size(132, 29)
        Me.NumericUpDown_constraintNum.TabIndex = 7
        Me.NumericUpDown_constraintNum.Value = New Decimal(New Integer() {36, 0, 0, 0})
        '
        'CheckBox_maxExpress
        '
        Me.CheckBox_maxExpress.AutoSize = True
        Me.CheckBox_maxExpress.Checked = True
        Me.CheckBox_maxExpress.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_maxExpress.Location = New System.Drawing.Point(19, 252)
        Me.CheckBox_maxExpress.Name = "CheckBox_maxExpress"
        Me.CheckBox_maxExpress.Size = New System.Drawing.Size(109, 25)
        Me.CheckBox_maxExpress.TabIndex = 8
        Me.CheckBox_maxExpress.Text = "目标最大值"
        Me.CheckBox_maxExpress.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 176)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 21)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "变量最小值"
        '
        'TextBox_min
        '
        Me.TextBox_min.Location = New System.Drawing.Point(146, 173)
        Me.TextBox_min.Name = "TextBox_min"
        Me.TextBox_min.Size = New System.Drawing.Size(132, 29)
        Me.TextBox_min.TabIndex = 10
        '
        'TextBox_max
        '
        Me.TextBox_max.Location = New System.Drawing.Point(146, 213)
        Me.TextBox_max.Name = "TextBox_max"
        Me.TextBox_max.Size = New System.Drawing.Size(132, 29)
        Me.TextBox_max.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(13, 216)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 21)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "变量最大值"
        '
        'Button_OK
        '
        Me.Button_OK.Location = New System.Drawing.Point(180, 305)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(98, 34)
        Me.Button_OK.TabIndex = 13
        Me.Button_OK.Text = "确定"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'FormExample
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(306, 351)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox_max)
        Me.Controls.Add(Me.TextBox_min)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CheckBox_maxExpress)
        Me.Controls.Add(Me.NumericUpDown_constraintNum)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NumericUpDown_floatNum)
        Me.Controls.Add(Me.NumericUpDown_intNum)
        Me.Controls.Add(Me.NumericUpDown_01Num)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.Name = "FormExample"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "产生案例"
        CType(Me.NumericUpDown_01Num, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_intNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_floatNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_constraintNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents NumericUpDown_01Num As NumericUpDown
    Friend WithEvents NumericUpDown_intNum As NumericUpDown
    Friend WithEvents NumericUpDown_floatNum As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents NumericUpDown_constraintNum As NumericUpDown
    Friend WithEvents CheckBox_maxExpress As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox_min As TextBox
    Friend WithEvents TextBox_max As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Button_OK As Button
End Class
