<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImageLabel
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImageLabel))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton_Open = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_OpenDst = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Save = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Import = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PictureBox_Color = New System.Windows.Forms.PictureBox()
        Me.TreeView_data = New System.Windows.Forms.TreeView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.NumericUpDown_Label = New System.Windows.Forms.NumericUpDown()
        Me.PictureBox_Src = New System.Windows.Forms.PictureBox()
        Me.PictureBox_dst = New System.Windows.Forms.PictureBox()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.PictureBox_Color, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.NumericUpDown_Label, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Src, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_dst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton_Open, Me.ToolStripButton_OpenDst, Me.ToolStripButton_Save, Me.ToolStripButton_Import})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1184, 39)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton_Open
        '
        Me.ToolStripButton_Open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Open.Image = CType(resources.GetObject("ToolStripButton_Open.Image"), System.Drawing.Image)
        Me.ToolStripButton_Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Open.Name = "ToolStripButton_Open"
        Me.ToolStripButton_Open.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton_Open.Text = "打开原始图"
        '
        'ToolStripButton_OpenDst
        '
        Me.ToolStripButton_OpenDst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_OpenDst.Image = CType(resources.GetObject("ToolStripButton_OpenDst.Image"), System.Drawing.Image)
        Me.ToolStripButton_OpenDst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_OpenDst.Name = "ToolStripButton_OpenDst"
        Me.ToolStripButton_OpenDst.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton_OpenDst.Text = "打开对比图"
        '
        'ToolStripButton_Save
        '
        Me.ToolStripButton_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Save.Image = CType(resources.GetObject("ToolStripButton_Save.Image"), System.Drawing.Image)
        Me.ToolStripButton_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Save.Name = "ToolStripButton_Save"
        Me.ToolStripButton_Save.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton_Save.Text = "保存数据"
        '
        'ToolStripButton_Import
        '
        Me.ToolStripButton_Import.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Import.Image = CType(resources.GetObject("ToolStripButton_Import.Image"), System.Drawing.Image)
        Me.ToolStripButton_Import.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Import.Name = "ToolStripButton_Import"
        Me.ToolStripButton_Import.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton_Import.Text = "导入数据"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 39)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PictureBox_Color)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView_data)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1184, 722)
        Me.SplitContainer1.SplitterDistance = 227
        Me.SplitContainer1.TabIndex = 1
        '
        'PictureBox_Color
        '
        Me.PictureBox_Color.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Color.BackColor = System.Drawing.Color.White
        Me.PictureBox_Color.Location = New System.Drawing.Point(4, 2)
        Me.PictureBox_Color.Name = "PictureBox_Color"
        Me.PictureBox_Color.Size = New System.Drawing.Size(220, 25)
        Me.PictureBox_Color.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Color.TabIndex = 1
        Me.PictureBox_Color.TabStop = False
        '
        'TreeView_data
        '
        Me.TreeView_data.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView_data.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TreeView_data.Location = New System.Drawing.Point(4, 28)
        Me.TreeView_data.Name = "TreeView_data"
        Me.TreeView_data.Size = New System.Drawing.Size(220, 691)
        Me.TreeView_data.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.删除ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(106, 28)
        '
        '删除ToolStripMenuItem
        '
        Me.删除ToolStripMenuItem.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.删除ToolStripMenuItem.Name = "删除ToolStripMenuItem"
        Me.删除ToolStripMenuItem.Size = New System.Drawing.Size(105, 24)
        Me.删除ToolStripMenuItem.Text = "删除"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.AutoScroll = True
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer2.Panel1.Controls.Add(Me.NumericUpDown_Label)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PictureBox_Src)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.AutoScroll = True
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer2.Panel2.Controls.Add(Me.PictureBox_dst)
        Me.SplitContainer2.Size = New System.Drawing.Size(953, 722)
        Me.SplitContainer2.SplitterDistance = 732
        Me.SplitContainer2.TabIndex = 0
        '
        'NumericUpDown_Label
        '
        Me.NumericUpDown_Label.Location = New System.Drawing.Point(189, 53)
        Me.NumericUpDown_Label.Name = "NumericUpDown_Label"
        Me.NumericUpDown_Label.Size = New System.Drawing.Size(47, 26)
        Me.NumericUpDown_Label.TabIndex = 1
        '
        'PictureBox_Src
        '
        Me.PictureBox_Src.Location = New System.Drawing.Point(4, 4)
        Me.PictureBox_Src.Name = "PictureBox_Src"
        Me.PictureBox_Src.Size = New System.Drawing.Size(100, 50)
        Me.PictureBox_Src.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Src.TabIndex = 0
        Me.PictureBox_Src.TabStop = False
        '
        'PictureBox_dst
        '
        Me.PictureBox_dst.Location = New System.Drawing.Point(4, 4)
        Me.PictureBox_dst.Name = "PictureBox_dst"
        Me.PictureBox_dst.Size = New System.Drawing.Size(100, 50)
        Me.PictureBox_dst.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_dst.TabIndex = 1
        Me.PictureBox_dst.TabStop = False
        '
        'FormImageLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1184, 761)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormImageLabel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "颜色标签"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.PictureBox_Color, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.NumericUpDown_Label, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Src, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_dst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton_Open As ToolStripButton
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents PictureBox_Src As PictureBox
    Friend WithEvents PictureBox_dst As PictureBox
    Friend WithEvents ToolStripButton_OpenDst As ToolStripButton
    Friend WithEvents TreeView_data As TreeView
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 删除ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButton_Save As ToolStripButton
    Friend WithEvents PictureBox_Color As PictureBox
    Friend WithEvents ToolStripButton_Import As ToolStripButton
    Friend WithEvents NumericUpDown_Label As NumericUpDown
End Class
