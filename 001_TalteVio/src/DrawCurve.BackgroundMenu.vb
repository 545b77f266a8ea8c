' Background colour handlers. One resets both the axis and the plot-area backgrounds to
' transparent; the others pick one of them with a colour dialog. Only the touched layers are
' redrawn: DrawAxis for the axis, and AllCall plus DrawSelect (when selecting) for the plot area,
' before UpData.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class DrawCurve
    Private Sub 全置透明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全置透明ToolStripMenuItem.Click
        AxisBackColor = Color.Transparent
        DrawBackColor = Color.Transparent

        DrawAxis()
        AllCall()
        If IsSelectArea Then DrawSelect()
        UpData()
    End Sub

    Private Sub 坐标轴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 坐标轴ToolStripMenuItem.Click
        Dim Dig As New ColorDialog
        Dig.Color = AxisBackColor
        If Dig.ShowDialog() = DialogResult.OK Then
            AxisBackColor = Dig.Color
            DrawAxis()
            UpData()
        End If
    End Sub

    Private Sub 绘图区ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 绘图区ToolStripMenuItem.Click
        Dim Dig As New ColorDialog
        Dig.Color = DrawBackColor
        If Dig.ShowDialog() = DialogResult.OK Then
            DrawBackColor = Dig.Color
            AllCall()
            If IsSelectArea Then DrawSelect()
            UpData()
        End If
    End Sub
End Class
