<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExpress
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormExpress))
        Me.Button_save = New System.Windows.Forms.Button
        Me.Button_stop = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label_num = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label_bestError = New System.Windows.Forms.Label
        Me.Label_bestR2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label_r2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label_error = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label_n = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label_bestVarN = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label_varN = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ListView_Express = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.绘图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.数据ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.排序ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RichTextBox_express = New System.Windows.Forms.RichTextBox
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_save
        '
        Me.Button_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_save.Location = New System.Drawing.Point(813, 506)
        Me.Button_save.Name = "Button_save"
        Me.Button_save.Size = New System.Drawing.Size(75, 30)
        Me.Button_save.TabIndex = 2
        Me.Button_save.Text = "保存"
        Me.Button_save.UseVisualStyleBackColor = True
        '
        'Button_stop
        '
        Me.Button_stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_stop.Location = New System.Drawing.Point(732, 506)
        Me.Button_stop.Name = "Button_stop"
        Me.Button_stop.Size = New System.Drawing.Size(75, 30)
        Me.Button_stop.TabIndex = 3
        Me.Button_stop.Text = "终止"
        Me.Button_stop.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 421)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "公式查找:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 464)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "最佳匹配:"
        '
        'Label_num
        '
        Me.Label_num.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_num.AutoSize = True
        Me.Label_num.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_num.Location = New System.Drawing.Point(68, 421)
        Me.Label_num.Name = "Label_num"
        Me.Label_num.Size = New System.Drawing.Size(18, 20)
        Me.Label_num.TabIndex = 6
        Me.Label_num.Text = "..."
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.DarkRed
        Me.Label3.Location = New System.Drawing.Point(234, 464)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 20)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "SquaredError = "
        '
        'Label_bestError
        '
        Me.Label_bestError.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_bestError.AutoSize = True
        Me.Label_bestError.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_bestError.Location = New System.Drawing.Point(342, 464)
        Me.Label_bestError.Name = "Label_bestError"
        Me.Label_bestError.Size = New System.Drawing.Size(18, 20)
        Me.Label_bestError.TabIndex = 8
        Me.Label_bestError.Text = "..."
        '
        'Label_bestR2
        '
        Me.Label_bestR2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_bestR2.AutoSize = True
        Me.Label_bestR2.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_bestR2.Location = New System.Drawing.Point(534, 464)
        Me.Label_bestR2.Name = "Label_bestR2"
        Me.Label_bestR2.Size = New System.Drawing.Size(18, 20)
        Me.Label_bestR2.TabIndex = 10
        Me.Label_bestR2.Text = "..."
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.DarkRed
        Me.Label5.Location = New System.Drawing.Point(498, 464)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 20)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "R2 = "
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 486)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 20)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "当前状态:"
        '
        'Label_r2
        '
        Me.Label_r2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_r2.AutoSize = True
        Me.Label_r2.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_r2.Location = New System.Drawing.Point(534, 486)
        Me.Label_r2.Name = "Label_r2"
        Me.Label_r2.Size = New System.Drawing.Size(18, 20)
        Me.Label_r2.TabIndex = 15
        Me.Label_r2.Text = "..."
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.DarkRed
        Me.Label7.Location = New System.Drawing.Point(498, 486)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 20)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "R2 = "
        '
        'Label_error
        '
        Me.Label_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_error.AutoSize = True
        Me.Label_error.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_error.Location = New System.Drawing.Point(342, 486)
        Me.Label_error.Name = "Label_error"
        Me.Label_error.Size = New System.Drawing.Size(18, 20)
        Me.Label_error.TabIndex = 13
        Me.Label_error.Text = "..."
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.DarkRed
        Me.Label9.Location = New System.Drawing.Point(234, 486)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(115, 20)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "SquaredError = "
        '
        'Label_n
        '
        Me.Label_n.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_n.AutoSize = True
        Me.Label_n.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_n.Location = New System.Drawing.Point(68, 443)
        Me.Label_n.Name = "Label_n"
        Me.Label_n.Size = New System.Drawing.Size(18, 20)
        Me.Label_n.TabIndex = 17
        Me.Label_n.Text = "..."
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 443)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 20)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "满足条件:"
        '
        'Label_bestVarN
        '
        Me.Label_bestVarN.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_bestVarN.AutoSize = True
        Me.Label_bestVarN.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_bestVarN.Location = New System.Drawing.Point(143, 464)
        Me.Label_bestVarN.Name = "Label_bestVarN"
        Me.Label_bestVarN.Size = New System.Drawing.Size(18, 20)
        Me.Label_bestVarN.TabIndex = 19
        Me.Label_bestVarN.Text = "..."
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.DarkRed
        Me.Label10.Location = New System.Drawing.Point(68, 464)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(82, 20)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "VarNum = "
        '
        'Label_varN
        '
        Me.Label_varN.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_varN.AutoSize = True
        Me.Label_varN.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_varN.Location = New System.Drawing.Point(143, 486)
        Me.Label_varN.Name = "Label_varN"
        Me.Label_varN.Size = New System.Drawing.Size(18, 20)
        Me.Label_varN.TabIndex = 21
        Me.Label_varN.Text = "..."
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.DarkRed
        Me.Label11.Location = New System.Drawing.Point(68, 486)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 20)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "VarNum = "
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(7, 6)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView_Express)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.RichTextBox_express)
        Me.SplitContainer1.Size = New System.Drawing.Size(881, 412)
        Me.SplitContainer1.SplitterDistance = 206
        Me.SplitContainer1.TabIndex = 22
        '
        'ListView_Express
        '
        Me.ListView_Express.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.ListView_Express.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView_Express.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_Express.FullRowSelect = True
        Me.ListView_Express.GridLines = True
        Me.ListView_Express.HideSelection = False
        Me.ListView_Express.Location = New System.Drawing.Point(0, 0)
        Me.ListView_Express.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ListView_Express.MultiSelect = False
        Me.ListView_Express.Name = "ListView_Express"
        Me.ListView_Express.Size = New System.Drawing.Size(881, 206)
        Me.ListView_Express.TabIndex = 1
        Me.ListView_Express.UseCompatibleStateImageBehavior = False
        Me.ListView_Express.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "变量"
        Me.ColumnHeader2.Width = 66
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "误差平方和"
        Me.ColumnHeader3.Width = 110
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "R2"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "表达式"
        Me.ColumnHeader5.Width = 490
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.绘图ToolStripMenuItem, Me.复制ToolStripMenuItem, Me.数据ToolStripMenuItem, Me.排序ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 92)
        '
        '绘图ToolStripMenuItem
        '
        Me.绘图ToolStripMenuItem.Name = "绘图ToolStripMenuItem"
        Me.绘图ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.绘图ToolStripMenuItem.Text = "绘图"
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.复制ToolStripMenuItem.Text = "复制"
        Me.复制ToolStripMenuItem.ToolTipText = "复制公式等信息"
        '
        '数据ToolStripMenuItem
        '
        Me.数据ToolStripMenuItem.Name = "数据ToolStripMenuItem"
        Me.数据ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.数据ToolStripMenuItem.Text = "数据"
        Me.数据ToolStripMenuItem.ToolTipText = "拟合的结果"
        '
        '排序ToolStripMenuItem
        '
        Me.排序ToolStripMenuItem.Name = "排序ToolStripMenuItem"
        Me.排序ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.排序ToolStripMenuItem.Text = "排序"
        Me.排序ToolStripMenuItem.ToolTipText = "以误差平方和最小排序"
        '
        'RichTextBox_express
        '
        Me.RichTextBox_express.ContextMenuStrip = Me.ContextMenuStrip2
        Me.RichTextBox_express.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_express.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox_express.Name = "RichTextBox_express"
        Me.RichTextBox_express.Size = New System.Drawing.Size(881, 202)
        Me.RichTextBox_express.TabIndex = 2
        Me.RichTextBox_express.Text = ""
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.全选ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(101, 48)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem1.Text = "复制"
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        'FormExpress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(896, 541)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Label_varN)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label_bestVarN)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label_n)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label_r2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label_error)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label_bestR2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label_bestError)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label_num)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_stop)
        Me.Controls.Add(Me.Button_save)
        Me.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormExpress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "公式搜索"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_save As System.Windows.Forms.Button
    Friend WithEvents Button_stop As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label_num As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label_bestError As System.Windows.Forms.Label
    Friend WithEvents Label_bestR2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label_r2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label_error As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label_n As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label_bestVarN As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label_varN As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListView_Express As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RichTextBox_express As System.Windows.Forms.RichTextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 绘图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 数据ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 排序ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
