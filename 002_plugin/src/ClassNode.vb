' Plain data holder; its ClassElement and Double arrays each start with exactly one slot.
Imports MathSword

Public Class ClassNode
    Public Element() As ClassElement = New ClassElement(0) {}
    Public ElementN As Integer
    Public Value() As Double = New Double(0) {}
    Public Index As Integer
    Public Element4Sum As Integer
End Class
