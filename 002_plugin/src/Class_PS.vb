''' <summary>
''' Holds a layer's bitmaps, position and visibility, and Dispose releases each bitmap in Bit that
''' is not Nothing.
''' </summary>
Public Class Class_PS
    Public Bit() As Drawing.Bitmap = New Drawing.Bitmap(0) {}
    Public Bit_Current_Index As Integer
    Public Bit_Max_Index As Integer
    Public LayerName As String
    Public IsVisible As Boolean = True
    Public Left_x As Integer
    Public Top_y As Integer

    Public Sub Dispose()
        For Each item In Bit
            If item IsNot Nothing Then
                item.Dispose()
            End If
        Next
    End Sub
End Class
