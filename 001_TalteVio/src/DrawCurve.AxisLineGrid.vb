' Menu handlers for axis line width, axis line colour and grid visibility. Each one reads or
' prompts for a value, stores it in a shared field, then calls the redraw methods for the affected
' layers and UpData last.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class DrawCurve
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        ' The reply is kept only if it parses as an integer from 1 to 40 and differs from the
        ' current width. Any other reply leaves the width unchanged and nothing is redrawn.
        Dim n As String = FunCall.Invoke("坐标轴线宽[1,40]", "线宽", AxisLine.Width.ToString())
        Dim nn As Integer
        If Integer.TryParse(n, nn) Then
            If nn >= 1 And nn <= 40 Then
                If Not nn = AxisLine.Width Then
                    AxisLine.Width = nn
                    DrawAxis()
                    UpData()
                End If
            End If
        End If
    End Sub

    Private Sub 颜色ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem3.Click
        Dim Dig As New ColorDialog
        Dig.Color = AxisLine.Color
        If Dig.ShowDialog() = DialogResult.OK Then
            AxisLine.Color = Dig.Color
            DrawAxis()
            UpData()
        End If
    End Sub

    Private Sub 隐藏ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 隐藏ToolStripMenuItem.Click
        ' Flips the flag and relabels the item to offer the opposite action. DrawSelect runs after
        ' AllCall, and only when a selection exists.
        IsShowGrid = Not IsShowGrid
        If IsShowGrid Then
            隐藏ToolStripMenuItem.Text = "隐藏"
        Else
            隐藏ToolStripMenuItem.Text = "显示"
        End If
        AllCall()
        If IsSelectArea Then DrawSelect()
        UpData()
    End Sub
End Class
