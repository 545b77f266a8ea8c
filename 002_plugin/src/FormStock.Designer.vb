<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormStock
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
        Me.TabControl_Stock = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ListView_Stock = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TextBox_Search = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button_updateStop = New System.Windows.Forms.Button()
        Me.Button_updateStart = New System.Windows.Forms.Button()
        Me.CheckBox_ForceUpdate = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown_updateDayNum = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar_UpdateAppStock = New System.Windows.Forms.ProgressBar()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.RichTextBox_stock = New System.Windows.Forms.RichTextBox()
        Me.Button_export = New System.Windows.Forms.Button()
        Me.TabControl_Stock.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDown_updateDayNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl_Stock
        '
        Me.TabControl_Stock.Controls.Add(Me.TabPage1)
        Me.TabControl_Stock.Controls.Add(Me.TabPage2)
        Me.TabControl_Stock.Controls.Add(Me.TabPage3)
        Me.TabControl_Stock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl_Stock.ItemSize = New System.Drawing.Size(168, 28)
        Me.TabControl_Stock.Location = New System.Drawing.Point(0, 0)
        Me.TabControl_Stock.Name = "TabControl_Stock"
        Me.TabControl_Stock.SelectedIndex = 0
        Me.TabControl_Stock.Size = New System.Drawing.Size(1175, 574)
        Me.TabControl_Stock.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl_Stock.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 32)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1167, 538)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "股票数据"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView_Stock)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBox_Search)
        Me.SplitContainer1.Size = New System.Drawing.Size(1161, 532)
        Me.SplitContainer1.SplitterDistance = 314
        Me.SplitContainer1.TabIndex = 0
        '
        'ListView_Stock
        '
        Me.ListView_Stock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Stock.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView_Stock.GridLines = True
        Me.ListView_Stock.HideSelection = False
        Me.ListView_Stock.Location = New System.Drawing.Point(9, 47)
        Me.ListView_Stock.Name = "ListView_Stock"
        Me.ListView_Stock.Size = New System.Drawing.Size(295, 480)
        Me.ListView_Stock.TabIndex = 1
        Me.ListView_Stock.UseCompatibleStateImageBehavior = False
        Me.ListView_Stock.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        Me.ColumnHeader1.Width = 78
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "名称"
        Me.ColumnHeader2.Width = 111
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "代码"
        Me.ColumnHeader3.Width = 87
        '
        'TextBox_Search
        '
        Me.TextBox_Search.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Search.Location = New System.Drawing.Point(9, 12)
        Me.TextBox_Search.Name = "TextBox_Search"
        Me.TextBox_Search.Size = New System.Drawing.Size(295, 29)
        Me.TextBox_Search.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 32)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1167, 538)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "股票加载"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Button_updateStop)
        Me.GroupBox1.Controls.Add(Me.Button_updateStart)
        Me.GroupBox1.Controls.Add(Me.CheckBox_ForceUpdate)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_updateDayNum)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ProgressBar_UpdateAppStock)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1151, 278)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "更新所有股票信息"
        '
        'Button_updateStop
        '
        Me.Button_updateStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_updateStop.Location = New System.Drawing.Point(1031, 75)
        Me.Button_updateStop.Name = "Button_updateStop"
        Me.Button_updateStop.Size = New System.Drawing.Size(114, 34)
        Me.Button_updateStop.TabIndex = 5
        Me.Button_updateStop.Text = "停止"
        Me.Button_updateStop.UseVisualStyleBackColor = True
        '
        'Button_updateStart
        '
        Me.Button_updateStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_updateStart.Location = New System.Drawing.Point(1031, 23)
        Me.Button_updateStart.Name = "Button_updateStart"
        Me.Button_updateStart.Size = New System.Drawing.Size(114, 34)
        Me.Button_updateStart.TabIndex = 4
        Me.Button_updateStart.Text = "更新"
        Me.Button_updateStart.UseVisualStyleBackColor = True
        '
        'CheckBox_ForceUpdate
        '
        Me.CheckBox_ForceUpdate.AutoSize = True
        Me.CheckBox_ForceUpdate.Location = New System.Drawing.Point(86, 75)
        Me.CheckBox_ForceUpdate.Name = "CheckBox_ForceUpdate"
        Me.CheckBox_ForceUpdate.Size = New System.Drawing.Size(93, 25)
        Me.CheckBox_ForceUpdate.TabIndex = 3
        Me.CheckBox_ForceUpdate.Text = "强制更新"
        Me.CheckBox_ForceUpdate.UseVisualStyleBackColor = True
        '
        'NumericUpDown_updateDayNum
        '
        Me.NumericUpDown_updateDayNum.Location = New System.Drawing.Point(86, 30)
        Me.NumericUpDown_updateDayNum.Maximum = New Decimal(New Integer() {8888, 0, 0, 0})
        Me.NumericUpDown_updateDayNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_updateDayNum.Name = "NumericUpDown_updateDayNum"
        Me.NumericUpDown_updateDayNum.Size = New System.Drawing.Size(120, 29)
        Me.NumericUpDown_updateDayNum.TabIndex = 2
        Me.NumericUpDown_updateDayNum.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "更新天数"
        '
        'ProgressBar_UpdateAppStock
        '
        Me.ProgressBar_UpdateAppStock.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar_UpdateAppStock.Location = New System.Drawing.Point(6, 224)
        Me.ProgressBar_UpdateAppStock.Name = "ProgressBar_UpdateAppStock"
        Me.ProgressBar_UpdateAppStock.Size = New System.Drawing.Size(1139, 48)
        Me.ProgressBar_UpdateAppStock.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button_export)
        Me.TabPage3.Controls.Add(Me.RichTextBox_stock)
        Me.TabPage3.Location = New System.Drawing.Point(4, 32)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1167, 538)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "股票导出"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'RichTextBox_stock
        '
        Me.RichTextBox_stock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_stock.Location = New System.Drawing.Point(8, 6)
        Me.RichTextBox_stock.Name = "RichTextBox_stock"
        Me.RichTextBox_stock.Size = New System.Drawing.Size(1153, 482)
        Me.RichTextBox_stock.TabIndex = 0
        Me.RichTextBox_stock.Text = ""
        '
        'Button_export
        '
        Me.Button_export.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_export.Location = New System.Drawing.Point(1068, 494)
        Me.Button_export.Name = "Button_export"
        Me.Button_export.Size = New System.Drawing.Size(91, 36)
        Me.Button_export.TabIndex = 1
        Me.Button_export.Text = "导出"
        Me.Button_export.UseVisualStyleBackColor = True
        '
        'FormStock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1175, 574)
        Me.Controls.Add(Me.TabControl_Stock)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormStock"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "股票分析"
        Me.TabControl_Stock.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDown_updateDayNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl_Stock As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ListView_Stock As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents TextBox_Search As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents NumericUpDown_updateDayNum As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents ProgressBar_UpdateAppStock As ProgressBar
    Friend WithEvents CheckBox_ForceUpdate As CheckBox
    Friend WithEvents Button_updateStop As Button
    Friend WithEvents Button_updateStart As Button
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Button_export As Button
    Friend WithEvents RichTextBox_stock As RichTextBox
End Class
