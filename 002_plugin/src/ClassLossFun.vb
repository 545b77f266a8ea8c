''' <summary>
''' Wraps a native loss-function handle that is created from a type code or a name, tuned by
''' SetParam and used by the CalcLoss overloads. Dispose releases the handle. Each overload passes
''' the first element of the values it compares, plus a count, so the native side reads them as
''' consecutive values.
''' </summary>
Public Class ClassLossFun

    Private ptr_ As IntPtr = IntPtr.Zero
    Public Sub New(ByVal tp As LossFunType_E)
        ptr_ = api_initLossFun(tp)
    End Sub

    Public Sub New(ByVal tp As String)
        Dim dic1 As Dictionary(Of String, LossFunType_E)
        dic1 = New Dictionary(Of String, LossFunType_E) From
        {
            {"l1", 0},
            {"l2", 1},
            {"la", 2},
            {"gemanmcclure", 10},
            {"huber", 11},
            {"pseudohuber", 12},
            {"andrews", 13},
            {"bisquare", 14},
            {"cauchy", 15},
            {"fair", 16},
            {"logistic", 17},
            {"talwar", 18},
            {"welsch", 19},
            {"cross1", 60},
            {"cross2", 61},
            {"cos1", 62},
            {"cos2", 63},
            {"hinge", 64},
            {"class", 100}
        }
        Dim key As String
        ' Names match case-insensitively, and an unknown name falls back to the L2 loss instead of
        ' failing.
        key = tp.ToLower

        If dic1.ContainsKey(key) Then
            ptr_ = api_initLossFun(dic1(key))
        Else
            ptr_ = api_initLossFun(LossFunType_E.L2_E)
        End If

    End Sub
    Public Sub SetParam(ByVal alpha As Double)
        If ptr_ <> IntPtr.Zero Then
            api_setLossParam(ptr_, alpha, 1)
        End If
    End Sub

    Public Function IsNothing() As Boolean
        Return ptr_ = IntPtr.Zero
    End Function

    Public Function CalcLoss(ByRef y0() As Double, ByRef y1() As Double) As Double
        ' Both arrays are read for y0.Length consecutive values, starting at element 0.
        Return api_calcLossFun(ptr_, y0(0), y1(0), y0.Length)
    End Function
    Public Function CalcLoss(ByRef y0(,) As Double, ByRef y1() As Double, ByVal i As Integer) As Double
        ' Rows of a 2D .NET array are stored contiguously, so y0(i, 0) starts row i and y1.Length
        ' values are read from it.
        Return api_calcLossFun(ptr_, y0(i, 0), y1(0), y1.Length)
    End Function
    Public Function CalcLoss(ByRef y0() As Double, ByRef y1(,) As Double, i As Integer) As Double
        Return api_calcLossFun(ptr_, y0(0), y1(i, 0), y0.Length)
    End Function

    Public Function CalcLoss(ByRef y0(,) As Double, ByRef y1(,) As Double, ByVal i As Integer) As Double
        Dim n As Integer
        ' This gives the column count, so a 4x3 array yields 12/4 = 3.
        n = y0.Length / y0.GetLength(0)
        Return api_calcLossFun(ptr_, y0(i, 0), y1(i, 0), n)
    End Function

    Public Function CalcLoss(ByRef y0 As Double, ByRef y1 As Double) As Double
        Return api_calcLossFun(ptr_, y0, y1, 1)
    End Function

    Public Sub Dispose()
        If ptr_ <> IntPtr.Zero Then
            api_FreeHandle(ptr_)
            ' Zeroing the handle makes a second Dispose do nothing and makes IsNothing return
            ' True.
            ptr_ = IntPtr.Zero
        End If

    End Sub


End Class
