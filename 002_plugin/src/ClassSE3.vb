''' <summary>
''' Rigid transform made of a rotation object and a translation 3-vector. Exp turns it into a 4×4
''' homogeneous matrix, Log into a 6-vector of the rotation's axis values followed by the
''' translation mapped through its inverse left Jacobian, and the * operators apply it to a point or
''' compose two transforms.
''' </summary>
Public Class ClassSE3
    Private t_(2) As Double
    Private r_ As ClassSO3 = Nothing

    Public Sub New()
        r_ = New ClassSO3
    End Sub

    ''' <summary>
    ''' Stores the given rotation object itself, so changes to it show through this transform.
    ''' </summary>
    Public Sub New(ByVal r As ClassSO3)
        r_ = r
    End Sub
    Public Sub Dispose()
        r_.Dispose()
    End Sub
    Public Sub SetR(ByVal s As ClassSO3)
        ' Copies the rotation through its axis form rather than sharing s.
        Dim t() As Double = s.ToAxis
        Call r_.SetByAxis(t)
    End Sub
    Public Function GetR() As ClassSO3
        Return r_
    End Function
    Public Sub SetTranslation(ByRef t() As Double)
        t_(0) = t(0)
        t_(1) = t(1)
        t_(2) = t(2)
    End Sub
    Public Function GetTranslation() As Double()
        ' Returns the internal array, so writing into it moves this transform.
        Return t_
    End Function
    Public Function Exp() As Double(,)
        Dim mat(3, 3) As Double
        Dim rm(,) As Double = r_.ToR

        For i As Int32 = 0 To 2
            For j As Int32 = 0 To 2
                mat(i, j) = rm(i, j)
            Next
            ' Example: translation (1, 2, 3) fills the last column with 1, 2, 3; mat(3,3) is 1 and
            ' the rest of row 3 stays 0.
            mat(i, 3) = t_(i)
        Next
        mat(3, 3) = 1

        Return mat
    End Function
    Public Function Log() As Double()
        Dim v(5) As Double
        Dim tmp() As Double = r_.ToAxis

        v(0) = tmp(0)
        v(1) = tmp(1)
        v(2) = tmp(2)
        Dim jac(,) As Double = r_.InvLeftJacobi

        v(3) = jac(0, 0) * t_(0) + jac(0, 1) * t_(1) + jac(0, 2) * t_(2)
        v(4) = jac(1, 0) * t_(0) + jac(1, 1) * t_(1) + jac(1, 2) * t_(2)
        v(5) = jac(2, 0) * t_(0) + jac(2, 1) * t_(1) + jac(2, 2) * t_(2)

        Return v
    End Function

    Public Function Inverse() As ClassSE3
        Dim rr As ClassSO3 = r_.Inverse
        Dim rt As New ClassSE3(rr)
        Dim vt() As Double = rr * t_

        ' Inverse translation is the negated rotated translation, -R⁻¹t.
        vt(0) = -vt(0)
        vt(1) = -vt(1)
        vt(2) = -vt(2)
        rt.SetTranslation(vt)

        Return rt
    End Function
    Public Shared Operator *(ByVal a As ClassSE3, ByVal p() As Double) As Double()
        Dim pp() As Double = a.r_ * p
        pp(0) += a.t_(0) : pp(1) += a.t_(1) : pp(2) += a.t_(2)
        Return pp
    End Operator

    Public Shared Operator *(ByVal a As ClassSE3, ByVal b As ClassSE3) As ClassSE3
        Dim rr As ClassSO3 = a.r_ * b.r_
        Dim rt As New ClassSE3(rr)
        ' Product translation is a applied to b's translation, R_a·t_b + t_a.
        Dim pp() As Double = a * b.t_

        rt.SetTranslation(pp)

        Return rt
    End Operator
End Class
