<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFEM2D
    Inherits System.Windows.Forms.Form

    '窗体重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFEM2D))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.CheckBox_Element = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Node = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Load = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Import = New System.Windows.Forms.CheckBox()
        Me.Button_Run = New System.Windows.Forms.Button()
        Me.Button_ImportLoad = New System.Windows.Forms.Button()
        Me.Button_ImportNodeElement = New System.Windows.Forms.Button()
        Me.PictureBox_Load = New System.Windows.Forms.PictureBox()
        Me.TextBox_Thickss = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RadioButton_IsStrain = New System.Windows.Forms.RadioButton()
        Me.RadioButton_IsStress = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ComboBox_Export = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBox_Result_Element = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Result_Node = New System.Windows.Forms.CheckBox()
        Me.TextBox_Zoom = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox_DrawType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PictureBox_Result = New System.Windows.Forms.PictureBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.PictureBox_Load, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.PictureBox_Result, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ItemSize = New System.Drawing.Size(120, 24)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(900, 700)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 23
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage1.Controls.Add(Me.CheckBox_Element)
        Me.TabPage1.Controls.Add(Me.CheckBox_Node)
        Me.TabPage1.Controls.Add(Me.CheckBox_Load)
        Me.TabPage1.Controls.Add(Me.CheckBox_Import)
        Me.TabPage1.Controls.Add(Me.Button_Run)
        Me.TabPage1.Controls.Add(Me.Button_ImportLoad)
        Me.TabPage1.Controls.Add(Me.Button_ImportNodeElement)
        Me.TabPage1.Controls.Add(Me.PictureBox_Load)
        Me.TabPage1.Controls.Add(Me.TextBox_Thickss)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.RadioButton_IsStrain)
        Me.TabPage1.Controls.Add(Me.RadioButton_IsStress)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(28, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(868, 692)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "前期设置"
        '
        'CheckBox_Element
        '
        Me.CheckBox_Element.AutoSize = True
        Me.CheckBox_Element.Location = New System.Drawing.Point(14, 427)
        Me.CheckBox_Element.Name = "CheckBox_Element"
        Me.CheckBox_Element.Size = New System.Drawing.Size(125, 25)
        Me.CheckBox_Element.TabIndex = 12
        Me.CheckBox_Element.Text = "显示单元编号"
        Me.CheckBox_Element.UseVisualStyleBackColor = True
        '
        'CheckBox_Node
        '
        Me.CheckBox_Node.AutoSize = True
        Me.CheckBox_Node.Location = New System.Drawing.Point(14, 396)
        Me.CheckBox_Node.Name = "CheckBox_Node"
        Me.CheckBox_Node.Size = New System.Drawing.Size(125, 25)
        Me.CheckBox_Node.TabIndex = 11
        Me.CheckBox_Node.Text = "显示节点编号"
        Me.CheckBox_Node.UseVisualStyleBackColor = True
        '
        'CheckBox_Load
        '
        Me.CheckBox_Load.AutoSize = True
        Me.CheckBox_Load.Location = New System.Drawing.Point(14, 365)
        Me.CheckBox_Load.Name = "CheckBox_Load"
        Me.CheckBox_Load.Size = New System.Drawing.Size(93, 25)
        Me.CheckBox_Load.TabIndex = 10
        Me.CheckBox_Load.Text = "显示加载"
        Me.CheckBox_Load.UseVisualStyleBackColor = True
        '
        'CheckBox_Import
        '
        Me.CheckBox_Import.AutoSize = True
        Me.CheckBox_Import.Checked = True
        Me.CheckBox_Import.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Import.Location = New System.Drawing.Point(14, 334)
        Me.CheckBox_Import.Name = "CheckBox_Import"
        Me.CheckBox_Import.Size = New System.Drawing.Size(93, 25)
        Me.CheckBox_Import.TabIndex = 9
        Me.CheckBox_Import.Text = "显示模型"
        Me.CheckBox_Import.UseVisualStyleBackColor = True
        '
        'Button_Run
        '
        Me.Button_Run.Location = New System.Drawing.Point(14, 614)
        Me.Button_Run.Name = "Button_Run"
        Me.Button_Run.Size = New System.Drawing.Size(190, 35)
        Me.Button_Run.TabIndex = 8
        Me.Button_Run.Text = "计算"
        Me.Button_Run.UseVisualStyleBackColor = True
        '
        'Button_ImportLoad
        '
        Me.Button_ImportLoad.Location = New System.Drawing.Point(13, 293)
        Me.Button_ImportLoad.Name = "Button_ImportLoad"
        Me.Button_ImportLoad.Size = New System.Drawing.Size(190, 35)
        Me.Button_ImportLoad.TabIndex = 7
        Me.Button_ImportLoad.Text = "导入边界加载"
        Me.Button_ImportLoad.UseVisualStyleBackColor = True
        '
        'Button_ImportNodeElement
        '
        Me.Button_ImportNodeElement.Location = New System.Drawing.Point(13, 252)
        Me.Button_ImportNodeElement.Name = "Button_ImportNodeElement"
        Me.Button_ImportNodeElement.Size = New System.Drawing.Size(190, 35)
        Me.Button_ImportNodeElement.TabIndex = 6
        Me.Button_ImportNodeElement.Text = "导入节点单元"
        Me.Button_ImportNodeElement.UseVisualStyleBackColor = True
        '
        'PictureBox_Load
        '
        Me.PictureBox_Load.BackColor = System.Drawing.Color.White
        Me.PictureBox_Load.Location = New System.Drawing.Point(209, 1)
        Me.PictureBox_Load.Name = "PictureBox_Load"
        Me.PictureBox_Load.Size = New System.Drawing.Size(654, 650)
        Me.PictureBox_Load.TabIndex = 5
        Me.PictureBox_Load.TabStop = False
        '
        'TextBox_Thickss
        '
        Me.TextBox_Thickss.Location = New System.Drawing.Point(13, 113)
        Me.TextBox_Thickss.Name = "TextBox_Thickss"
        Me.TextBox_Thickss.Size = New System.Drawing.Size(190, 29)
        Me.TextBox_Thickss.TabIndex = 4
        Me.TextBox_Thickss.Text = "1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 21)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "模型厚度:"
        '
        'RadioButton_IsStrain
        '
        Me.RadioButton_IsStrain.AutoSize = True
        Me.RadioButton_IsStrain.Checked = True
        Me.RadioButton_IsStrain.Location = New System.Drawing.Point(111, 37)
        Me.RadioButton_IsStrain.Name = "RadioButton_IsStrain"
        Me.RadioButton_IsStrain.Size = New System.Drawing.Size(92, 25)
        Me.RadioButton_IsStrain.TabIndex = 2
        Me.RadioButton_IsStrain.TabStop = True
        Me.RadioButton_IsStrain.Text = "平面应变"
        Me.RadioButton_IsStrain.UseVisualStyleBackColor = True
        '
        'RadioButton_IsStress
        '
        Me.RadioButton_IsStress.AutoSize = True
        Me.RadioButton_IsStress.Location = New System.Drawing.Point(13, 37)
        Me.RadioButton_IsStress.Name = "RadioButton_IsStress"
        Me.RadioButton_IsStress.Size = New System.Drawing.Size(92, 25)
        Me.RadioButton_IsStress.TabIndex = 1
        Me.RadioButton_IsStress.Text = "平面应力"
        Me.RadioButton_IsStress.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "计算类型:"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage2.Controls.Add(Me.ComboBox_Export)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.Button1)
        Me.TabPage2.Controls.Add(Me.CheckBox_Result_Element)
        Me.TabPage2.Controls.Add(Me.CheckBox_Result_Node)
        Me.TabPage2.Controls.Add(Me.TextBox_Zoom)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.ComboBox_DrawType)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.PictureBox_Result)
        Me.TabPage2.Location = New System.Drawing.Point(28, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(864, 652)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "后期显示"
        '
        'ComboBox_Export
        '
        Me.ComboBox_Export.FormattingEnabled = True
        Me.ComboBox_Export.Items.AddRange(New Object() {"节点参数", "单元参数", "整个计算数据"})
        Me.ComboBox_Export.Location = New System.Drawing.Point(13, 578)
        Me.ComboBox_Export.Name = "ComboBox_Export"
        Me.ComboBox_Export.Size = New System.Drawing.Size(190, 29)
        Me.ComboBox_Export.TabIndex = 29
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 550)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 21)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "导出类型:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(13, 614)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(190, 35)
        Me.Button1.TabIndex = 27
        Me.Button1.Text = "导出"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CheckBox_Result_Element
        '
        Me.CheckBox_Result_Element.AutoSize = True
        Me.CheckBox_Result_Element.Location = New System.Drawing.Point(13, 201)
        Me.CheckBox_Result_Element.Name = "CheckBox_Result_Element"
        Me.CheckBox_Result_Element.Size = New System.Drawing.Size(125, 25)
        Me.CheckBox_Result_Element.TabIndex = 26
        Me.CheckBox_Result_Element.Text = "显示单元编号"
        Me.CheckBox_Result_Element.UseVisualStyleBackColor = True
        '
        'CheckBox_Result_Node
        '
        Me.CheckBox_Result_Node.AutoSize = True
        Me.CheckBox_Result_Node.Location = New System.Drawing.Point(13, 170)
        Me.CheckBox_Result_Node.Name = "CheckBox_Result_Node"
        Me.CheckBox_Result_Node.Size = New System.Drawing.Size(125, 25)
        Me.CheckBox_Result_Node.TabIndex = 25
        Me.CheckBox_Result_Node.Text = "显示节点编号"
        Me.CheckBox_Result_Node.UseVisualStyleBackColor = True
        '
        'TextBox_Zoom
        '
        Me.TextBox_Zoom.Location = New System.Drawing.Point(13, 118)
        Me.TextBox_Zoom.Name = "TextBox_Zoom"
        Me.TextBox_Zoom.Size = New System.Drawing.Size(190, 29)
        Me.TextBox_Zoom.TabIndex = 24
        Me.TextBox_Zoom.Text = "1"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 21)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "位移缩放:"
        '
        'ComboBox_DrawType
        '
        Me.ComboBox_DrawType.FormattingEnabled = True
        Me.ComboBox_DrawType.Items.AddRange(New Object() {"变形", "x位移云图", "y位移云图", "x应力云图", "y应力云图", "xy应力云图", "Mises应力云图", "最大拉应力云图", "最大切应力云图", "x应变云图", "y应变云图", "xy应变云图", "最大拉应变云图"})
        Me.ComboBox_DrawType.Location = New System.Drawing.Point(13, 42)
        Me.ComboBox_DrawType.Name = "ComboBox_DrawType"
        Me.ComboBox_DrawType.Size = New System.Drawing.Size(190, 29)
        Me.ComboBox_DrawType.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 21)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "绘图类型:"
        '
        'PictureBox_Result
        '
        Me.PictureBox_Result.BackColor = System.Drawing.Color.White
        Me.PictureBox_Result.Location = New System.Drawing.Point(209, 1)
        Me.PictureBox_Result.Name = "PictureBox_Result"
        Me.PictureBox_Result.Size = New System.Drawing.Size(654, 650)
        Me.PictureBox_Result.TabIndex = 6
        Me.PictureBox_Result.TabStop = False
        '
        'FormFEM2D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(900, 700)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "FormFEM2D"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "2维结构仿真"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.PictureBox_Load, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.PictureBox_Result, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TextBox_Thickss As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RadioButton_IsStrain As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_IsStress As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox_Load As System.Windows.Forms.PictureBox
    Friend WithEvents Button_Run As System.Windows.Forms.Button
    Friend WithEvents Button_ImportLoad As System.Windows.Forms.Button
    Friend WithEvents Button_ImportNodeElement As System.Windows.Forms.Button
    Friend WithEvents CheckBox_Import As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Element As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Node As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Load As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_DrawType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox_Result As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox_Zoom As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Result_Element As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Result_Node As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_Export As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
