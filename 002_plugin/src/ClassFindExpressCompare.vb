''' <summary>
''' Holds one candidate expression with its error figures, and ClassFindExpressCompare orders such
''' candidates by SquaredError, smallest first. copyTo fills an existing object, copying the data
''' items into the target's own list after clearing it.
''' </summary>
Public Class ClassFindExpressResult
    Public ID As Integer
    Public varNum As Integer

    Public express As String
    Public allInfo As String
    Public VE As Double
    Public SquaredError As Double
    Public funType As Integer
    Public data As ArrayList = New ArrayList
    Public Function copy() As ClassFindExpressResult
        Dim res As ClassFindExpressResult = New ClassFindExpressResult
        copyTo(res)
        Return res
    End Function
    Public Sub copyTo(ByRef a As ClassFindExpressResult)
        a.ID = ID
        a.varNum = varNum
        a.express = express
        a.allInfo = allInfo
        a.VE = VE
        a.SquaredError = SquaredError
        a.funType = funType
        a.data.Clear()
        For i = 0 To data.Count - 1
            a.data.Add(data(i))
        Next
    End Sub
End Class

Public Class ClassFindExpressCompare
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Both arguments are read late-bound, so each must expose SquaredError; equal errors
        ' compare as 0.
        Return x.SquaredError.CompareTo(y.SquaredError)
    End Function
End Class
