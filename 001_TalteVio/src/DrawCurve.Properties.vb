' Holds the state and public settings of a curve-plotting user control, plus the menu and helper
' routines that act on its curves. The Lines array is shared by most routines: the menu handlers
' find a curve by parsing the index stored as text in a menu item's ToolTipText, and use it to
' index Lines. FormShow opens a monitor window listing the axis and visible curves, and keeps a
' copy of the plot image that FreeObjForm puts back when that window closes. Export_Click writes
' the points of a curve that fall inside a selected X range to a text file. MatchCall rebuilds the
' curve menus whenever the set of curves changes.
Imports System.Drawing.Drawing2D
Partial Public Class DrawCurve
    Inherits System.Windows.Forms.UserControl

    Dim DrawP(0) As Point '曲线点
    ''' <summary>
    ''' The four layer bitmaps start at 1x1, so they are never Nothing before the first draw.
    ''' </summary>
    Dim Bit_Select As New Bitmap(1, 1)
    Dim Bit_Label As New Bitmap(1, 1)
    Dim Bit_Axis As New Bitmap(1, 1)
    Dim Bit_Line As New Bitmap(1, 1)
    Dim DrawYAxisValueHeight As Integer = 6 'Y坐标轴值的间隔大小
    ''' <summary>
    ''' MoveX_Click and MoveY_Click do not touch this; FreeObjForm resets it to 0 when the monitor
    ''' window closes.
    ''' </summary>
    Dim MouseType As Byte = 0
    Dim SystemTime As Long = 0
    Dim IsRun As Boolean = False
    Public IsLine As Boolean = True
    Dim TimeAddLong As Integer = 0 '按时间每次添加X轴的长度
    Dim TimeAddIndex As Integer = 1  '按时间每次添加的索引数
    Public StartOK As Boolean = False 
    Dim IsPath As Boolean = False  '是否在选区域
    Dim PathPoint(0) As Point '选区曲线轮廓
    Dim PathBackColor As New SolidBrush(Color.Black) '按住区域的颜色
    Dim PathIndex As Integer = -1   '选择的索引
    Dim IsMoveXY As Boolean = False  '是否在移动曲线
    Dim IsMoveX As Boolean = False    '是否对X水平移动
    Public SelectArea(0) As ClassSelect '选区信息
    Dim SelectIndex As Integer = 0
    Public IsSelectArea As Boolean = False
    Public Lines(0) As ClassLine '曲线存在的地方
    '////////////////////////////////////////
    Public Property PathPen As Pen = New Pen(Brushes.Black, 2) '选区边缘颜色
    Public Property IsShowLabel As Boolean = False  '是否显示标签(按住显示的文字)
    Public Property DrawType As Byte = 0 '显示模式:0:单X,单Y  1:单X,多Y  2:多X,多Y
    Public Property LabelTextColor As New SolidBrush(Color.Black) '标签文字颜色
    Public Property LabelLineLong As Integer = 32 '标签线的长度
    Public Property LabelFont As Font = New Font(Font.FontFamily, 11) '标签文字字体
    Public Property LabelBackColor As Color = Color.Transparent '标签文字背景颜色
    Public Property Axis_X_Format As Byte = 0 'X轴坐标值显示样式:0普通格式 ，1科学计数格式,2时间格式 (HH:MM) ,3时间格式 (DD-HH:MM)
    Public Property IsAutoMoveInTime As Boolean = True '按时间是否自动移动
    Public Property TimeAddInteral As Integer = 1000  '按时间自动移动时间间隔（ms）
    Public Property DispN As Integer = 3 '显示有效数字
    Public Property X_Is_Incremental As Boolean = True 'X递增
    Public Property ZoomTime As Integer = 64 '平滑时间64
    Public Property ReSizeTime As Integer = 64 '窗口调整大小刷新时间
    Public Property Title As String = "这是图形标题"  '标题数据
    Public Property TitleFont As Font = New Font(Font.FontFamily, 12) '标题字体
    Public Property IsShowLeftYAxis As Boolean = True  '是否显示左Y轴
    Public Property IsShowRightYAxis As Boolean = False '是否显示右Y轴
    Public Property IsShowTitle As Boolean = True   '是否显示标题
    Public Property IsDoubleYAxis As Boolean = False   '是否有二维Y轴
    Public Property IsShowXAxis As Boolean = True   '是否显示X轴
    Public Property AxisValueFont As Font = New Font(Font.FontFamily, 10.5)  '坐标值字体
    Public Property AxisTextFont As Font = New Font(Font.FontFamily, 12)  'X轴本身的名称字体
    Public Property DrawBackColor As Color = Color.White  '坐标轴绘制背景颜色
    Public Property AxisBackColor As Color = Color.White '下面轴的背景颜色
    Public Property AxisLine As Pen = New Pen(Color.Black, 1)  '坐标轴样式
    Public Property Axis_X_Text As String = "x" '底座的X轴数据名称
    Public Property Axis_Y_Left_Text As String = "y"   '底座的左边Y轴数据名称
    Public Property Axis_Y_Right_Text As String = "y2" '底座的右边Y轴数据名称
    Public Property AxisTextColor As New SolidBrush(Color.Black)  '标题颜色
    Public Property IsShowGrid As Boolean = True  '是否显示网格
    Public Property GridPen As Pen = New Pen(New SolidBrush(Color.FromArgb(205, 205, 205)), 1) '网格线笔
    Public Property IsFillLine As Boolean = True  '左Y轴的曲线是否需要填充区域
    Public Property Axis_Long_Line As Integer = 14   '长刻度线 Y轴凹进得厉害一些
    Public Property Axis_Short_Line As Integer = 8  '短刻度线 
    Public Property MaxN As Integer = 2000  '最大的点数
    Public Property X_IsSame As Boolean = True '是否有相同的x
    '////////////////////////////////////////
    Public Property Axis_X_Start As Double = Double.NegativeInfinity '编辑状态,顶点处的X
    Public Property Axis_Y_Left_Start As Double = Double.NegativeInfinity '编辑状态,顶点处的左Y
    Public Property Axis_Y_Right_Start As Double = Double.NegativeInfinity '编辑状态,顶点处的右Y
    Public Property Axis_X_Step As Double = Double.NegativeInfinity '编辑状态,X轴每大格子的大小
    Public Property Axis_Y_Left_Step As Double = Double.NegativeInfinity '编辑状态,左Y轴每大格子的大小
    Public Property Axis_Y_Right_Step As Double = Double.NegativeInfinity '编辑状态,右Y轴每大格子的大小

    Dim valueIsShow As Boolean = False
    Dim valueLinePen As New Pen(Color.DarkOrange, 1)

    Dim formIcon As Icon = Nothing

    ''' <summary>
    ''' The designer-generated InitializeComponent must run first, because the menus and P_Main used
    ''' by the other routines are created there.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Function getImage() As Bitmap
        Return P_Main.Image
    End Function
    Public Sub InitImage()
        ' Replaces the plot image with a blank 2x2 bitmap, which clears whatever was drawn before.
        P_Main.Image = New Bitmap(2, 2)
    End Sub


    Private Sub FormShow()
        ' The monitor window is created only once. It is reused until it closes, when FormClosed
        ' sets formObj back to Nothing.
        If formObj Is Nothing Then
            If formIcon Is Nothing Then
                Dim b As New Bitmap(16, 16)
                ' The icon is made once from a blank 16x16 bitmap and kept for every later window.
                formIcon = Icon.FromHandle(b.GetHicon)
                b.Dispose()
            End If
            formObj = New Form() With {.FormBorderStyle = FormBorderStyle.Sizable, .Width = 400, .Height = 300, .Icon = formIcon}
            formObj.Font = ContextMenuStripM.Font
            formObj.Text = "监视"
            AddHandler formObj.FormClosed, AddressOf FormClosed
        End If
        Dim L As ListView
        ' An existing window holds only the ListView, so one control means it can be reused, along
        ' with its columns and DoubleClick handler.
        If formObj.Controls.Count = 1 Then
            L = CType(formObj.Controls(0), ListView)
        Else
            L = New ListView
            L.Font = ContextMenuStripM.Font
            L.Columns.Add("名称", 64)
            L.Columns.Add("数值", 120)
            L.Columns.Add("", 0)
            L.Dock = DockStyle.Fill
            L.GridLines = True
            L.View = View.Details
            L.FullRowSelect = True
            AddHandler L.DoubleClick, AddressOf DClick
            formObj.Controls.Add(L)
        End If
        L.Items.Clear()
        ' The first row is the X axis, and its hidden third column is left empty. Each curve row
        ' stores its Lines index in that column as text, so row positions need not match curve
        ' indexes.
        Dim item As ListViewItem = L.Items.Add(Axis_X_Text)
        item.SubItems.Add("")
        item.SubItems.Add("")

        For i = 0 To Lines.Length - 1
            ' A curve whose line and data points are both hidden gets no row.
            If Lines(i).IsShowLine Or Lines(i).IsShowDataPoint Then
                item = L.Items.Add(Lines(i).Name)
                item.SubItems.Add("")
                item.SubItems.Add(i.ToString)
            End If
        Next
        If Not bitCopy Is Nothing Then
            Call bitCopy.Dispose()
        End If
        ' Any earlier snapshot is disposed first. The current plot is copied so FreeObjForm can
        ' restore it after the monitor window closes.
        bitCopy = New Bitmap(P_Main.Image)
        formObj.Show()
    End Sub

    Private Sub FreeObjForm()
        MouseType = 0
        Me.Cursor = Cursors.Default
        If Not bitCopy Is Nothing Then
            ' A new bitmap is built from the snapshot rather than assigning it directly, so
            ' bitCopy stays a separate image.
            P_Main.Image = New Bitmap(bitCopy)
        End If
    End Sub

    Private Sub FormClosed(sender As Object, e As FormClosedEventArgs)
        FreeObjForm()
        formObj = Nothing
    End Sub

    ''' <summary>
    ''' The value is read from the second column. An empty value means nothing has been shown yet,
    ''' so there is nothing to copy.
    ''' </summary>
    Private Sub DClick(t As ListView, e As EventArgs)
        If t.Items.Count = 0 Then Exit Sub
        If t.SelectedItems.Count = 0 Then Exit Sub
        Dim s As String = t.SelectedItems(0).SubItems(1).Text
        If s = "" Then Exit Sub
        Dim IsOk As Boolean = True
        ' Clipboard access can throw, for example when another process holds the clipboard. The
        ' failure only drops the "stored to clipboard" note; the value is still shown.
        Try
            Clipboard.Clear()
            Clipboard.SetText(s)
        Catch ex As Exception
            IsOk = False
        End Try
        s = "数值 = " & s
        If IsOk Then
            s = s & "(已经存储到剪贴板)"
        End If
        MessageBox.Show(s)
    End Sub


    ''' <summary>
    ''' Opens a new Explorer window with the file selected. It returns True once the process has
    ''' started, without waiting for it, and False if starting it throws.
    ''' </summary>
    Public Function GotoFileAndSelectFile(FilePath As String) As Boolean
        Try
            Dim myProcess As New Process()
            myProcess.StartInfo.FileName = "explorer.exe"
            ' The path is wrapped in quotes so that spaces in it do not split the argument.
            myProcess.StartInfo.Arguments = "/n,/select,""" & FilePath & """"
            myProcess.Start()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Private Sub AllCall()
        ' Picks the drawing routine from DrawType. When all curves share one X series (X_IsSame),
        ' type 0 uses DrawLine_Same. Any value other than 0, 1 or 2 draws nothing.
        Select Case DrawType
            Case 0
                If X_IsSame Then
                    DrawLine_Same()
                Else
                    DrawLine()
                End If
            Case 1
                DrawMulLines(False)
            Case 2
                DrawMulLines(True)
            Case Else
        End Select
    End Sub

    '数据是否整体递减
 Public  Function Data_Is_Decrease(ByRef x As Double()) As Boolean
        Dim i As Integer
        ' Equal neighbours are allowed, so {3,3,1} gives True and {1,2} gives False. An array with
        ' zero or one element never enters the loop and gives True.
        For i = 1 To x.Length - 1
            If (x(i) > x(i - 1)) Then
                Return False
            End If
        Next
        Return True
    End Function
    '数据是否整体递增
Public    Function Data_Is_Incremental(ByRef x As Double()) As Boolean
        Dim i As Integer
        ' The mirror of Data_Is_Decrease: {1,1,4} gives True, {2,1} gives False, and an array with
        ' zero or one element gives True.
        For i = 1 To x.Length - 1
            If (x(i) < x(i - 1)) Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub MoveX_Click(t As ToolStripMenuItem, e As EventArgs) Handles ToolStripMenuItem15.Click
        Dim f As ToolStripMenuItem = t.OwnerItem
        GridCall2(t, f)
        ' All entries of the submenu are enabled again, then the first one is disabled.
        For Each item As ToolStripMenuItem In ToolStripMenuItem12.DropDownItems
            item.Enabled = True
        Next
    

        ToolStripMenuItem12.DropDownItems(0).Enabled = False

        ' An item with an empty ToolTipText carries no curve index, so choosing it switches moving
        ' off.
        If t.ToolTipText = "" Then
            IsMoveXY = False
            Exit Sub
        End If
        IsMoveXY = True
        IsMoveX = True
        ' ToolTipText holds the curve index as text, and it is converted to an Integer to index
        ' Lines.
        MoveXY_Line = Lines(t.ToolTipText)
    End Sub

    Private Sub MoveY_Click(t As ToolStripMenuItem, e As EventArgs) Handles ToolStripMenuItem16.Click
        Dim f As ToolStripMenuItem = t.OwnerItem

        GridCall2(t, f)
        For Each item As ToolStripMenuItem In ToolStripMenuItem13.DropDownItems
            item.Enabled = True
        Next

        ToolStripMenuItem13.DropDownItems(0).Enabled = False
        If t.ToolTipText = "" Then
            IsMoveXY = False
            Exit Sub
        End If
        IsMoveXY = True
        ' Same as MoveX_Click, but it clears IsMoveX, so the chosen curve moves along Y.
        IsMoveX = False
        MoveXY_Line = Lines(t.ToolTipText)
    End Sub

    Public Sub MatchCall()
        Dim f, f1, f2 As ToolStripMenuItem
        Dim v(0) As Integer
        Dim i As Integer
        ' Fewer than two curve menu items gives nothing to match against, and the menus are left
        ' as they are.
        If 曲线ToolStripMenuItem.DropDownItems.Count < 2 Then Exit Sub
        ' Both move submenus are cut back to their first item before they are refilled, so
        ' repeated calls do not stack entries.
        Do While ToolStripMenuItem13.DropDownItems.Count > 1
            ToolStripMenuItem13.DropDownItems.RemoveAt(ToolStripMenuItem13.DropDownItems.Count - 1)
        Loop
        Do While ToolStripMenuItem12.DropDownItems.Count > 1
            ToolStripMenuItem12.DropDownItems.RemoveAt(ToolStripMenuItem12.DropDownItems.Count - 1)
        Loop
        ' A first curve with a single Y value is treated as having no data, and the move menus are
        ' hidden.
        If Lines(0).y.Length <> 1 Then
            For i = 0 To Lines.Length - 1
                f = ToolStripMenuItem13.DropDownItems.Add(Lines(i).Name)
                f.ToolTipText = i.ToString
                AddHandler f.Click, AddressOf MoveX_Click
                f = ToolStripMenuItem12.DropDownItems.Add(Lines(i).Name)
                f.ToolTipText = i.ToString
                AddHandler f.Click, AddressOf MoveY_Click
            Next
        Else
            ToolStripMenuItem13.Visible = False
            ToolStripMenuItem12.Visible = False
        End If

        Dim n As Integer = 曲线ToolStripMenuItem.DropDownItems.Count - 1
        ReDim v(n)

        ' v maps each menu position to the curve index stored in that item's ToolTipText. With
        ' three menu items tagged "0", "2" and "5", v becomes {0,2,5}.
        For i = 0 To n
            f = 曲线ToolStripMenuItem.DropDownItems(i)
            v(i) = CInt(f.ToolTipText)
        Next

        For i = 0 To n
            f1 = 曲线ToolStripMenuItem.DropDownItems(i)
            ' Menu items are reached by fixed positions (item 8 选区, then its item 11 匹配).
            ' Reordering the curve menu breaks this path.
            f1 = f1.DropDownItems(8)
            f1 = f1.DropDownItems(11)
            ' Each curve's match submenu gets an entry for every other curve. With three curves,
            ' each submenu gains two entries, and each entry is tagged with the target curve's
            ' index.
            For p = 0 To n
                If p <> i Then
                    f2 = f1.DropDownItems.Add(Lines(v(p)).Name)
                    f2.ToolTipText = v(p).ToString
                    AddHandler f2.Click, AddressOf MatchCall_Call
                End If
            Next
        Next
    End Sub

    Private Sub Export_Click(t As ToolStripMenuItem, e As EventArgs)
        ' The curve index comes from the grandparent menu item's ToolTipText. The selection index
        ' comes from the ToolTipText of the first item in the parent's submenu.
        Dim line As ClassLine = Lines(t.OwnerItem.OwnerItem.ToolTipText)
        Dim index As Integer = CInt(CType(CType(t.OwnerItem, ToolStripMenuItem).DropDownItems(0), ToolStripMenuItem).ToolTipText)


        If SelectArea.Length <= index Then
            MessageBox.Show("当前选区索引无效,请重新设置后再进行此操作")
            Exit Sub
        End If

        Dim bx1, bx2 As Double
        ' bx1 becomes the larger bound and bx2 the smaller. For A=2 and B=5, bx1=5 and bx2=2, so
        ' the range test below does not depend on which way the selection was dragged.
        If SelectArea(index).A > SelectArea(index).B Then
            bx1 = SelectArea(index).A
            bx2 = SelectArea(index).B
        Else
            bx1 = SelectArea(index).B
            bx2 = SelectArea(index).A
        End If
        Dim ByXline As ClassLine
        ' A curve with fewer X values than Y values uses the X series of Lines(0), which the
        ' curves share.
        If line.x.Length < line.y.Length Then
            ByXline = Lines(0)
        Else
            ByXline = line
        End If

        Dim i, p, n As Integer
        ' When X advances by time, only the first TimeAddIndex points are counted as filled.
        ' Otherwise every X value is scanned.
        If TimeAddLong <> 0 Then 'X轴按时间步长移动
            n = TimeAddIndex - 1
        Else
            n = ByXline.x.Length - 1
        End If

        Dim IsFind As Boolean = False
        ' Finds the first point inside the range. The output starts from that point, and if none
        ' is found no dialog opens and nothing is written.
        For index = 0 To n
            If ByXline.x(index) >= bx2 And ByXline.x(index) <= bx1 Then
                IsFind = True
                Exit For
            End If
        Next
        If IsFind = False Then
            Exit Sub
        End If
        Dim save As New SaveFileDialog
        save.Filter = "*.txt|*.txt"
        ' The default name is built from the current year, month, day, hour and minute, for
        ' example 2_3_4_5_6 style parts joined by underscores.
        save.FileName = Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Now.Hour.ToString & "_" & Now.Minute.ToString
        If save.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' FileMode.CreateNew throws if the file exists, so an existing file the user chose to
            ' overwrite is deleted first.
            If My.Computer.FileSystem.FileExists(save.FileName) Then
                My.Computer.FileSystem.DeleteFile(save.FileName)
            End If

            Using fs As New System.IO.FileStream(save.FileName, IO.FileMode.CreateNew)
            Dim m As Byte = 0
            Dim bArr(0) As Byte
            ' The output is two bracketed, comma-separated lists, assigned to x and y, with each
            ' list ended by a semicolon.
            Dim s As String = "x = [" & ByXline.x(index).ToString
            For i = index + 1 To n
                If ByXline.x(i) >= bx2 And ByXline.x(i) <= bx1 Then
                    s = s & "," & ByXline.x(i).ToString
                    m += 1
                    ' After about 129 appended values, the text so far is written out as UTF-8 and
                    ' the string starts again. This keeps the string from growing with the whole
                    ' range.
                    If m > 128 Then
                        m = 0
                        bArr = System.Text.Encoding.UTF8.GetBytes(s)
                        fs.Write(bArr, 0, bArr.Length)
                        s = ""
                    End If
                End If
            Next
            s = s & "];" & vbCrLf
            ' Y values are taken at the same indices whose X passed the range test, so both lists
            ' have the same length.
            s = s & "y = [" & line.y(index).ToString
            For i = index + 1 To n
                If ByXline.x(i) >= bx2 And ByXline.x(i) <= bx1 Then
                    s = s & "," & line.y(i).ToString
                    m += 1
                    If m > 128 Then
                        m = 0
                        bArr = System.Text.Encoding.UTF8.GetBytes(s)
                        fs.Write(bArr, 0, bArr.Length)
                        s = ""
                    End If
                End If
            Next
            s = s & " ]; "
            bArr = System.Text.Encoding.UTF8.GetBytes(s)
            fs.Write(bArr, 0, bArr.Length)
            fs.Close()
            End Using
            ' After saving, Explorer opens with the new file selected; if it fails to start, the
            ' result is ignored.
            GotoFileAndSelectFile(save.FileName)
        End If
    End Sub

End Class
