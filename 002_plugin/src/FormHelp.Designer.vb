<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormHelp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormHelp))
        Me.Button_Up = New System.Windows.Forms.Button()
        Me.Button_Down = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TreeView_Contents = New System.Windows.Forms.TreeView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ListView_Index = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TextBox_Index = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.CheckBox_Search2 = New System.Windows.Forms.CheckBox()
        Me.ListView_Search = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Button_Search = New System.Windows.Forms.Button()
        Me.ComboBox_Search = New System.Windows.Forms.ComboBox()
        Me.CheckBox_Reg = New System.Windows.Forms.CheckBox()
        Me.WebBrowser_Obj = New System.Windows.Forms.WebBrowser()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Up
        '
        Me.Button_Up.FlatAppearance.BorderSize = 0
        Me.Button_Up.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button_Up.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button_Up.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Up.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Up.ForeColor = System.Drawing.Color.Black
        Me.Button_Up.Location = New System.Drawing.Point(0, 0)
        Me.Button_Up.Name = "Button_Up"
        Me.Button_Up.Size = New System.Drawing.Size(90, 40)
        Me.Button_Up.TabIndex = 22
        Me.Button_Up.Text = "上一页"
        Me.Button_Up.UseVisualStyleBackColor = True
        '
        'Button_Down
        '
        Me.Button_Down.FlatAppearance.BorderSize = 0
        Me.Button_Down.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button_Down.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button_Down.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Down.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Down.ForeColor = System.Drawing.Color.Black
        Me.Button_Down.Location = New System.Drawing.Point(90, 0)
        Me.Button_Down.Name = "Button_Down"
        Me.Button_Down.Size = New System.Drawing.Size(90, 40)
        Me.Button_Down.TabIndex = 23
        Me.Button_Down.Text = "下一页"
        Me.Button_Down.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(180, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 40)
        Me.Button1.TabIndex = 24
        Me.Button1.Text = "字体"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.Black
        Me.Button2.Location = New System.Drawing.Point(270, 0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 40)
        Me.Button2.TabIndex = 25
        Me.Button2.Text = "主页"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 40)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser_Obj)
        Me.SplitContainer1.Size = New System.Drawing.Size(900, 732)
        Me.SplitContainer1.SplitterDistance = 236
        Me.SplitContainer1.TabIndex = 30
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(6, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(227, 726)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TreeView_Contents)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(219, 693)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "目录"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TreeView_Contents
        '
        Me.TreeView_Contents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView_Contents.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.TreeView_Contents.Location = New System.Drawing.Point(3, 3)
        Me.TreeView_Contents.Name = "TreeView_Contents"
        Me.TreeView_Contents.Size = New System.Drawing.Size(213, 687)
        Me.TreeView_Contents.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ListView_Index)
        Me.TabPage2.Controls.Add(Me.TextBox_Index)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(219, 693)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "索引"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ListView_Index
        '
        Me.ListView_Index.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Index.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView_Index.FullRowSelect = True
        Me.ListView_Index.GridLines = True
        Me.ListView_Index.HideSelection = False
        Me.ListView_Index.Location = New System.Drawing.Point(8, 33)
        Me.ListView_Index.MultiSelect = False
        Me.ListView_Index.Name = "ListView_Index"
        Me.ListView_Index.OwnerDraw = True
        Me.ListView_Index.Size = New System.Drawing.Size(205, 658)
        Me.ListView_Index.TabIndex = 4
        Me.ListView_Index.UseCompatibleStateImageBehavior = False
        Me.ListView_Index.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "ID"
        Me.ColumnHeader3.Width = 65
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "对象"
        Me.ColumnHeader4.Width = 189
        '
        'TextBox_Index
        '
        Me.TextBox_Index.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Index.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TextBox_Index.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBox_Index.Location = New System.Drawing.Point(8, 6)
        Me.TextBox_Index.Name = "TextBox_Index"
        Me.TextBox_Index.Size = New System.Drawing.Size(205, 25)
        Me.TextBox_Index.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.CheckBox_Search2)
        Me.TabPage3.Controls.Add(Me.ListView_Search)
        Me.TabPage3.Controls.Add(Me.Button_Search)
        Me.TabPage3.Controls.Add(Me.ComboBox_Search)
        Me.TabPage3.Controls.Add(Me.CheckBox_Reg)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(219, 693)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "搜索"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'CheckBox_Search2
        '
        Me.CheckBox_Search2.AutoSize = True
        Me.CheckBox_Search2.ForeColor = System.Drawing.Color.Black
        Me.CheckBox_Search2.Location = New System.Drawing.Point(9, 36)
        Me.CheckBox_Search2.Name = "CheckBox_Search2"
        Me.CheckBox_Search2.Size = New System.Drawing.Size(98, 24)
        Me.CheckBox_Search2.TabIndex = 5
        Me.CheckBox_Search2.Text = "结果中搜索"
        Me.CheckBox_Search2.UseVisualStyleBackColor = True
        '
        'ListView_Search
        '
        Me.ListView_Search.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_Search.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView_Search.FullRowSelect = True
        Me.ListView_Search.GridLines = True
        Me.ListView_Search.HideSelection = False
        Me.ListView_Search.Location = New System.Drawing.Point(8, 98)
        Me.ListView_Search.MultiSelect = False
        Me.ListView_Search.Name = "ListView_Search"
        Me.ListView_Search.OwnerDraw = True
        Me.ListView_Search.Size = New System.Drawing.Size(205, 594)
        Me.ListView_Search.TabIndex = 3
        Me.ListView_Search.UseCompatibleStateImageBehavior = False
        Me.ListView_Search.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        Me.ColumnHeader1.Width = 65
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "对象"
        Me.ColumnHeader2.Width = 189
        '
        'Button_Search
        '
        Me.Button_Search.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Search.BackColor = System.Drawing.SystemColors.Control
        Me.Button_Search.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Button_Search.Location = New System.Drawing.Point(152, 60)
        Me.Button_Search.Name = "Button_Search"
        Me.Button_Search.Size = New System.Drawing.Size(62, 33)
        Me.Button_Search.TabIndex = 2
        Me.Button_Search.Text = "搜索"
        Me.Button_Search.UseVisualStyleBackColor = False
        '
        'ComboBox_Search
        '
        Me.ComboBox_Search.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Search.FormattingEnabled = True
        Me.ComboBox_Search.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.ComboBox_Search.Location = New System.Drawing.Point(9, 62)
        Me.ComboBox_Search.Name = "ComboBox_Search"
        Me.ComboBox_Search.Size = New System.Drawing.Size(142, 28)
        Me.ComboBox_Search.TabIndex = 1
        '
        'CheckBox_Reg
        '
        Me.CheckBox_Reg.AutoSize = True
        Me.CheckBox_Reg.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.CheckBox_Reg.Location = New System.Drawing.Point(9, 10)
        Me.CheckBox_Reg.Name = "CheckBox_Reg"
        Me.CheckBox_Reg.Size = New System.Drawing.Size(98, 24)
        Me.CheckBox_Reg.TabIndex = 0
        Me.CheckBox_Reg.Text = "区分大小写"
        Me.CheckBox_Reg.UseVisualStyleBackColor = True
        '
        'WebBrowser_Obj
        '
        Me.WebBrowser_Obj.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser_Obj.Location = New System.Drawing.Point(3, 26)
        Me.WebBrowser_Obj.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser_Obj.Name = "WebBrowser_Obj"
        Me.WebBrowser_Obj.ScriptErrorsSuppressed = True
        Me.WebBrowser_Obj.Size = New System.Drawing.Size(651, 700)
        Me.WebBrowser_Obj.TabIndex = 1
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Help"
        '
        'FormHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(900, 772)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button_Down)
        Me.Controls.Add(Me.Button_Up)
        Me.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormHelp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "帮助文档"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button_Up As Button
    Friend WithEvents Button_Down As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TreeView_Contents As TreeView
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents ListView_Index As ListView
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents TextBox_Index As TextBox
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents CheckBox_Search2 As CheckBox
    Friend WithEvents ListView_Search As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents Button_Search As Button
    Friend WithEvents ComboBox_Search As ComboBox
    Friend WithEvents CheckBox_Reg As CheckBox
    Friend WithEvents WebBrowser_Obj As WebBrowser
    Friend WithEvents NotifyIcon1 As NotifyIcon
End Class
