' Label styling handlers for text colour, font and leader-line length. Each stores the new value
' and calls DrawLabel then UpData only while labels are shown.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class DrawCurve
    Private Sub 颜色ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 颜色ToolStripMenuItem.Click
        Dim Dig As New ColorDialog
        Dig.Color = LabelTextColor.Color
        If Dig.ShowDialog() = DialogResult.OK Then
            LabelTextColor.Color = Dig.Color
            ' The colon puts both calls inside the single-line If, so UpData is also skipped when
            ' labels are hidden.
            If IsShowLabel Then DrawLabel() : UpData()
        End If
    End Sub

    Private Sub 字体ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 字体ToolStripMenuItem.Click
        Dim Dig As New FontDialog
        Dig.Font = LabelFont
        If Dig.ShowDialog() = DialogResult.OK Then
            LabelFont = Dig.Font
            If IsShowLabel Then DrawLabel() : UpData()
        End If
    End Sub

    Private Sub 线长ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 线长ToolStripMenuItem.Click
        ' Accepted only when the reply parses as an integer from 5 to 100 and differs from
        ' LabelLineLong; anything else changes nothing.
        Dim n As String = FunCall.Invoke("输入标签线长[5-100]", "线长", LabelLineLong.ToString())
        Dim nn As Integer
        If Integer.TryParse(n, nn) Then
            If nn >= 5 And nn <= 100 Then
                If Not nn = LabelLineLong Then
                    LabelLineLong = nn
                    If IsShowLabel Then DrawLabel() : UpData()
                End If
            End If
        End If
    End Sub
End Class
