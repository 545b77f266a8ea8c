<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRCSolver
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRCSolver))
        Me.Label_Population = New System.Windows.Forms.Label()
        Me.Label_IterCount = New System.Windows.Forms.Label()
        Me.Label_stopError = New System.Windows.Forms.Label()
        Me.Label_MaxVar = New System.Windows.Forms.Label()
        Me.Label_MinVar = New System.Windows.Forms.Label()
        Me.Label_runCount = New System.Windows.Forms.Label()
        Me.ComboBox_MaxVar = New System.Windows.Forms.ComboBox()
        Me.ComboBox_MinVar = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Population = New System.Windows.Forms.ComboBox()
        Me.ComboBox_StopError = New System.Windows.Forms.ComboBox()
        Me.ComboBox_IterCount = New System.Windows.Forms.ComboBox()
        Me.ComboBox_runNum = New System.Windows.Forms.ComboBox()
        Me.RichTextBox_code = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.打开ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RichTextBox_Result = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.复制ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button_calc = New System.Windows.Forms.Button()
        Me.Button_stop = New System.Windows.Forms.Button()
        Me.ComboBox_VarSize = New System.Windows.Forms.ComboBox()
        Me.Label_varSize = New System.Windows.Forms.Label()
        Me.ComboBox_SolverType = New System.Windows.Forms.ComboBox()
        Me.Label_Solver = New System.Windows.Forms.Label()
        Me.Button_Continue = New System.Windows.Forms.Button()
        Me.Label_saveVar = New System.Windows.Forms.Label()
        Me.ComboBox_saveVar = New System.Windows.Forms.ComboBox()
        Me.Label_saveError = New System.Windows.Forms.Label()
        Me.ComboBox_saveError = New System.Windows.Forms.ComboBox()
        Me.Button_resetRun = New System.Windows.Forms.Button()
        Me.ListBox_Tip = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ComboBox_initValue = New System.Windows.Forms.ComboBox()
        Me.Label_VarInitValue = New System.Windows.Forms.Label()
        Me.Label_DiffNum = New System.Windows.Forms.Label()
        Me.ComboBox_diffNum = New System.Windows.Forms.ComboBox()
        Me.RichTextBox_Note = New System.Windows.Forms.RichTextBox()
        Me.ComboBox_localIter = New System.Windows.Forms.ComboBox()
        Me.Label_localIter = New System.Windows.Forms.Label()
        Me.ComboBox_anchorIter = New System.Windows.Forms.ComboBox()
        Me.Label_anchor = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label_Population
        '
        Me.Label_Population.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Population.AutoSize = True
        Me.Label_Population.Location = New System.Drawing.Point(987, 185)
        Me.Label_Population.Name = "Label_Population"
        Me.Label_Population.Size = New System.Drawing.Size(65, 20)
        Me.Label_Population.TabIndex = 0
        Me.Label_Population.Text = "种群数量"
        '
        'Label_IterCount
        '
        Me.Label_IterCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_IterCount.AutoSize = True
        Me.Label_IterCount.Location = New System.Drawing.Point(987, 253)
        Me.Label_IterCount.Name = "Label_IterCount"
        Me.Label_IterCount.Size = New System.Drawing.Size(65, 20)
        Me.Label_IterCount.TabIndex = 1
        Me.Label_IterCount.Text = "迭代次数"
        '
        'Label_stopError
        '
        Me.Label_stopError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_stopError.AutoSize = True
        Me.Label_stopError.Location = New System.Drawing.Point(987, 219)
        Me.Label_stopError.Name = "Label_stopError"
        Me.Label_stopError.Size = New System.Drawing.Size(65, 20)
        Me.Label_stopError.TabIndex = 2
        Me.Label_stopError.Text = "终止目标"
        '
        'Label_MaxVar
        '
        Me.Label_MaxVar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_MaxVar.AutoSize = True
        Me.Label_MaxVar.Location = New System.Drawing.Point(987, 44)
        Me.Label_MaxVar.Name = "Label_MaxVar"
        Me.Label_MaxVar.Size = New System.Drawing.Size(65, 20)
        Me.Label_MaxVar.TabIndex = 3
        Me.Label_MaxVar.Text = "变量上限"
        '
        'Label_MinVar
        '
        Me.Label_MinVar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_MinVar.AutoSize = True
        Me.Label_MinVar.Location = New System.Drawing.Point(987, 78)
        Me.Label_MinVar.Name = "Label_MinVar"
        Me.Label_MinVar.Size = New System.Drawing.Size(65, 20)
        Me.Label_MinVar.TabIndex = 4
        Me.Label_MinVar.Text = "变量下限"
        '
        'Label_runCount
        '
        Me.Label_runCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_runCount.AutoSize = True
        Me.Label_runCount.Location = New System.Drawing.Point(987, 287)
        Me.Label_runCount.Name = "Label_runCount"
        Me.Label_runCount.Size = New System.Drawing.Size(65, 20)
        Me.Label_runCount.TabIndex = 6
        Me.Label_runCount.Text = "运行次数"
        '
        'ComboBox_MaxVar
        '
        Me.ComboBox_MaxVar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_MaxVar.FormattingEnabled = True
        Me.ComboBox_MaxVar.Items.AddRange(New Object() {"10000", "1000", "100", "10", "1"})
        Me.ComboBox_MaxVar.Location = New System.Drawing.Point(1058, 41)
        Me.ComboBox_MaxVar.Name = "ComboBox_MaxVar"
        Me.ComboBox_MaxVar.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_MaxVar.TabIndex = 7
        '
        'ComboBox_MinVar
        '
        Me.ComboBox_MinVar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_MinVar.FormattingEnabled = True
        Me.ComboBox_MinVar.Items.AddRange(New Object() {"-10000", "-1000", "-100", "-1", "0"})
        Me.ComboBox_MinVar.Location = New System.Drawing.Point(1058, 75)
        Me.ComboBox_MinVar.Name = "ComboBox_MinVar"
        Me.ComboBox_MinVar.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_MinVar.TabIndex = 8
        '
        'ComboBox_Population
        '
        Me.ComboBox_Population.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Population.FormattingEnabled = True
        Me.ComboBox_Population.Items.AddRange(New Object() {"90", "60", "50", "30"})
        Me.ComboBox_Population.Location = New System.Drawing.Point(1058, 182)
        Me.ComboBox_Population.Name = "ComboBox_Population"
        Me.ComboBox_Population.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_Population.TabIndex = 10
        '
        'ComboBox_StopError
        '
        Me.ComboBox_StopError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_StopError.FormattingEnabled = True
        Me.ComboBox_StopError.Items.AddRange(New Object() {"0", "0.1", "0.01", "0.001", "0.0001", "0.00001", "1e-6", "1e-12", "-1e300"})
        Me.ComboBox_StopError.Location = New System.Drawing.Point(1058, 216)
        Me.ComboBox_StopError.Name = "ComboBox_StopError"
        Me.ComboBox_StopError.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_StopError.TabIndex = 11
        '
        'ComboBox_IterCount
        '
        Me.ComboBox_IterCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_IterCount.FormattingEnabled = True
        Me.ComboBox_IterCount.Items.AddRange(New Object() {"1000000", "10000", "2000"})
        Me.ComboBox_IterCount.Location = New System.Drawing.Point(1058, 250)
        Me.ComboBox_IterCount.Name = "ComboBox_IterCount"
        Me.ComboBox_IterCount.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_IterCount.TabIndex = 12
        '
        'ComboBox_runNum
        '
        Me.ComboBox_runNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_runNum.FormattingEnabled = True
        Me.ComboBox_runNum.Items.AddRange(New Object() {"1", "60"})
        Me.ComboBox_runNum.Location = New System.Drawing.Point(1058, 284)
        Me.ComboBox_runNum.Name = "ComboBox_runNum"
        Me.ComboBox_runNum.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_runNum.TabIndex = 13
        '
        'RichTextBox_code
        '
        Me.RichTextBox_code.AcceptsTab = True
        Me.RichTextBox_code.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_code.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichTextBox_code.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.RichTextBox_code.Location = New System.Drawing.Point(1, 2)
        Me.RichTextBox_code.Name = "RichTextBox_code"
        Me.RichTextBox_code.Size = New System.Drawing.Size(980, 590)
        Me.RichTextBox_code.TabIndex = 14
        Me.RichTextBox_code.Text = resources.GetString("RichTextBox_code.Text")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem, Me.粘贴ToolStripMenuItem, Me.剪切ToolStripMenuItem, Me.清空ToolStripMenuItem, Me.ToolStripMenuItem3, Me.ToolStripMenuItem1, Me.打开ToolStripMenuItem, Me.保存ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(109, 178)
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
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(108, 24)
        Me.ToolStripMenuItem3.Text = "全选"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(105, 6)
        '
        '打开ToolStripMenuItem
        '
        Me.打开ToolStripMenuItem.Name = "打开ToolStripMenuItem"
        Me.打开ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.打开ToolStripMenuItem.Text = "打开"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        'RichTextBox_Result
        '
        Me.RichTextBox_Result.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Result.ContextMenuStrip = Me.ContextMenuStrip2
        Me.RichTextBox_Result.Location = New System.Drawing.Point(1, 598)
        Me.RichTextBox_Result.Name = "RichTextBox_Result"
        Me.RichTextBox_Result.ReadOnly = True
        Me.RichTextBox_Result.Size = New System.Drawing.Size(980, 164)
        Me.RichTextBox_Result.TabIndex = 15
        Me.RichTextBox_Result.Text = ""
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.复制ToolStripMenuItem1, Me.清空ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.全选ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(109, 82)
        '
        '复制ToolStripMenuItem1
        '
        Me.复制ToolStripMenuItem1.Name = "复制ToolStripMenuItem1"
        Me.复制ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.复制ToolStripMenuItem1.Text = "复制"
        '
        '清空ToolStripMenuItem1
        '
        Me.清空ToolStripMenuItem1.Name = "清空ToolStripMenuItem1"
        Me.清空ToolStripMenuItem1.Size = New System.Drawing.Size(108, 24)
        Me.清空ToolStripMenuItem1.Text = "清空"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(105, 6)
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(108, 24)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        'Button_calc
        '
        Me.Button_calc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_calc.Location = New System.Drawing.Point(1058, 492)
        Me.Button_calc.Name = "Button_calc"
        Me.Button_calc.Size = New System.Drawing.Size(121, 30)
        Me.Button_calc.TabIndex = 16
        Me.Button_calc.Text = "计算"
        Me.Button_calc.UseVisualStyleBackColor = True
        '
        'Button_stop
        '
        Me.Button_stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_stop.Location = New System.Drawing.Point(1058, 528)
        Me.Button_stop.Name = "Button_stop"
        Me.Button_stop.Size = New System.Drawing.Size(121, 30)
        Me.Button_stop.TabIndex = 17
        Me.Button_stop.Text = "停止"
        Me.Button_stop.UseVisualStyleBackColor = True
        '
        'ComboBox_VarSize
        '
        Me.ComboBox_VarSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_VarSize.FormattingEnabled = True
        Me.ComboBox_VarSize.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "16", "20", "50", "100", "1000"})
        Me.ComboBox_VarSize.Location = New System.Drawing.Point(1058, 7)
        Me.ComboBox_VarSize.Name = "ComboBox_VarSize"
        Me.ComboBox_VarSize.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_VarSize.TabIndex = 18
        '
        'Label_varSize
        '
        Me.Label_varSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_varSize.AutoSize = True
        Me.Label_varSize.Location = New System.Drawing.Point(987, 10)
        Me.Label_varSize.Name = "Label_varSize"
        Me.Label_varSize.Size = New System.Drawing.Size(65, 20)
        Me.Label_varSize.TabIndex = 19
        Me.Label_varSize.Text = "变量个数"
        '
        'ComboBox_SolverType
        '
        Me.ComboBox_SolverType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_SolverType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_SolverType.FormattingEnabled = True
        Me.ComboBox_SolverType.Items.AddRange(New Object() {"Auto", "LG", "LG2", "GTO", "RUN", "SC_Fast", "SC_Slow", "SWO", "SWO2", "ISWO", "INS"})
        Me.ComboBox_SolverType.Location = New System.Drawing.Point(1058, 388)
        Me.ComboBox_SolverType.Name = "ComboBox_SolverType"
        Me.ComboBox_SolverType.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_SolverType.TabIndex = 20
        '
        'Label_Solver
        '
        Me.Label_Solver.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Solver.AutoSize = True
        Me.Label_Solver.Location = New System.Drawing.Point(987, 393)
        Me.Label_Solver.Name = "Label_Solver"
        Me.Label_Solver.Size = New System.Drawing.Size(65, 20)
        Me.Label_Solver.TabIndex = 21
        Me.Label_Solver.Text = "求解算法"
        '
        'Button_Continue
        '
        Me.Button_Continue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Continue.Location = New System.Drawing.Point(1058, 564)
        Me.Button_Continue.Name = "Button_Continue"
        Me.Button_Continue.Size = New System.Drawing.Size(121, 30)
        Me.Button_Continue.TabIndex = 22
        Me.Button_Continue.Text = "继续"
        Me.Button_Continue.UseVisualStyleBackColor = True
        '
        'Label_saveVar
        '
        Me.Label_saveVar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_saveVar.AutoSize = True
        Me.Label_saveVar.Location = New System.Drawing.Point(987, 427)
        Me.Label_saveVar.Name = "Label_saveVar"
        Me.Label_saveVar.Size = New System.Drawing.Size(65, 20)
        Me.Label_saveVar.TabIndex = 24
        Me.Label_saveVar.Text = "保存变量"
        '
        'ComboBox_saveVar
        '
        Me.ComboBox_saveVar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_saveVar.FormattingEnabled = True
        Me.ComboBox_saveVar.Items.AddRange(New Object() {"a", "b", "c", "x", "y", "z", "var"})
        Me.ComboBox_saveVar.Location = New System.Drawing.Point(1058, 422)
        Me.ComboBox_saveVar.Name = "ComboBox_saveVar"
        Me.ComboBox_saveVar.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_saveVar.TabIndex = 23
        '
        'Label_saveError
        '
        Me.Label_saveError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_saveError.AutoSize = True
        Me.Label_saveError.Location = New System.Drawing.Point(987, 461)
        Me.Label_saveError.Name = "Label_saveError"
        Me.Label_saveError.Size = New System.Drawing.Size(65, 20)
        Me.Label_saveError.TabIndex = 26
        Me.Label_saveError.Text = "保存误差"
        '
        'ComboBox_saveError
        '
        Me.ComboBox_saveError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_saveError.FormattingEnabled = True
        Me.ComboBox_saveError.Items.AddRange(New Object() {"er", "y", "f"})
        Me.ComboBox_saveError.Location = New System.Drawing.Point(1058, 456)
        Me.ComboBox_saveError.Name = "ComboBox_saveError"
        Me.ComboBox_saveError.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_saveError.TabIndex = 25
        '
        'Button_resetRun
        '
        Me.Button_resetRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_resetRun.Location = New System.Drawing.Point(1058, 600)
        Me.Button_resetRun.Name = "Button_resetRun"
        Me.Button_resetRun.Size = New System.Drawing.Size(121, 30)
        Me.Button_resetRun.TabIndex = 27
        Me.Button_resetRun.Text = "重置并继续"
        Me.Button_resetRun.UseVisualStyleBackColor = True
        '
        'ListBox_Tip
        '
        Me.ListBox_Tip.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListBox_Tip.FormattingEnabled = True
        Me.ListBox_Tip.ItemHeight = 20
        Me.ListBox_Tip.Location = New System.Drawing.Point(336, 275)
        Me.ListBox_Tip.Name = "ListBox_Tip"
        Me.ListBox_Tip.Size = New System.Drawing.Size(298, 84)
        Me.ListBox_Tip.TabIndex = 97
        Me.ListBox_Tip.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(1058, 636)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(121, 30)
        Me.Button1.TabIndex = 98
        Me.Button1.Text = "保存"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(1058, 672)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(121, 30)
        Me.Button2.TabIndex = 99
        Me.Button2.Text = "加载"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ComboBox_initValue
        '
        Me.ComboBox_initValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_initValue.FormattingEnabled = True
        Me.ComboBox_initValue.Items.AddRange(New Object() {"...", "0", "1"})
        Me.ComboBox_initValue.Location = New System.Drawing.Point(1058, 110)
        Me.ComboBox_initValue.Name = "ComboBox_initValue"
        Me.ComboBox_initValue.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_initValue.TabIndex = 101
        '
        'Label_VarInitValue
        '
        Me.Label_VarInitValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_VarInitValue.AutoSize = True
        Me.Label_VarInitValue.Location = New System.Drawing.Point(987, 113)
        Me.Label_VarInitValue.Name = "Label_VarInitValue"
        Me.Label_VarInitValue.Size = New System.Drawing.Size(65, 20)
        Me.Label_VarInitValue.TabIndex = 100
        Me.Label_VarInitValue.Text = "变量初值"
        '
        'Label_DiffNum
        '
        Me.Label_DiffNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_DiffNum.AutoSize = True
        Me.Label_DiffNum.Location = New System.Drawing.Point(987, 148)
        Me.Label_DiffNum.Name = "Label_DiffNum"
        Me.Label_DiffNum.Size = New System.Drawing.Size(65, 20)
        Me.Label_DiffNum.TabIndex = 102
        Me.Label_DiffNum.Text = "梯度数量"
        '
        'ComboBox_diffNum
        '
        Me.ComboBox_diffNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_diffNum.FormattingEnabled = True
        Me.ComboBox_diffNum.Items.AddRange(New Object() {"0", "6", "10", "20", "50", "100", "10000", "1e9"})
        Me.ComboBox_diffNum.Location = New System.Drawing.Point(1058, 146)
        Me.ComboBox_diffNum.Name = "ComboBox_diffNum"
        Me.ComboBox_diffNum.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_diffNum.TabIndex = 103
        '
        'RichTextBox_Note
        '
        Me.RichTextBox_Note.BackColor = System.Drawing.Color.Red
        Me.RichTextBox_Note.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Note.Location = New System.Drawing.Point(630, 165)
        Me.RichTextBox_Note.Name = "RichTextBox_Note"
        Me.RichTextBox_Note.Size = New System.Drawing.Size(162, 125)
        Me.RichTextBox_Note.TabIndex = 104
        Me.RichTextBox_Note.Text = ""
        '
        'ComboBox_localIter
        '
        Me.ComboBox_localIter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_localIter.FormattingEnabled = True
        Me.ComboBox_localIter.Items.AddRange(New Object() {"100", "200", "500", "1000", "2000", "3000", "100000000"})
        Me.ComboBox_localIter.Location = New System.Drawing.Point(1058, 319)
        Me.ComboBox_localIter.Name = "ComboBox_localIter"
        Me.ComboBox_localIter.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_localIter.TabIndex = 106
        '
        'Label_localIter
        '
        Me.Label_localIter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_localIter.AutoSize = True
        Me.Label_localIter.Location = New System.Drawing.Point(987, 322)
        Me.Label_localIter.Name = "Label_localIter"
        Me.Label_localIter.Size = New System.Drawing.Size(65, 20)
        Me.Label_localIter.TabIndex = 105
        Me.Label_localIter.Text = "局部终止"
        '
        'ComboBox_anchorIter
        '
        Me.ComboBox_anchorIter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_anchorIter.FormattingEnabled = True
        Me.ComboBox_anchorIter.Items.AddRange(New Object() {"100", "200", "600", "1000", "2000", "3000"})
        Me.ComboBox_anchorIter.Location = New System.Drawing.Point(1058, 355)
        Me.ComboBox_anchorIter.Name = "ComboBox_anchorIter"
        Me.ComboBox_anchorIter.Size = New System.Drawing.Size(121, 28)
        Me.ComboBox_anchorIter.TabIndex = 108
        '
        'Label_anchor
        '
        Me.Label_anchor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_anchor.AutoSize = True
        Me.Label_anchor.Location = New System.Drawing.Point(987, 358)
        Me.Label_anchor.Name = "Label_anchor"
        Me.Label_anchor.Size = New System.Drawing.Size(65, 20)
        Me.Label_anchor.TabIndex = 107
        Me.Label_anchor.Text = "锚点终止"
        '
        'FormRCSolver
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1184, 761)
        Me.Controls.Add(Me.ComboBox_anchorIter)
        Me.Controls.Add(Me.Label_anchor)
        Me.Controls.Add(Me.ComboBox_localIter)
        Me.Controls.Add(Me.Label_localIter)
        Me.Controls.Add(Me.RichTextBox_Note)
        Me.Controls.Add(Me.ComboBox_diffNum)
        Me.Controls.Add(Me.Label_DiffNum)
        Me.Controls.Add(Me.ComboBox_initValue)
        Me.Controls.Add(Me.Label_VarInitValue)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ListBox_Tip)
        Me.Controls.Add(Me.Button_resetRun)
        Me.Controls.Add(Me.Label_saveError)
        Me.Controls.Add(Me.ComboBox_saveError)
        Me.Controls.Add(Me.Label_saveVar)
        Me.Controls.Add(Me.ComboBox_saveVar)
        Me.Controls.Add(Me.Button_Continue)
        Me.Controls.Add(Me.Label_Solver)
        Me.Controls.Add(Me.ComboBox_SolverType)
        Me.Controls.Add(Me.Label_varSize)
        Me.Controls.Add(Me.ComboBox_VarSize)
        Me.Controls.Add(Me.Button_stop)
        Me.Controls.Add(Me.Button_calc)
        Me.Controls.Add(Me.RichTextBox_Result)
        Me.Controls.Add(Me.RichTextBox_code)
        Me.Controls.Add(Me.ComboBox_runNum)
        Me.Controls.Add(Me.ComboBox_IterCount)
        Me.Controls.Add(Me.ComboBox_StopError)
        Me.Controls.Add(Me.ComboBox_Population)
        Me.Controls.Add(Me.ComboBox_MinVar)
        Me.Controls.Add(Me.ComboBox_MaxVar)
        Me.Controls.Add(Me.Label_runCount)
        Me.Controls.Add(Me.Label_MinVar)
        Me.Controls.Add(Me.Label_MaxVar)
        Me.Controls.Add(Me.Label_stopError)
        Me.Controls.Add(Me.Label_IterCount)
        Me.Controls.Add(Me.Label_Population)
        Me.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormRCSolver"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "启发式优化"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label_Population As Label
    Friend WithEvents Label_IterCount As Label
    Friend WithEvents Label_stopError As Label
    Friend WithEvents Label_MaxVar As Label
    Friend WithEvents Label_MinVar As Label
    Friend WithEvents Label_runCount As Label
    Friend WithEvents ComboBox_MaxVar As ComboBox
    Friend WithEvents ComboBox_MinVar As ComboBox
    Friend WithEvents ComboBox_Population As ComboBox
    Friend WithEvents ComboBox_StopError As ComboBox
    Friend WithEvents ComboBox_IterCount As ComboBox
    Friend WithEvents ComboBox_runNum As ComboBox
    Friend WithEvents RichTextBox_code As RichTextBox
    Friend WithEvents RichTextBox_Result As RichTextBox
    Friend WithEvents Button_calc As Button
    Friend WithEvents Button_stop As Button
    Friend WithEvents ComboBox_VarSize As ComboBox
    Friend WithEvents Label_varSize As Label
    Friend WithEvents ComboBox_SolverType As ComboBox
    Friend WithEvents Label_Solver As Label
    Friend WithEvents Button_Continue As Button
    Friend WithEvents Label_saveVar As Label
    Friend WithEvents ComboBox_saveVar As ComboBox
    Friend WithEvents Label_saveError As Label
    Friend WithEvents ComboBox_saveError As ComboBox
    Friend WithEvents Button_resetRun As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents 打开ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents 全选ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents ListBox_Tip As ListBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents ComboBox_initValue As ComboBox
    Friend WithEvents Label_VarInitValue As Label
    Friend WithEvents Label_DiffNum As Label
    Friend WithEvents ComboBox_diffNum As ComboBox
    Friend WithEvents RichTextBox_Note As RichTextBox
    Friend WithEvents ComboBox_localIter As ComboBox
    Friend WithEvents Label_localIter As Label
    Friend WithEvents ComboBox_anchorIter As ComboBox
    Friend WithEvents Label_anchor As Label
End Class
