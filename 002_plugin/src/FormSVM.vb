''' <summary>
''' Handles its own Load event with an empty handler, so loading runs no added code.
''' </summary>
Public Class FormSVM

    Private Sub FormSVM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
