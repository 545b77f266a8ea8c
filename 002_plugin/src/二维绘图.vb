''' <summary>
''' Form hosting the DrawCurve1 plot: on load it gives the control a reference to itself, it asks
''' the control to redraw after resizing, and it disposes the control's formObj when closing.
''' </summary>
Public Class 二维绘图
    Private Sub 二维绘图_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' The redraw runs only when both sides exceed 100 pixels, so a nearly collapsed window is
        ' skipped.
        If Me.Width > 100 And Me.Height > 100 Then
            Me.DrawCurve1.DrawCurve_SizeChanged()
        End If
    End Sub

    Private lastWindowState As FormWindowState = FormWindowState.Normal

    ''' <summary>
    ''' Maximizing and restoring do not raise ResizeEnd, so the redraw is triggered from SizeChanged here.
    ''' </summary>
    Private Sub 二维绘图_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If Me.WindowState = FormWindowState.Maximized OrElse (lastWindowState = FormWindowState.Maximized AndAlso Me.WindowState = FormWindowState.Normal) Then
            二维绘图_ResizeEnd(Nothing, Nothing)
        End If
        ' Stored so the next size change can tell a restore from maximized to normal.
        lastWindowState = Me.WindowState
    End Sub

    Private Sub 二维绘图_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DrawCurve1.formObj IsNot Nothing Then
            Me.DrawCurve1.formObj.Dispose()
        End If
    End Sub

    Private Sub 二维绘图_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DrawCurve1.formPlot = Me
    End Sub

End Class
