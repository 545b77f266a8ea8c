' Owns a native constraint object between two point sets, built from two 3×3 matrices, a transform
' and matching point arrays, with per-point weights. Each method hands the handle and the first
' element of a caller array to the matching native call for error, Jacobian, update or transform
' access. GetT returns a 4×4 matrix, and Dispose frees the handle.
Imports System.Runtime.InteropServices

Public Class ClassSlamPloeCon2DTo2D
    Private vHande_ As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' Gives every point a weight of 1.
    ''' </summary>
    Public Sub New(ByRef vK1 As Double(,) _
                   , ByRef vK2 As Double(,) _
                   , ByRef vT12 As Double(,) _
                   , ByRef vecPt1 As Double(,) _
                   , ByRef vecPt2 As Double(,) _
                   )
        Dim vT12R(2, 2) As Double
        Dim vT12T(2) As Double
        Dim vW() As Double
        '----------------------------
        For i As Int32 = 0 To 2
            For j As Int32 = 0 To 2
                vT12R(i, j) = vT12(i, j)
            Next
            vT12T(i) = vT12(i, 3)
        Next
        '-------------------------
        ReDim vW(0)
        ' Point arrays hold two values per point, so N points give Length 2N and indices 0..N-1; 5
        ' points give drr = 4 and five weights.
        Dim drr As Int32 = CInt(vecPt1.Length / 2 - 1)

        ReDim vW(drr)

        For i As Int32 = 0 To drr
            vW(i) = 1
        Next

        vHande_ = slam_CreatePoleConstraint2DTo2D(vK1(0, 0) _
                                                  , vK2(0, 0) _
                                                  , vT12R(0, 0) _
                                                  , vT12T(0) _
                                                  , vecPt1(0, 0) _
                                                  , vecPt2(0, 0) _
                                                  , vW(0) _
                                                  , vW.Length _
                                                  )
    End Sub

    ''' <summary>
    ''' Like the first constructor, but takes weights from w and passes its total element count as
    ''' the weight count.
    ''' </summary>
    Public Sub New(ByRef vK1 As Double(,) _
                   , ByRef vK2 As Double(,) _
                   , ByRef vT12 As Double(,) _
                   , ByRef vecPt1 As Double(,) _
                   , ByRef vecPt2 As Double(,) _
                   , ByRef w As Double(,) _
                   )
        Dim vT12R(2, 2) As Double
        Dim vT12T(2) As Double
        '----------------------------
        For i As Int32 = 0 To 2
            For j As Int32 = 0 To 2
                vT12R(i, j) = vT12(i, j)
            Next
            vT12T(i) = vT12(i, 3)
        Next
        '-------------------------
        vHande_ = slam_CreatePoleConstraint2DTo2D(vK1(0, 0) _
                                                  , vK2(0, 0) _
                                                  , vT12R(0, 0) _
                                                  , vT12T(0) _
                                                  , vecPt1(0, 0) _
                                                  , vecPt2(0, 0) _
                                                  , w(0, 0) _
                                                  , w.Length _
                                                  )

    End Sub
    ''' <summary>
    ''' Frees the handle once; later calls see zero and return.
    ''' </summary>
    Public Sub Dispose()
        If vHande_ = IntPtr.Zero Then Exit Sub
        Call api_FreeHandle(vHande_)
        vHande_ = IntPtr.Zero
    End Sub
    Public Function CalcOptError(ByRef fError() As Double) As Int32
        Return slam_PloeCon2DTo2D_calcOptError(vHande_, fError(0))
    End Function
    Public Function CalcOptJacobi(ByRef jacobi() As Double) As Int32
        Return slam_PloeCon2DTo2D_calcOptJacobi(vHande_, jacobi(0))
    End Function
    Public Sub CalcOptUpdate(ByRef dx() As Double)
        slam_PloeCon2DTo2D_calcOptUpdate(vHande_, dx(0))
    End Sub
    Public Sub SetT(ByRef v6() As Double)
        slam_PloeCon2DTo2D_setT12(vHande_, v6(0))
    End Sub
    ''' <summary>
    ''' Fills a 4×4 matrix from the native transform.
    ''' </summary>
    Public Function GetT() As Double(,)
        Dim tt(3, 3) As Double
        slam_PloeCon2DTo2D_getT12(vHande_, tt(0, 0))
        Return tt
    End Function
    Public Function GetError2() As Double
        Return slam_PloeCon2DTo2D_getSquaredError(vHande_)
    End Function
    Public Function CalcError() As Double
        Return slam_PloeCon2DTo2D_getSquaredError(vHande_)
    End Function
End Class
