' Wraps a time-model object created by tmodel_create and reached through handle_. The caller sets
' dimensions with SetDim or SetObservedValue, sets parameters with SetParams and assigns fun. Init
' must then run before Compute. Init registers FunPtr as the callback, which passes each index
' together with this object to fun. fun can then read params and write predicted values and
' derivatives through the Set and Add methods. The remaining methods pass straight through to the
' tmodel_ routines on the same handle.
Imports System.Runtime.InteropServices

Public Class ClassTimeModel
    Private handle_ As IntPtr
    Private row_ As Integer = 0
    Private col_ As Integer = 0
    Private obs_ As Boolean = False
    ''' <summary>
    ''' Holds the delegate given to tmodel_setFun, so it stays referenced by this object after Init
    ''' returns.
    ''' </summary>
    Private callFun_ As DoneFunPtr = Nothing
    Public fun As TimeModelPtr = Nothing
    ''' <summary>
    ''' Starts with one zero element. SetParams grows the array but never shrinks it. For example,
    ''' setting 3 values and then 2 leaves a length of 3, and the third keeps its old value.
    ''' </summary>
    Public params() As Double = {New Double}
    Sub New()
        handle_ = tmodel_create()
    End Sub

    ''' <summary>
    ''' Fails when fun is unset or the dimensions are below 1. The parameter count sent is
    ''' params.Length at this moment, so SetParams must come first. The last argument is 1 when
    ''' observed data was supplied and 0 otherwise.
    ''' </summary>
    Public Function Init() As Boolean
        If fun Is Nothing Or row_ < 1 Or col_ < 1 Then
            Return False
        End If
        callFun_ = AddressOf FunPtr
        tmodel_setFun(handle_, callFun_)
        If obs_ Then
            tmodel_setDim(handle_, row_, col_, params.Length, 1)
        Else
            tmodel_setDim(handle_, row_, col_, params.Length, 0)
        End If
        Return True
    End Function
    Public Sub SetParams(ByRef var() As Double)
        Dim index As Integer
        Dim top = var.Length - 1
        If params.Length < var.Length Then
            ReDim params(0 To top)
        End If
        For index = 0 To top
            params(index) = var(index)
        Next
    End Sub
    Public Sub Compute(Optional n As Integer = -1)
        tmodel_compute(handle_, n)
    End Sub
    Public Sub SetDim(rowNum As Integer, colNum As Integer)
        row_ = rowNum
        col_ = colNum
    End Sub
    ''' <summary>
    ''' A vector is treated as a single column of row×1 values, and obs_ is set so Init reports
    ''' observed data.
    ''' </summary>
    Public Sub SetObservedValue(ByRef data() As Double)
        Dim row = data.GetLength(0)
        tmodel_setObservedValue(handle_, data(0), row, 1)
        row_ = row
        col_ = 1
        obs_ = True
    End Sub
    Public Sub SetObservedValue(ByRef data(,) As Double)
        row_ = data.GetLength(0)
        ' The column count is derived from the total length. For example, a 6×3 array has Length
        ' 18, and 18 / 6 gives 3.
        col_ = data.Length / row_
        obs_ = True
        tmodel_setObservedValue(handle_, data(0, 0), row_, col_)
    End Sub
    Public Function SetPredictedValue(rowIndex As Integer, colIndex As Integer, v As Double) As Boolean
        Return tmodel_setPredictedValue(handle_, rowIndex, colIndex, v)
    End Function
    Public Function GetPredictedValue(rowIndex As Integer, colIndex As Integer) As Double
        Return tmodel_getPredictedValue(handle_, rowIndex, colIndex)
    End Function
    Public Function SetDiffValue(rowIndex As Integer, colIndex As Integer, varIndex As Integer, v As Double) As Boolean
        Return tmodel_setDiff(handle_, rowIndex, colIndex, varIndex, v)
    End Function
    Public Function AddDiffValue(rowIndex As Integer, colIndex As Integer, varIndex As Integer, v As Double) As Boolean
        Return tmodel_addDiff(handle_, rowIndex, colIndex, varIndex, v)
    End Function
    Public Function GetDiffValue(rowIndex As Integer, colIndex As Integer, varIndex As Integer) As Double
        Return tmodel_getDiff(handle_, rowIndex, colIndex, varIndex)
    End Function
    ''' <summary>
    ''' tmodel_getOptimizerDim fills both sizes. This method returns the first and
    ''' GetOptimizerVarSize returns the second.
    ''' </summary>
    Public Function GetOptimizerErrorSize() As Integer
        Dim r, c As Integer
        tmodel_getOptimizerDim(handle_, r, c)
        Return r
    End Function
    Public Function GetOptimizerVarSize() As Integer
        Dim r, c As Integer
        tmodel_getOptimizerDim(handle_, r, c)
        Return c
    End Function
    Public Sub GetDiffInfo(ByRef er() As Double, ByRef diff(,) As Double)
        tmodel_getDiffInfo(handle_, er(0), diff(0, 0))
    End Sub
    Public Sub SetDiffZero()
        tmodel_setDiffZero(handle_)
    End Sub
    Public Function CalcError() As Double
        Return tmodel_calcError(handle_)
    End Function
    ''' <summary>
    ''' Callback target registered by Init; it passes the index and this model to the user-supplied
    ''' fun.
    ''' </summary>
    Private Sub FunPtr(ByVal i As Integer)
        fun(i, Me)
    End Sub

End Class
