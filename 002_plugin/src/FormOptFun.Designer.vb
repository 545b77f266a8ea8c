<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormOptFun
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
        Me.components = New System.ComponentModel.Container()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.NumericUpDown_n6 = New System.Windows.Forms.NumericUpDown()
        Me.Button_导出 = New System.Windows.Forms.Button()
        Me.CheckBox_Const = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown_n5 = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDown_n4 = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDown_n3 = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button_run = New System.Windows.Forms.Button()
        Me.ComboBox_xy = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RichTextBox_tip = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumericUpDown_n2 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_n1 = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox_Type = New System.Windows.Forms.ComboBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Label7 = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.NumericUpDown_n6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_n5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_n4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_n3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.NumericUpDown_n2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_n1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label7)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NumericUpDown_n6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_导出)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CheckBox_Const)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NumericUpDown_n5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NumericUpDown_n4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NumericUpDown_n3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_run)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBox_xy)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RichTextBox_tip)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NumericUpDown_n2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NumericUpDown_n1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBox_Type)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1277, 650)
        Me.SplitContainer1.SplitterDistance = 277
        Me.SplitContainer1.TabIndex = 0
        '
        'NumericUpDown_n6
        '
        Me.NumericUpDown_n6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_n6.Location = New System.Drawing.Point(62, 298)
        Me.NumericUpDown_n6.Name = "NumericUpDown_n6"
        Me.NumericUpDown_n6.Size = New System.Drawing.Size(208, 29)
        Me.NumericUpDown_n6.TabIndex = 16
        '
        'Button_导出
        '
        Me.Button_导出.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_导出.Location = New System.Drawing.Point(164, 602)
        Me.Button_导出.Name = "Button_导出"
        Me.Button_导出.Size = New System.Drawing.Size(106, 36)
        Me.Button_导出.TabIndex = 15
        Me.Button_导出.Text = "导出对象"
        Me.Button_导出.UseVisualStyleBackColor = True
        '
        'CheckBox_Const
        '
        Me.CheckBox_Const.AutoSize = True
        Me.CheckBox_Const.Checked = True
        Me.CheckBox_Const.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Const.Location = New System.Drawing.Point(62, 335)
        Me.CheckBox_Const.Name = "CheckBox_Const"
        Me.CheckBox_Const.Size = New System.Drawing.Size(93, 25)
        Me.CheckBox_Const.TabIndex = 1
        Me.CheckBox_Const.Text = "启用常量"
        Me.CheckBox_Const.UseVisualStyleBackColor = True
        '
        'NumericUpDown_n5
        '
        Me.NumericUpDown_n5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_n5.Location = New System.Drawing.Point(62, 257)
        Me.NumericUpDown_n5.Name = "NumericUpDown_n5"
        Me.NumericUpDown_n5.Size = New System.Drawing.Size(208, 29)
        Me.NumericUpDown_n5.TabIndex = 14
        Me.NumericUpDown_n5.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 260)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 21)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "n5 : "
        '
        'NumericUpDown_n4
        '
        Me.NumericUpDown_n4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_n4.Location = New System.Drawing.Point(62, 215)
        Me.NumericUpDown_n4.Name = "NumericUpDown_n4"
        Me.NumericUpDown_n4.Size = New System.Drawing.Size(208, 29)
        Me.NumericUpDown_n4.TabIndex = 12
        Me.NumericUpDown_n4.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 218)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 21)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "n4 : "
        '
        'NumericUpDown_n3
        '
        Me.NumericUpDown_n3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_n3.Location = New System.Drawing.Point(62, 174)
        Me.NumericUpDown_n3.Name = "NumericUpDown_n3"
        Me.NumericUpDown_n3.Size = New System.Drawing.Size(208, 29)
        Me.NumericUpDown_n3.TabIndex = 10
        Me.NumericUpDown_n3.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 177)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 21)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "n3 : "
        '
        'Button_run
        '
        Me.Button_run.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_run.Location = New System.Drawing.Point(12, 602)
        Me.Button_run.Name = "Button_run"
        Me.Button_run.Size = New System.Drawing.Size(106, 36)
        Me.Button_run.TabIndex = 8
        Me.Button_run.Text = "参数优化"
        Me.Button_run.UseVisualStyleBackColor = True
        '
        'ComboBox_xy
        '
        Me.ComboBox_xy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_xy.FormattingEnabled = True
        Me.ComboBox_xy.Location = New System.Drawing.Point(62, 54)
        Me.ComboBox_xy.Name = "ComboBox_xy"
        Me.ComboBox_xy.Size = New System.Drawing.Size(208, 29)
        Me.ComboBox_xy.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 21)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "数据"
        '
        'RichTextBox_tip
        '
        Me.RichTextBox_tip.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_tip.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_tip.Location = New System.Drawing.Point(13, 374)
        Me.RichTextBox_tip.Name = "RichTextBox_tip"
        Me.RichTextBox_tip.Size = New System.Drawing.Size(258, 216)
        Me.RichTextBox_tip.TabIndex = 5
        Me.RichTextBox_tip.Text = ""
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.全选ToolStripMenuItem, Me.复制ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(109, 52)
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        'NumericUpDown_n2
        '
        Me.NumericUpDown_n2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_n2.Location = New System.Drawing.Point(62, 134)
        Me.NumericUpDown_n2.Name = "NumericUpDown_n2"
        Me.NumericUpDown_n2.Size = New System.Drawing.Size(208, 29)
        Me.NumericUpDown_n2.TabIndex = 4
        Me.NumericUpDown_n2.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'NumericUpDown_n1
        '
        Me.NumericUpDown_n1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDown_n1.Location = New System.Drawing.Point(62, 95)
        Me.NumericUpDown_n1.Name = "NumericUpDown_n1"
        Me.NumericUpDown_n1.Size = New System.Drawing.Size(208, 29)
        Me.NumericUpDown_n1.TabIndex = 3
        Me.NumericUpDown_n1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 137)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "n2 : "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "n1 :"
        '
        'ComboBox_Type
        '
        Me.ComboBox_Type.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Type.FormattingEnabled = True
        Me.ComboBox_Type.Items.AddRange(New Object() {"2D振动-多峰模型", "2D分段多项式模型", "2D椭圆模型", "3D椭球模型"})
        Me.ComboBox_Type.Location = New System.Drawing.Point(12, 12)
        Me.ComboBox_Type.Name = "ComboBox_Type"
        Me.ComboBox_Type.Size = New System.Drawing.Size(258, 29)
        Me.ComboBox_Type.TabIndex = 0
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(996, 650)
        Me.WebBrowser1.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 300)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 21)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "n6 : "
        '
        'FormOptFun
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1277, 650)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormOptFun"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "特殊函数拟合"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.NumericUpDown_n6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_n5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_n4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_n3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.NumericUpDown_n2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_n1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ComboBox_xy As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents RichTextBox_tip As RichTextBox
    Friend WithEvents NumericUpDown_n2 As NumericUpDown
    Friend WithEvents NumericUpDown_n1 As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBox_Type As ComboBox
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents Button_run As Button
    Friend WithEvents CheckBox_Const As CheckBox
    Friend WithEvents NumericUpDown_n5 As NumericUpDown
    Friend WithEvents Label6 As Label
    Friend WithEvents NumericUpDown_n4 As NumericUpDown
    Friend WithEvents Label5 As Label
    Friend WithEvents NumericUpDown_n3 As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 全选ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Button_导出 As Button
    Friend WithEvents NumericUpDown_n6 As NumericUpDown
    Friend WithEvents Label7 As Label
End Class
