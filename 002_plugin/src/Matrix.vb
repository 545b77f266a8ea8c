' Holds a named grid of doubles with its row count, hands out copies of it, and reports its
' smallest and largest entries. SetK takes its shape from the incoming array, and when
' FormNumber's zero threshold is on it stores tiny entries as 0.0.
Option Explicit On
Imports System.Math
Public Class Matrix
    Public K1(,) As Double = New Double(0, 0) {}
    Private Name1 As String
    Private m1 As Integer ' Число строк матрицы
    Public Property Name() As String
        Get
            Name = Name1
        End Get
        Set(ByVal KValue As String)
            Name1 = KValue
        End Set
    End Property
    Public Property m() As Integer     ' Число строк матрицы
        Get
            m = m1
        End Get
        Set(ByVal KValue As Integer)
            m1 = KValue
        End Set
    End Property
    Public Function GetK(ByRef k(,) As Double) As Boolean
        ' Returns a copy, so edits by the caller leave K1 unchanged.
        k = K1.Clone
        GetK = True
    End Function
    Public Function SetK(ByRef k(,) As Double) As Boolean
        m1 = k.GetLength(0)
        Dim mk As Integer = m1
        ' Columns are the total size over the rows, e.g. 12 entries in 3 rows gives 4.
        Dim nk As Integer = k.Length \ m1
        Dim mk1 As Integer = mk - 1
        Dim nk1 As Integer = nk - 1
        Dim n1 As Integer = nk1
        ' Storage is reallocated only when the shape changes.
        If K1.Length <> k.Length Or K1.GetLength(0) <> m1 Then
            ReDim K1(0 To mk1, 0 To nk1)
        End If
        If FormNumber.MatrixZeroIsOpen Then
            For i1 = 0 To m1 - 1
                For j1 = 0 To n1
                    ' With a threshold of 1e-10, 3e-12 is stored as 0.0 while -2e-10 is kept.
                    If Math.Abs(k(i1, j1)) >= FormNumber.MatrixZero Then K1(i1, j1) = k(i1, j1) Else K1(i1, j1) = 0.0
                Next j1
            Next i1
        Else
            For i1 = 0 To m1 - 1
                For j1 = 0 To n1
                    K1(i1, j1) = k(i1, j1)
                Next j1
            Next i1
        End If
        SetK = True
    End Function
    Sub New()
        Name1 = ""
        m1 = 1
        K1(0, 0) = 0.0
    End Sub
    Public Sub New(ByVal m As Integer, ByVal n As Integer)
        m1 = m
        ' Entries start at 0.0.
        ReDim K1(0 To m - 1, 0 To n - 1)
    End Sub
    Public Sub GetMinMax(ByRef vMin As Double, ByRef vMax As Double)
        Dim mk As Integer = K1.GetLength(0)
        Dim nk As Integer = K1.Length \ mk
        mk -= 1
        nk -= 1
        ' Both bounds start at the first entry, so each later entry can move at most one bound.
        vMin = K1(0, 0)
        vMax = K1(0, 0)
        For i = 0 To mk
            For j = 0 To nk
                If K1(i, j) > vMax Then
                    vMax = K1(i, j)
                ElseIf K1(i, j) < vMin Then
                    vMin = K1(i, j)
                End If
            Next
        Next
    End Sub

End Class
