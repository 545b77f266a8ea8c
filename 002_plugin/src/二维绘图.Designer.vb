<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 二维绘图
    Inherits System.Windows.Forms.Form

    'Form重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(二维绘图))
        Me.DrawCurve1 = New TalteVio.DrawCurve()
        Me.SuspendLayout()
        '
        'DrawCurve1
        '
        Me.DrawCurve1.Axis_Long_Line = 14
        Me.DrawCurve1.Axis_Short_Line = 8
        Me.DrawCurve1.Axis_X_Format = CType(0, Byte)
        Me.DrawCurve1.Axis_X_Text = "Time(s)"
        Me.DrawCurve1.Axis_Y_Left_Text = "Pressure(MPa)"
        Me.DrawCurve1.Axis_Y_Right_Text = "y2"
        Me.DrawCurve1.AxisBackColor = System.Drawing.Color.White
        Me.DrawCurve1.AxisTextFont = New System.Drawing.Font("宋体", 12.0!)
        Me.DrawCurve1.AxisValueFont = New System.Drawing.Font("宋体", 10.5!)
        Me.DrawCurve1.BackgroundImage = CType(resources.GetObject("DrawCurve1.BackgroundImage"), System.Drawing.Image)
        Me.DrawCurve1.DispN = 3
        Me.DrawCurve1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrawCurve1.DrawBackColor = System.Drawing.Color.White
        Me.DrawCurve1.DrawType = CType(0, Byte)
        Me.DrawCurve1.IsAutoMoveInTime = True
        Me.DrawCurve1.IsDoubleYAxis = False
        Me.DrawCurve1.IsFillLine = True
        Me.DrawCurve1.IsShowGrid = True
        Me.DrawCurve1.IsShowLabel = False
        Me.DrawCurve1.IsShowLeftYAxis = True
        Me.DrawCurve1.IsShowRightYAxis = False
        Me.DrawCurve1.IsShowTitle = True
        Me.DrawCurve1.IsShowXAxis = True
        Me.DrawCurve1.LabelBackColor = System.Drawing.Color.Transparent
        Me.DrawCurve1.LabelFont = New System.Drawing.Font("宋体", 11.0!)
        Me.DrawCurve1.LabelLineLong = 32
        Me.DrawCurve1.Location = New System.Drawing.Point(0, 0)
        Me.DrawCurve1.MaxN = 2000
        Me.DrawCurve1.Name = "DrawCurve1"
        Me.DrawCurve1.ReSizeTime = 64
        Me.DrawCurve1.Size = New System.Drawing.Size(775, 529)
        Me.DrawCurve1.TabIndex = 0
        Me.DrawCurve1.TimeAddInteral = 1000
        Me.DrawCurve1.Title = "P-T"
        Me.DrawCurve1.TitleFont = New System.Drawing.Font("宋体", 12.0!)
        Me.DrawCurve1.X_Is_Incremental = True
        Me.DrawCurve1.X_IsSame = True
        Me.DrawCurve1.ZoomTime = 64
        '
        '二维绘图
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(775, 529)
        Me.Controls.Add(Me.DrawCurve1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "二维绘图"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "二维绘图"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DrawCurve1 As TalteVio.DrawCurve
End Class
