''' <summary>
''' Shows a full-screen screenshot with a crosshair. A click then lists the window under that point
''' and its child windows as a tree.
''' </summary>
Public Class FormCapture
    Private isRun_ As Boolean = False
    Dim srcBit_ As Bitmap = Nothing
    Dim left_ As Integer
    Dim top_ As Integer
    Dim width_ As Integer
    Dim height_ As Integer
    Dim x_ As Integer
    Dim y_ As Integer
    ''' <summary>
    ''' The next tick count at which the crosshair may be redrawn.
    ''' </summary>
    Dim time_ As Long = 0
    Dim nodes_ As New List(Of TreeNode)
    Dim vecHandle_ As New List(Of IntPtr)
    Dim fatherNode_ As TreeNode
    Dim fatherHandle_ As IntPtr
    Dim gPen_ As New Pen(Brushes.Red, 2)
    Private Declare Function GetAncestor Lib "user32" (ByVal hWnd As IntPtr, ByVal gaFlags As UInteger) As IntPtr
    Private Sub PictureBox__Click(sender As Object, e As EventArgs) Handles PictureBox_.Click
        ' The form is hidden before Run, so that WindowFromPoint, which skips hidden windows,
        ' finds the window underneath.
        MyClass.Hide()
        ' Under Mono the hiding reaches the X server only when messages are next handled, and a
        ' window manager takes the form's frame away a moment later.
        Application.DoEvents()
        System.Threading.Thread.Sleep(258)
        MyClass.FormBorderStyle = FormBorderStyle.Sizable
        PictureBox_.Hide()
        MyClass.Left = left_
        MyClass.Top = top_
        MyClass.Width = width_
        MyClass.Height = height_
        Run()
        ' Shown first: under Mono a layout while the form is being shown again would shrink
        ' the anchored tree to nothing if it were already visible.
        MyClass.Show()
        Button_cap.Visible = True
        TreeView_.Visible = True
    End Sub

    Private Sub PictureBox__MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_.MouseMove
        ' These are updated before the throttle check, so a click uses the latest position even
        ' when a redraw was skipped. Both the crosshair and Run use the point 20 pixels up and
        ' left of the cursor. A move that Mono hands on while the form is hidden for Run is not
        ' the user's: it comes in the coordinates of the window under the pointer.
        If Not Visible Then Return
        x_ = e.X - 20
        y_ = e.Y - 20
        ' Redraws at most once every 64 ms, and isRun_ blocks re-entry.
        If isRun_ Or srcBit_ Is Nothing Or Environment.TickCount < time_ Then Return
        isRun_ = True
        ' Drawing goes on a copy, so srcBit_ stays clean for the next move.
        Dim b As New Bitmap(srcBit_)
        Dim g As Graphics = Graphics.FromImage(b)
        g.DrawLine(gPen_, x_, 0, x_, srcBit_.Height)
        g.DrawLine(gPen_, 0, y_, srcBit_.Width, y_)
        If PictureBox_.Image IsNot Nothing Then PictureBox_.Image.Dispose()
        g.Save()
        g.Dispose()
        PictureBox_.Image = b
        time_ = Environment.TickCount + 64

        isRun_ = False
    End Sub
    Private Sub Button_cap_Click(sender As Object, e As EventArgs) Handles Button_cap.Click
        ' Saves the bounds that the PictureBox click restores.
        left_ = MyClass.Left
        top_ = MyClass.Top
        width_ = MyClass.Width
        height_ = MyClass.Height
        ' Minimise, pump messages and pause briefly, so the form is off screen before the capture.
        MyClass.Hide()
        MyClass.WindowState = FormWindowState.Minimized
        MyClass.FormBorderStyle = FormBorderStyle.None
        Button_cap.Visible = False
        TreeView_.Visible = False
        Application.DoEvents()
        System.Threading.Thread.Sleep(258)
        Me.Refresh()
        Dim m As New ClassMatrix
        If srcBit_ IsNot Nothing Then srcBit_.Dispose()
        ' Only the primary screen is captured.
        srcBit_ = m.ImageCaptureScreen(0, 0, Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
        PictureBox_.Width = srcBit_.Width
        PictureBox_.Height = srcBit_.Height
        ' With the form and the PictureBox at 0,0 and sized to the screen, picture coordinates
        ' equal screen coordinates.
        MyClass.Top = 0
        MyClass.Left = 0
        MyClass.Width = srcBit_.Width
        MyClass.Height = srcBit_.Height
        If PictureBox_.Image IsNot Nothing Then PictureBox_.Image.Dispose()
        PictureBox_.Image = New Bitmap(srcBit_)
        MyClass.Show()
        MyClass.WindowState = FormWindowState.Normal
        MyClass.Top = 0
        MyClass.Left = 0
        Me.Refresh()
        MyClass.TopMost = True
        PictureBox_.Visible = True

    End Sub

    Private Sub FormCapture_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PictureBox_.Left = 0
        PictureBox_.Top = 0
        PictureBox_.Visible = False
        time_ = Environment.TickCount
    End Sub
    ''' <summary>
    ''' nodes_ and vecHandle_ are parallel queues, so entry k of each refers to the same window.
    ''' fatherNode_ has to be set before enumerating, because EnumProc attaches children to it.
    ''' </summary>
    Private Sub Run()
        TreeView_.Nodes.Clear()
        Dim ptr As IntPtr = ModuleFun.WindowFromPoint(x_, y_)
        Dim root As New TreeNode
        root.Text = GetWindowInfo(ptr)
        nodes_.Clear()
        vecHandle_.Clear()
        nodes_.Add(root)
        vecHandle_.Add(ptr)
        Do While nodes_.Count <> 0
            fatherNode_ = nodes_(0)
            ptr = vecHandle_(0)
            nodes_.RemoveAt(0)
            vecHandle_.RemoveAt(0)
            fatherHandle_ = ptr
            EnumChildWindowsRecursive(ptr)
        Loop
        TreeView_.Nodes.Add(root)
    End Sub
    Public Function GetWindowInfo(ByVal hWnd As IntPtr) As String
        ' 创建一个足够大的StringBuilder对象来接收窗口标题
        Dim windowTitle As New System.Text.StringBuilder(256)
        Dim windowClass As New System.Text.StringBuilder(256)
        ' 获取窗口标题
        ModuleFun.GetWindowTextA(hWnd, windowTitle, windowTitle.Capacity)
        ModuleFun.GetClassName(hWnd, windowClass, windowClass.Capacity) ' 使用API获取类名

        ' 返回窗口信息
        Dim b As New System.Text.StringBuilder()
        b.Append("句柄:")
        b.Append(hWnd.ToString())
        b.Append(", 可见:")
        If ModuleFun.IsWindowVisible(hWnd) <> 0 Then
            b.Append("True")
        Else
            b.Append("False")
        End If
        b.Append(", 类:")
        b.Append(windowClass.ToString())
        b.Append(", 文本:")
        b.Append(windowTitle.ToString())
        Return b.ToString()
    End Function
    ''' <summary>
    ''' Returning True keeps the enumeration going. lParam carries the depth, and each window found
    ''' is queued in both lists.
    ''' </summary>
    Private Function EnumProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean
        ' 递归枚举子窗口的逻辑
        Dim depth As Integer = lParam.ToInt32()
        ' EnumChildWindows also reports deeper descendants; only direct children are queued here.
        If GetAncestor(hWnd, 1) <> fatherHandle_ Then Return True
        vecHandle_.Add(hWnd)
        nodes_.Add(fatherNode_.Nodes.Add(GetWindowInfo(hWnd)))
        Return True
    End Function

    Public Sub EnumChildWindowsRecursive(ByVal hWndParent As IntPtr, Optional ByVal depth As Integer = 0)
        ' 使用EnumChildWindows枚举子窗口
        ModuleFun.EnumChildWindows(hWndParent, AddressOf EnumProc, New IntPtr(depth))
    End Sub

End Class
