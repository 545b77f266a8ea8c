''' <summary>
''' Toolbar images by name ("open", "paste", "zoom", ...). An image of that name in the program's
''' resources is used; without one the button gets a plain grey 16 x 16 square, so it stays
''' visible and can be clicked.
''' </summary>
Module ModuleIcon
    Public Function GetIcon(ByVal name As String) As Image
        Dim img As Image = TryCast(My.Resources.ResourceManager.GetObject(name), Image)
        If img IsNot Nothing Then Return img
        Dim b As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.LightGray)
        End Using
        Return b
    End Function
End Module
