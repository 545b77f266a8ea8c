<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormKDE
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormKDE))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox_Data = New System.Windows.Forms.ComboBox()
        Me.CheckBox_same = New System.Windows.Forms.CheckBox()
        Me.Label_w = New System.Windows.Forms.Label()
        Me.Label_r = New System.Windows.Forms.Label()
        Me.TextBox_w = New System.Windows.Forms.TextBox()
        Me.TextBox_r = New System.Windows.Forms.TextBox()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_fun = New System.Windows.Forms.ComboBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DrawCurve_ = New TalteVio.DrawCurve()
        Me.WebBrowser_ = New System.Windows.Forms.WebBrowser()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 19)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "数据"
        '
        'ComboBox_Data
        '
        Me.ComboBox_Data.FormattingEnabled = True
        Me.ComboBox_Data.Location = New System.Drawing.Point(80, 16)
        Me.ComboBox_Data.Name = "ComboBox_Data"
        Me.ComboBox_Data.Size = New System.Drawing.Size(135, 29)
        Me.ComboBox_Data.TabIndex = 1
        '
        'CheckBox_same
        '
        Me.CheckBox_same.AutoSize = True
        Me.CheckBox_same.Location = New System.Drawing.Point(80, 110)
        Me.CheckBox_same.Name = "CheckBox_same"
        Me.CheckBox_same.Size = New System.Drawing.Size(93, 25)
        Me.CheckBox_same.TabIndex = 2
        Me.CheckBox_same.Text = "相同窗宽"
        Me.CheckBox_same.UseVisualStyleBackColor = True
        '
        'Label_w
        '
        Me.Label_w.AutoSize = True
        Me.Label_w.Location = New System.Drawing.Point(14, 151)
        Me.Label_w.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label_w.Name = "Label_w"
        Me.Label_w.Size = New System.Drawing.Size(42, 21)
        Me.Label_w.TabIndex = 3
        Me.Label_w.Text = "窗宽"
        '
        'Label_r
        '
        Me.Label_r.AutoSize = True
        Me.Label_r.Location = New System.Drawing.Point(14, 200)
        Me.Label_r.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label_r.Name = "Label_r"
        Me.Label_r.Size = New System.Drawing.Size(42, 21)
        Me.Label_r.TabIndex = 4
        Me.Label_r.Text = "比例"
        '
        'TextBox_w
        '
        Me.TextBox_w.Location = New System.Drawing.Point(80, 151)
        Me.TextBox_w.Name = "TextBox_w"
        Me.TextBox_w.Size = New System.Drawing.Size(135, 29)
        Me.TextBox_w.TabIndex = 5
        Me.TextBox_w.Text = "1.0"
        '
        'TextBox_r
        '
        Me.TextBox_r.Location = New System.Drawing.Point(80, 197)
        Me.TextBox_r.Name = "TextBox_r"
        Me.TextBox_r.Size = New System.Drawing.Size(135, 29)
        Me.TextBox_r.TabIndex = 6
        Me.TextBox_r.Text = "16.8"
        '
        'Button_OK
        '
        Me.Button_OK.Location = New System.Drawing.Point(132, 244)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(83, 31)
        Me.Button_OK.TabIndex = 7
        Me.Button_OK.Text = "查看"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(132, 286)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(83, 31)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "导出"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 61)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 21)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "核函数"
        '
        'ComboBox_fun
        '
        Me.ComboBox_fun.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_fun.FormattingEnabled = True
        Me.ComboBox_fun.Items.AddRange(New Object() {"高斯核", "余弦核", "抛物线核", "三角形核"})
        Me.ComboBox_fun.Location = New System.Drawing.Point(80, 60)
        Me.ComboBox_fun.Name = "ComboBox_fun"
        Me.ComboBox_fun.Size = New System.Drawing.Size(135, 29)
        Me.ComboBox_fun.TabIndex = 11
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(221, 16)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DrawCurve_)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser_)
        Me.SplitContainer1.Size = New System.Drawing.Size(1115, 771)
        Me.SplitContainer1.SplitterDistance = 546
        Me.SplitContainer1.TabIndex = 12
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
        Me.DrawCurve_.DispN = 3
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
        Me.DrawCurve_.Margin = New System.Windows.Forms.Padding(8, 9, 8, 9)
        Me.DrawCurve_.MaxN = 2000
        Me.DrawCurve_.Name = "DrawCurve_"
        Me.DrawCurve_.ReSizeTime = 64
        Me.DrawCurve_.Size = New System.Drawing.Size(1115, 546)
        Me.DrawCurve_.TabIndex = 10
        Me.DrawCurve_.TimeAddInteral = 1000
        Me.DrawCurve_.Title = "P-T"
        Me.DrawCurve_.TitleFont = New System.Drawing.Font("宋体", 12.0!)
        Me.DrawCurve_.X_Is_Incremental = True
        Me.DrawCurve_.X_IsSame = True
        Me.DrawCurve_.ZoomTime = 64
        '
        'WebBrowser_
        '
        Me.WebBrowser_.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser_.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser_.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser_.Name = "WebBrowser_"
        Me.WebBrowser_.Size = New System.Drawing.Size(1115, 221)
        Me.WebBrowser_.TabIndex = 0
        '
        'FormKDE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1338, 790)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ComboBox_fun)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.TextBox_r)
        Me.Controls.Add(Me.TextBox_w)
        Me.Controls.Add(Me.Label_r)
        Me.Controls.Add(Me.Label_w)
        Me.Controls.Add(Me.CheckBox_same)
        Me.Controls.Add(Me.ComboBox_Data)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.Name = "FormKDE"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "核密度估计"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBox_Data As ComboBox
    Friend WithEvents CheckBox_same As CheckBox
    Friend WithEvents Label_w As Label
    Friend WithEvents Label_r As Label
    Friend WithEvents TextBox_w As TextBox
    Friend WithEvents TextBox_r As TextBox
    Friend WithEvents Button_OK As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboBox_fun As ComboBox
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents DrawCurve_ As TalteVio.DrawCurve
    Friend WithEvents WebBrowser_ As WebBrowser
End Class
