' Menu handlers for the curve control's colour schemes and its path overlay. Every colour change
' ends in the same order: set the fields, then DrawAxis, AllCall, DrawSelect only while
' IsSelectArea, and finally UpData. The path handlers share IsPath, the PathPoint array and
' PathIndex, where a PathIndex of -1 marks an empty path even though PathPoint still holds one
' element.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class DrawCurve
    Inherits System.Windows.Forms.UserControl
#Region "属性"
#End Region

#Region "网格线颜色"
    ''' <summary>
    ''' Type picks one of four preset schemes, 0 to 3. Any other value keeps the current colours but
    ''' still redraws.
    ''' </summary>
    Private Sub SetStyleDraw(Type As Byte)
        Select Case Type
            '夜空
            Case Is = 0
                DrawBackColor = Color.FromArgb(80, 80, 80)
                AxisBackColor = Color.FromArgb(50, 50, 50)
                AxisLine.Color = Color.White
                AxisTextColor.Color = Color.White
                GridPen.Color = Color.FromArgb(205, 205, 205)
            Case Is = 1
                DrawBackColor = Color.FromArgb(255, 255, 255)
                AxisBackColor = Color.FromArgb(225, 225, 225)
                AxisLine.Color = Color.Black
                AxisTextColor.Color = Color.Black
                GridPen.Color = Color.FromArgb(205, 205, 205)
            Case Is = 2
                DrawBackColor = Color.White
                AxisBackColor = Color.White
                AxisLine.Color = Color.Black
                AxisTextColor.Color = Color.Black
                GridPen.Color = Color.FromArgb(205, 205, 205)
            Case Is = 3
                DrawBackColor = Color.Black
                AxisBackColor = Color.Black
                AxisLine.Color = Color.White
                AxisTextColor.Color = Color.White
                GridPen.Color = Color.FromArgb(205, 205, 205)
        End Select
        DrawAxis() : AllCall()
        If IsSelectArea Then DrawSelect()
        UpData()
    End Sub
    '光亮
    Private Sub 光亮ToolStripMenuItem_Click(t As ToolStripMenuItem, e As EventArgs) Handles 光亮ToolStripMenuItem.Click
        ' The clicked item and its parent menu go to GridCall2 before the scheme is applied.
        GridCall2(t, CType(t.OwnerItem, ToolStripMenuItem)) : SetStyleDraw(1)
    End Sub
    '全白
    Private Sub 全白ToolStripMenuItem_Click(t As ToolStripMenuItem, e As EventArgs) Handles 全白ToolStripMenuItem.Click
        GridCall2(t, CType(t.OwnerItem, ToolStripMenuItem)) : SetStyleDraw(2)
    End Sub
    '全黑
    Private Sub 全黑ToolStripMenuItem_Click(t As Object, e As EventArgs) Handles 全黑ToolStripMenuItem.Click
        GridCall2(t, t.OwnerItem) : SetStyleDraw(3)
    End Sub
    '全置一致
    Private Sub 全置一致ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全置一致ToolStripMenuItem.Click
        Dim MyColor As New ColorDialog With {.Color = DrawBackColor}
        If MyColor.ShowDialog() = DialogResult.OK Then
            AxisBackColor = MyColor.Color
            ' The colour is rebuilt from R, G and B alone, so the plot background is always
            ' opaque, while the axis background takes the dialog colour as it is.
            DrawBackColor = Color.FromArgb(MyColor.Color.R, MyColor.Color.G, MyColor.Color.B)
            DrawAxis() : AllCall()
            If IsSelectArea Then DrawSelect()
            UpData()
        End If
    End Sub

#End Region

    Private Sub 开启ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 开启ToolStripMenuItem1.Click
        IsPath = Not IsPath
        ' The caption names the action the next click will take: "关闭" while the path is shown,
        ' "开启" while it is hidden.
        If IsPath Then 开启ToolStripMenuItem1.Text = "关闭" Else 开启ToolStripMenuItem1.Text = "开启"
        UpData()
    End Sub
    Private Sub 清空ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem1.Click
        ' One element is left in the array, so PathIndex = -1 is what marks the path as empty.
        ReDim PathPoint(0)
        PathIndex = -1
        ' A redraw is only needed when the path is visible.
        If IsPath Then UpData()
    End Sub
    Private Sub 颜色ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem5.Click
        Dim MyColor As New ColorDialog With {.Color = PathPen.Color}
        If MyColor.ShowDialog() = DialogResult.OK Then
            ' The path pen and the path fill always share one colour.
            PathPen.Color = MyColor.Color : PathBackColor.Color = MyColor.Color
            If IsPath Then UpData()
        End If

    End Sub
    ''' <summary>
    ''' Removes the point at PathIndex by shifting later points down one slot and shrinking the
    ''' array. Example: with Length 4 and PathIndex 1, points 2 and 3 move to slots 1 and 2,
    ''' PathIndex runs to 3, then drops to 2, and the array shrinks to 3 elements.
    ''' </summary>
    Private Sub 撤销ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 撤销ToolStripMenuItem.Click
        If IsPath And PathIndex <> -1 Then
            ' With only one element there is nothing to shift, so the path is just marked empty.
            If PathPoint.Length = 1 Then
                PathIndex = -1
            Else
                Do While PathIndex < PathPoint.Length - 1
                    PathPoint(PathIndex).X = PathPoint(PathIndex + 1).X
                    PathPoint(PathIndex).Y = PathPoint(PathIndex + 1).Y
                    PathIndex += 1
                Loop
                PathIndex -= 1
                ReDim Preserve PathPoint(PathIndex)
            End If
            UpData()
        End If
    End Sub
    Private Sub 线宽ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 线宽ToolStripMenuItem1.Click
        Dim Value As Integer
        If Integer.TryParse(FunCall("线宽[1,40]", "线宽", PathPen.Width.ToString), Value) Then
            ' Both statements after Then depend on the condition, so the pen changes and the path
            ' redraws only for a new width between 1 and 40.
            If Value > 0 And Value < 41 And Value <> PathPen.Width Then PathPen.Width = Value : If IsPath Then UpData()
        End If
    End Sub
#Region " 组件设计器生成的代码 "

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose runs even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region


End Class
