''' <summary>
''' Serializable record holding a named value and two code strings.
''' </summary>
<Serializable()>
Public Class ClassObj
    Public Name As String
    Public Value As Object
    Public ClickCode As String
    Public KeyDownCode As String

End Class
