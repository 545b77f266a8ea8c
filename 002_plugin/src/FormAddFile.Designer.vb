<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAddFile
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
        Me.TextBox_dir = New System.Windows.Forms.TextBox()
        Me.CheckBox_subDir = New System.Windows.Forms.CheckBox()
        Me.ComboBox_type = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "文件目录"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 21)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "文件后缀"
        '
        'TextBox_dir
        '
        Me.TextBox_dir.Location = New System.Drawing.Point(101, 18)
        Me.TextBox_dir.Name = "TextBox_dir"
        Me.TextBox_dir.Size = New System.Drawing.Size(604, 29)
        Me.TextBox_dir.TabIndex = 2
        '
        'CheckBox_subDir
        '
        Me.CheckBox_subDir.AutoSize = True
        Me.CheckBox_subDir.Location = New System.Drawing.Point(101, 119)
        Me.CheckBox_subDir.Name = "CheckBox_subDir"
        Me.CheckBox_subDir.Size = New System.Drawing.Size(109, 25)
        Me.CheckBox_subDir.TabIndex = 3
        Me.CheckBox_subDir.Text = "包括子目录"
        Me.CheckBox_subDir.UseVisualStyleBackColor = True
        '
        'ComboBox_type
        '
        Me.ComboBox_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_type.FormattingEnabled = True
        Me.ComboBox_type.Items.AddRange(New Object() {"*.h", "*.c", "*.m", "*.cc", "*.py", "*.vb", "*.js", "*.cs", "*.txt", "*.cpp", "*.hpp", "*.xml", "*.kml", "*.csv", "*.java", "*.html", "*.*"})
        Me.ComboBox_type.Location = New System.Drawing.Point(101, 65)
        Me.ComboBox_type.Name = "ComboBox_type"
        Me.ComboBox_type.Size = New System.Drawing.Size(399, 29)
        Me.ComboBox_type.TabIndex = 4
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(711, 18)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(91, 32)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "浏览"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(711, 236)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(91, 32)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "确定"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'FormAddFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(816, 280)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ComboBox_type)
        Me.Controls.Add(Me.CheckBox_subDir)
        Me.Controls.Add(Me.TextBox_dir)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAddFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "添加目录"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox_dir As TextBox
    Friend WithEvents CheckBox_subDir As CheckBox
    Friend WithEvents ComboBox_type As ComboBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
End Class
