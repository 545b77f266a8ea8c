' Holds an element with an id, zero and fixed flags, an optional paired element and a list of
' expressions, each with a coefficient.
Imports System.Runtime.InteropServices

Public Class LineProgInt01_Element_c
    Public id As Integer
    Public zero As Boolean
    Public fixed As Boolean
    Public pair As LineProgInt01_Element_c
    Public express As New List(Of KeyValuePair(Of LineProgInt01_Express_c, Double))
    Public Sub New(index As Integer, Optional z As Boolean = True)
        id = index
        zero = z
        fixed = False
        pair = Nothing
    End Sub
End Class
