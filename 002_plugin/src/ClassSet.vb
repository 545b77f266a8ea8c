''' <summary>
''' Plain record pairing an index array with a type code and name.
''' </summary>
Public Class ClassSet
    Public Index(0) As Int32
    Public SetType As Int16
    Public Name As String
End Class
