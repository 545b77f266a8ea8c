' Handlers for title and axis text styling and the title text. Each updates a shared font, brush
' colour or string, runs GetBitSize when the fonts or title change, then calls DrawAxis and
' UpData.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class DrawCurve
    ''' <summary>
    ''' Both colour menu items share this handler and the single AxisTextColor brush.
    ''' </summary>
    Private Sub 颜色ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem1.Click, 颜色ToolStripMenuItem2.Click
        Dim Dig As New ColorDialog
        Dig.Color = AxisTextColor.Color
        If Dig.ShowDialog() = DialogResult.OK Then
            AxisTextColor.Color = Dig.Color
            DrawAxis()
            UpData()
        End If
    End Sub

    Private Sub 字体ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 字体ToolStripMenuItem1.Click
        Dim Dig As New FontDialog
        Dig.Font = TitleFont
        If Dig.ShowDialog() = DialogResult.OK Then
            TitleFont = Dig.Font
            ' GetBitSize always runs with the new font, but the axis is redrawn only when a title
            ' exists.
            GetBitSize()
            If Not Title = "" Then DrawAxis() : UpData()
        End If
    End Sub

    Private Sub 字体ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 字体ToolStripMenuItem2.Click
        Dim Dig As New FontDialog
        Dig.Font = AxisTextFont
        If Dig.ShowDialog() = DialogResult.OK Then
            AxisTextFont = Dig.Font
            GetBitSize()
            DrawAxis()
            UpData()
        End If
    End Sub

    Private Sub 字体ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 字体ToolStripMenuItem3.Click
        Dim Dig As New FontDialog
        Dig.Font = AxisValueFont
        If Dig.ShowDialog() = DialogResult.OK Then
            AxisValueFont = Dig.Font
            GetBitSize()
            DrawAxis()
            UpData()
        End If
    End Sub

    Private Sub 文本ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 文本ToolStripMenuItem.Click
        Dim c As String = FunCall.Invoke("标题内容", "标题", Title)
        ' The reply is trimmed, so input of only spaces leaves an empty title. GetBitSize reruns
        ' for the new title before drawing.
        Title = Trim(c)
        GetBitSize()
        DrawAxis()
        UpData()
    End Sub

End Class
