' Declares, within the DrawCurve user control, a delegate type mapping three strings to one
' string.
Partial Class DrawCurve
    Inherits System.Windows.Forms.UserControl

    Public Delegate Function FunCalls(Tip As String, Title As String, Defult As String) As String
End Class
