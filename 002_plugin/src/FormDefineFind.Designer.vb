<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormDefineFind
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button_stop = New System.Windows.Forms.Button()
        Me.Button_Search = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox_y = New System.Windows.Forms.ComboBox()
        Me.ComboBox_x = New System.Windows.Forms.ComboBox()
        Me.NumericUpDown_ThreadNum = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox_LimitError = New System.Windows.Forms.ComboBox()
        Me.ComboBox_StopError = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RichTextBox_disp = New System.Windows.Forms.RichTextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ListView_srcFun = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.NumericUpDown_ThreadNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_stop)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_Search)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBox_y)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBox_x)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NumericUpDown_ThreadNum)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBox_LimitError)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBox_StopError)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.RichTextBox_disp)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1198, 598)
        Me.SplitContainer1.SplitterDistance = 254
        Me.SplitContainer1.TabIndex = 0
        '
        'Button_stop
        '
        Me.Button_stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_stop.Location = New System.Drawing.Point(133, 277)
        Me.Button_stop.Name = "Button_stop"
        Me.Button_stop.Size = New System.Drawing.Size(101, 33)
        Me.Button_stop.TabIndex = 34
        Me.Button_stop.Text = "停止"
        Me.Button_stop.UseVisualStyleBackColor = True
        '
        'Button_Search
        '
        Me.Button_Search.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Search.Location = New System.Drawing.Point(133, 234)
        Me.Button_Search.Name = "Button_Search"
        Me.Button_Search.Size = New System.Drawing.Size(101, 33)
        Me.Button_Search.TabIndex = 33
        Me.Button_Search.Text = "搜索"
        Me.Button_Search.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 57)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 21)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "因变量y :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 21)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "自变量x :"
        '
        'ComboBox_y
        '
        Me.ComboBox_y.FormattingEnabled = True
        Me.ComboBox_y.Items.AddRange(New Object() {"0.0", "0.1", "1.0", "1e-16"})
        Me.ComboBox_y.Location = New System.Drawing.Point(92, 54)
        Me.ComboBox_y.Name = "ComboBox_y"
        Me.ComboBox_y.Size = New System.Drawing.Size(142, 29)
        Me.ComboBox_y.TabIndex = 10
        '
        'ComboBox_x
        '
        Me.ComboBox_x.FormattingEnabled = True
        Me.ComboBox_x.Items.AddRange(New Object() {"0.0", "0.1", "1.0", "1e-16"})
        Me.ComboBox_x.Location = New System.Drawing.Point(92, 16)
        Me.ComboBox_x.Name = "ComboBox_x"
        Me.ComboBox_x.Size = New System.Drawing.Size(142, 29)
        Me.ComboBox_x.TabIndex = 9
        '
        'NumericUpDown_ThreadNum
        '
        Me.NumericUpDown_ThreadNum.Location = New System.Drawing.Point(92, 182)
        Me.NumericUpDown_ThreadNum.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.NumericUpDown_ThreadNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_ThreadNum.Name = "NumericUpDown_ThreadNum"
        Me.NumericUpDown_ThreadNum.Size = New System.Drawing.Size(142, 29)
        Me.NumericUpDown_ThreadNum.TabIndex = 8
        Me.NumericUpDown_ThreadNum.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 21)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "线程数量"
        '
        'ComboBox_LimitError
        '
        Me.ComboBox_LimitError.FormattingEnabled = True
        Me.ComboBox_LimitError.Items.AddRange(New Object() {"1E200", "10.0", "100.0", "1000.0"})
        Me.ComboBox_LimitError.Location = New System.Drawing.Point(92, 137)
        Me.ComboBox_LimitError.Name = "ComboBox_LimitError"
        Me.ComboBox_LimitError.Size = New System.Drawing.Size(142, 29)
        Me.ComboBox_LimitError.TabIndex = 5
        '
        'ComboBox_StopError
        '
        Me.ComboBox_StopError.FormattingEnabled = True
        Me.ComboBox_StopError.Items.AddRange(New Object() {"0.0", "0.1", "0.01", "0.001", "0.0001", "0.00001", "1.0", "1e-16"})
        Me.ComboBox_StopError.Location = New System.Drawing.Point(92, 94)
        Me.ComboBox_StopError.Name = "ComboBox_StopError"
        Me.ComboBox_StopError.Size = New System.Drawing.Size(142, 29)
        Me.ComboBox_StopError.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 21)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "限制误差"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 21)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "停止误差"
        '
        'RichTextBox_disp
        '
        Me.RichTextBox_disp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_disp.Location = New System.Drawing.Point(7, 400)
        Me.RichTextBox_disp.Name = "RichTextBox_disp"
        Me.RichTextBox_disp.Size = New System.Drawing.Size(926, 195)
        Me.RichTextBox_disp.TabIndex = 1
        Me.RichTextBox_disp.Text = ""
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(934, 395)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ListView_srcFun)
        Me.TabPage1.Location = New System.Drawing.Point(4, 30)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(926, 361)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "函数列表"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ListView_srcFun
        '
        Me.ListView_srcFun.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView_srcFun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_srcFun.FullRowSelect = True
        Me.ListView_srcFun.GridLines = True
        Me.ListView_srcFun.HideSelection = False
        Me.ListView_srcFun.Location = New System.Drawing.Point(3, 3)
        Me.ListView_srcFun.Name = "ListView_srcFun"
        Me.ListView_srcFun.Size = New System.Drawing.Size(920, 355)
        Me.ListView_srcFun.TabIndex = 0
        Me.ListView_srcFun.UseCompatibleStateImageBehavior = False
        Me.ListView_srcFun.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "拟合变量数"
        Me.ColumnHeader2.Width = 97
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "自变量数"
        Me.ColumnHeader3.Width = 90
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "表达式"
        Me.ColumnHeader4.Width = 629
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(926, 369)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "查找结果"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'FormDefineFind
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1198, 598)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormDefineFind"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "自定义公式查找"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.NumericUpDown_ThreadNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents RichTextBox_disp As RichTextBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents ListView_srcFun As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents NumericUpDown_ThreadNum As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents ComboBox_LimitError As ComboBox
    Friend WithEvents ComboBox_StopError As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboBox_y As ComboBox
    Friend WithEvents ComboBox_x As ComboBox
    Friend WithEvents Button_stop As Button
    Friend WithEvents Button_Search As Button
End Class
