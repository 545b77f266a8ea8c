''' <summary>
''' Collects a folder, a file type and a subfolder flag for the FormRegFile held in obj. Load clears
''' its selectDir, Button1 browses for a folder, and Button2 copies the choices only when the folder
''' exists, yet it always sets selectOK before closing.
''' </summary>
Public Class FormAddFile
    Public obj As FormRegFile
    Private Sub FormAddFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBox_type.SelectedIndex = 9
        Me.Icon = FormNumber.Icon
        obj.selectDir = ""
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If My.Computer.FileSystem.DirectoryExists(TextBox_dir.Text) Then
            obj.selectDir = TextBox_dir.Text
            obj.selectType = CStr(ComboBox_type.SelectedItem)
            obj.selectSub = CheckBox_subDir.Checked
        End If
        obj.selectOK = True
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim f As New FolderBrowserDialog
        If My.Computer.FileSystem.DirectoryExists(TextBox_dir.Text) Then
            f.SelectedPath = TextBox_dir.Text
        End If
        If f.ShowDialog() = DialogResult.OK Then
            TextBox_dir.Text = f.SelectedPath
        End If
    End Sub
End Class
