''' <summary>
''' Wraps a native SO3 handle and keeps a managed copy of its 3x3 matrix in vR_. Every setter and
''' in-place update first writes to the handle and then reads the matrix back with toR, so vR_ stays
''' in step with it. Quaternion, axis and Jacobian queries go to the handle, while both * operators
''' work only on vR_. Composition and Inverse build fresh objects, and each object owns its own
''' handle until Dispose frees it.
''' </summary>
Public Class ClassSO3
    Private vHandle_ As IntPtr = System.IntPtr.Zero
    Private vR_(2, 2) As Double

    Public Sub New()
        vHandle_ = slam_SO3_create()

        ' The cache starts as the identity and is not read back from the newly created handle
        ' here.
        vR_(0, 0) = 1
        vR_(1, 1) = 1
        vR_(2, 2) = 1
    End Sub

    Public Sub Dispose()
        ' Zeroing the handle after freeing it makes a second Dispose call do nothing.
        If Not vHandle_ = System.IntPtr.Zero Then
            api_FreeHandle(vHandle_)
            vHandle_ = System.IntPtr.Zero
        End If
    End Sub

    Public Sub SetByQuaternion(ByRef q() As Double)
        ' Each setter follows its native write with toR, so the cached vR_ matches the handle
        ' before any operator reads it.
        slam_SO3_setByQuaternion(vHandle_, q(0))
        slam_SO3_toR(vHandle_, vR_(0, 0))
    End Sub

    Public Sub SetByAxis(ByRef a() As Double)
        slam_SO3_setByAxis(vHandle_, a(0))
        slam_SO3_toR(vHandle_, vR_(0, 0))
    End Sub

    Public Sub SetByR(ByRef vR(,) As Double)
        slam_SO3_setByR(vHandle_, vR(0, 0))
        slam_SO3_toR(vHandle_, vR_(0, 0))
    End Sub

    Public Function ToQuaternion() As Double()
        Dim vQ(3) As Double

        slam_SO3_toQuaternion(vHandle_, vQ(0))

        Return vQ
    End Function

    Public Function ToAxis() As Double()
        Dim vAngle(2) As Double

        slam_SO3_toAxis(vHandle_, vAngle(0))

        Return vAngle
    End Function

    Public Function ToR() As Double(,)
        ' Returns the cached array itself rather than a copy, so a caller that edits it changes
        ' what the * operators use without touching the handle.
        Return vR_
    End Function

    Public Function LeftJacobi() As Double(,)
        Dim vL(2, 2) As Double

        slam_SO3_leftJacobi(vHandle_, vL(0, 0))

        Return vL
    End Function

    Public Function InvLeftJacobi() As Double(,)
        Dim vL(2, 2) As Double

        slam_SO3_invLeftJacobi(vHandle_, vL(0, 0))

        Return vL
    End Function

    Public Function RightJacobi() As Double(,)
        Dim vL(2, 2) As Double

        slam_SO3_rightJacobi(vHandle_, vL(0, 0))

        Return vL
    End Function

    Public Function InvRightJacobi() As Double(,)
        Dim vL(2, 2) As Double

        slam_SO3_invRightJacobi(vHandle_, vL(0, 0))

        Return vL
    End Function

    Public Sub UpdateLeftDx(ByRef dx() As Double)
        slam_SO3_updateLeftDx(vHandle_, dx(0))
        slam_SO3_toR(vHandle_, vR_(0, 0))
    End Sub

    Public Function Inverse() As ClassSO3
        Dim vSo3 As New ClassSO3
        Dim vAngle(2) As Double

        ' Builds the inverse by negating the axis vector read from the handle and loading it into
        ' a new object, e.g. (0.1, 0, -0.2) becomes (-0.1, 0, 0.2).
        slam_SO3_toAxis(vHandle_, vAngle(0))

        vAngle(0) = -vAngle(0)
        vAngle(1) = -vAngle(1)
        vAngle(2) = -vAngle(2)

        vSo3.SetByAxis(vAngle)

        Return vSo3
    End Function

    Public Function Transpose() As ClassSO3
        Return Inverse()
    End Function

    Public Shared Operator *(ByVal so3 As ClassSO3, ByVal p() As Double) As Double()
        Dim rp(2) As Double

        ' Computes R·p from the cached matrix and the first three elements of p; the handle is not
        ' consulted.
        rp(0) = so3.vR_(0, 0) * p(0) + so3.vR_(0, 1) * p(1) + so3.vR_(0, 2) * p(2)
        rp(1) = so3.vR_(1, 0) * p(0) + so3.vR_(1, 1) * p(1) + so3.vR_(1, 2) * p(2)
        rp(2) = so3.vR_(2, 0) * p(0) + so3.vR_(2, 1) * p(1) + so3.vR_(2, 2) * p(2)

        Return rp
    End Operator

    Public Shared Operator *(ByVal so3_1 As ClassSO3, ByVal so3_2 As ClassSO3) As ClassSO3
        Dim so3 As New ClassSO3
        Dim vR(2, 2) As Double

        ' Forms the ordinary matrix product R1·R2 entry by entry from the two caches, then sets
        ' the new object's handle from it and reads the result back into its cache.
        For y As Integer = 0 To 2
            For x As Integer = 0 To 2
                vR(y, x) = so3_1.vR_(y, 0) * so3_2.vR_(0, x) + so3_1.vR_(y, 1) * so3_2.vR_(1, x) + so3_1.vR_(y, 2) * so3_2.vR_(2, x)
            Next
        Next

        slam_SO3_setByR(so3.vHandle_, vR(0, 0))
        slam_SO3_toR(so3.vHandle_, so3.vR_(0, 0))

        Return so3
    End Operator
End Class
