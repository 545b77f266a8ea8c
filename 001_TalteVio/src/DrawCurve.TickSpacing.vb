' Handlers for long and short tick spacing and for saving the chart image. A spacing reply is
' accepted only as an integer from 0 to 40 that differs from the current value; GetBitSize then
' runs before DrawAxis and UpData. Saving writes P_Main.Image to a file the user picks.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class DrawCurve
    Private Sub 长间距ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 长间距ToolStripMenuItem.Click
        Dim n As String = FunCall.Invoke("输入间距[0,40]", "长间距", Axis_Long_Line.ToString())
        Dim nn As Integer
        If Integer.TryParse(n, nn) Then
            If nn >= 0 And nn <= 40 Then
                If Not nn = Axis_Long_Line Then
                    Axis_Long_Line = nn
                    GetBitSize()
                    DrawAxis()
                    UpData()
                End If
            End If
        End If
    End Sub

    Private Sub 短间距ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 短间距ToolStripMenuItem.Click
        Dim n As String = FunCall.Invoke("输入间距[0,40]", "短间距", Axis_Short_Line.ToString())
        Dim nn As Integer
        If Integer.TryParse(n, nn) Then
            If nn >= 0 And nn <= 40 Then
                If Not nn = Axis_Short_Line Then
                    Axis_Short_Line = nn
                    GetBitSize()
                    DrawAxis()
                    UpData()
                End If
            End If
        End If
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click
        Dim Dig As New SaveFileDialog
        ' Joins year, month, day, hour, minute and second with underscores and no zero padding, so
        ' 9:05 appears as _9_5.
        Dig.FileName = Now.Year.ToString + "_" + Now.Month.ToString + "_" + Now.Day.ToString + "_" + Now.Hour.ToString + "_" + Now.Minute.ToString + "_" + Now.Second.ToString
        Dig.Filter = "*.PNG|*.PNG|*.JPEG|*.JPEG"
        If Dig.ShowDialog() = DialogResult.OK Then
            ' An existing file at the chosen path is deleted before saving.
            If My.Computer.FileSystem.FileExists(Dig.FileName) Then My.Computer.FileSystem.DeleteFile(Dig.FileName)
            ' The extension check ignores case. A name ending in .png is saved as PNG; any other
            ' name is saved as JPEG.
            If Dig.FileName.ToLower.EndsWith(".png") Then
                P_Main.Image.Save(Dig.FileName, Imaging.ImageFormat.Png)
            Else
                P_Main.Image.Save(Dig.FileName, Imaging.ImageFormat.Jpeg)
            End If

            ' GotoFileAndSelectFile receives the saved path.
            GotoFileAndSelectFile(Dig.FileName)
        End If
    End Sub


End Class
