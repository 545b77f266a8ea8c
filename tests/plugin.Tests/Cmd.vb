''' <summary>
''' Drives the main window as a user does: the command goes into RichTextBox_math1 and runs as
''' Enter runs it; the text the window adds is the answer.
''' </summary>
Friend Module Cmd
    Friend Function Main() As Global.plugin.FormNumber
        Dim f = Global.plugin.My.MyProject.Forms.FormNumber
        If Not f.Visible Then
            f.Show()
            Application.DoEvents()
            ' The window takes its start arguments as a first line; under the test host they are
            ' the host's own, so the box starts empty here.
            f.RichTextBox_math1.Clear()
        End If
        Return f
    End Function

    Friend Function Run(line As String) As String
        Dim f = Main()
        Dim box = f.RichTextBox_math1
        Dim before As Integer = box.TextLength
        box.AppendText(line)
        box.SelectionStart = box.TextLength
        f.RunCaretLine()
        Application.DoEvents()
        Return box.Text.Substring(Math.Min(before, box.TextLength))
    End Function

    ''' <summary>Clicks a toolbar button or menu item of the main window and returns the window it opened.</summary>
    Friend Function Open(Of T As Form)(item As ToolStripItem) As T
        Dim before = Application.OpenForms.OfType(Of T).Count
        item.PerformClick()
        Application.DoEvents()
        Dim opened = Application.OpenForms.OfType(Of T).ToList
        Assert.Equal(before + 1, opened.Count)
        Return opened.Last
    End Function
End Module
