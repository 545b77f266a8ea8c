' Toggles label visibility and relabels the item; DrawLabel runs only when turning labels on, and
' UpData runs either way.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class DrawCurve
    Private Sub 显示ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 显示ToolStripMenuItem.Click
        IsShowLabel = Not IsShowLabel
        If IsShowLabel Then
            显示ToolStripMenuItem.Text = "隐藏"
            DrawLabel()
        Else
            显示ToolStripMenuItem.Text = "显示"
        End If
        UpData()
    End Sub
End Class
