<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDataTable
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DataGridView_ = New System.Windows.Forms.DataGridView()
        Me.Button_paste = New System.Windows.Forms.Button()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Label_ = New System.Windows.Forms.Label()
        CType(Me.DataGridView_, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView_
        '
        Me.DataGridView_.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Gray
        DataGridViewCellStyle1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView_.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView_.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_.Location = New System.Drawing.Point(4, 5)
        Me.DataGridView_.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView_.Name = "DataGridView_"
        Me.DataGridView_.RowTemplate.Height = 23
        Me.DataGridView_.Size = New System.Drawing.Size(1059, 691)
        Me.DataGridView_.TabIndex = 0
        '
        'Button_paste
        '
        Me.Button_paste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_paste.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_paste.Location = New System.Drawing.Point(839, 706)
        Me.Button_paste.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button_paste.Name = "Button_paste"
        Me.Button_paste.Size = New System.Drawing.Size(108, 38)
        Me.Button_paste.TabIndex = 1
        Me.Button_paste.Text = "粘贴"
        Me.Button_paste.UseVisualStyleBackColor = True
        '
        'Button_OK
        '
        Me.Button_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_OK.Location = New System.Drawing.Point(955, 706)
        Me.Button_OK.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(108, 38)
        Me.Button_OK.TabIndex = 2
        Me.Button_OK.Text = "确定"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Label_
        '
        Me.Label_.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_.AutoSize = True
        Me.Label_.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_.Location = New System.Drawing.Point(0, 715)
        Me.Label_.Name = "Label_"
        Me.Label_.Size = New System.Drawing.Size(18, 20)
        Me.Label_.TabIndex = 3
        Me.Label_.Text = "..."
        '
        'FormDataTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1067, 750)
        Me.Controls.Add(Me.Label_)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_paste)
        Me.Controls.Add(Me.DataGridView_)
        Me.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormDataTable"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "表格数据转换"
        CType(Me.DataGridView_, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView_ As DataGridView
    Friend WithEvents Button_paste As Button
    Friend WithEvents Button_OK As Button
    Friend WithEvents Label_ As Label
End Class
