<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPiecewisePolynomial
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPiecewisePolynomial))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button_opt = New System.Windows.Forms.Button()
        Me.Button_export = New System.Windows.Forms.Button()
        Me.Button_calc = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListView_Fixed = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.添加ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RichTextBox_b = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumericUpDown_diffN = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDown_n = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox_b = New System.Windows.Forms.ComboBox()
        Me.Label_b = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboBox_y = New System.Windows.Forms.ComboBox()
        Me.ComboBox_x = New System.Windows.Forms.ComboBox()
        Me.Label_y = New System.Windows.Forms.Label()
        Me.Label_x = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.DrawCurve_ = New TalteVio.DrawCurve()
        Me.WebBrowser_web = New System.Windows.Forms.WebBrowser()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.NumericUpDown_diffN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_n, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_opt)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_export)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_calc)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1322, 788)
        Me.SplitContainer1.SplitterDistance = 336
        Me.SplitContainer1.TabIndex = 0
        '
        'Button_opt
        '
        Me.Button_opt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_opt.Location = New System.Drawing.Point(11, 740)
        Me.Button_opt.Name = "Button_opt"
        Me.Button_opt.Size = New System.Drawing.Size(96, 36)
        Me.Button_opt.TabIndex = 17
        Me.Button_opt.Text = "优化分段"
        Me.Button_opt.UseVisualStyleBackColor = True
        '
        'Button_export
        '
        Me.Button_export.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_export.Location = New System.Drawing.Point(113, 740)
        Me.Button_export.Name = "Button_export"
        Me.Button_export.Size = New System.Drawing.Size(96, 36)
        Me.Button_export.TabIndex = 16
        Me.Button_export.Text = "导出对象"
        Me.Button_export.UseVisualStyleBackColor = True
        '
        'Button_calc
        '
        Me.Button_calc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_calc.Location = New System.Drawing.Point(216, 740)
        Me.Button_calc.Name = "Button_calc"
        Me.Button_calc.Size = New System.Drawing.Size(96, 36)
        Me.Button_calc.TabIndex = 6
        Me.Button_calc.Text = "计算"
        Me.Button_calc.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.ListView_Fixed)
        Me.GroupBox2.Controls.Add(Me.RichTextBox_b)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_diffN)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_n)
        Me.GroupBox2.Controls.Add(Me.ComboBox_b)
        Me.GroupBox2.Controls.Add(Me.Label_b)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(300, 574)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "数学模型"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 403)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 21)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "强制约束"
        '
        'ListView_Fixed
        '
        Me.ListView_Fixed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Fixed.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView_Fixed.ContextMenuStrip = Me.ContextMenuStrip2
        Me.ListView_Fixed.FullRowSelect = True
        Me.ListView_Fixed.GridLines = True
        Me.ListView_Fixed.HideSelection = False
        Me.ListView_Fixed.Location = New System.Drawing.Point(19, 427)
        Me.ListView_Fixed.MultiSelect = False
        Me.ListView_Fixed.Name = "ListView_Fixed"
        Me.ListView_Fixed.Size = New System.Drawing.Size(256, 141)
        Me.ListView_Fixed.TabIndex = 12
        Me.ListView_Fixed.UseCompatibleStateImageBehavior = False
        Me.ListView_Fixed.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        Me.ColumnHeader1.Width = 52
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "阶数"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "自变量值"
        Me.ColumnHeader3.Width = 81
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "求导值"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.添加ToolStripMenuItem, Me.删除ToolStripMenuItem, Me.清空ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(109, 76)
        '
        '添加ToolStripMenuItem
        '
        Me.添加ToolStripMenuItem.Name = "添加ToolStripMenuItem"
        Me.添加ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.添加ToolStripMenuItem.Text = "添加"
        '
        '删除ToolStripMenuItem
        '
        Me.删除ToolStripMenuItem.Name = "删除ToolStripMenuItem"
        Me.删除ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.删除ToolStripMenuItem.Text = "删除"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'RichTextBox_b
        '
        Me.RichTextBox_b.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_b.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_b.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.RichTextBox_b.Location = New System.Drawing.Point(19, 168)
        Me.RichTextBox_b.Name = "RichTextBox_b"
        Me.RichTextBox_b.Size = New System.Drawing.Size(256, 215)
        Me.RichTextBox_b.TabIndex = 11
        Me.RichTextBox_b.Text = ""
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem, Me.粘贴ToolStripMenuItem, Me.全选ToolStripMenuItem, Me.剪切ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(109, 100)
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        'NumericUpDown_diffN
        '
        Me.NumericUpDown_diffN.Location = New System.Drawing.Point(111, 81)
        Me.NumericUpDown_diffN.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_diffN.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown_diffN.Name = "NumericUpDown_diffN"
        Me.NumericUpDown_diffN.Size = New System.Drawing.Size(164, 29)
        Me.NumericUpDown_diffN.TabIndex = 10
        Me.NumericUpDown_diffN.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 21)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "第几阶连续"
        '
        'NumericUpDown_n
        '
        Me.NumericUpDown_n.Location = New System.Drawing.Point(111, 36)
        Me.NumericUpDown_n.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_n.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_n.Name = "NumericUpDown_n"
        Me.NumericUpDown_n.Size = New System.Drawing.Size(164, 29)
        Me.NumericUpDown_n.TabIndex = 8
        Me.NumericUpDown_n.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'ComboBox_b
        '
        Me.ComboBox_b.FormattingEnabled = True
        Me.ComboBox_b.Items.AddRange(New Object() {"文本设置"})
        Me.ComboBox_b.Location = New System.Drawing.Point(111, 127)
        Me.ComboBox_b.Name = "ComboBox_b"
        Me.ComboBox_b.Size = New System.Drawing.Size(164, 29)
        Me.ComboBox_b.TabIndex = 7
        '
        'Label_b
        '
        Me.Label_b.AutoSize = True
        Me.Label_b.Location = New System.Drawing.Point(15, 130)
        Me.Label_b.Name = "Label_b"
        Me.Label_b.Size = New System.Drawing.Size(74, 21)
        Me.Label_b.TabIndex = 5
        Me.Label_b.Text = "分段系数"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 21)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "多项式次数"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComboBox_y)
        Me.GroupBox1.Controls.Add(Me.ComboBox_x)
        Me.GroupBox1.Controls.Add(Me.Label_y)
        Me.GroupBox1.Controls.Add(Me.Label_x)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(300, 129)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "优化数据集"
        '
        'ComboBox_y
        '
        Me.ComboBox_y.FormattingEnabled = True
        Me.ComboBox_y.Location = New System.Drawing.Point(89, 83)
        Me.ComboBox_y.Name = "ComboBox_y"
        Me.ComboBox_y.Size = New System.Drawing.Size(186, 29)
        Me.ComboBox_y.TabIndex = 7
        '
        'ComboBox_x
        '
        Me.ComboBox_x.FormattingEnabled = True
        Me.ComboBox_x.Location = New System.Drawing.Point(89, 38)
        Me.ComboBox_x.Name = "ComboBox_x"
        Me.ComboBox_x.Size = New System.Drawing.Size(186, 29)
        Me.ComboBox_x.TabIndex = 6
        '
        'Label_y
        '
        Me.Label_y.AutoSize = True
        Me.Label_y.Location = New System.Drawing.Point(15, 86)
        Me.Label_y.Name = "Label_y"
        Me.Label_y.Size = New System.Drawing.Size(58, 21)
        Me.Label_y.TabIndex = 5
        Me.Label_y.Text = "因变量"
        '
        'Label_x
        '
        Me.Label_x.AutoSize = True
        Me.Label_x.Location = New System.Drawing.Point(15, 38)
        Me.Label_x.Name = "Label_x"
        Me.Label_x.Size = New System.Drawing.Size(58, 21)
        Me.Label_x.TabIndex = 4
        Me.Label_x.Text = "自变量"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.DrawCurve_)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.WebBrowser_web)
        Me.SplitContainer2.Size = New System.Drawing.Size(982, 788)
        Me.SplitContainer2.SplitterDistance = 442
        Me.SplitContainer2.TabIndex = 0
        '
        'DrawCurve_
        '
        Me.DrawCurve_.Axis_Long_Line = 14
        Me.DrawCurve_.Axis_Short_Line = 8
        Me.DrawCurve_.Axis_X_Format = CType(0, Byte)
        Me.DrawCurve_.Axis_X_Start = Double.NegativeInfinity
        Me.DrawCurve_.Axis_X_Step = Double.NegativeInfinity
        Me.DrawCurve_.Axis_X_Text = "Time(s)"
        Me.DrawCurve_.Axis_Y_Left_Start = Double.NegativeInfinity
        Me.DrawCurve_.Axis_Y_Left_Step = Double.NegativeInfinity
        Me.DrawCurve_.Axis_Y_Left_Text = "Pressure(MPa)"
        Me.DrawCurve_.Axis_Y_Right_Start = Double.NegativeInfinity
        Me.DrawCurve_.Axis_Y_Right_Step = Double.NegativeInfinity
        Me.DrawCurve_.Axis_Y_Right_Text = "y2"
        Me.DrawCurve_.AxisBackColor = System.Drawing.Color.White
        Me.DrawCurve_.AxisTextFont = New System.Drawing.Font("宋体", 12.0!)
        Me.DrawCurve_.AxisValueFont = New System.Drawing.Font("宋体", 10.5!)
        Me.DrawCurve_.BackgroundImage = CType(resources.GetObject("DrawCurve_.BackgroundImage"), System.Drawing.Image)
        Me.DrawCurve_.DispN = CType(3, Byte)
        Me.DrawCurve_.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrawCurve_.DrawBackColor = System.Drawing.Color.White
        Me.DrawCurve_.DrawType = CType(0, Byte)
        Me.DrawCurve_.IsAutoMoveInTime = True
        Me.DrawCurve_.IsDoubleYAxis = False
        Me.DrawCurve_.IsFillLine = True
        Me.DrawCurve_.IsShowGrid = True
        Me.DrawCurve_.IsShowLabel = False
        Me.DrawCurve_.IsShowLeftYAxis = True
        Me.DrawCurve_.IsShowRightYAxis = False
        Me.DrawCurve_.IsShowTitle = True
        Me.DrawCurve_.IsShowXAxis = True
        Me.DrawCurve_.LabelBackColor = System.Drawing.Color.Transparent
        Me.DrawCurve_.LabelFont = New System.Drawing.Font("宋体", 11.0!)
        Me.DrawCurve_.LabelLineLong = 32
        Me.DrawCurve_.Location = New System.Drawing.Point(0, 0)
        Me.DrawCurve_.Margin = New System.Windows.Forms.Padding(5)
        Me.DrawCurve_.MaxN = 2000
        Me.DrawCurve_.Name = "DrawCurve_"
        Me.DrawCurve_.ReSizeTime = 64
        Me.DrawCurve_.Size = New System.Drawing.Size(982, 442)
        Me.DrawCurve_.TabIndex = 1
        Me.DrawCurve_.TimeAddInteral = 1000
        Me.DrawCurve_.Title = "P-T"
        Me.DrawCurve_.TitleFont = New System.Drawing.Font("宋体", 12.0!)
        Me.DrawCurve_.X_Is_Incremental = True
        Me.DrawCurve_.X_IsSame = True
        Me.DrawCurve_.ZoomTime = 64
        '
        'WebBrowser_web
        '
        Me.WebBrowser_web.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser_web.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser_web.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser_web.Name = "WebBrowser_web"
        Me.WebBrowser_web.Size = New System.Drawing.Size(982, 342)
        Me.WebBrowser_web.TabIndex = 0
        '
        'FormPiecewisePolynomial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1322, 788)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormPiecewisePolynomial"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "二维分段多项式模型"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.NumericUpDown_diffN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_n, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown_diffN As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_n As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox_b As System.Windows.Forms.ComboBox
    Friend WithEvents Label_b As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_y As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_x As System.Windows.Forms.ComboBox
    Friend WithEvents Label_y As System.Windows.Forms.Label
    Friend WithEvents Label_x As System.Windows.Forms.Label
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Button_calc As System.Windows.Forms.Button
    Friend WithEvents RichTextBox_b As System.Windows.Forms.RichTextBox
    Friend WithEvents WebBrowser_web As System.Windows.Forms.WebBrowser
    Friend WithEvents Button_export As System.Windows.Forms.Button
    Friend WithEvents DrawCurve_ As TalteVio.DrawCurve
    Friend WithEvents Button_opt As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView_Fixed As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 添加ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
