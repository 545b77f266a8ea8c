''' <summary>
''' ClassSym holds a name and an ArrayList of values. ClassSym2 mirrors it with a string array, and
''' FromSym and ToSym copy between the two forms.
''' </summary>
<Serializable()>
Public Class ClassSym
    Public Name As String
    Public ArryValue As New ArrayList
End Class
Public Class ClassSym2
    Public Name As String
    Public data(0) As String
    ''' <summary>
    ''' Each item is converted with CStr. An empty list gives an empty array.
    ''' </summary>
    Public Sub FromSym(ByRef obj As ClassSym)
        Name = obj.Name
        Dim top = obj.ArryValue.Count - 1
        ReDim data(0 To top)
        For index = 0 To top
            data(index) = CStr(obj.ArryValue.Item(index))
        Next
    End Sub
    Public Sub ToSym(ByRef obj As ClassSym)
        Dim index As Integer
        obj.Name = Name
        obj.ArryValue.Clear()
        For index = 0 To data.Length - 1
            obj.ArryValue.Add(data(index))
        Next
    End Sub
End Class
