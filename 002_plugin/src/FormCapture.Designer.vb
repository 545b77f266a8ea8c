<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCapture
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
        Me.Button_cap = New System.Windows.Forms.Button()
        Me.TreeView_ = New System.Windows.Forms.TreeView()
        Me.PictureBox_ = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox_, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button_cap
        '
        Me.Button_cap.Location = New System.Drawing.Point(12, 12)
        Me.Button_cap.Name = "Button_cap"
        Me.Button_cap.Size = New System.Drawing.Size(149, 43)
        Me.Button_cap.TabIndex = 0
        Me.Button_cap.Text = "鼠标捕获"
        Me.Button_cap.UseVisualStyleBackColor = True
        '
        'TreeView_
        '
        Me.TreeView_.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView_.Location = New System.Drawing.Point(12, 61)
        Me.TreeView_.Name = "TreeView_"
        Me.TreeView_.Size = New System.Drawing.Size(861, 381)
        Me.TreeView_.TabIndex = 3
        '
        'PictureBox_
        '
        Me.PictureBox_.Location = New System.Drawing.Point(327, 12)
        Me.PictureBox_.Name = "PictureBox_"
        Me.PictureBox_.Size = New System.Drawing.Size(363, 204)
        Me.PictureBox_.TabIndex = 4
        Me.PictureBox_.TabStop = False
        '
        'FormCapture
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(885, 454)
        Me.Controls.Add(Me.PictureBox_)
        Me.Controls.Add(Me.TreeView_)
        Me.Controls.Add(Me.Button_cap)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.Name = "FormCapture"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "窗口捕获"
        CType(Me.PictureBox_, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_cap As Button
    Friend WithEvents TreeView_ As TreeView
    Friend WithEvents PictureBox_ As PictureBox
End Class
