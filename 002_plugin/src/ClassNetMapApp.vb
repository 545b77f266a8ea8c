' Hosts an editor window for a neural-network configuration stored as a ClassMindMap tree: a data
' branch naming training and evaluation variables, and a network branch of action subtrees holding
' optimizer settings and layers. The tree is drawn into a picture box. A double-click overlays
' panel_ with inputs suited to the node's kind, and Enter writes them back into the node's
' otherStr list and text. Edits set netIsChange_ and optIsChange_, which make work_ rebuild the
' network, the optimizer or both before Solve_Click runs. Trees are saved with a five-byte header,
' and built models can be exported or handed to a heuristic solver form.
Imports System.IO
Imports System.Text.RegularExpressions
Imports TalteVio

Friend Class ClassNetMapApp

    ''' <summary>
    ''' Right-hand pane of the split container, used as the log. InitOpt appends data-range warnings
    ''' to it, and Solve_Click hands it to the optimizer as dispBox.
    ''' </summary>
    Private resText_ As New RichTextBox
    ''' <summary>
    ''' 主要显示
    ''' </summary>
    Dim pBox_ As New PictureBox

    ''' <summary>
    ''' 输入栏
    ''' </summary>
    Dim panel_ As New Panel

    ''' <summary>
    ''' 对话框
    ''' </summary>
    Private form_ As New Form
    ''' <summary>
    ''' 分割
    ''' </summary>
    Private sConter_ As New SplitContainer

    '输入栏所有控件
    Private label_ As New Label, text_ As New TextBox
    ''' <summary>
    ''' textName_ edits the name part of a node (layer, action, set or net name), and
    ''' TextNameChanged keeps it a valid identifier. text_ holds numeric or comma-separated values.
    ''' </summary>
    Private textName_ As New TextBox

    ''' <summary>
    ''' 下拉框
    ''' </summary>
    Private comboxFun_ As New ComboBox, comboxFun2_ As New ComboBox, combox_ As New ComboBox, comboxNetSet_ As New ComboBox
    ''' <summary>
    ''' 下拉框变量名
    ''' </summary>
    Private cbVar1_ As New ComboBox, cbVar2_ As New ComboBox
    ''' <summary>
    ''' 选择
    ''' </summary>
    Private comboxReg_ As New ComboBox, comboxCostFun_ As New ComboBox, comboxCFun_ As New ComboBox, comboxSample_ As New ComboBox

    '右键控件
    Private cmStrip_ As New ContextMenuStrip
    ''' <summary>
    ''' These menu items are created in LoadContrls. CM_Opening shows or hides them for the node
    ''' under the cursor, so their click handlers can assume node_ is of a suitable kind.
    ''' </summary>
    Private tsAddDirectLayer_ As ToolStripItem, tsAddWbLayer_ As ToolStripItem, tsAddQuadraticLayer_ As ToolStripItem, tsAdd2InputLayer_ As ToolStripItem, tsAddSampleLayer_ As ToolStripItem
    Private tsAddMaxOutLayer_ As ToolStripItem
    ''' <summary>
    ''' tsSplit_ is a separator item whose visibility follows whether any delete or add-layer item
    ''' is shown.
    ''' </summary>
    Private tsDelete_ As ToolStripItem, tsUp_ As ToolStripItem, tsDown_ As ToolStripItem, tsOutNode_ As ToolStripItem, tsSplit_ As ToolStripItem
    Private tsAddNet_ As ToolStripItem, tsAddNetSet_ As ToolStripItem, tsSaveVar_ As ToolStripItem

    ''' <summary>
    ''' 网络与求解器
    ''' </summary>
    Dim netSolver_ As New MindNetSolver_c

    ''' <summary>
    ''' 数据
    ''' </summary>
    Dim mind_ As New ClassMindMap, node_ As ClassMindMapNode = Nothing, nodeRoot_ As ClassMindMapNode = Nothing
    ''' <summary>
    ''' 辅助
    ''' </summary>
    Dim isDraw_ As Boolean = False, mouseX_ As Integer, mouseY_ As Integer, px_ As Integer, py_ As Integer, x_ As Integer, y_ As Integer, px2_ As Integer, py2_ As Integer, tTime_ As Long
    ''' <summary>
    ''' upText_ and upStart_ are the last accepted text and caret of the value box; upTextVar_ and
    ''' upStartVar_ are the same for the name box. The change handlers restore them when an edit
    ''' breaks the format, and the KeyDown handlers commit them. oldName_ is the node's name when
    ''' editing began, so a rename can drop it from setName_ and NameIsExit can let a node keep its
    ''' own name.
    ''' </summary>
    Dim upText_ As String, upStart_ As Integer, upTextVar_ As String, oldName_ As String, upStartVar_ As Integer
    ''' <summary>
    ''' zoom_ is the current font size divided by 12, and zoomUp_ is the zoom the editor widths were
    ''' last scaled to. SetFont multiplies widths by zoom_/zoomUp_. A change from size 10 (0.833) to
    ''' size 15 (1.25) therefore widens each control by 1.5 instead of rescaling from the original
    ''' widths.
    ''' </summary>
    Dim zoom_ As Double, zoomUp_ As Double


    ''' <summary>
    ''' 对话框
    ''' </summary>
    Public calObj As FormNumber = Nothing
    ''' <summary>
    ''' Function names for single-input layers, listed in comboxFun_. The chosen name is stored as
    ''' text in the layer node's otherStr(1), and Fun1Select passes it to NetGetFunType to decide
    ''' whether the size field is fixed.
    ''' </summary>
    Private mapFun_ As String() = {"x+a", "x-a", "x*a", "x^a", "(x-a)^2", "a*x+b", "W*x", "(W-x)^2", "Abs", "ACos", "ASin", "ATan", "AntiSym", "Copy", "Cos", "Cosh", "ELU",
                        "Erf", "Exp", "ExpSign", "Gauss", "GELU", "ISRLU", "LayerNorm", "LineNorm", "LiSHT",
                        "Log", "LogSign", "Max", "Mish", "MPELU", "Poly3", "PReLu", "RBF1", "RBF2", "RBF3", "ReLU", "Rotation3d", "SELU", "Sigmod", "Sign",
                        "SignMap", "StepFun", "Sin", "Sinh", "SLine", "SoftMax", "SoftPlus", "SoftSign", "SQNL", "SQNL2", "Sqrt", "SqrtNorm", "SquaredNorm",
                        "Sum", "Swish", "Tan", "Tanh", "UnitStep", "VecMask", "Weibull", "ZScoreNorm", "XCos", "XCos2", "XSin", "XSin2", "XSin3", "XSin4", "XTanhExp", "-x"}
    ''' <summary>
    ''' Two-input combinations listed in comboxFun2_ and stored as text in otherStr(1) of a
    ''' two-input layer node.
    ''' </summary>
    Private mapFun2_ As String() = {"x1+x2", "x1-x2", "x1*x2", "x1/x2", "x1^x2", "Append(x1,x2)", "Max(x1,x2)", "Min(x1,x2)", "MixProduct2(x1,x2)"}

    ''' <summary>
    ''' Lower-cased set of every name in use in the tree: the root, layer, action, inner-set and net
    ''' names. CreateName adds to it and NameIsExit reads it. Renames swap entries, DeleteCall
    ''' removes the names of deleted subtrees, and Open_Click rebuilds it through UpdateName.
    ''' </summary>
    Dim setName_ As New HashSet(Of String)
    ''' <summary>
    ''' 删除
    ''' </summary>
    Private vecPtr_ As New List(Of IntPtr), vecObjVar_ As New List(Of String)
    ''' <summary>
    ''' work_ owns the built network, the set of networks and the optimizer. Both flags start True,
    ''' so Solve_Click refuses to run until InitNetAction clears netIsChange_ and InitOpt clears
    ''' optIsChange_. Almost every edit sets one or both back to True.
    ''' </summary>
    Dim work_ As ClassNetMangSet = Nothing, netIsChange_ As Boolean = True, optIsChange_ As Boolean = True

    ''' <summary>
    ''' 数据格式
    ''' </summary>
    Private regD_ As New Regex("(?i)\d+e(\-\d+|\-|)|\d+\.\d*|\d+"), regI_ As New Regex("\d+"), regVar_ As New Regex("(?i)[a-z]+[a-z_\d]*")

    ''' <summary>
    ''' Builds work_'s network from the network branch, root.nodes(1); NewNodes puts the data branch
    ''' at index 0 and this container at index 1. An existing work_ is reused after whichever native
    ''' network it holds is freed, with net checked before setNet.
    ''' </summary>
    Private Function InitNetAction() As Boolean
        If mind_.root.nodes(1).nodes.Count = 0 Then
            MessageBox.Show("没有添加任何网络")
            Return False
        Else
            If work_ Is Nothing Then
                work_ = New ClassNetMangSet
                work_.isRoot = True
            Else
                If work_.net IsNot Nothing Then
                    work_.net.Free()
                    work_.net = Nothing
                ElseIf work_.setNet IsNot Nothing Then
                    work_.setNet.Free()
                    work_.setNet = Nothing
                End If
            End If

            ' InitNet reads the whole tree plus comboxNetSet_. On failure netIsChange_ stays True,
            ' so Solve_Click and InitOptimizer keep demanding a new build.
            If work_.InitNet(mind_.root, comboxNetSet_) Then
                netIsChange_ = False
                Return True
            Else
                netIsChange_ = True
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Releases the objects named in vecObjVar_ through FormNumber.DeleteObj and the native handles
    ''' in vecPtr_ through API_FreeHandle. Both lists are then emptied, so a second call does
    ''' nothing.
    ''' </summary>
    Private Sub FreeAllPtr()
        For Each pr In vecObjVar_
            FormNumber.DeleteObj(pr)
        Next
        vecObjVar_.Clear()
        For Each pr In vecPtr_
            Call API_FreeHandle(pr)
        Next
        vecPtr_.Clear()
    End Sub

    ''' <summary>
    ''' Returns False when the file cannot be opened, has fewer than six bytes, or does not start
    ''' with the five header bytes WriteData writes. If mind_.ReadData throws, the exception is
    ''' swallowed, the stream closed and False returned.
    ''' </summary>
    Private Function ReadData(ByRef f As String) As Boolean
        Dim reader As FileStream
        Try
            reader = New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Catch ex As Exception
            Return False
        End Try
        If reader.Length < 6 Then
            reader.Close()
            Return False
        ElseIf (reader.ReadByte <> 20) Or (reader.ReadByte <> 20) Or (reader.ReadByte <> 12) Or (reader.ReadByte <> 19) Or (reader.ReadByte <> 1) Then
            reader.Close()
            Return False
        End If
        Try
            mind_.ReadData(reader)
        Catch ex As Exception
            reader.Close()
            Return False
        End Try
        reader.Close()
        Return True
    End Function

    Private Sub WriteData(ByRef f As String)
        ' FileMode.Create truncates an existing file. Nothing here catches I/O errors, so a
        ' failure propagates to Save_Click.
        Dim writer As New FileStream(f, FileMode.Create)
        Call writer.WriteByte(20)
        Call writer.WriteByte(20)
        Call writer.WriteByte(12)
        Call writer.WriteByte(19)
        Call writer.WriteByte(1)
        mind_.WriteData(writer)
        writer.Close()
    End Sub

    ''' <summary>
    ''' isDraw_ stays True during rendering, so Mouse_Move ignores drags meanwhile. The old bitmap
    ''' is disposed before the new one is assigned, which is why Show installs a 1x1 placeholder
    ''' first: pBox_.Image must not be Nothing here.
    ''' </summary>
    Private Sub UpdateDraw()
        isDraw_ = True
        pBox_.Image.Dispose()
        pBox_.Image = mind_.Draw(True)
        GC.Collect()
        isDraw_ = False
    End Sub

    Private Sub SetFont(ByRef f As Font)
        ' zoom_ = size / 12. For the size-10 font that Show passes, this is about 0.833.
        zoom_ = f.Size / 12
        mind_.SetFont(f)
        resText_.Font = New Font(f.FontFamily.Name, 10, f.Style)
        ' cmStrip_ keeps the size-10 copy of the family and style, while resText_ ends up with f
        ' itself after the later assignment.
        cmStrip_.Font = resText_.Font

        label_.Font = f
        text_.Font = f
        textName_.Font = f
        combox_.Font = f
        comboxCostFun_.Font = f
        comboxFun_.Font = f
        cbVar1_.Font = f
        cbVar2_.Font = f
        comboxFun2_.Font = f
        comboxCFun_.Font = f
        comboxSample_.Font = f
        comboxReg_.Font = f
        comboxNetSet_.Font = f
        resText_.Font = f

        ' Scaling by the ratio of new to previous zoom keeps widths proportional across repeated
        ' font changes. zoomUp_ is updated in the same step so that the next change does not
        ' compound.
        Dim zoom As Double = zoom_ / zoomUp_
        zoomUp_ = zoom_
        textName_.Width *= zoom
        cbVar2_.Width *= zoom
        cbVar1_.Width *= zoom
        comboxCostFun_.Width *= zoom
        comboxCFun_.Width *= zoom
        comboxFun2_.Width *= zoom
        comboxFun_.Width *= zoom
        combox_.Width *= zoom
        text_.Width *= zoom
        comboxReg_.Width *= zoom

        ' Link pen width follows font size as size/8 clamped to [2, 8]. Size 10 gives 1.25 raised
        ' to 2, size 32 gives 4, and size 80 gives 10 lowered to 8.
        Dim w As Single = f.Size / 8
        w = Math.Min(8, Math.Max(2, w))
        mind_.penLink.Width = w
        mind_.penLink10.Width = w
        mind_.penLink16.Width = w
        mind_.penLink8.Width = w
        mind_.penLink9.Width = w
    End Sub

    ''' <summary>
    ''' Order matters. zoom_ and zoomUp_ start at 1 so SetFont's ratio scaling has a base.
    ''' LoadContrls creates and sizes the controls before SetFont scales them. The first UpdateDraw
    ''' gives the auto-sizing picture box its size so Reset can position it.
    ''' </summary>
    Public Sub Show(ByRef ft As Font, ByRef ic As Icon)
        zoom_ = 1
        zoomUp_ = 1

        form_.Icon = ic

        pBox_.Image = New Bitmap(1, 1)
        resText_.BackColor = Color.FromArgb(246, 246, 246)

        LoadContrls()

        ' The editor starts at size 10 and keeps only the family and style of the given font.
        Dim f As New Font(ft.FontFamily.Name, 10, ft.Style)

        SetFont(f)
        NewNodes()

        UpdateDraw()
        Reset()
        UpdateDraw()

        form_.Show()
    End Sub

    Private Sub LoadContrls()
        form_.Text = "网络模型"
        form_.StartPosition = FormStartPosition.CenterScreen
        ' The window is 100 pixels smaller than the working area in each direction, capped at 1200
        ' by 800.
        form_.Width = Math.Min(My.Computer.Screen.WorkingArea.Width - 100, 1200)
        form_.Height = Math.Min(My.Computer.Screen.WorkingArea.Height - 100, 800)
        form_.Controls.Add(sConter_)

        Dim toolBar As New ToolStrip
        form_.Controls.Add(toolBar)
        ' The toolbar font and several button images are borrowed from controls on FormNumber and
        ' FormProgram, so those controls must exist when this runs.
        toolBar.Font = FormNumber.RichTextBox_math1.Font
        toolBar.Height = 38
        toolBar.ImageScalingSize = New Size(30, 30)

        Dim tsOpen_ As New ToolStripButton
        Dim tsSave_ As New ToolStripButton
        Dim tsInit_ As New ToolStripButton
        Dim tsSolve_ As New ToolStripButton
        Dim tsStop_ As New ToolStripButton
        Dim tsRandSolver_ As New ToolStripButton

        tsOpen_.Image = FormProgram.ToolStripButton_Open.Image
        tsOpen_.ToolTipText = "导入"
        toolBar.Items.Add(tsOpen_)
        tsSave_.Image = FormProgram.ToolStripButton_Save.Image
        tsSave_.ToolTipText = "保存"
        toolBar.Items.Add(tsSave_)
        tsInit_.Image = My.Resources.init
        tsInit_.ToolTipText = "初始化"
        toolBar.Items.Add(tsInit_)
        tsSolve_.Image = FormProgram.ToolStripButton_run.Image
        tsSolve_.ToolTipText = "优化"
        toolBar.Items.Add(tsSolve_)
        tsStop_.Image = My.Resources._stop
        tsStop_.ToolTipText = "终止"
        toolBar.Items.Add(tsStop_)
        toolBar.Items.Add(New ToolStripSeparator)
        tsRandSolver_.Image = FormNumber.ToolStripButton_randSolver.Image
        tsRandSolver_.ToolTipText = "启发式优化"
        toolBar.Items.Add(tsRandSolver_)


        AddHandler tsSave_.Click, Sub() Save_Click()
        AddHandler tsOpen_.Click, Sub() Open_Click()
        AddHandler tsSolve_.Click, Sub() Solve_Click()
        AddHandler tsStop_.Click, Sub() Stop_Click()
        AddHandler tsInit_.Click, Sub() InitOpt_Click()
        AddHandler tsRandSolver_.Click, Sub() Optimizer_Click()


        sConter_.Dock = DockStyle.Fill
        sConter_.Panel1.AutoScroll = True
        sConter_.Panel2.AutoScroll = True

        ' panel_ is the floating editor. It shares Panel1 with the picture, the Disp methods move
        ' it over the edited node, and Mouse_Move drags it along with the picture.
        sConter_.Panel1.Controls.Add(pBox_)
        sConter_.Panel1.Controls.Add(panel_)

        panel_.Controls.Add(text_)
        panel_.Controls.Add(label_)
        panel_.Controls.Add(combox_)
        panel_.Controls.Add(comboxCostFun_)
        panel_.Controls.Add(comboxSample_)
        panel_.Controls.Add(comboxCFun_)
        panel_.Controls.Add(comboxFun_)
        panel_.Controls.Add(textName_)
        panel_.Controls.Add(cbVar1_)
        panel_.Controls.Add(cbVar2_)
        panel_.Controls.Add(comboxFun2_)
        panel_.Controls.Add(comboxReg_)
        panel_.Controls.Add(comboxNetSet_)


        ' DropDownList restricts these boxes to their listed items, so a stored SelectedIndex maps
        ' back to a listed entry.
        comboxSample_.DropDownStyle = ComboBoxStyle.DropDownList
        comboxCFun_.DropDownStyle = ComboBoxStyle.DropDownList
        comboxCostFun_.DropDownStyle = ComboBoxStyle.DropDownList
        comboxFun2_.DropDownStyle = ComboBoxStyle.DropDownList
        comboxFun_.DropDownStyle = ComboBoxStyle.DropDownList
        comboxReg_.DropDownStyle = ComboBoxStyle.DropDownList

        combox_.DropDownStyle = ComboBoxStyle.DropDownList
        cbVar1_.DropDownStyle = ComboBoxStyle.DropDownList
        cbVar2_.DropDownStyle = ComboBoxStyle.DropDownList

        text_.Width = 100
        textName_.Width = 66
        combox_.Width = 116
        cbVar1_.Width = 80
        cbVar2_.Width = cbVar1_.Width
        comboxFun2_.Width = 100
        comboxReg_.Width = 66


        panel_.Visible = False
        text_.Visible = False
        textName_.Visible = False

        label_.AutoSize = True

        comboxFun_.Visible = False
        comboxFun_.Width = 168
        ' Nodes keep the function by name, not by index, so the order of mapFun_ only affects the
        ' list shown.
        comboxFun_.Items.AddRange(mapFun_)
        comboxFun_.SelectedIndex = 0
        comboxFun2_.Items.AddRange(mapFun2_)
        comboxFun2_.SelectedIndex = 0

        ' Integer division puts the splitter at 1000 on a 1200-pixel form, giving the tree five
        ' sixths of the width.
        sConter_.SplitterDistance = form_.Width * 10 \ 12
        sConter_.Panel1.BackColor = mind_.backColor
        pBox_.SizeMode = PictureBoxSizeMode.AutoSize

        resText_.BorderStyle = BorderStyle.None
        resText_.Dock = DockStyle.Fill
        sConter_.Panel2.Controls.Add(resText_)

        ' Item order matters: CostFun nodes store the selected index as text in otherStr(0), and
        ' DispCostFun restores it through SelectedIndex.
        comboxCostFun_.Items.Add("评估准则(最小误差)")
        comboxCostFun_.Items.Add("评估准则(最佳分类)")

        comboxCostFun_.Width = 198
        comboxCFun_.Width = 166
        comboxSample_.Width = 128
        comboxNetSet_.Width = 166

        ' The VarRegT node stores the selected index in otherStr(1), so reordering these items
        ' changes how existing nodes' stored indices are shown.
        comboxReg_.Items.Add("无")
        comboxReg_.Items.Add("L1")
        comboxReg_.Items.Add("L2")

        ' Loss functions. The CFun node keeps the index in otherStr(1) and shows the item text.
        comboxCFun_.Items.Add("Squared Error")
        comboxCFun_.Items.Add("Cross Error")
        comboxCFun_.Items.Add("Cross Error2")
        comboxCFun_.Items.Add("Cosine Error")
        comboxCFun_.Items.Add("Hinge Error")
        comboxCFun_.Items.Add("Abs Error")


        ' AddSample_Click uses the last item as the default for a new sampling layer, currently
        ' Convolution.
        comboxSample_.Items.Add("PoolMax")
        comboxSample_.Items.Add("PoolMin")
        comboxSample_.Items.Add("PoolMean")
        comboxSample_.Items.Add("PoolMedian")
        comboxSample_.Items.Add("PoolNorm2")
        comboxSample_.Items.Add("PoolVar")
        comboxSample_.Items.Add("PoolStochastic")
        comboxSample_.Items.Add("Convolution")


        ' The index of the combining method is kept as text in otherStr(1) of inner set nodes.
        comboxNetSet_.Items.Add("BoostingSum")
        comboxNetSet_.Items.Add("BaggingMean")
        comboxNetSet_.Items.Add("BaggingVote")
        comboxNetSet_.Items.Add("Stacking")

        ' The same menu serves the picture and the empty panel area. CM_Opening tells them apart
        ' through SourceControl.
        pBox_.ContextMenuStrip = cmStrip_
        sConter_.Panel1.ContextMenuStrip = cmStrip_

        tsAddWbLayer_ = cmStrip_.Items.Add("添加权连层")
        tsAddWbLayer_.ToolTipText = "y = F(W*x + b)"
        tsAddQuadraticLayer_ = cmStrip_.Items.Add("添加二次层")
        tsAddQuadraticLayer_.ToolTipText = "y = F(x^T * V^T * V * x + W*x + b)"
        tsAddDirectLayer_ = cmStrip_.Items.Add("添加直连层")
        tsAddDirectLayer_.ToolTipText = "y = F(x)"

        tsAddSampleLayer_ = cmStrip_.Items.Add("添加采样层")
        tsAddSampleLayer_.ToolTipText = "imageW, imageH, windowW, windowH, moveW, moveH, index"
        tsAdd2InputLayer_ = cmStrip_.Items.Add("添加两输入层")
        tsAdd2InputLayer_.ToolTipText = "y = F(x1, x2)"
        tsAddMaxOutLayer_ = cmStrip_.Items.Add("添加Maxout层")
        tsAddMaxOutLayer_.ToolTipText = "layerNum, nodeNum"

        tsOutNode_ = cmStrip_.Items.Add("设置为输出层")
        tsSaveVar_ = cmStrip_.Items.Add("另存节点对象")
        tsSaveVar_.ToolTipText = "另存当前节点对应网络模型"
        AddHandler tsSaveVar_.Click, Sub() SaveVar_Click()

        tsAddNet_ = cmStrip_.Items.Add("添加网络单例")
        tsAddNet_.ToolTipText = "直接创建网络与求解器"
        tsAddNetSet_ = cmStrip_.Items.Add("添加网络集合")
        tsAddNetSet_.ToolTipText = "组装多个网络与求解器"
        AddHandler tsAddNet_.Click, Sub() AddNetSample()
        AddHandler tsAddNetSet_.Click, Sub() AddNetSet()

        tsUp_ = cmStrip_.Items.Add("上移当前节点")
        tsDown_ = cmStrip_.Items.Add("下移当前节点")
        tsDelete_ = cmStrip_.Items.Add("删除当前节点")
        ' A separator (an item with "-" as text) kept in tsSplit_ so CM_Opening can hide it when
        ' nothing above it is visible.
        tsSplit_ = cmStrip_.Items.Add("-")

        AddHandler cmStrip_.Items.Add("优化求解").Click, Sub() Solve_Click()
        AddHandler cmStrip_.Items.Add("优化终止").Click, Sub() Stop_Click()

        Dim ts As ToolStripItem = cmStrip_.Items.Add("重置初值")
        ts.ToolTipText = "重新随机化初始值"
        AddHandler ts.Click, Sub() Reset_Click()

        ts = cmStrip_.Items.Add("初值预处理")
        ts.ToolTipText = "1.对初始值进行预处理, 以便模型快速收敛." & vbCrLf &
                        "2.优化不收敛,可使用本设置试一下." & vbCrLf &
                        "3.训练集越大, 预处理越耗时." & vbCrLf &
                        "4.本设置仅在开始优化时才触发预处理流程." & vbCrLf &
                        "5.本设置仅生效一次,如果每次求解均需要预处理,则每次求解前先点击本按钮再求解."
        AddHandler ts.Click, Sub() SetPreDot_Click()

        AddHandler cmStrip_.Items.Add("初始化模型").Click, Sub() InitNet_Click()
        AddHandler cmStrip_.Items.Add("初始化优化").Click, Sub() InitOpt_Click()

        cmStrip_.Items.Add("-")

        AddHandler cmStrip_.Items.Add("字体").Click, Sub() Font_Click()
        AddHandler cmStrip_.Items.Add("背景").Click, Sub() Back_Click()

        cmStrip_.Items.Add("-")

        AddHandler cmStrip_.Items.Add("保存").Click, Sub() Save_Click()
        AddHandler cmStrip_.Items.Add("导入").Click, Sub() Open_Click()


        ' Only pBox_'s MouseMove passes coordinates, through Img_Move, so x_ and y_ are
        ' picture-relative positions for FindNodeByPosition. Moves over the bare panel drag the
        ' view but do not update them.
        AddHandler pBox_.Click, Sub(a, e) Img_Click(a, e)
        AddHandler pBox_.DoubleClick, Sub() Img_DoubleClick()
        AddHandler pBox_.MouseDown, Sub() Mouse_Down()
        AddHandler pBox_.MouseUp, Sub() Mouse_Up()
        AddHandler pBox_.MouseMove, AddressOf Img_Move
        AddHandler sConter_.Panel1.MouseDown, Sub() Mouse_Down()
        AddHandler sConter_.Panel1.MouseUp, Sub() Mouse_Up()
        AddHandler sConter_.Panel1.MouseMove, Sub() Mouse_Move()

        AddHandler comboxNetSet_.KeyDown, Sub() NetSetKeyDown()
        ' text_ and textName_ validate on every change and commit on Enter. The KeyDown handlers
        ' dispatch on node_.type, so one control can edit several node kinds.
        AddHandler text_.TextChanged, Sub(a, e) Text_Changed(a, e)
        AddHandler text_.KeyDown, AddressOf Text_KeyDown
        AddHandler textName_.TextChanged, Sub() TextNameChanged()
        AddHandler textName_.KeyDown, AddressOf TextVar_KeyDown
        AddHandler combox_.KeyDown, AddressOf CB_KeyDown
        AddHandler comboxCostFun_.KeyDown, AddressOf Cost_KeyDown
        AddHandler comboxCFun_.KeyDown, AddressOf Cost_KeyDown
        AddHandler comboxReg_.KeyDown, AddressOf Cost_KeyDown
        AddHandler tsAddMaxOutLayer_.Click, Sub() AddMaxout_Click()
        AddHandler tsAddSampleLayer_.Click, Sub() AddSample_Click()
        AddHandler tsAdd2InputLayer_.Click, Sub() Add2Input_Click()
        AddHandler tsAddWbLayer_.Click, Sub() AddWbLayer_Click()
        AddHandler tsAddQuadraticLayer_.Click, Sub() AddQuadraticLayer_Click()
        AddHandler tsAddDirectLayer_.Click, Sub() AddDLayer_Click()
        AddHandler cmStrip_.Opening, AddressOf CM_Opening
        AddHandler tsUp_.Click, Sub() Up_Click()
        AddHandler tsDown_.Click, Sub() Down_Click()
        AddHandler tsDelete_.Click, Sub() Delete_Click()
        AddHandler tsOutNode_.Click, Sub() Out_Click()

        AddHandler comboxSample_.KeyDown, Sub() Type11KeyDown()
        AddHandler comboxFun_.KeyDown, AddressOf Text_KeyDown
        AddHandler cbVar1_.KeyDown, AddressOf TextVar_KeyDown
        AddHandler cbVar2_.KeyDown, AddressOf TextVar_KeyDown
        AddHandler comboxFun2_.KeyDown, AddressOf TextVar_KeyDown
        ' Any selection change in an editor combo box marks the network or the optimizer as
        ' changed through FunSelect, even before Enter is pressed.
        AddHandler comboxFun_.SelectedIndexChanged, Sub() Fun1Select()
        AddHandler combox_.SelectedIndexChanged, Sub() SolverSelect()
        AddHandler comboxFun2_.SelectedIndexChanged, Sub() FunSelect()
        AddHandler comboxNetSet_.SelectedIndexChanged, Sub() FunSelect()
        AddHandler cbVar1_.SelectedIndexChanged, Sub() FunSelect()
        AddHandler cbVar2_.SelectedIndexChanged, Sub() FunSelect()
        AddHandler comboxReg_.SelectedIndexChanged, Sub() FunSelect()
        AddHandler comboxCostFun_.SelectedIndexChanged, Sub() FunSelect()
        AddHandler comboxCFun_.SelectedIndexChanged, Sub() FunSelect()
        AddHandler comboxSample_.SelectedIndexChanged, Sub() FunSelect()

        ' Keeps the picture behind panel_ so the overlay editor stays visible.
        pBox_.SendToBack()
    End Sub

    ''' <summary>
    ''' Uniqueness is case-insensitive: the set stores lower case, while the returned name keeps
    ''' baseName's casing. If "layer" and "layer1" are taken, "Layer" yields "Layer2", and "layer2"
    ''' is recorded.
    ''' </summary>
    Private Function CreateName(baseName As String) As String
        Dim name As String = baseName.ToLower
        If setName_.Contains(name) Then
            Dim k As Integer = 1
            While setName_.Contains(name + k.ToString())
                k += 1
            End While
            setName_.Add(name + k.ToString())
            Return baseName + k.ToString()
        Else
            setName_.Add(name)
            Return baseName
        End If
    End Function

    ''' <summary>
    ''' Replaces the whole tree with an empty model: the root, named through CreateName after the
    ''' name set is cleared, a Data branch at index 0 and an empty network container at index 1.
    ''' GetDataByName and InitNetAction rely on these positions and on the node names TrainX,
    ''' TrainY, TestX and TestY.
    ''' </summary>
    Private Sub NewNodes()
        setName_.Clear()
        mind_.UpdateSwicth()
        mind_.root = mind_.CreateNode()

        'root

        mind_.root.type = MapNodeType_E.Root_E
        mind_.root.otherStr.Add(CreateName("net"))
        mind_.root.text = mind_.root.otherStr(0)

        Dim ndTrain As ClassMindMapNode
        Dim ndTrainX As ClassMindMapNode
        Dim ndTrainY As ClassMindMapNode
        Dim ndTest As ClassMindMapNode
        Dim ndTestX As ClassMindMapNode
        Dim ndTestY As ClassMindMapNode

        'data属性

        Dim ndDatas As ClassMindMapNode = mind_.CreateNode
        ndDatas.name = "Data"
        ndDatas.text = "数据"
        mind_.root.AddNode(ndDatas)
        ndDatas.hideNodes = True

        ndTrain = mind_.CreateNode
        ndTrain.name = "TrainXY"
        ndTrain.text = "训练集"
        ndDatas.AddNode(ndTrain)
        ndTrain.hideNodes = True

        ndTrainX = mind_.CreateNode
        ndTrainX.name = "TrainX"
        ' Data leaf layout: otherStr(0) is the caption and otherStr(1) the variable name, and text
        ' is their concatenation. CB_KeyDown rewrites otherStr(1) and text the same way.
        ndTrainX.otherStr.Add("输入: ")
        ndTrainX.otherStr.Add("x")
        ndTrainX.text = ndTrainX.otherStr(0) & ndTrainX.otherStr(1)
        ndTrainX.type = MapNodeType_E.TrainData_E
        ndTrain.AddNode(ndTrainX)

        ndTrainY = mind_.CreateNode
        ndTrainY.name = "TrainY"
        ndTrainY.otherStr.Add("输出: ")
        ndTrainY.otherStr.Add("y")
        ndTrainY.text = ndTrainY.otherStr(0) & ndTrainY.otherStr(1)
        ndTrainY.type = MapNodeType_E.TrainData_E
        ndTrain.AddNode(ndTrainY)

        ndTest = mind_.CreateNode
        ndTest.name = "TestXY"
        ndTest.text = "评估集"
        ndDatas.AddNode(ndTest)
        ndTest.hideNodes = True

        ndTestX = mind_.CreateNode
        ndTestX.name = "TestX"
        ndTestX.otherStr.Add("输入: ")
        ndTestX.otherStr.Add("x")
        ndTestX.text = ndTestX.otherStr(0) & ndTestX.otherStr(1)
        ndTestX.type = MapNodeType_E.TrainData_E
        ndTest.AddNode(ndTestX)

        ndTestY = mind_.CreateNode
        ndTestY.name = "TestY"
        ndTestY.otherStr.Add("输出: ")
        ndTestY.otherStr.Add("y")
        ndTestY.text = ndTestY.otherStr(0) & ndTestY.otherStr(1)
        ndTestY.type = MapNodeType_E.TrainData_E
        ndTest.AddNode(ndTestY)

        'net

        Dim nodeNet As ClassMindMapNode = mind_.CreateNode
        nodeNet.text = "网络"
        nodeNet.type = MapNodeType_E.Set_E
        mind_.root.AddNode(nodeNet)
        mind_.root.UpdateVisible()
    End Sub

    ''' <summary>
    ''' Adds one action subtree under father: the action node, an optimizer branch with the solver
    ''' and its settings, and a Net node holding one input layer. Each setting node stores its
    ''' caption in otherStr(0) and its value in otherStr(1), the layout DispText and Text_KeyDown
    ''' expect.
    ''' </summary>
    Private Sub NewNodes(father As ClassMindMapNode)
        Dim node As ClassMindMapNode
        Dim actRoot As ClassMindMapNode = mind_.CreateNode
        actRoot.name = "root"
        actRoot.otherStr.Add(CreateName("Opt")) ' action name
        actRoot.text = actRoot.otherStr(0)
        actRoot.main = mind_
        actRoot.type = MapNodeType_E.Action_E
        father.AddNode(actRoot)

        Dim solverRoot As ClassMindMapNode = mind_.CreateNode
        solverRoot.name = "Optimer"
        solverRoot.text = "优化器"
        actRoot.AddNode(solverRoot)
        solverRoot.hideNodes = True

        Dim nodeSolver As ClassMindMapNode = mind_.CreateNode
        nodeSolver.name = "Solver"
        nodeSolver.text = "RAdam"
        nodeSolver.type = MapNodeType_E.Solver_E
        solverRoot.AddNode(nodeSolver)

        Dim n As ClassMindMapNode

        nodeSolver.hideNodes = True

        node = mind_.CreateNode
        node.name = "Alpha0"
        node.otherStr.Add("开始学习速率: ")
        node.otherStr.Add("0.16")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.DoubleValue_E
        nodeSolver.AddNode(node)
        ' Solver settings and batch size are passed to netSolver_.AddNode. The logging interval,
        ' evaluation period, try count and iteration cap are not.
        netSolver_.AddNode(node)

        node = mind_.CreateNode
        node.name = "Alpha1"
        node.otherStr.Add("结束学习速率: ")
        node.otherStr.Add("0.1")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.DoubleValue_E
        nodeSolver.AddNode(node)
        netSolver_.AddNode(node)

        node = mind_.CreateNode
        node.name = "AlphaNum"
        node.otherStr.Add("结束学习迭次: ")
        node.otherStr.Add("20000")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.IntegerValue_E
        nodeSolver.AddNode(node)
        netSolver_.AddNode(node)

        node = mind_.CreateNode
        node.name = "Beta1"
        node.otherStr.Add("Beta1: ")
        node.otherStr.Add("0.8")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.DoubleValue_E
        nodeSolver.AddNode(node)
        netSolver_.AddNode(node)

        node = mind_.CreateNode
        node.name = "Beta2"
        node.otherStr.Add("Beta2: ")
        node.otherStr.Add("0.6")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.DoubleValue_E
        nodeSolver.AddNode(node)
        netSolver_.AddNode(node)

        node = mind_.CreateNode
        node.name = "Beta3"
        node.otherStr.Add("Beta3: ")
        node.otherStr.Add("0.0001")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.DoubleValue_E
        nodeSolver.AddNode(node)
        netSolver_.AddNode(node)

        node = mind_.CreateNode
        node.name = "LogNum"
        node.otherStr.Add("日志间隔: ")
        node.otherStr.Add("2000")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.IntegerValue_E
        solverRoot.AddNode(node)

        node = mind_.CreateNode
        node.name = "EvalNum"
        node.otherStr.Add("评估周期: ")
        node.otherStr.Add("16")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.IntegerValue_E
        solverRoot.AddNode(node)

        node = mind_.CreateNode
        node.name = "BatchNum"
        node.otherStr.Add("批处理数量: ")
        node.otherStr.Add("32")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.IntegerValue_E
        solverRoot.AddNode(node)
        netSolver_.AddNode(node)

        node = mind_.CreateNode
        node.name = "TryNum"
        node.otherStr.Add("尝试求解次数: ")
        node.otherStr.Add("16")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.IntegerValue_E
        solverRoot.AddNode(node)

        node = mind_.CreateNode
        node.name = "MaxIter"
        node.otherStr.Add("最大迭代次数: ")
        node.otherStr.Add("1000000000000")
        node.text = node.otherStr(0) + node.otherStr(1)
        node.type = MapNodeType_E.IntegerValue_E
        solverRoot.AddNode(node)

        'cost fun

        node = mind_.CreateNode
        node.name = "CFun"
        node.otherStr.Add("损失函数: ")
        node.otherStr.Add("0")
        ' The stored value is the index "0", while the text shows comboxCFun_'s first item, so
        ' LoadContrls must have filled that list before this runs.
        node.text = node.otherStr(0) + comboxCFun_.Items(0)
        node.type = MapNodeType_E.CostFun2_E
        solverRoot.AddNode(node)

        node = mind_.CreateNode
        node.name = "CostFun"
        node.otherStr.Add("0")
        node.otherStr.Add("1e-12")
        ' CostFun uses a different layout from other setting nodes: otherStr(0) is the
        ' comboxCostFun_ index and otherStr(1) the threshold. The text shows the item name, ": "
        ' and the value.
        node.text = comboxCostFun_.Items(0) + ": " + node.otherStr(1)
        node.type = MapNodeType_E.CostFun_E
        solverRoot.AddNode(node)

        'lookahead cost fun

        node = mind_.CreateNode
        node.text = "Lookahead准则"
        solverRoot.AddNode(node)
        node.hideNodes = True

        n = mind_.CreateNode
        n.name = "LWeight"
        n.otherStr.Add("权重: ")
        n.otherStr.Add("0.68")
        n.text = n.otherStr(0) + n.otherStr(1)
        n.type = MapNodeType_E.DoubleValue_E
        node.AddNode(n)

        n = mind_.CreateNode
        n.name = "LNum"
        n.otherStr.Add("周期: ")
        n.otherStr.Add("0")
        n.text = n.otherStr(0) + n.otherStr(1)
        n.type = MapNodeType_E.IntegerValue_E
        node.AddNode(n)

        'var regular

        node = mind_.CreateNode
        node.text = "变量正则化准则"
        solverRoot.AddNode(node)
        node.hideNodes = True

        n = mind_.CreateNode
        n.name = "VarRegT"
        n.otherStr.Add("方式: ")
        n.otherStr.Add(0)
        ' Same index-plus-caption layout as CFun, against comboxReg_, whose item 0 is the
        ' no-regularization choice.
        n.text = n.otherStr(0) + comboxReg_.Items(0)
        n.type = MapNodeType_E.VarRegT_E
        node.AddNode(n)

        n = mind_.CreateNode
        n.name = "VarRegV"
        n.otherStr.Add("系数: ")
        n.otherStr.Add("0.1")
        n.text = n.otherStr(0) + n.otherStr(1)
        n.type = MapNodeType_E.DoubleValue_E
        node.AddNode(n)

        ' net

        Dim nodeNet As ClassMindMapNode = mind_.CreateNode()
        nodeNet.name = "Net"
        nodeNet.otherStr.Add("模型: ")
        ' The net's name is in otherStr(1), not otherStr(0), which is why rename, delete and
        ' UpdateName handle Net_E separately.
        nodeNet.otherStr.Add(CreateName("Net"))
        nodeNet.text = nodeNet.otherStr(0) + nodeNet.otherStr(1)
        actRoot.AddNode(nodeNet)
        nodeNet.type = MapNodeType_E.Net_E

        ' Input layer layout used everywhere else: otherStr(0) is the name, otherStr(1) the
        ' caption and otherStr(2) the size. The text becomes, for example, "x: <caption>, 1".
        Dim node2 As ClassMindMapNode = mind_.CreateNode, name As String = CreateName("x")
        node2.otherStr.Add(name)
        node2.otherStr.Add("输入层")
        node2.otherStr.Add(1)
        node2.name = "Input"
        node2.text = node2.otherStr(0) + ": " + node2.otherStr(1) + ", " + node2.otherStr(2)
        node2.type = MapNodeType_E.InputLayer_E
        nodeNet.AddNode(node2)

        ' False matches the default RAdam solver. SolverSelect passes True only for LM and DogLeg.
        netSolver_.UpdateTxt(False)

        actRoot.UpdateVisible()

    End Sub

    ''' <summary>
    ''' Places the picture one eighth of the spare width from the left and centred vertically, at
    ''' least 1 pixel in. A 1000x700 panel with a 400x300 picture gives (75, 200). mouseX_ = -1
    ''' cancels any drag.
    ''' </summary>
    Private Sub Reset()
        Dim x As Integer = Math.Max(1, (sConter_.Panel1.Width - pBox_.Width) \ 8)
        Dim y As Integer = Math.Max(1, (sConter_.Panel1.Height - pBox_.Height) \ 2)
        pBox_.Left = x
        pBox_.Top = y
        sConter_.Refresh()

        mouseX_ = -1
    End Sub

    ''' <summary>
    ''' Records the screen cursor and the start positions of both the picture and the editor panel,
    ''' so Mouse_Move can move them together from fixed origins.
    ''' </summary>
    Private Sub Mouse_Down()
        mouseX_ = Cursor.Position.X
        mouseY_ = Cursor.Position.Y
        px_ = pBox_.Left
        py_ = pBox_.Top
        px2_ = panel_.Left
        py2_ = panel_.Top
        tTime_ = Environment.TickCount
    End Sub

    Private Sub Mouse_Up()
        mouseX_ = -1
    End Sub

    Private Sub Mouse_Move()
        If mouseX_ = -1 Or isDraw_ Then Exit Sub
        ' A drag continues only while moves arrive within 64 ms of the last handled one. Pressed
        ' at tick 1000 and moved at 1050, it proceeds and stores 1050. A move at 1200 is ignored,
        ' and since tTime_ is not refreshed, so is every later move until the next press.
        If tTime_ + 64 < Environment.TickCount Then Exit Sub
        isDraw_ = True
        ' Offsets are measured from the press position rather than from the previous move, so
        ' skipped events cause no drift.
        pBox_.Left = px_ + Cursor.Position.X - mouseX_
        pBox_.Top = py_ + Cursor.Position.Y - mouseY_
        panel_.Left = px2_ + Cursor.Position.X - mouseX_
        panel_.Top = py2_ + Cursor.Position.Y - mouseY_

        sConter_.Panel1.Refresh()
        isDraw_ = False
        tTime_ = Environment.TickCount
    End Sub

    Private Sub Img_Move(sender As Object, e As MouseEventArgs)
        x_ = e.X
        y_ = e.Y
        Mouse_Move()
    End Sub

    ''' <summary>
    ''' Walks up the father chain from node_ to the nearest input layer. If none is found, nodeRoot_
    ''' keeps its previous value, which is why Img_DoubleClick clears it first.
    ''' </summary>
    Private Sub FindNodeRoot()
        Dim node As ClassMindMapNode = node_
        While node IsNot Nothing
            If node.type = MapNodeType_E.InputLayer_E Then
                nodeRoot_ = node
                Exit While
            End If
            node = node.father
        End While
    End Sub

    ''' <summary>
    ''' Uses the last position recorded by Img_Move rather than event coordinates.
    ''' </summary>
    Private Sub Img_DoubleClick()
        nodeRoot_ = Nothing
        node_ = mind_.FindNodeByPosition(x_, y_)
        If node_ Is Nothing Then Exit Sub
        FindNodeRoot()

        NodeEdit()
    End Sub

    ''' <summary>
    ''' When CheckSwitch reports a toggle at the click point, the tree is redrawn. The picture is
    ''' then shifted by how far mind_.sNode's text moved, keeping the clicked node under the cursor:
    ''' text at x 200 before and 120 after moves the picture 80 pixels right.
    ''' </summary>
    Private Sub Img_Click(s As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        If Not mind_.root.CheckSwitch(e.X, e.Y) Then Exit Sub
        Dim ox As Integer = mind_.sNode.textX, oy As Integer = mind_.sNode.textY
        UpdateDraw()
        pBox_.Left = pBox_.Left + ox - mind_.sNode.textX
        pBox_.Top = pBox_.Top + oy - mind_.sNode.textY
        sConter_.Panel1.Refresh()
    End Sub

    Private Sub Font_Click()
        Dim fd As New FontDialog
        fd.Font = mind_.textFont
        If fd.ShowDialog() <> DialogResult.OK Then Exit Sub
        SetFont(fd.Font)
        UpdateDraw()
    End Sub

    ''' <summary>
    ''' Also sets node_ to the node under the last mouse position. With no node there, the map
    ''' background and the panel colour change together; otherwise only that node's fill changes.
    ''' </summary>
    Private Sub Back_Click()
        Dim cd As New ColorDialog
        node_ = mind_.FindNodeByPosition(x_, y_)
        If node_ Is Nothing Then
            cd.Color = mind_.backColor
        Else
            cd.Color = node_.backColor.Color
        End If

        If cd.ShowDialog() <> DialogResult.OK Then Exit Sub
        If node_ Is Nothing Then
            mind_.backColor = cd.Color
            sConter_.Panel1.BackColor = cd.Color
            mind_.UpdateSwicth()
        Else
            node_.backColor.Color = cd.Color
        End If
        UpdateDraw()
    End Sub

    ''' <summary>
    ''' Used for the solver list. The combo box spans the node width plus mind_.sWidth and 8 pixels,
    ''' with no caption label.
    ''' </summary>
    Private Sub ComboxDisp(ByRef obj As ComboBox)
        upText_ = obj.Text
        obj.SelectionStart = upText_.Length
        upStart_ = obj.SelectionStart

        obj.Text = node_.text
        panel_.Left = node_.backX + pBox_.Left
        panel_.Top = node_.backY + pBox_.Top
        panel_.Height = node_.backH
        obj.Left = 2
        obj.Top = (panel_.Height - obj.Height) \ 2
        obj.Width = node_.backW + mind_.sWidth + 8
        panel_.Width = obj.Width + 4
        label_.Left = panel_.Width + 10

        label_.BackColor = node_.backColor.Color
        panel_.BackColor = node_.backColor.Color
        obj.BackColor = node_.backColor.Color

        obj.Visible = True
        panel_.Visible = True


        sConter_.Panel1.Refresh()
        obj.Focus()
    End Sub

    ''' <summary>
    ''' flag True lists the 18 optimizer names. False lists data variables for a TrainData node:
    ''' every matrix in calObj.Math1 and every ObjVar_ whose value type ends in ClassData2d, sorted,
    ''' with "ans" excluded from both scans and added once.
    ''' </summary>
    Private Sub DispSolver(flag As Boolean)
        combox_.Items.Clear()
        If flag Then
            Dim l(17) As String
            l(0) = "AdaBelief"
            l(1) = "AdaBound"
            l(2) = "Adadelta"
            l(3) = "AdaMax"
            l(4) = "AdaMod"
            l(5) = "Adam"
            l(6) = "AdamW"
            l(7) = "AdEMAMix"
            l(8) = "AMSBound"
            l(9) = "AMSGrad"
            l(10) = "DogLeg"
            l(11) = "Lion"
            l(12) = "LM"
            l(13) = "NosAdam"
            l(14) = "NAdam"
            l(15) = "NAdam2"
            l(16) = "RAdam"
            l(17) = "SGD"
            combox_.Items.AddRange(l)
            ComboxDisp(combox_)
            Exit Sub
        End If

        Dim l2 As New List(Of String)
        For Each m In calObj.Math1
            If m.Name <> "ans" Then
                l2.Add(m.Name)
            End If
        Next

        For Each obj In calObj.ObjVar_
            If obj.name <> "ans" AndAlso obj.Value.GetType().ToString.EndsWith("ClassData2d") Then
                l2.Add(obj.name)
            End If
        Next

        l2.Add("ans")
        l2.Sort()
        combox_.Items.AddRange(l2.ToArray)
        ' otherStr(1) holds the variable name. If it is not among the current variables, the first
        ' entry is selected instead.
        If l2.Contains(node_.otherStr(1)) Then
            combox_.SelectedItem = node_.otherStr(1)
        Else
            combox_.SelectedIndex = 0
            combox_.Text = node_.otherStr(1)
        End If

        label_.Text = node_.otherStr(0)

        label_.Left = node_.textX - node_.backX
        panel_.Left = node_.backX + pBox_.Left
        panel_.Top = node_.backY + pBox_.Top
        panel_.Height = Math.Max(node_.backH, combox_.Height)
        combox_.Left = label_.Left + label_.Width
        combox_.Top = (panel_.Height - combox_.Height) \ 2
        label_.Top = (panel_.Height - label_.Height) \ 2
        panel_.Width = Math.Max(combox_.Left + combox_.Width + 2, node_.backW)

        panel_.BackColor = node_.backColor.Color
        label_.BackColor = panel_.BackColor
        combox_.BackColor = panel_.BackColor

        label_.Visible = True
        combox_.Visible = True
        panel_.Visible = True

        sConter_.Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Loads the criterion index and threshold with isDraw_ set, so Text_Changed neither validates
    ''' nor records the text set here.
    ''' </summary>
    Private Sub DispCostFun()
        isDraw_ = True
        comboxCostFun_.SelectedIndex = node_.otherStr(0)
        text_.Text = node_.otherStr(1)
        upText_ = text_.Text
        upStart_ = upText_.Length
        text_.SelectionStart = upStart_
        isDraw_ = False

        panel_.Left = pBox_.Left + node_.backX
        panel_.Top = pBox_.Top + node_.backY
        panel_.Height = Math.Max(comboxCostFun_.Height, node_.backH)
        comboxCostFun_.Left = node_.textX - node_.backX
        comboxCostFun_.Top = (panel_.Height - comboxCostFun_.Height) \ 2
        text_.Left = comboxCostFun_.Width + 2 + comboxCostFun_.Left
        text_.Top = (panel_.Height - text_.Height) \ 2
        text_.Width = CInt(100 * zoom_)
        panel_.Width = Math.Max(text_.Left + text_.Width, node_.backW)
        ' The value box grows to fill the node only when at least 16 pixels would be left over.
        If panel_.Width > text_.Left + text_.Width + 16 Then
            text_.Width = panel_.Width - 2 - text_.Left
        End If

        panel_.BackColor = node_.backColor.Color
        comboxCostFun_.BackColor = node_.backColor.Color
        text_.BackColor = node_.backColor.Color

        text_.Visible = True
        comboxCostFun_.Visible = True
        panel_.Visible = True

        sConter_.Panel1.Refresh()
        text_.Focus()
    End Sub

    ''' <summary>
    ''' Shared editor for weight, quadratic and direct layers: a name box, a function list and a
    ''' size box. The size box is disabled for direct layers unless the function is VecMask.
    ''' Fun1Select at the end may overwrite and lock it for fixed-count functions. It also sets
    ''' netIsChange_, so opening this editor marks the network as changed.
    ''' </summary>
    Private Sub DispLayer()
        isDraw_ = True
        text_.Text = node_.otherStr(2)
        textName_.Text = node_.otherStr(0)
        oldName_ = textName_.Text
        comboxFun_.SelectedItem = node_.otherStr(1)
        isDraw_ = False

        If node_.otherStr(1) = "VecMask" Then
            text_.Enabled = True
        Else
            text_.Enabled = If(node_.type = MapNodeType_E.DirectLayer_E, False, True)
        End If

        upText_ = text_.Text
        upStart_ = upText_.Length
        text_.SelectionStart = upStart_

        upTextVar_ = textName_.Text
        upStartVar_ = upTextVar_.Length
        textName_.SelectionStart = upStartVar_

        panel_.Left = node_.backX + pBox_.Left
        panel_.Top = node_.backY + pBox_.Top
        panel_.Height = Math.Max(node_.backH, Math.Max(comboxFun_.Height, text_.Height))
        textName_.Left = node_.textX - node_.backX
        textName_.Top = (panel_.Height - textName_.Height) \ 2
        comboxFun_.Left = textName_.Left + textName_.Width + 2
        comboxFun_.Top = textName_.Top
        text_.Left = comboxFun_.Left + comboxFun_.Width + 2
        text_.Top = (panel_.Height - text_.Height) \ 2
        panel_.Width = Math.Max(text_.Left + text_.Width, node_.backW)

        textName_.BackColor = node_.backColor.Color
        comboxFun_.BackColor = node_.backColor.Color
        text_.BackColor = node_.backColor.Color
        panel_.BackColor = node_.backColor.Color

        textName_.Visible = True
        comboxFun_.Visible = True
        text_.Visible = True
        panel_.Visible = True

        Fun1Select()
        sConter_.Panel1.Refresh()
        textName_.Focus()

    End Sub

    ''' <summary>
    ''' Input layer editor: the name in textName_, the fixed caption in label_, and the size in
    ''' text_, which Text_Changed limits to digits.
    ''' </summary>
    Private Sub DispInput()
        panel_.Top = node_.backY + pBox_.Top
        panel_.Left = node_.backX + pBox_.Left
        panel_.Height = node_.backH
        textName_.Left = node_.textX - node_.backX
        textName_.Top = (panel_.Height - textName_.Height) \ 2

        textName_.BackColor = node_.backColor.Color
        panel_.BackColor = textName_.BackColor
        text_.BackColor = textName_.BackColor
        label_.BackColor = textName_.BackColor

        label_.Text = ":" + node_.otherStr(1) + ", "
        label_.Top = textName_.Top
        label_.Left = textName_.Width + textName_.Left + 2
        text_.Left = label_.Left + label_.Width + 2
        text_.Top = textName_.Top
        panel_.Width = Math.Max(text_.Width + text_.Left, node_.backW)
        If panel_.Width > text_.Width + text_.Left + 2 Then
            text_.Width = panel_.Width - (text_.Left + 2)
        End If

        isDraw_ = True
        text_.Text = node_.otherStr(2)
        upText_ = text_.Text
        text_.SelectionStart = upText_.Length
        upStart_ = text_.SelectionStart

        textName_.Text = node_.otherStr(0)
        oldName_ = textName_.Text
        upTextVar_ = textName_.Text
        textName_.SelectionStart = upTextVar_.Length
        upStartVar_ = textName_.SelectionStart
        isDraw_ = False


        text_.Visible = True
        textName_.Visible = True
        label_.Visible = True
        panel_.Visible = True
        sConter_.Panel1.Refresh()
        text_.Focus()
    End Sub

    ''' <summary>
    ''' Two-input layer editor. The candidate inputs come from UpdateLayerName over nodeRoot_, so
    ''' FindNodeRoot must have found the enclosing input layer. Both combo boxes select the current
    ''' inputs by name.
    ''' </summary>
    Private Sub DispInput2()
        UpdateLayerName(nodeRoot_)

        isDraw_ = True
        textName_.Text = node_.otherStr(0)
        oldName_ = textName_.Text
        cbVar1_.SelectedItem = node_.inputNode(0).otherStr(0)
        cbVar2_.SelectedItem = node_.inputNode(1).otherStr(0)

        comboxFun2_.SelectedItem = node_.otherStr(1)
        isDraw_ = False
        upTextVar_ = textName_.Text
        upStartVar_ = upTextVar_.Length
        textName_.SelectionStart = upStartVar_

        panel_.Left = node_.backX + pBox_.Left
        panel_.Top = node_.backY + pBox_.Top
        panel_.Height = Math.Max(node_.backH, Math.Max(cbVar1_.Height, textName_.Height))
        textName_.Left = node_.textX - node_.backX
        textName_.Top = (panel_.Height - textName_.Height) \ 2
        comboxFun2_.Left = textName_.Left + textName_.Width + 2
        comboxFun2_.Top = (panel_.Height - comboxFun2_.Height) \ 2
        cbVar1_.Left = comboxFun2_.Left + comboxFun2_.Width + 2
        cbVar1_.Top = comboxFun2_.Top
        cbVar2_.Left = cbVar1_.Left + cbVar1_.Width + 2
        cbVar2_.Top = cbVar1_.Top
        panel_.Width = Math.Max(cbVar2_.Width + cbVar2_.Left, node_.backW)

        panel_.BackColor = node_.backColor.Color
        textName_.BackColor = panel_.BackColor
        cbVar1_.BackColor = panel_.BackColor
        cbVar2_.BackColor = panel_.BackColor
        comboxFun2_.BackColor = panel_.BackColor

        textName_.Visible = True
        cbVar1_.Visible = True
        cbVar2_.Visible = True
        comboxFun2_.Visible = True
        panel_.Visible = True
        sConter_.Panel1.Refresh()
        textName_.Focus()

    End Sub

    Private Sub DispSimple()
        isDraw_ = True
        textName_.Text = node_.otherStr(0)
        oldName_ = textName_.Text
        comboxSample_.SelectedItem = node_.otherStr(1)
        text_.Text = node_.otherStr(2)
        ' The seven sampling parameters, otherStr(2) to otherStr(8), are joined with ", " into one
        ' box, and Type11KeyDown parses them back.
        For i As Integer = 3 To 8
            text_.Text += "," + " " + node_.otherStr(i)
        Next
        upTextVar_ = textName_.Text
        isDraw_ = False
        textName_.SelectionStart = upStartVar_

        panel_.Left = node_.backX + pBox_.Left
        panel_.Top = node_.backY + pBox_.Top
        panel_.Height = Math.Max(node_.backH, Math.Max(comboxSample_.Height, textName_.Height))
        textName_.Left = node_.textX - node_.backX
        textName_.Top = (panel_.Height - textName_.Height) \ 2
        comboxSample_.Left = textName_.Left + textName_.Width + 2
        comboxSample_.Top = (panel_.Height - comboxFun2_.Height) \ 2
        ' Doubled for the longer parameter list. Type11KeyDown halves it again on success, and
        ' NodeEdit resets it to 100*zoom_ each time, so widths do not accumulate.
        text_.Width *= 2
        text_.Left = comboxSample_.Left + comboxSample_.Width + 2
        text_.Top = textName_.Top
        panel_.Width = Math.Max(text_.Left + text_.Width, node_.backW)

        panel_.BackColor = node_.backColor.Color
        textName_.BackColor = panel_.BackColor
        text_.BackColor = panel_.BackColor
        comboxSample_.BackColor = panel_.BackColor

        textName_.Visible = True
        comboxSample_.Visible = True
        text_.Visible = True
        panel_.Visible = True
        sConter_.Panel1.Refresh()
        textName_.Focus()

    End Sub

    ''' <summary>
    ''' Used for loss-function and regularization nodes. otherStr(1) holds the index, which is
    ''' turned back into the combo selection. Setting it raises SelectedIndexChanged, so FunSelect
    ''' marks the optimizer changed.
    ''' </summary>
    Private Sub DispCFun(ByRef cb As ComboBox)
        panel_.Left = pBox_.Left + node_.backX
        panel_.Top = pBox_.Top + node_.backY
        panel_.Height = Math.Max(node_.backH, cb.Height)
        label_.Text = node_.otherStr(0)
        label_.Left = node_.textX - node_.backX
        label_.Top = (panel_.Height - label_.Height) \ 2

        cb.SelectedIndex = CInt(node_.otherStr(1))

        cb.Left = label_.Left + 2 + label_.Width
        cb.Top = (panel_.Height - cb.Height) \ 2
        panel_.Width = Math.Max(node_.backW, cb.Left + cb.Width)
        label_.BackColor = node_.backColor.Color
        cb.BackColor = label_.BackColor
        panel_.BackColor = label_.BackColor
        cb.Visible = True
        label_.Visible = True
        panel_.Visible = True
        sConter_.Panel1.Refresh()
        cb.Focus()
    End Sub

    ''' <summary>
    ''' Editor for an inner set: its name plus its combining method, whose index comes from
    ''' otherStr(1).
    ''' </summary>
    Private Sub DispNetSet()
        isDraw_ = True
        comboxNetSet_.SelectedIndex = CInt(node_.otherStr(1))
        textName_.Text = node_.otherStr(0)
        oldName_ = textName_.Text
        upTextVar_ = textName_.Text
        upStartVar_ = upTextVar_.Length
        textName_.SelectionStart = upStartVar_
        isDraw_ = False

        panel_.Left = pBox_.Left + node_.backX
        panel_.Top = pBox_.Top + node_.backY
        panel_.Height = Math.Max(comboxNetSet_.Height, node_.backH)
        textName_.Left = node_.textX - node_.backX
        textName_.Top = (panel_.Height - text_.Height) \ 2
        textName_.Width = CInt(100 * zoom_)
        comboxNetSet_.Left = textName_.Width + 2 + textName_.Left
        comboxNetSet_.Top = (panel_.Height - comboxNetSet_.Height) \ 2
        panel_.Width = Math.Max(comboxNetSet_.Left + comboxNetSet_.Width, node_.backW)

        panel_.BackColor = node_.backColor.Color
        comboxNetSet_.BackColor = node_.backColor.Color
        textName_.BackColor = node_.backColor.Color

        textName_.Visible = True
        comboxNetSet_.Visible = True
        panel_.Visible = True
        sConter_.Panel1.Refresh()
        comboxNetSet_.Focus()
    End Sub

    ''' <summary>
    ''' Name-only editor, used for both action nodes and the root.
    ''' </summary>
    Private Sub DispAction()
        isDraw_ = True
        textName_.Text = node_.otherStr(0)
        oldName_ = textName_.Text
        upTextVar_ = textName_.Text
        upStartVar_ = upTextVar_.Length
        textName_.SelectionStart = upStartVar_
        isDraw_ = False

        panel_.Left = pBox_.Left + node_.backX
        panel_.Top = pBox_.Top + node_.backY
        panel_.Height = Math.Max(textName_.Height, node_.backH)
        textName_.Left = node_.textX - node_.backX
        textName_.Top = (panel_.Height - text_.Height) \ 2
        textName_.Width = CInt(100 * zoom_)

        panel_.Width = Math.Max(textName_.Left + textName_.Width, node_.backW)

        panel_.BackColor = node_.backColor.Color
        textName_.BackColor = node_.backColor.Color

        textName_.Visible = True
        panel_.Visible = True
        sConter_.Panel1.Refresh()
        textName_.Focus()
    End Sub

    ''' <summary>
    ''' Maxout editor: the name plus "layers, nodes" from otherStr(2) and otherStr(3), parsed back
    ''' by MaxOutKeyDown.
    ''' </summary>
    Private Sub DispMaxout()
        isDraw_ = True
        textName_.Text = node_.otherStr(0)
        oldName_ = textName_.Text
        upTextVar_ = textName_.Text
        upStartVar_ = upTextVar_.Length
        textName_.SelectionStart = upStartVar_
        text_.Text = node_.otherStr(2) & ", " & node_.otherStr(3)
        isDraw_ = False

        panel_.Left = pBox_.Left + node_.backX
        panel_.Top = pBox_.Top + node_.backY
        panel_.Height = Math.Max(textName_.Height, node_.backH)
        textName_.Left = node_.textX - node_.backX
        textName_.Top = (panel_.Height - text_.Height) \ 2
        textName_.Width = CInt(100 * zoom_)
        text_.Left = textName_.Left + textName_.Width + 2
        text_.Top = textName_.Top

        panel_.Width = Math.Max(text_.Left + text_.Width, node_.backW)

        panel_.BackColor = node_.backColor.Color
        textName_.BackColor = node_.backColor.Color
        text_.BackColor = node_.backColor.Color

        textName_.Visible = True
        text_.Visible = True
        panel_.Visible = True
        sConter_.Panel1.Refresh()
        textName_.Focus()
    End Sub

    ''' <summary>
    ''' Every overlay control is hidden first, so only the ones the matching Disp method shows are
    ''' visible; text_ width and enabled state are reset for the same reason. Kinds without a case,
    ''' such as the output marker, get no editor.
    ''' </summary>
    Private Sub NodeEdit()
        textName_.Visible = False
        text_.Visible = False
        combox_.Visible = False
        comboxFun_.Visible = False
        comboxCostFun_.Visible = False
        label_.Visible = False
        text_.Width = CInt(100 * zoom_)
        cbVar2_.Visible = False
        cbVar1_.Visible = False
        comboxFun2_.Visible = False
        comboxCFun_.Visible = False
        comboxReg_.Visible = False
        comboxNetSet_.Visible = False
        text_.Enabled = True
        comboxSample_.Visible = False

        FindNodeRoot()

        Select Case node_.type
            Case MapNodeType_E.DoubleValue_E
                DispText(text_)
            Case MapNodeType_E.IntegerValue_E
                DispText(text_)
            Case MapNodeType_E.InputLayer_E
                DispInput()
            Case MapNodeType_E.Net_E
                DispText(textName_)
            Case MapNodeType_E.TrainData_E
                DispSolver(False)
            Case MapNodeType_E.Solver_E
                DispSolver(True)
            Case MapNodeType_E.CostFun_E
                DispCostFun()
            Case MapNodeType_E.WeightLayer_E
                DispLayer()
            Case MapNodeType_E.Quadratic_E
                DispLayer()
            Case MapNodeType_E.DirectLayer_E
                DispLayer()
            Case MapNodeType_E.DoubleLayer_E
                DispInput2()
            Case MapNodeType_E.SampleLayer_E
                DispSimple()
            Case MapNodeType_E.CostFun2_E
                DispCFun(comboxCFun_)
            Case MapNodeType_E.VarRegT_E
                DispCFun(comboxReg_)
            Case MapNodeType_E.Set_E
                ' Only inner sets, created by AddNetSet under another set, have a name and method
                ' to edit; the top-level container gets no editor.
                If node_.father.type = MapNodeType_E.Set_E Then
                    DispNetSet()
                End If
            Case MapNodeType_E.Action_E
                DispAction()
            Case MapNodeType_E.Root_E
                DispAction()
            Case MapNodeType_E.MaxoutLayer_E
                DispMaxout()
        End Select
    End Sub

    ''' <summary>
    ''' Generic caption-plus-value editor, used for numeric settings with text_ and for Net nodes
    ''' with textName_. Both the value and the name snapshots come from the same box, so whichever
    ''' KeyDown handler receives Enter sees the current content.
    ''' </summary>
    Private Sub DispText(ByRef text As TextBox)
        isDraw_ = True
        label_.Text = node_.otherStr(0)
        text.Text = node_.otherStr(1)
        isDraw_ = False

        panel_.Left = node_.backX + pBox_.Left
        panel_.Top = node_.backY + pBox_.Top
        panel_.Height = Math.Max(node_.backH, Math.Max(label_.Height, text.Height))
        label_.Visible = True
        label_.Left = node_.textX - node_.backX
        label_.Top = node_.textY - node_.backY
        text.Left = label_.Left + label_.Width + 2
        text.Top = (panel_.Height - text.Height) \ 2
        If text.Width + text.Left < node_.backW Then
            text.Width = node_.backW - text.Left
        End If
        panel_.Width = text.Width + text.Left + 2

        panel_.BackColor = node_.backColor.Color
        label_.BackColor = node_.backColor.Color
        text.BackColor = node_.backColor.Color

        text.Visible = True
        panel_.Visible = True
        text.SelectionStart = text.TextLength
        upText_ = text.Text
        upStart_ = text.SelectionStart

        upTextVar_ = text.Text
        upStartVar_ = text.SelectionStart

        sConter_.Panel1.Refresh()
        text.Focus()
    End Sub

    ''' <summary>
    ''' Strips leading zeros while more than one character remains, then puts a zero back before a
    ''' leading dot. "007" becomes "7", "0.5" becomes ".5" then "0.5", and "000" becomes "0". s is
    ''' ByRef, so the caller's variable changes too.
    ''' </summary>
    Private Function NormValue(ByRef s As String) As String
        While s.StartsWith("0") And s.Length <> 1
            s = Mid(s, 2, s.Length - 1)
        End While
        If s.StartsWith(".") Then s = "0" + s
        Return s
    End Function

    ''' <summary>
    ''' Accepts the new text only if the first regex match covers all of it; otherwise the previous
    ''' text and caret are restored. Empty text is accepted. For real values, "1.25", "3e-" and
    ''' "3e-5" pass, while "2.5e-3" and "1e5" are rejected. Sampling and maxout lists are not
    ''' checked here.
    ''' </summary>
    Private Sub Text_Changed(obj As TextBox, e As EventArgs)
        If isDraw_ Then Exit Sub
        Dim isValid As Boolean = True
        If node_.type = MapNodeType_E.DoubleValue_E Or node_.type = MapNodeType_E.CostFun_E Then
            isValid = regD_.Match(obj.Text).Length = obj.TextLength
        ElseIf node_.type = MapNodeType_E.IntegerValue_E Or node_.type = MapNodeType_E.InputLayer_E Or
                node_.type = MapNodeType_E.WeightLayer_E Or node_.type = MapNodeType_E.Quadratic_E Or node_.type = MapNodeType_E.DirectLayer_E Then
            isValid = regI_.Match(obj.Text).Length = obj.TextLength
        End If

        If Not isValid Then
            isDraw_ = True
            obj.Text = upText_
            obj.SelectionStart = upStart_
            isDraw_ = False
        End If

        upText_ = obj.Text
        upStart_ = obj.SelectionStart
    End Sub

    ''' <summary>
    ''' The trimmed content must be one identifier, a letter followed by letters, digits or
    ''' underscores, in any case. "layer_2" passes, while "2layer" and "a-b" are reverted. An empty
    ''' box is accepted.
    ''' </summary>
    Private Sub TextNameChanged()
        If isDraw_ Then Exit Sub
        Dim str As String = Trim(textName_.Text)

        If Not regVar_.Match(str).Length = str.Length Then
            isDraw_ = True
            textName_.Text = upTextVar_
            textName_.SelectionStart = upStartVar_
            isDraw_ = False
        Else
            upTextVar_ = textName_.Text
            upStartVar_ = textName_.SelectionStart
        End If
    End Sub

    ''' <summary>
    ''' A clash is ignored when the new name equals the old one apart from case, so a node can keep
    ''' or recase its own name. Callers return on True, leaving the editor open.
    ''' </summary>
    Private Function NameIsExit() As Boolean
        If upTextVar_.ToLower <> oldName_.ToLower AndAlso setName_.Contains(upTextVar_.ToLower) Then
            MessageBox.Show("当前名称已经存在")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns "" when nothing is selected, instead of indexing with -1.
    ''' </summary>
    Private Function GetComBoxSelectText(ByRef obj As ComboBox) As String
        If obj.SelectedItem Is Nothing Then
            Return ""
        End If
        Return obj.Items(obj.SelectedIndex)
    End Function

    ''' <summary>
    ''' Both the name and the size must be non-empty; otherwise the editor closes with the node
    ''' unchanged. The size is stored as typed, without NormValue.
    ''' </summary>
    Private Sub InputKeyDown()
        upTextVar_ = Trim(upTextVar_)
        If upTextVar_ <> "" And upText_ <> "" Then
            If NameIsExit() Then Return
            netIsChange_ = True

            setName_.Remove(oldName_.ToLower)
            setName_.Add(upTextVar_.ToLower)

            node_.otherStr(0) = upTextVar_
            node_.otherStr(2) = upText_
            node_.text = upTextVar_ + ": " + node_.otherStr(1) + ", " + upText_
            node_.UpdateNotice()
        End If

        panel_.Visible = False
        UpdateDraw()
    End Sub


    Private Sub MaxOutKeyDown()
        upTextVar_ = Trim(upTextVar_)
        If upTextVar_ = "" Then GoTo Ends
        If NameIsExit() Then Return

        Dim topc = text_.Text.Split(","c), i0 As Integer, i1 As Integer
        ' Accepts exactly two comma-separated integers: 2 to 999 layers and 1 to 999999 nodes. "8,
        ' 10" passes, since Integer.TryParse allows surrounding spaces, while "1, 10" fails. A
        ' failure closes the editor without saving.
        If topc.Length <> 2 OrElse Not Integer.TryParse(topc(0), i0) OrElse Not Integer.TryParse(topc(1), i1) OrElse
                i0 <= 1 OrElse i1 <= 0 OrElse i0 >= 1000 OrElse i1 >= 1000000 Then
            GoTo Ends
        End If

        setName_.Remove(oldName_.ToLower)
        setName_.Add(upTextVar_.ToLower)

        node_.otherStr(0) = upTextVar_
        node_.otherStr(2) = i0.ToString()
        node_.otherStr(3) = i1.ToString
        node_.text = node_.otherStr(0) & ": " & node_.otherStr(2) + ", " + node_.otherStr(3)
        netIsChange_ = True
Ends:
        panel_.Visible = False
        UpdateDraw()
    End Sub

    Private Sub Type89KeyDown()
        upText_ = NormValue(upText_)
        upTextVar_ = Trim(upTextVar_)
        If upTextVar_ <> "" Then
            If NameIsExit() Then Return

            ' And binds tighter than Or, so weight and quadratic layers need a size other than ""
            ' or "0" after NormValue, while direct layers are saved with any size. Only
            ' otherStr(2) is written; a quadratic layer's otherStr(3) is kept as it was.
            If (node_.type = MapNodeType_E.WeightLayer_E Or node_.type = MapNodeType_E.Quadratic_E) AndAlso upText_ <> "" AndAlso upText_ <> "0" Or node_.type = MapNodeType_E.DirectLayer_E Then
                setName_.Remove(oldName_.ToLower)
                setName_.Add(upTextVar_.ToLower)

                node_.otherStr(0) = upTextVar_
                node_.otherStr(1) = GetComBoxSelectText(comboxFun_)
                node_.otherStr(2) = upText_
                If upText_.Length <> 0 Then
                    node_.text = upTextVar_ + ": " + GetComBoxSelectText(comboxFun_) + ", " + upText_
                Else
                    node_.text = upTextVar_ + ": " + GetComBoxSelectText(comboxFun_)
                End If
                node_.UpdateNotice()
                netIsChange_ = True
            End If
        End If

        panel_.Visible = False
        UpdateDraw()
    End Sub


    Private Sub Type11KeyDown()
        ' Requires seven integers, each at least 1, and a window no larger than the image in
        ' either direction. "28, 28, 4, 4, 4, 4, 1" passes; a window width of 30 on a 28-wide
        ' image is refused. On refusal the editor stays open.
        Dim s = text_.Text.Split(","c)
        Dim ls(6) As Integer
        Dim isValid As Boolean = s.Length = 7
        If isValid Then
            For i As Integer = 0 To 6
                If Not Integer.TryParse(s(i), ls(i)) OrElse ls(i) < 1 Then
                    isValid = False
                    Exit For
                End If
            Next
        End If
        If Not isValid Then
            MessageBox.Show("函数后的参数有误," + "格式必须是如下不小于1的整数值:" + vbCrLf + "图像宽, 图像高, 滑动窗口宽, 滑动窗口高, 横向滑动距离, 纵向滑动距离, 起始位置")
            Return
        End If

        If ls(2) > ls(0) Then
            MessageBox.Show("滑动窗口宽不能大于图像宽")
            Return
        End If
        If ls(3) > ls(1) Then
            MessageBox.Show("滑动窗口高不能大于图像高")
            Return
        End If
        upTextVar_ = Trim(upTextVar_)
        If upTextVar_ = "" OrElse NameIsExit() Then Return

        For i As Integer = 0 To 6
            node_.otherStr(i + 2) = ls(i).ToString
        Next

        setName_.Remove(oldName_.ToLower)
        setName_.Add(upTextVar_.ToLower)

        node_.otherStr(1) = GetComBoxSelectText(comboxSample_)
        node_.otherStr(0) = upTextVar_

        node_.text = node_.otherStr(0) & ": " & node_.otherStr(1)
        For i As Integer = 2 To 8
            node_.text += ", " & node_.otherStr(i)
        Next
        netIsChange_ = True

        panel_.Visible = False
        text_.Width /= 2
        node_.UpdateNotice()
        UpdateDraw()
    End Sub

    ''' <summary>
    ''' Rewires a two-input node from inputs (n11, n22) to (n1, n2). The first input becomes its
    ''' tree father; the second, when it has a different id, lists the node in outputNode. Calling
    ''' it with the pairs swapped undoes the change, which Type10KeyDown relies on after a failed
    ''' cycle test.
    ''' </summary>
    Private Sub TryVar(ByRef n11 As ClassMindMapNode, ByRef n22 As ClassMindMapNode, ByRef n1 As ClassMindMapNode, ByRef n2 As ClassMindMapNode)
        node_.inputNode(0) = n1
        node_.inputNode(1) = n2
        n11.nodes.Remove(node_)
        n22.outputNode.Remove(node_)

        If Not n1.nodes.Contains(node_) Then
            n1.AddNode(node_)
        End If

        n1.outputNode.Remove(node_)

        If n2.id <> n1.id Then
            n2.nodes.Remove(node_)
            n2.outputNode.Add(node_)
        End If
    End Sub

    Private Sub Type10KeyDown()
        upTextVar_ = Trim(upTextVar_)
        If upTextVar_ <> "" Then
            ' Names are resolved only inside the current input layer's subtree, the same scope
            ' UpdateLayerName lists.
            Dim var1 As ClassMindMapNode = nodeRoot_.FindNodeByOther0(GetComBoxSelectText(cbVar1_)),
                var2 As ClassMindMapNode = nodeRoot_.FindNodeByOther0(GetComBoxSelectText(cbVar2_))
            If var1 IsNot Nothing And var2 IsNot Nothing Then
                If NameIsExit() Then Return

                Dim oldVar1 As ClassMindMapNode = node_.inputNode(0)
                Dim oldVar2 As ClassMindMapNode = node_.inputNode(1)
                ' The rewiring is applied before TestIsLoop because the test follows the new
                ' father and input links. If a cycle is found, the change is reverted and the
                ' editor stays open.
                TryVar(oldVar1, oldVar2, var1, var2)

                If TestIsLoop(node_) Then
                    MessageBox.Show("当前不支持循环网络")
                    TryVar(var1, var2, oldVar1, oldVar2)
                    Return
                End If

                setName_.Remove(oldName_.ToLower)
                setName_.Add(upTextVar_.ToLower)
                node_.otherStr(0) = upTextVar_

                node_.otherStr(1) = GetComBoxSelectText(comboxFun2_)

                node_.text = node_.otherStr(0) & ": " & node_.otherStr(1) & ", " & var1.otherStr(0) & ", " & var2.otherStr(0)

                node_.UpdateNotice()
                UpdateDraw()
                netIsChange_ = True
            End If
        End If

        panel_.Visible = False
        sConter_.Panel1.Refresh()
    End Sub

    Private Sub Text_KeyDown(obj As Object, e As KeyEventArgs)
        ' KeyData must be plain Enter, so Enter with a modifier does nothing here, unlike
        ' TextVar_KeyDown, which checks KeyCode.
        If e.KeyData <> Keys.Enter Then Exit Sub

        If node_.type = MapNodeType_E.InputLayer_E Then
            InputKeyDown()
        ElseIf node_.type = MapNodeType_E.WeightLayer_E Then
            Type89KeyDown()
        ElseIf node_.type = MapNodeType_E.Quadratic_E Then
            Type89KeyDown()
        ElseIf node_.type = MapNodeType_E.DirectLayer_E Then
            Type89KeyDown()
        ElseIf node_.type = MapNodeType_E.DoubleLayer_E Then
            Type10KeyDown()
        ElseIf node_.type = MapNodeType_E.SampleLayer_E Then
            Type11KeyDown()
        ElseIf node_.type = MapNodeType_E.CostFun_E Then
            CostFunKeyDown()
        ElseIf node_.type = MapNodeType_E.MaxoutLayer_E Then
            MaxOutKeyDown()
        Else
            ' The remaining kinds are caption-plus-value settings. Empty input leaves the editor
            ' open. Numbers get the same leading-zero cleanup as NormValue, so "0.5" is stored as
            ' "0.5" and "0012" as "12".
            If upText_ = "" Then Return
            If node_.type = MapNodeType_E.IntegerValue_E Or node_.type = MapNodeType_E.DoubleValue_E Then
                While upText_.StartsWith("0") And upText_.Length <> 1
                    upText_ = Mid(upText_, 2, upText_.Length - 1)
                End While
                If upText_.StartsWith(".") Then upText_ = "0" + upText_
            End If

            optIsChange_ = True
            node_.otherStr(1) = upText_
            node_.text = node_.otherStr(0) & node_.otherStr(1)


            panel_.Visible = False
            UpdateDraw()
        End If
    End Sub

    ''' <summary>
    ''' Handles Enter in the name box, and KeyCode ignores modifier keys. The empty branches make
    ''' Enter do nothing for setting, cost, data and solver nodes.
    ''' </summary>
    Private Sub TextVar_KeyDown(obj As Object, e As KeyEventArgs)
        If e.KeyCode <> Keys.Enter Then Exit Sub
        If node_.type = MapNodeType_E.DoubleValue_E Then
        ElseIf node_.type = MapNodeType_E.IntegerValue_E Then
        ElseIf node_.type = MapNodeType_E.CostFun_E Then
        ElseIf node_.type = MapNodeType_E.TrainData_E Then
        ElseIf node_.type = MapNodeType_E.Solver_E Then
        ElseIf node_.type = MapNodeType_E.InputLayer_E Then
            InputKeyDown()
        ElseIf node_.type = MapNodeType_E.WeightLayer_E Then
            Type89KeyDown()
        ElseIf node_.type = MapNodeType_E.Quadratic_E Then
            Type89KeyDown()
        ElseIf node_.type = MapNodeType_E.DirectLayer_E Then
            Type89KeyDown()
        ElseIf node_.type = MapNodeType_E.DoubleLayer_E Then
            Type10KeyDown()
        ElseIf node_.type = MapNodeType_E.SampleLayer_E Then
            Type11KeyDown()
        ElseIf node_.type = MapNodeType_E.Net_E Then
            ' DispText does not set oldName_ for nets, so it is taken here from otherStr(1), where
            ' the net name lives.
            oldName_ = node_.otherStr(1)
            upTextVar_ = Trim(upTextVar_)
            If upTextVar_ <> "" And Not NameIsExit() Then
                setName_.Remove(oldName_.ToLower)
                setName_.Add(upTextVar_.ToLower)

                node_.otherStr(1) = upTextVar_
                node_.text = node_.otherStr(0) & node_.otherStr(1)
            End If

            panel_.Visible = False
            UpdateDraw()
        ElseIf node_.type = MapNodeType_E.Set_E Then
            NetSetKeyDown()
        ElseIf node_.type = MapNodeType_E.Action_E Then
            ActionKeyDown()
        ElseIf node_.type = MapNodeType_E.Root_E Then
            ActionKeyDown()
        ElseIf node_.type = MapNodeType_E.MaxoutLayer_E Then
            MaxOutKeyDown()
        End If
    End Sub

    Private Sub CB_KeyDown(obj As Object, e As KeyEventArgs)
        If e.KeyData <> Keys.Enter Then Exit Sub
        ' SolverSelect runs first, so choosing LM or DogLeg adjusts the solver settings before the
        ' node is saved. The solver choice is kept only in the node's text, while data nodes store
        ' the variable name in otherStr(1).
        SolverSelect()

        If node_.type = MapNodeType_E.TrainData_E Then
            If combox_.SelectedItem Is Nothing Then
                panel_.Visible = False
                sConter_.Panel1.Refresh()
                Return
            End If
            node_.otherStr(1) = GetComBoxSelectText(combox_)
            node_.text = node_.otherStr(0) & node_.otherStr(1)
            panel_.Visible = False
            UpdateDraw()
        ElseIf node_.type = MapNodeType_E.Solver_E Then
            node_.text = GetComBoxSelectText(combox_)
            panel_.Visible = False
            UpdateDraw()
        End If
    End Sub

    ''' <summary>
    ''' Also reached from comboxNetSet_'s KeyDown. Stores the method as its index in otherStr(1) and
    ''' marks both the network and the optimizer as changed.
    ''' </summary>
    Private Sub NetSetKeyDown()
        upTextVar_ = Trim(upTextVar_)
        If upTextVar_ <> "" Then
            If NameIsExit() Then Return
            setName_.Remove(oldName_.ToLower)
            setName_.Add(upTextVar_.ToLower)

            node_.otherStr(0) = upTextVar_
            node_.otherStr(1) = comboxNetSet_.SelectedIndex.ToString
            node_.text = node_.otherStr(0) + ": " + comboxNetSet_.Items(comboxNetSet_.SelectedIndex)
            optIsChange_ = True
            netIsChange_ = True
        End If

        panel_.Visible = False
        UpdateDraw()
    End Sub

    ''' <summary>
    ''' Shared by actions and the root. Renaming changes no dirty flag.
    ''' </summary>
    Private Sub ActionKeyDown()
        upTextVar_ = Trim(upTextVar_)
        If upTextVar_ <> "" Then
            If NameIsExit() Then Return
            setName_.Remove(oldName_.ToLower)
            setName_.Add(upTextVar_.ToLower)
            node_.otherStr(0) = upTextVar_
            node_.text = upTextVar_
        End If

        panel_.Visible = False
        UpdateDraw()
    End Sub

    Private Sub SolverSelect()
        Dim src As String

        FunSelect()
        src = Trim(combox_.Text.ToLower)

        ' Only LM and DogLeg, compared trimmed and lower-cased, pass True, and UpdateTxt's result
        ' decides whether to redraw. When combox_ lists data variables, the text never matches, so
        ' False is passed.
        If netSolver_.UpdateTxt(src = "lm" Or src = "dogleg") Then
            UpdateDraw()
        End If
    End Sub

    ''' <summary>
    ''' Layer and set kinds change the network structure and mark the network; every other kind
    ''' marks only the optimizer.
    ''' </summary>
    Private Sub FunSelect()
        If node_.type = MapNodeType_E.DirectLayer_E Or node_.type = MapNodeType_E.DoubleLayer_E Or node_.type = MapNodeType_E.MaxoutLayer_E Or
                node_.type = MapNodeType_E.SampleLayer_E Or node_.type = MapNodeType_E.WeightLayer_E Or
                node_.type = MapNodeType_E.Quadratic_E Or node_.type = MapNodeType_E.Set_E Then
            netIsChange_ = True
        Else
            optIsChange_ = True
        End If

    End Sub

    Private Sub Fun1Select()
        Dim v As Byte
        FunSelect()
        If comboxFun_.SelectedItem Is Nothing Then Return
        netIsChange_ = True
        Dim src = GetComBoxSelectText(comboxFun_)
        ' Codes 5, 14 and 18 fix the size box to 1, 2 and 3 and lock it, and upStart_ 1 puts the
        ' caret after that single character. Otherwise VecMask keeps the box editable, a direct
        ' layer has it cleared and locked, and other layers keep it editable.
        v = NetGetFunType(src)
        If v = 5 Then
            '参数的函数

            isDraw_ = True
            text_.Text = "1"
            upText_ = "1"
            upStart_ = 1

            isDraw_ = False

            text_.Enabled = False
        ElseIf v = 14 Then
            '2个参数的函数

            isDraw_ = True
            text_.Text = "2"
            upText_ = "2"
            upStart_ = 1
            isDraw_ = False
            text_.Enabled = False
        ElseIf v = 18 Then
            '3个参数的函数
            isDraw_ = True
            text_.Text = "3"
            upText_ = "3"
            upStart_ = 1

            isDraw_ = False
            text_.Enabled = False
        Else
            If src = "VecMask" Then
                text_.Enabled = True
            ElseIf node_.type = MapNodeType_E.DirectLayer_E Then
                upText_ = ""

                isDraw_ = True
                text_.Text = ""
                isDraw_ = False
                text_.Enabled = False
            Else
                text_.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' "" and "." leave the editor open. Anything else stores the criterion index and the threshold
    ''' after NormValue.
    ''' </summary>
    Private Sub CostFunKeyDown()
        If upText_ = "" Or upText_ = "." Then
            sConter_.Panel1.Refresh()
            Return
        End If
        node_.otherStr(0) = comboxCostFun_.SelectedIndex.ToString
        node_.otherStr(1) = NormValue(upText_)

        node_.text = comboxCostFun_.Items(comboxCostFun_.SelectedIndex) + ": " +
                node_.otherStr(1)
        panel_.Visible = False
        UpdateDraw()
        optIsChange_ = True
    End Sub

    ''' <summary>
    ''' Shared by the criterion, loss and regularization combo boxes; node_.type decides which one
    ''' is committed. An empty selection closes the editor unchanged.
    ''' </summary>
    Private Sub Cost_KeyDown(obj As Object, e As KeyEventArgs)
        If e.KeyData <> Keys.Enter Then Exit Sub

        If node_.type = MapNodeType_E.CostFun2_E Then
            If comboxCFun_.SelectedItem Is Nothing Then
                panel_.Visible = False
                sConter_.Panel1.Refresh()
                Return
            End If

            optIsChange_ = True
            node_.otherStr(1) = comboxCFun_.SelectedIndex.ToString
            node_.text = node_.otherStr(0) + comboxCFun_.Items(comboxCFun_.SelectedIndex)
            panel_.Visible = False
            UpdateDraw()
        ElseIf node_.type = MapNodeType_E.VarRegT_E Then
            If comboxReg_.SelectedItem Is Nothing Then
                panel_.Visible = False
                sConter_.Panel1.Refresh()
                Return
            End If

            node_.otherStr(1) = comboxReg_.SelectedIndex.ToString
            node_.text = node_.otherStr(0) + comboxReg_.Items(comboxReg_.SelectedIndex)
            panel_.Visible = False
            UpdateDraw()
            optIsChange_ = True
        Else
            CostFunKeyDown()
        End If
    End Sub

    ''' <summary>
    ''' The three add-layer handlers differ only in node name and type. AddNode fills in the layer
    ''' name, default function and size, then places the new node and opens its editor.
    ''' </summary>
    Private Sub AddWbLayer_Click()
        Dim node As ClassMindMapNode = mind_.CreateNode
        node.name = "wb"
        node.type = MapNodeType_E.WeightLayer_E
        AddNode(node)
        netIsChange_ = True
    End Sub

    Private Sub AddQuadraticLayer_Click()
        Dim node As ClassMindMapNode = mind_.CreateNode
        node.name = "quad"
        node.type = MapNodeType_E.Quadratic_E
        AddNode(node)
        netIsChange_ = True
    End Sub

    Private Sub AddDLayer_Click()
        Dim node As ClassMindMapNode = mind_.CreateNode
        node.name = "y"
        node.type = MapNodeType_E.DirectLayer_E
        AddNode(node)
        netIsChange_ = True
    End Sub

    ''' <summary>
    ''' The new two-input layer starts with both inputs set to the clicked layer and becomes its
    ''' child, matching TryVar's rule that input 0 is the tree father. Placement matches AddNode,
    ''' and its editor opens at once so the inputs can be chosen.
    ''' </summary>
    Private Sub Add2Input_Click()
        Dim node2 As ClassMindMapNode = mind_.CreateNode
        Dim name As String = node_.otherStr(0),
            name2 As String
        node2.type = MapNodeType_E.DoubleLayer_E

        name2 = CreateName("Layer")
        node2.otherStr.Add(name2)
        node2.otherStr.Add("x1+x2")
        node2.inputNode.Add(node_)
        node2.inputNode.Add(node_)
        node2.text = node2.otherStr(0) + ": " + node2.otherStr(1) + ", " + node2.inputNode(0).otherStr(0) + ", " + node2.inputNode(1).otherStr(0)

        Dim x As Integer = node_.textH
        If node_.nodes.Count = 0 Then
            node2.textX = node_.textX + node_.width + mind_.horInterval
            node2.textY = node_.textY
        Else
            node2.textX = node_.nodes(0).textX
            node2.textY = node_.nodes(node_.nodes.Count - 1).height _
                    + node_.nodes(node_.nodes.Count - 1).posY + mind_.verInterval
        End If
        node_.AddNode(node2)
        node_.hideNodes = False
        node_.UpdateVisible()
        UpdateDraw()

        node_ = node2
        NodeEdit()
        netIsChange_ = True
    End Sub

    ''' <summary>
    ''' Same placement and opening steps as AddNode, for nodes whose otherStr the caller has already
    ''' filled.
    ''' </summary>
    Private Sub NewLayer(node As ClassMindMapNode)
        If node_.nodes.Count = 0 Then
            node.textX = node_.textX + node_.width + mind_.horInterval
            node.textY = node_.textY
        Else
            node.textX = node_.nodes(0).textX
            node.textY = node_.nodes(node_.nodes.Count - 1).height _
                    + node_.nodes(node_.nodes.Count - 1).posY + mind_.verInterval
        End If
        node_.AddNode(node)
        node_.hideNodes = False
        node_.UpdateVisible()
        UpdateDraw()

        node_ = node
        NodeEdit()
        netIsChange_ = True
    End Sub


    Private Sub AddMaxout_Click()
        Dim node As ClassMindMapNode = mind_.CreateNode,
            name As String = CreateName("Layer")
        node.type = MapNodeType_E.MaxoutLayer_E
        node.otherStr.Add(name)
        ' The defaults of 8 layers and 10 nodes are inside MaxOutKeyDown's limits.
        node.otherStr.Add("maxoutmul")
        node.otherStr.Add(8)
        node.otherStr.Add(10)

        node.text = node.otherStr(0) + ": " + node.otherStr(2) + ", " + node.otherStr(3)
        NewLayer(node)
        netIsChange_ = True
    End Sub

    Private Sub AddSample_Click()
        Dim node As ClassMindMapNode = mind_.CreateNode, name As String = CreateName("Layer")
        node.type = MapNodeType_E.SampleLayer_E
        node.otherStr.Add(name)
        node.otherStr.Add(comboxSample_.Items(comboxSample_.Items.Count - 1))
        ' The defaults describe a 28x28 image with a 4x4 window moved 4 pixels each way from
        ' position 1, which satisfies Type11KeyDown's checks.
        node.otherStr.Add(28) 'x长
        node.otherStr.Add(28) 'y长
        node.otherStr.Add(4) 'x窗
        node.otherStr.Add(4) 'y窗
        node.otherStr.Add(4) 'x移
        node.otherStr.Add(4) 'y移
        node.otherStr.Add(1) '起始点
        node.text = node.otherStr(0) + ": " + node.otherStr(1)
        For i As Integer = 2 To 8
            node.text += ", " + node.otherStr(i)
        Next

        NewLayer(node)
        netIsChange_ = True
    End Sub

    ''' <summary>
    ''' Only structural kinds can be deleted. The names of the node and every descendant are
    ''' released from setName_, taken from otherStr(1) for nets and otherStr(0) otherwise. update
    ''' False lets Delete_Click remove several children and redraw once.
    ''' </summary>
    Private Sub DeleteCall(update As Boolean)
        If node_.type = MapNodeType_E.WeightLayer_E Or node_.type = MapNodeType_E.Quadratic_E Or node_.type = MapNodeType_E.DirectLayer_E Or
                node_.type = MapNodeType_E.DoubleLayer_E Or node_.type = MapNodeType_E.SampleLayer_E Or node_.type = MapNodeType_E.OutputLayer_E Or
                node_.type = MapNodeType_E.MaxoutLayer_E Or node_.type = MapNodeType_E.Action_E Or node_.type = MapNodeType_E.Set_E Then

            Dim setNodes As New HashSet(Of ClassMindMapNode)
            setNodes.Add(node_)
            node_.GetAllNodes(setNodes)

            For Each nd In setNodes
                If nd.type = MapNodeType_E.WeightLayer_E Or nd.type = MapNodeType_E.Quadratic_E Or nd.type = MapNodeType_E.DirectLayer_E Or
                        nd.type = MapNodeType_E.DoubleLayer_E Or nd.type = MapNodeType_E.SampleLayer_E Or nd.type = MapNodeType_E.OutputLayer_E Or
                        nd.type = MapNodeType_E.MaxoutLayer_E Or nd.type = MapNodeType_E.InputLayer_E Or
                        nd.type = MapNodeType_E.Action_E Or nd.type = MapNodeType_E.Set_E Then
                    Dim str = nd.otherStr(0).ToLower
                    If setName_.Contains(str) Then
                        setName_.Remove(str)
                    End If
                ElseIf nd.type = MapNodeType_E.Net_E Then
                    setName_.Remove(nd.otherStr(1).ToLower)
                End If
            Next

            node_.Delete()
            If update Then UpdateDraw()
            optIsChange_ = True
            netIsChange_ = True
        End If
    End Sub

    ''' <summary>
    ''' The top-level network container, a set whose father is not a set, is not deleted itself. Its
    ''' children are deleted one by one from a copied list, and node_ is restored afterwards. Any
    ''' other node goes straight to DeleteCall.
    ''' </summary>
    Private Sub Delete_Click()
        If node_.type = MapNodeType_E.Set_E AndAlso node_.father.type <> MapNodeType_E.Set_E Then
            Dim src As ClassMindMapNode = node_
            Dim lst As New List(Of ClassMindMapNode)
            For Each nd In node_.nodes
                lst.Add(nd)
            Next
            For Each nd In lst
                node_ = nd
                DeleteCall(False)
            Next
            netIsChange_ = True
            node_ = src
            UpdateDraw()
        Else
            DeleteCall(True)
        End If
    End Sub

    Private Sub Up_Click()
        ' GetNodeIndex returning 0 (already first) or -1 ends here. Reordering changes no dirty
        ' flag.
        Dim loc As Integer = node_.father.GetNodeIndex(node_)
        If loc <= 0 Then Exit Sub
        node_.father.nodes(loc) = node_.father.nodes(loc - 1)
        node_.father.nodes(loc - 1) = node_
        UpdateDraw()
    End Sub

    Private Sub Down_Click()
        Dim loc As Integer = node_.father.GetNodeIndex(node_)
        ' Stops when the node is already last among its siblings.
        If loc + 1 >= node_.father.nodes.Count Then Exit Sub
        node_.father.nodes(loc) = node_.father.nodes(loc + 1)
        node_.father.nodes(loc + 1) = node_
        UpdateDraw()
    End Sub

    ''' <summary>
    ''' With no children, the new node goes one horizontal gap to the right of node_ (textX 100,
    ''' width 80 and gap 30 give 210). Otherwise it aligns with the first child, one vertical gap
    ''' below the last. Defaults are a generated name, Swish, size "10" for weight layers, "10" and
    ''' "6" for quadratic ones, and no size for direct layers.
    ''' </summary>
    Private Sub AddNode(ByRef node As ClassMindMapNode)
        If node_.nodes.Count = 0 Then
            node.textX = node_.textX + node_.width + mind_.horInterval
            node.textY = node_.textY
        Else
            node.textX = node_.nodes(0).textX
            node.textY = node_.nodes(node_.nodes.Count - 1).height _
                    + node_.nodes(node_.nodes.Count - 1).posY + mind_.verInterval
        End If

        node.otherStr.Add(CreateName("Layer"))
        node.otherStr.Add("Swish")

        If node.type = MapNodeType_E.WeightLayer_E Then
            node.otherStr.Add("10")
            node.text = node.otherStr(0) + ": " + node.otherStr(1) + ", " + node.otherStr(2)
        ElseIf node.type = MapNodeType_E.Quadratic_E Then
            node.otherStr.Add("10")
            node.otherStr.Add("6")
            node.text = node.otherStr(0) + ": " + node.otherStr(1) + ", " + node.otherStr(2) + ", " + node.otherStr(3)
        Else
            node.otherStr.Add("")
            node.text = node.otherStr(0) + ": " + node.otherStr(1)
        End If
        node_.AddNode(node)
        node_.hideNodes = False
        node_.UpdateVisible()
        UpdateDraw()

        node_ = node
        NodeEdit()
    End Sub

    ''' <summary>
    ''' The extension picks the format: .mind writes the tree with its header, .png saves the
    ''' current drawing, and .md writes markdown. Any other extension exports work_'s model, which
    ''' requires an initialized model.
    ''' </summary>
    Private Sub Save_Click()
        Dim fdRes As New SaveFileDialog
        fdRes.Filter = "*mind|*.mind|*.md|*.md|图片|*.png|模型|*.stream"
        fdRes.FileName = GetTimeString()
        If fdRes.ShowDialog() <> DialogResult.OK Then Exit Sub

        If fdRes.FileName.ToLower.EndsWith(".mind") Then
            WriteData(fdRes.FileName)
        ElseIf fdRes.FileName.ToLower.EndsWith(".png") Then
            pBox_.Image.Save(fdRes.FileName, System.Drawing.Imaging.ImageFormat.Png)
        ElseIf fdRes.FileName.ToLower.EndsWith(".md") Then
            mind_.WriteMarkDown(fdRes.FileName)
        ElseIf work_ IsNot Nothing Then
            ' The model is wrapped in a ClassObj named after the root in lower case, with setNet
            ' preferred over net. It is passed to SaveDataToStream together with the type byte 6.
            Dim obj As New ClassObj
            If work_.setNet Is Nothing Then
                obj.Value = work_.net
            Else
                obj.Value = work_.setNet
            End If
            obj.Name = mind_.root.otherStr(0).ToLower
            Dim lst As New ArrayList
            Dim lst2 As New List(Of Byte)
            lst.Add(obj)
            lst2.Add(6)
            Call SaveDataToStream(fdRes.FileName, lst, lst2)
        Else
            MessageBox.Show("未初始化模型")
            Exit Sub
        End If
        GotoFileAndSelectFile(fdRes.FileName)
    End Sub

    ''' <summary>
    ''' Refuses while the optimizer reports a run in progress.
    ''' </summary>
    Private Sub InitOpt_Click()
        If work_ IsNot Nothing AndAlso work_.setOpt IsNot Nothing AndAlso work_.setOpt.IsRun Then
            MessageBox.Show("当前程序在优化中, 无法重新初始化")
            Exit Sub
        End If
        InitOptimizer()
    End Sub

    ''' <summary>
    ''' Hands the built model to FormRCSolver as generated VB source. RunStart collects the network,
    ''' the training inputs and outputs and an L2 loss. TargetFun loads the candidate variables,
    ''' predicts every sample and sums the losses. RunEnd writes the final variables back into the
    ''' network.
    ''' </summary>
    Private Sub Optimizer_Click()
        If work_ IsNot Nothing Then
            If work_.setOpt IsNot Nothing AndAlso work_.setOpt.IsRun Then
                MessageBox.Show("当前程序在优化中,无法再开启新的优化", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Else
            MessageBox.Show("请先初始化模型", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim lstX As List(Of Object) = GetDataByName("TrainX"), lstY As List(Of Object) = GetDataByName("TrainY")
        If lstX.Count = 0 Or lstY.Count = 0 Then
            MessageBox.Show("没有正确设置训练集", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Item 1 of GetDataByName's two lists must agree between inputs and outputs. Below, item 2
        ' must equal the network's input or output size.
        If lstX(1) <> lstY(1) Then
            MessageBox.Show("训练集的输入输出维度不一致", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim frm As New FormRCSolver
        frm.setForm(calObj)
        Dim code As New Text.StringBuilder
        code.AppendLine("Public Sub RunStart(ByRef obj As List(Of Object))")
        If work_.setNet IsNot Nothing Then
            If lstX(2) <> work_.setNet.GetInputSize() Then
                MessageBox.Show("训练集的输入数据列数与网络模型输入维度不一致", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If lstY(2) <> work_.setNet.GetOutputSize() Then
                MessageBox.Show("训练集的输出数据列数与网络模型输出维度不一致", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The generated code refers to the objects held by work_ through their current pointer
            ' values, written out as decimal text.
            code.AppendLine("    obj.Add(New NetSetAction_c(" + CInt(work_.setNet.Type()).ToString() + "," + work_.setNet.GetPtr.ToString + "))")
        ElseIf work_.net IsNot Nothing AndAlso work_.net.net_ IsNot Nothing Then
            If lstX(2) <> work_.net.GetInputSize() Then
                MessageBox.Show("训练集的输入数据列数与网络模型输入维度不一致", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If lstY(2) <> work_.net.GetOutputSize() Then
                MessageBox.Show("训练集的输出数据列数与网络模型输出维度不一致", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            code.AppendLine("    Dim net As New NetAction_c(" + work_.net.GetPtr.ToString + ")")
            code.AppendLine("    net.net_ = New NetWork_c(" + work_.net.net_.ptr.ToString() + ")")
            code.AppendLine("    obj.Add(net)")
        Else
            frm.Dispose()
            MessageBox.Show("请先初始化模型")
            Exit Sub
        End If

        ' Item 0 marks a Matrix. At run time matrices are fetched with API_GetMatrix and other
        ' data with API_GetObject, using the variable name in item 6.
        If CBool(lstX(0)) Then
            code.AppendLine("    obj.Add(API_GetMatrix(""" + lstX(6) + """))")
        Else
            code.AppendLine("    obj.Add(API_GetObject(""" + lstX(6) + """))")
        End If
        If CBool(lstY(0)) Then
            code.AppendLine("    obj.Add(API_GetMatrix(""" + lstY(6) + """))")
        Else
            code.AppendLine("    obj.Add(API_GetObject(""" + lstY(6) + """))")
        End If

        code.AppendLine("    Dim loss As New ClassLossFun(""L2"")")
        code.AppendLine("    obj.Add(loss)")

        code.AppendLine("End Sub")
        code.AppendLine("")
        code.AppendLine("Public Function TargetFun(ByRef var() As Double, ByRef obj As List(Of Object)) As Double")
        code.AppendLine("    Dim sum As Double = 0")
        code.AppendLine("    Dim net As Object = obj(0)")
        code.AppendLine("    net.SetVar(var)")
        code.AppendLine("")
        code.AppendLine("    Dim x As Object = obj(1)")
        code.AppendLine("    Dim y As Object = obj(2)")
        code.AppendLine("    Dim loss As Object = obj(3)")
        ' Matrix inputs pass the row index to Predict; other inputs copy each row into p first.
        ' Outputs follow the same split: a matrix goes to CalcLoss with the index, while other
        ' data is copied into w.
        If CBool(lstX(0)) Then
            code.AppendLine("    Dim m As Integer = x.GetLength(0) - 1")
            code.AppendLine("    Dim n As Integer = net.GetOutputSize() - 1")
            code.AppendLine("    Dim z(n) As Double")
            If Not CBool(lstY(0)) Then
                code.AppendLine("    Dim w(n) As Double")
            End If
            code.AppendLine("    For i As Integer = 0 To m")
            code.AppendLine("        net.Predict(x, z, i)")
        Else
            code.AppendLine("    Dim m As Integer = x.Width() - 1")
            code.AppendLine("    Dim n As Integer = net.GetOutputSize() - 1")
            code.AppendLine("    Dim z(n) As Double")
            code.AppendLine("    Dim p(net.GetInputSize() - 1) As Double")
            If Not CBool(lstY(0)) Then
                code.AppendLine("    Dim w(n) As Double")
            End If
            code.AppendLine("    For i As Integer = 0 To m")
            code.AppendLine("        x.GetDataByRow(i, p)")
            code.AppendLine("        net.Predict(p, z)")
        End If
        If Not CBool(lstY(0)) Then
            code.AppendLine("        y.GetDataByRow(i, w)")
        End If
        If Not CBool(lstY(0)) Then
            code.AppendLine("        sum += loss.CalcLoss(z, w)")
        Else
            code.AppendLine("        sum += loss.CalcLoss(z, y, i)")
        End If
        code.AppendLine("    Next")
        code.AppendLine("")
        code.AppendLine("    Return sum")
        code.AppendLine("End Function")
        code.AppendLine("")

        code.AppendLine("Public Sub RunEnd(ByVal er As Double, ByRef var() As Double, ByRef obj As List(Of Object))")
        code.AppendLine("    Dim net As Object = obj(0)")
        code.AppendLine("    net.SetVar(var)")
        code.AppendLine("End Sub")

        frm.RichTextBox_code.Text = code.ToString
        frm.ComboBox_VarSize.Enabled = False
        frm.setForm(calObj)
        frm.ColorCode()
        frm.Show()

        ' The variable count is taken from the network itself, and the box was disabled above, so
        ' it cannot be edited.
        frm.ComboBox_MaxVar.SelectedIndex = 2
        frm.ComboBox_MinVar.SelectedIndex = 2
        If work_.setNet IsNot Nothing Then
            frm.ComboBox_VarSize.Text = work_.setNet.GetVarSize().ToString
        Else
            frm.ComboBox_VarSize.Text = work_.net.net_.GetVarSize.ToString
        End If
    End Sub

    ''' <summary>
    ''' optIsChange_ is set before the running check, so even a refused attempt requires the
    ''' optimizer to be reinitialized before solving.
    ''' </summary>
    Private Sub InitNet_Click()
        optIsChange_ = True

        If work_ IsNot Nothing AndAlso work_.setOpt IsNot Nothing AndAlso work_.setOpt.IsRun Then
            MessageBox.Show("当前程序在优化中, 无法重新初始化")
            Exit Sub
        End If
        If Not InitNetAction() Then Exit Sub
        MessageBox.Show("模型初始化成功")
    End Sub

    ''' <summary>
    ''' Recursively rebuilds setName_ after loading, using the same rules as creation: otherStr(0)
    ''' for layers, actions and inner sets, and otherStr(1) for nets. The caller adds the root.
    ''' </summary>
    Private Sub UpdateName(root As ClassMindMapNode)
        If root.type = MapNodeType_E.InputLayer_E Or root.type = MapNodeType_E.WeightLayer_E Or
                root.type = MapNodeType_E.Quadratic_E Or root.type = MapNodeType_E.DirectLayer_E Or
                root.type = MapNodeType_E.DoubleLayer_E Or root.type = MapNodeType_E.SampleLayer_E Or
                root.type = MapNodeType_E.MaxoutLayer_E Or root.type = MapNodeType_E.Action_E Then
            setName_.Add(root.otherStr(0).ToLower())
        ElseIf root.type = MapNodeType_E.Net_E Then
            setName_.Add(root.otherStr(1).ToLower())
        ElseIf root.type = MapNodeType_E.Set_E AndAlso root.father.type = MapNodeType_E.Set_E Then
            setName_.Add(root.otherStr(0).ToLower())
        End If

        For Each nd In root.nodes
            UpdateName(nd)
        Next
    End Sub

    Private Sub Open_Click()

        Dim fdRes As New OpenFileDialog
        fdRes.Filter = "*.mind|*.mind"
        If fdRes.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' The flags are set before reading, so even a failed load requires a full
        ' reinitialization.
        optIsChange_ = True
        netIsChange_ = True

        If ReadData(fdRes.FileName) Then
            setName_.Clear()
            setName_.Add(mind_.root.otherStr(0).ToLower())
            UpdateName(mind_.root)

            mind_.UpdateSwicth()
            sConter_.Panel1.BackColor = mind_.backColor
            UpdateDraw()

            ' The zoom is recomputed from the loaded font, and zoomUp_ is set equal to it, so
            ' later font changes scale from this size.
            zoom_ = mind_.textFont.Size / 12
            zoomUp_ = zoom_
        Else
            MessageBox.Show("数据文件有误")
        End If

    End Sub

    ''' <summary>
    ''' Picks node_ from the last picture position, or Nothing over the bare panel, and sets each
    ''' item's visibility for it. Layers show the add-layer items; delete is hidden for input
    ''' layers, and set-as-output is hidden for input layers and output markers. Sets offer adding a
    ''' net or a set only when empty or inner, and a top-level set shows delete only when it has
    ''' children.
    ''' </summary>
    Private Sub CM_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim addLayer As Boolean = False
        If cmStrip_.SourceControl Is sConter_.Panel1 Then
            node_ = Nothing
        Else
            node_ = mind_.FindNodeByPosition(x_, y_)
        End If

        If node_ IsNot Nothing Then

            If node_.type = MapNodeType_E.InputLayer_E Or node_.type = MapNodeType_E.WeightLayer_E Or node_.type = MapNodeType_E.Quadratic_E Or node_.type = MapNodeType_E.DirectLayer_E Or
                    node_.type = MapNodeType_E.DoubleLayer_E Or node_.type = MapNodeType_E.SampleLayer_E Or node_.type = MapNodeType_E.MaxoutLayer_E Or node_.type = MapNodeType_E.OutputLayer_E Then
                tsDelete_.Visible = If(node_.type = MapNodeType_E.InputLayer_E, False, True)
                tsOutNode_.Visible = If(node_.type = MapNodeType_E.OutputLayer_E, False, If(node_.type = MapNodeType_E.InputLayer_E, False, True))
                addLayer = True
                tsAddNetSet_.Visible = False
                tsAddNet_.Visible = False
            Else
                tsOutNode_.Visible = False
                If node_.type = MapNodeType_E.Set_E Then
                    If node_.nodes.Count = 0 Or node_.father.type = MapNodeType_E.Set_E Then
                        tsAddNetSet_.Visible = True
                        tsAddNet_.Visible = True
                    Else
                        tsAddNetSet_.Visible = False
                        tsAddNet_.Visible = False
                    End If
                    If node_.father.type = MapNodeType_E.Set_E Then
                        tsDelete_.Visible = True
                    Else
                        tsDelete_.Visible = node_.nodes.Count <> 0
                    End If
                Else
                    tsDelete_.Visible = False
                    tsAddNetSet_.Visible = False
                    tsAddNet_.Visible = False

                    tsDelete_.Visible = If(node_.type = MapNodeType_E.Action_E, True, False)
                End If
                If node_.type = MapNodeType_E.Root_E Then
                    tsUp_.Visible = False
                    tsDown_.Visible = False
                Else
                    ' Up and Down are offered only among siblings under a set, and only in a
                    ' direction where a move is possible.
                    If node_.father.type = MapNodeType_E.Set_E And node_.father.nodes.Count > 1 Then
                        Dim x As Integer = node_.father.GetNodeIndex(node_)
                        tsUp_.Visible = x <> 0
                        tsDown_.Visible = (x + 1) < node_.father.nodes.Count
                    Else
                        tsUp_.Visible = False
                        tsDown_.Visible = False
                    End If
                End If
            End If


            ' Saving a node's model is offered only while the built network matches the tree, and
            ' only on actions, sets, nets and the root.
            If Not netIsChange_ Then
                If node_.type = MapNodeType_E.Action_E Or node_.type = MapNodeType_E.Set_E OrElse
                        node_.type = MapNodeType_E.Net_E OrElse node_.type = MapNodeType_E.Root_E Then
                    tsSaveVar_.Visible = True
                Else
                    tsSaveVar_.Visible = False
                End If
            Else
                tsSaveVar_.Visible = False
            End If

        Else
            tsDelete_.Visible = False
            tsOutNode_.Visible = False
            tsAddNetSet_.Visible = False
            tsAddNet_.Visible = False
            tsUp_.Visible = False
            tsDown_.Visible = False
            tsSaveVar_.Visible = False
        End If

        tsAdd2InputLayer_.Visible = addLayer
        tsAddWbLayer_.Visible = addLayer
        tsAddQuadraticLayer_.Visible = addLayer
        tsAddSampleLayer_.Visible = addLayer
        tsAddDirectLayer_.Visible = addLayer
        tsAddMaxOutLayer_.Visible = addLayer
        If tsDelete_.Visible Then
            tsSplit_.Visible = True
        Else
            tsSplit_.Visible = addLayer
        End If
    End Sub

    ''' <summary>
    ''' Climbs from node_ to its input layer, which may be node_ itself; without one, nothing
    ''' happens. The marker FindByType returns in that subtree is deleted before a new one is added
    ''' under node_, with text ending in its father's name.
    ''' </summary>
    Private Sub Out_Click()
        Dim node As ClassMindMapNode = node_
        While node.type <> MapNodeType_E.InputLayer_E
            If node.father Is Nothing Then Exit While
            node = node.father
        End While
        If node.type <> MapNodeType_E.InputLayer_E Then Return
        Dim nodeExit As ClassMindMapNode = node.FindByType(MapNodeType_E.OutputLayer_E)
        If nodeExit IsNot Nothing Then
            nodeExit.Delete()
        End If

        nodeExit = mind_.CreateNode
        nodeExit.type = MapNodeType_E.OutputLayer_E
        node_.AddNode(nodeExit)
        nodeExit.otherStr.Add("输出层: ")
        nodeExit.text = nodeExit.otherStr(0) & nodeExit.father.otherStr(0)
        netIsChange_ = True

        UpdateDraw()
    End Sub

    ''' <summary>
    ''' Collects the names under root except output markers and node_ itself, so a two-input layer
    ''' cannot pick itself. Its descendants are still listed, and TestIsLoop rejects choices that
    ''' would form a cycle.
    ''' </summary>
    Private Sub GetAllLayerNames(root As ClassMindMapNode, ByRef names As List(Of String))
        For Each nd In root.nodes
            If nd.type <> MapNodeType_E.OutputLayer_E And nd IsNot node_ Then
                names.Add(nd.otherStr(0))
            End If
            GetAllLayerNames(nd, names)
        Next
    End Sub

    ''' <summary>
    ''' Both input lists get the same sorted names, including the input layer's own.
    ''' </summary>
    Private Sub UpdateLayerName(root As ClassMindMapNode)

        Dim lstNames As New List(Of String)
        lstNames.Add(root.otherStr(0))
        GetAllLayerNames(root, lstNames)

        lstNames.Sort()
        cbVar1_.Items.Clear()
        cbVar2_.Items.Clear()
        cbVar1_.Items.AddRange(lstNames.ToArray)
        cbVar2_.Items.AddRange(lstNames.ToArray)
    End Sub

    ''' <summary>
    ''' Breadth search from the two inputs of a two-input layer. Each reached node climbs its
    ''' tree parents until an input layer. For two-input layers it follows inputNode(0) and
    ''' inputNode(1) instead. Reaching the node under test through a parent or input link means the new
    ''' wiring forms a cycle. nOld stops revisits, so shared ancestors are walked once.
    ''' </summary>
    Private Function TestIsLoop(node As ClassMindMapNode) As Boolean
        Dim nOld As New HashSet(Of ClassMindMapNode), setInput As New List(Of ClassMindMapNode)
        setInput.Add(node.inputNode(0))
        setInput.Add(node.inputNode(1))

        Dim i1 As Integer = 0
        While i1 < setInput.Count
            Dim nd As ClassMindMapNode = setInput(i1)
            If Object.ReferenceEquals(nd, node) Then Return True
            If Not nOld.Contains(nd) Then
                nOld.Add(nd)

                While nd.type <> MapNodeType_E.InputLayer_E
                    If nd.type = MapNodeType_E.DoubleLayer_E Then
                        If Not nOld.Contains(nd.inputNode(0)) Then
                            setInput.Add(nd.inputNode(0))
                        End If
                        If Not nOld.Contains(nd.inputNode(1)) Then
                            setInput.Add(nd.inputNode(1))
                        End If
                        ' A two-input layer's father is its input 0, which is already queued, so
                        ' the upward walk stops once both inputs are queued.
                        Exit While
                    Else
                        nd = nd.father
                        If Object.ReferenceEquals(nd, node) Then Return True
                        If nOld.Contains(nd) Then Exit While
                        nOld.Add(nd)
                    End If
                End While
            End If
            i1 += 1
        End While
        Return False
    End Function

    ''' <summary>
    ''' Fails with a message naming the first data source that could not be resolved. The range
    ''' warnings are advisory: inputs outside [-3.6, 3.6] or outputs outside [-1, 1], with a
    ''' 0.000001 margin, are reported in resText_, but initialization still proceeds. An output
    ''' maximum of 1.0000005 passes silently; 1.5 is reported.
    ''' </summary>
    Private Function InitOpt() As Boolean

        Dim act As New Action(Of String, Double, Double)(Sub(tip As String, a As Double, b As Double)
                                                             resText_.AppendText("注意: " + tip + "数据可能异常,因为其范围为[" + a.ToString() + ", " + b.ToString() + "]")
                                                             resText_.AppendText(vbCrLf)
                                                         End Sub)
        Dim lstTrainX As List(Of Object) = GetDataByName("TrainX"),
            lstTrainY As List(Of Object) = GetDataByName("TrainY"),
            lstTestX As List(Of Object) = GetDataByName("TestX"),
            lstTestY As List(Of Object) = GetDataByName("TestY")

        If lstTrainX.Count = 0 Then
            MessageBox.Show("[训练集/输入]参数有误")
            Return False
        ElseIf lstTrainY.Count = 0 Then
            MessageBox.Show("[训练集/输出]参数有误")
            Return False
        ElseIf lstTestX.Count = 0 Then
            MessageBox.Show("[评估集/输入]参数有误")
            Return False
        ElseIf lstTestY.Count = 0 Then
            MessageBox.Show("[评估集/输出]参数有误")
            Return False
        End If

        If lstTrainX(4) < -3.6 Or lstTrainX(5) > 3.6 Then
            act.Invoke("输入训练集", lstTrainX(4), lstTrainX(5))
        End If
        If lstTrainY(4) < -1.000001 Or lstTrainY(5) > 1.000001 Then
            act.Invoke("输出训练集", lstTrainY(4), lstTrainY(5))
        End If
        If lstTestX(4) < -3.6 Or lstTestX(5) > 3.6 Then
            act.Invoke("输入评估集", lstTestX(4), lstTestX(5))
        End If
        If lstTestY(4) < -1.000001 Or lstTestY(5) > 1.000001 Then
            act.Invoke("输出评估集", lstTestY(4), lstTestY(5))
        End If

        ' Passes the loss and regularization combo boxes themselves, along with the four data
        ' lists.
        If work_.InitOptimizer(lstTrainX, lstTrainY, lstTestX, lstTestY, comboxCFun_, comboxReg_) Then
            optIsChange_ = False
            Return True
        Else
            optIsChange_ = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds the data node by name in the Data branch and resolves its variable, searching ObjVar_
    ''' first, then Math1. The list holds the matrix flag, items 1 and 2, the data object, the
    ''' minimum, the maximum and the variable name. It stays empty when the name resolves to nothing
    ''' or the object cannot be taken as ClassData2d.
    ''' </summary>
    Private Function GetDataByName(ByRef name As String) As List(Of Object)
        Dim str As String = mind_.root.nodes(0).FindNodeByName(name).otherStr(1)

        Dim i As Integer = calObj.GetObjIndex(str)
        Dim vars As New List(Of Object)
        If i <> -1 Then
            Try
                Dim cd2 As ClassData2d = calObj.ObjVar_(i).Value
                Dim a As Double, b As Double
                cd2.GetMinMax(a, b)
                vars.Add(False)
                vars.Add(cd2.Width())
                vars.Add(cd2.Height())
                vars.Add(cd2)
                vars.Add(a)
                vars.Add(b)
                vars.Add(str)
            Catch ex As Exception

            End Try

        Else
            i = calObj.GetMathIndex(str)
            If i <> -1 Then
                Dim m As Matrix = calObj.Math1(i)
                Dim a As Double, b As Double
                m.GetMinMax(a, b)
                vars.Add(True)
                vars.Add(m.m)
                ' For a matrix, item 2 is the element count divided by m: 600 elements with m =
                ' 100 give 6.
                vars.Add(m.K1.Length \ m.m)
                vars.Add(m)
                vars.Add(a)
                vars.Add(b)
                vars.Add(str)
            End If
        End If
        Return vars
    End Function

    ''' <summary>
    ''' Adds an inner set under node_, named through CreateName with method index "0", and marks
    ''' both the network and the optimizer as changed.
    ''' </summary>
    Private Sub AddNetSet()
        Dim node As ClassMindMapNode = mind_.CreateNode,
            str As String = CreateName("Set")
        node.type = MapNodeType_E.Set_E
        node.otherStr.Add(str)
        node.otherStr.Add("0")
        node.text = node.otherStr(0) & ": " + comboxNetSet_.Items(0)

        node_.AddNode(node)
        UpdateDraw()
        netIsChange_ = True
        optIsChange_ = True
    End Sub

    ''' <summary>
    ''' Adds a complete action subtree with default optimizer settings and one input layer.
    ''' </summary>
    Private Sub AddNetSample()
        NewNodes(node_)
        UpdateDraw()
        netIsChange_ = True
        optIsChange_ = True
    End Sub

    ''' <summary>
    ''' Solving needs both the network and the optimizer initialized for the current tree. A run
    ''' already in progress is left alone, and output goes to resText_ with interTime 1000.
    ''' </summary>
    Private Sub Solve_Click()
        If netIsChange_ Or optIsChange_ Then
            MessageBox.Show("还没有进行初始化")
            Exit Sub
        End If


        If work_ IsNot Nothing AndAlso work_.setOpt IsNot Nothing Then
            If work_.setOpt.IsRun Then Exit Sub
            If work_.setOpt.IsInit Then
                work_.setOpt.dispBox = resText_
                work_.setOpt.interTime = 1000
                work_.setOpt.RunOptimize()
            End If
        End If
    End Sub

    Private Sub Stop_Click()
        If work_ IsNot Nothing AndAlso work_.setOpt IsNot Nothing Then
            work_.setOpt.RunStop()
        End If
    End Sub

    ''' <summary>
    ''' One random scale in [0.1, 2.1) is applied to the network set and to the single network,
    ''' whichever exist.
    ''' </summary>
    Private Sub Reset_Click()
        If work_ Is Nothing Then Exit Sub
        If work_.setOpt Is Nothing Then Exit Sub
        If work_.setOpt.IsRun Then
            MessageBox.Show("当前程序在优化中")
            Exit Sub
        End If

        Dim rd As New Random
        Dim r As Double = rd.NextDouble() * 2 + 0.1

        If work_.setNet IsNot Nothing Then
            work_.setNet.RandValue(r)
        End If
        If work_.net IsNot Nothing Then
            work_.net.RandValue(r)
        End If
        MessageBox.Show("当前数值已经被重置")
    End Sub


    ''' <summary>
    ''' Sets the preprocessing flag on work_; refused while optimizing.
    ''' </summary>
    Private Sub SetPreDot_Click()
        If work_ Is Nothing Then Exit Sub
        If work_.setOpt Is Nothing Then Exit Sub
        If work_.setOpt.IsRun Then
            MessageBox.Show("当前程序在优化中")
            Exit Sub
        End If

        work_.SetPreDotValue(True)

        MessageBox.Show("当前已经设置预处理标志")
    End Sub


    ''' <summary>
    ''' Maps the clicked node to its managed entry: an action to itself, the top-level container to
    ''' its first child, an inner set to itself, the root to work_ and a net to its action. Nothing
    ''' happens when no model is built.
    ''' </summary>
    Private Sub SaveVar_Click()
        If work_ Is Nothing OrElse (work_.net Is Nothing And work_.setNet Is Nothing) Then Exit Sub

        Dim obj As ClassNetMangSet = Nothing
        If node_.type = MapNodeType_E.Action_E Then
            obj = work_.FindNode(node_)
        ElseIf node_.type = MapNodeType_E.Set_E Then
            If node_.father.type = MapNodeType_E.Root_E Then
                obj = work_.FindNode(node_.nodes(0))
            Else
                obj = work_.FindNode(node_)
            End If
        ElseIf node_.type = MapNodeType_E.Root_E Then
            obj = work_
        ElseIf node_.type = MapNodeType_E.Net_E Then
            obj = work_.FindNode(node_.father)
        Else
            Exit Sub
        End If
        If obj Is Nothing Then Exit Sub

        Dim act As Action(Of String, Object) = Sub(s As String, v As Object)
                                                   s = InputBoxStr("保存名称", "另存", s, calObj.Font)
                                                   s = Trim(s).Replace(" ", "")
                                                   If calObj.NameIsApply(s.ToLower) Then
                                                       Dim i As Integer = calObj.ObjIndex(s.ToLower)
                                                       calObj.ObjVar_(i).Value = v
                                                       calObj.DispObj(i, True)
                                                       calObj.DispContant("", True)
                                                   End If
                                               End Sub

        ' Single-child chains are followed downward, so a set holding one network saves that
        ' network. A leaf saves its net.net_; any other entry saves its setNet.
        While obj.nodes.Count = 1
            obj = obj.nodes(0)
        End While

        ' The suggested name is the first ASCII identifier in the node text: "Opt2" stays as it
        ' is, "<caption>: Net1" gives "Net1", and text without one falls back to "net". The user
        ' can edit it; spaces are removed, and the value is stored only when calObj.NameIsApply
        ' accepts the lower-cased name.
        Dim str As String = node_.text
        If str.Length < 1 Then
            str = "net"
        Else
            Dim reg As New Regex("[a-z][a-z\d_]*", RegexOptions.IgnoreCase)
            If Not reg.IsMatch(str) Then
                str = "net"
            Else
                str = reg.Match(str).Value
            End If
        End If

        If obj.nodes.Count = 0 Then
            act.Invoke(str, obj.net.net_)
        Else
            act.Invoke(str, obj.setNet)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds only what changed: the network when netIsChange_ is set, and the optimizer when
    ''' optIsChange_ or calObj.updateVar is set. updateVar is cleared only after a successful
    ''' optimizer build.
    ''' </summary>
    Private Sub InitOptimizer()
        If netIsChange_ Then
            If Not InitNetAction() Then Exit Sub
        End If

        If optIsChange_ Or calObj.updateVar Then
            If InitOpt() Then
                calObj.updateVar = False
                MessageBox.Show("初始化成功")
            End If
        End If
    End Sub

End Class
