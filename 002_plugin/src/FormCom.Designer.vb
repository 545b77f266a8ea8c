<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCom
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCom))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox_com = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox_BaudRate = New System.Windows.Forms.ComboBox()
        Me.ComboBox_DataBits = New System.Windows.Forms.ComboBox()
        Me.ComboBox_StopBits = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Parity = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Time = New System.Windows.Forms.ComboBox()
        Me.Button_open = New System.Windows.Forms.Button()
        Me.Button_close = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RichTextBox_get = New System.Windows.Forms.RichTextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.RichTextBox_Send = New System.Windows.Forms.RichTextBox()
        Me.Button_send = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ModubusCRC16校验ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RichTextBox_tip = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "串口"
        '
        'ComboBox_com
        '
        Me.ComboBox_com.FormattingEnabled = True
        Me.ComboBox_com.Location = New System.Drawing.Point(106, 15)
        Me.ComboBox_com.Name = "ComboBox_com"
        Me.ComboBox_com.Size = New System.Drawing.Size(177, 29)
        Me.ComboBox_com.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "波特率"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 114)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 21)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "数据位"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 162)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 21)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "停止位"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 210)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 21)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "奇偶校验"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 258)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 21)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "收发超时"
        '
        'ComboBox_BaudRate
        '
        Me.ComboBox_BaudRate.FormattingEnabled = True
        Me.ComboBox_BaudRate.Items.AddRange(New Object() {"600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "57600", "76800", "115200"})
        Me.ComboBox_BaudRate.Location = New System.Drawing.Point(106, 63)
        Me.ComboBox_BaudRate.Name = "ComboBox_BaudRate"
        Me.ComboBox_BaudRate.Size = New System.Drawing.Size(177, 29)
        Me.ComboBox_BaudRate.TabIndex = 7
        '
        'ComboBox_DataBits
        '
        Me.ComboBox_DataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_DataBits.FormattingEnabled = True
        Me.ComboBox_DataBits.Items.AddRange(New Object() {"5", "6", "7", "8", "9"})
        Me.ComboBox_DataBits.Location = New System.Drawing.Point(106, 111)
        Me.ComboBox_DataBits.Name = "ComboBox_DataBits"
        Me.ComboBox_DataBits.Size = New System.Drawing.Size(177, 29)
        Me.ComboBox_DataBits.TabIndex = 8
        '
        'ComboBox_StopBits
        '
        Me.ComboBox_StopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_StopBits.FormattingEnabled = True
        Me.ComboBox_StopBits.Items.AddRange(New Object() {"1", "1.5", "2"})
        Me.ComboBox_StopBits.Location = New System.Drawing.Point(106, 159)
        Me.ComboBox_StopBits.Name = "ComboBox_StopBits"
        Me.ComboBox_StopBits.Size = New System.Drawing.Size(177, 29)
        Me.ComboBox_StopBits.TabIndex = 9
        '
        'ComboBox_Parity
        '
        Me.ComboBox_Parity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Parity.FormattingEnabled = True
        Me.ComboBox_Parity.Items.AddRange(New Object() {"无", "0校验(Space)", "1校验(Mark)", "奇校验(Odd)", "偶校验(Even)"})
        Me.ComboBox_Parity.Location = New System.Drawing.Point(106, 207)
        Me.ComboBox_Parity.Name = "ComboBox_Parity"
        Me.ComboBox_Parity.Size = New System.Drawing.Size(177, 29)
        Me.ComboBox_Parity.TabIndex = 10
        '
        'ComboBox_Time
        '
        Me.ComboBox_Time.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Time.FormattingEnabled = True
        Me.ComboBox_Time.Items.AddRange(New Object() {"50ms", "100ms", "200ms", "500ms", "1000ms", "2000ms", "5000ms"})
        Me.ComboBox_Time.Location = New System.Drawing.Point(106, 255)
        Me.ComboBox_Time.Name = "ComboBox_Time"
        Me.ComboBox_Time.Size = New System.Drawing.Size(177, 29)
        Me.ComboBox_Time.TabIndex = 11
        '
        'Button_open
        '
        Me.Button_open.Location = New System.Drawing.Point(106, 313)
        Me.Button_open.Name = "Button_open"
        Me.Button_open.Size = New System.Drawing.Size(75, 31)
        Me.Button_open.TabIndex = 12
        Me.Button_open.Text = "开启"
        Me.Button_open.UseVisualStyleBackColor = True
        '
        'Button_close
        '
        Me.Button_close.Location = New System.Drawing.Point(208, 313)
        Me.Button_close.Name = "Button_close"
        Me.Button_close.Size = New System.Drawing.Size(75, 31)
        Me.Button_close.TabIndex = 13
        Me.Button_close.Text = "关闭"
        Me.Button_close.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(325, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 21)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "信息窗口"
        '
        'RichTextBox_get
        '
        Me.RichTextBox_get.Location = New System.Drawing.Point(329, 35)
        Me.RichTextBox_get.Name = "RichTextBox_get"
        Me.RichTextBox_get.Size = New System.Drawing.Size(627, 200)
        Me.RichTextBox_get.TabIndex = 15
        Me.RichTextBox_get.Text = ""
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(328, 243)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(134, 21)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "发送信息(16进制)"
        '
        'RichTextBox_Send
        '
        Me.RichTextBox_Send.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_Send.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_Send.Location = New System.Drawing.Point(329, 269)
        Me.RichTextBox_Send.Name = "RichTextBox_Send"
        Me.RichTextBox_Send.Size = New System.Drawing.Size(627, 200)
        Me.RichTextBox_Send.TabIndex = 17
        Me.RichTextBox_Send.Text = ""
        '
        'Button_send
        '
        Me.Button_send.Location = New System.Drawing.Point(881, 475)
        Me.Button_send.Name = "Button_send"
        Me.Button_send.Size = New System.Drawing.Size(75, 31)
        Me.Button_send.TabIndex = 18
        Me.Button_send.Text = "发送"
        Me.Button_send.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem, Me.粘贴ToolStripMenuItem, Me.剪切ToolStripMenuItem, Me.清空ToolStripMenuItem, Me.ToolStripMenuItem1, Me.ModubusCRC16校验ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(231, 130)
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(230, 24)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(230, 24)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(230, 24)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(230, 24)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(227, 6)
        '
        'ModubusCRC16校验ToolStripMenuItem
        '
        Me.ModubusCRC16校验ToolStripMenuItem.Name = "ModubusCRC16校验ToolStripMenuItem"
        Me.ModubusCRC16校验ToolStripMenuItem.Size = New System.Drawing.Size(230, 24)
        Me.ModubusCRC16校验ToolStripMenuItem.Text = "Modubus CRC16校验"
        Me.ModubusCRC16校验ToolStripMenuItem.ToolTipText = "对选区文本计算Modubus RCR16校验码"
        '
        'RichTextBox_tip
        '
        Me.RichTextBox_tip.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_tip.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_tip.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_tip.Location = New System.Drawing.Point(16, 363)
        Me.RichTextBox_tip.Name = "RichTextBox_tip"
        Me.RichTextBox_tip.ReadOnly = True
        Me.RichTextBox_tip.Size = New System.Drawing.Size(267, 106)
        Me.RichTextBox_tip.TabIndex = 20
        Me.RichTextBox_tip.Text = "1. 波特率可自行输入." & Global.Microsoft.VisualBasic.ChrW(10) & "2. 右键可进行Modbus校验码计算." & Global.Microsoft.VisualBasic.ChrW(10) & "3. 一些结果会在信息" &
    "窗口体现."
        '
        'FormCom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(971, 511)
        Me.Controls.Add(Me.RichTextBox_tip)
        Me.Controls.Add(Me.Button_send)
        Me.Controls.Add(Me.RichTextBox_Send)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.RichTextBox_get)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Button_close)
        Me.Controls.Add(Me.Button_open)
        Me.Controls.Add(Me.ComboBox_Time)
        Me.Controls.Add(Me.ComboBox_Parity)
        Me.Controls.Add(Me.ComboBox_StopBits)
        Me.Controls.Add(Me.ComboBox_DataBits)
        Me.Controls.Add(Me.ComboBox_BaudRate)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox_com)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.Name = "FormCom"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "串口调试"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBox_com As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents ComboBox_BaudRate As ComboBox
    Friend WithEvents ComboBox_DataBits As ComboBox
    Friend WithEvents ComboBox_StopBits As ComboBox
    Friend WithEvents ComboBox_Parity As ComboBox
    Friend WithEvents ComboBox_Time As ComboBox
    Friend WithEvents Button_open As Button
    Friend WithEvents Button_close As Button
    Friend WithEvents Label7 As Label
    Friend WithEvents RichTextBox_get As RichTextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents RichTextBox_Send As RichTextBox
    Friend WithEvents Button_send As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents ModubusCRC16校验ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RichTextBox_tip As RichTextBox
End Class
