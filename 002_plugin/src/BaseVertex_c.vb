' Stores one block of optimisation parameters with bounds per component, a fixed flag and an
' offset indexInJ_ into the global parameter vector. The Double() overloads of setValue, getValue
' and update use local positions 0..size−1. The ClassVector_c overloads read or write at indexInJ_
' + i, so setIndexInJ must come before them. update clamps each component to its bounds after
' adding the step.
Imports Microsoft.VisualBasic

Public Class BaseVertex_c
    Protected isFixed_ As Boolean
    Protected id_ As Integer
    Protected size_ As Integer
    Public value_(0) As Double
    Protected maxValue_(0) As Double
    Protected minValue_(0) As Double

    Dim indexInJ_ As Integer

    Public Sub New(ByVal size As Integer)
        size_ = size
        ReDim value_(size - 1)
        ReDim maxValue_(size - 1)
        ReDim minValue_(size - 1)
        For i As Integer = 0 To size - 1
            value_(i) = 0.0#
            maxValue_(i) = System.Double.MaxValue
            ' Double.MinValue is the most negative Double, so the default bounds never clamp.
            minValue_(i) = System.Double.MinValue
        Next
    End Sub

    Public Function getID() As Integer
        Return id_
    End Function

    ''' <summary>
    ''' The parameter is untyped, so the argument is converted to Integer on assignment.
    ''' </summary>
    Public Sub setID(ByVal id)
        id_ = id
    End Sub

    Public Sub setFixed(ByVal isFixed)
        isFixed_ = isFixed
    End Sub

    Public Overridable Sub setValue(ByRef v As Double())
        For i As Integer = 0 To size_ - 1
            value_(i) = v(i)
        Next
    End Sub

    Public Sub setValue(ByRef v As ClassVector_c)
        For i As Integer = 0 To size_ - 1
            value_(i) = v.x(i + indexInJ_)
        Next
    End Sub

    Public Overridable Sub getValue(ByRef v As Double())
        For i As Integer = 0 To size_ - 1
            v(i) = value_(i)
        Next
    End Sub

    Public Sub getValue(ByRef v As ClassVector_c)
        For i As Integer = 0 To size_ - 1
            v.x(i + indexInJ_) = value_(i)
        Next
    End Sub


    Public Sub setIndexInJ(ByVal index As Integer)
        indexInJ_ = index
    End Sub

    Public Function indexInJ() As Integer
        Return indexInJ_
    End Function

    Public Function vertexCount() As Integer
        Return size_
    End Function

    Public Function isFixed() As Boolean
        Return isFixed_
    End Function

    ''' <summary>
    ''' Example: value 5, dx 3 and max 6 give 6.
    ''' </summary>
    Public Overridable Sub update(ByRef dx As Double())
        For i As Integer = 0 To size_ - 1
            value_(i) += dx(i)
            If (value_(i) > maxValue_(i)) Then
                value_(i) = maxValue_(i)
            ElseIf (value_(i) < minValue_(i)) Then
                value_(i) = minValue_(i)
            End If
        Next
    End Sub

    Public Sub update(ByRef dx As ClassVector_c)
        For i As Integer = 0 To size_ - 1
            value_(i) += dx.x(i + indexInJ_)
            If (value_(i) > maxValue_(i)) Then
                value_(i) = maxValue_(i)
            ElseIf (value_(i) < minValue_(i)) Then
                value_(i) = minValue_(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Behaves the same as getValue(ClassVector_c).
    ''' </summary>
    Public Sub copyValue(ByRef x As ClassVector_c)
        For i As Integer = 0 To size_ - 1
            x.x(i + indexInJ_) = value_(i)
        Next
    End Sub

End Class
