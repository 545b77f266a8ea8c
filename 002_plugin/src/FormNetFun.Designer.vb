<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormNetFun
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
        Me.WebBrowser_ = New System.Windows.Forms.WebBrowser()
        Me.Label_NodeNum = New System.Windows.Forms.Label()
        Me.NumericUpDown_ = New System.Windows.Forms.NumericUpDown()
        Me.TextBox_ = New System.Windows.Forms.TextBox()
        CType(Me.NumericUpDown_, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WebBrowser_
        '
        Me.WebBrowser_.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser_.Location = New System.Drawing.Point(9, 7)
        Me.WebBrowser_.Margin = New System.Windows.Forms.Padding(5)
        Me.WebBrowser_.MinimumSize = New System.Drawing.Size(34, 35)
        Me.WebBrowser_.Name = "WebBrowser_"
        Me.WebBrowser_.Size = New System.Drawing.Size(730, 266)
        Me.WebBrowser_.TabIndex = 0
        '
        'Label_NodeNum
        '
        Me.Label_NodeNum.AutoSize = True
        Me.Label_NodeNum.Location = New System.Drawing.Point(5, 288)
        Me.Label_NodeNum.Name = "Label_NodeNum"
        Me.Label_NodeNum.Size = New System.Drawing.Size(74, 21)
        Me.Label_NodeNum.TabIndex = 1
        Me.Label_NodeNum.Text = "节点数量"
        '
        'NumericUpDown_
        '
        Me.NumericUpDown_.Location = New System.Drawing.Point(85, 286)
        Me.NumericUpDown_.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_.Name = "NumericUpDown_"
        Me.NumericUpDown_.Size = New System.Drawing.Size(161, 29)
        Me.NumericUpDown_.TabIndex = 2
        Me.NumericUpDown_.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TextBox_
        '
        Me.TextBox_.Location = New System.Drawing.Point(85, 330)
        Me.TextBox_.Name = "TextBox_"
        Me.TextBox_.Size = New System.Drawing.Size(161, 29)
        Me.TextBox_.TabIndex = 3
        '
        'FormNetFun
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(748, 371)
        Me.Controls.Add(Me.TextBox_)
        Me.Controls.Add(Me.NumericUpDown_)
        Me.Controls.Add(Me.Label_NodeNum)
        Me.Controls.Add(Me.WebBrowser_)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormNetFun"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormNetFun"
        CType(Me.NumericUpDown_, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WebBrowser_ As System.Windows.Forms.WebBrowser
    Friend WithEvents Label_NodeNum As Label
    Friend WithEvents NumericUpDown_ As NumericUpDown
    Friend WithEvents TextBox_ As System.Windows.Forms.TextBox
End Class
