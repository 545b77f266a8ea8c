''' <summary>
''' Solves a damped normal-equation system by a sparse L·D·Lᵀ factorization of JTJ_, with a damping
''' value added to the diagonal, followed by forward and back substitution. The constructor stores
''' JTJ_, b_ and dx_ before calling init, which sizes the work vectors from JTJ_ and clones it into
''' L_ so the factor shares its sparsity pattern. solve sets or derives the damping, factors into L_
''' and invd_, and writes the negated solution into dx_ only if factoring succeeds.
''' </summary>
Public Class ClassSolveEquation_c
    Public JTJ_ As ClassSparseMatrix_c
    Public L_ As ClassSparseMatrix_c
    Public b_ As ClassVector_c
    Public y_ As ClassVector_c
    Public dx_ As ClassVector_c
    Public invd_ As ClassVector_c '1/对角线
    Public dump_ As Double '对角线补丁系数
    ''' <summary>
    ''' solveLLT makes at most maxCount_ - 1 passes, so a value of 1 or less fails before any
    ''' factoring.
    ''' </summary>
    Public maxCount_ As Integer
    ''' <summary>
    ''' When set, a near-zero pivot is replaced in place instead of restarting the factorization
    ''' with larger damping.
    ''' </summary>
    Public dumpIsConst_ As Boolean

    Public Sub New(ByRef JTJ As ClassSparseMatrix_c, ByRef b As ClassVector_c, ByRef dx As ClassVector_c)
        JTJ_ = JTJ
        b_ = b
        dx_ = dx

        init()
    End Sub

    Public Sub init()
        Dim count As Integer

        count = JTJ_.colNum_

        y_ = New ClassVector_c(count)
        invd_ = New ClassVector_c(count)

        ' solveLLT only overwrites values of existing elements, so products that would land
        ' outside JTJ_'s pattern are dropped.
        L_ = JTJ_.clone()
    End Sub

    Private Function solveLLT(ByRef A As ClassSparseMatrix_c, _
                              ByRef L As ClassSparseMatrix_c)
        Dim x As Integer
        Dim y As Integer
        Dim k As Integer
        Dim z As Integer
        Dim count As Integer
        Dim num As Double
        Dim diagSum As Double
        Dim lzk As Double
        Dim pA As ClassElement_c
        Dim pB As ClassElement_c
        Dim i As Integer
        Dim dump As Double

        count = A.rowNum_ - 1
        dump = dump_

        i = 0
LB1:    i = i + 1
        If i >= maxCount_ Then Return False

        ' For each row x, elements left of the diagonal become L(x,z) = (A(x,z) - Σ
        ' L(z,k)·L(x,k)·D(k)) / D(z), and the element reached after them receives the pivot D(x);
        ' the first element of each column is read as its diagonal D(k).
        For x = 0 To count
            pA = L.row_(x)
            y = pA.colIndex
            diagSum = 0

            While pA.colIndex < x
                z = pA.colIndex
                k = L.row_(z).colIndex

                ' Only columns where both row z and row x can hold entries contribute, so k starts
                ' at the later of their first columns.
                If k < y Then k = y

                num = 0

                For k = k To z - 1
                    ' Walks column k down to row z to get L(z,k), then further to row x; if either
                    ' entry is absent from the pattern, this k adds nothing.
                    pB = L.col_(k)

                    If pB.rowIndex <= z Then
                        GoTo LB2
                    End If

                    Continue For
LB4:
                    pB = pB.colNextElement

                    If pB Is Nothing Then
                        GoTo LB3
                    End If
LB2:
                    If pB.rowIndex < z Then GoTo LB4
LB3:
                    If pB Is Nothing OrElse pB.rowIndex > z Then
                        Continue For
                    End If

                    lzk = pB.value

                    While pB.rowIndex < x
                        pB = pB.colNextElement

                        If pB Is Nothing Then
                            Exit While
                        End If
                    End While

                    If pB Is Nothing OrElse pB.rowIndex > x Then
                        Continue For
                    End If

                    num += lzk * pB.value * L.col_(k).value
                Next

                pA.value = (A.value(x, z) - num) * invd_.x(z)
                diagSum += pA.value * pA.value * L.col_(z).value
                pA = pA.rowNextElement
            End While
            ' Pivot D(x) = A(x,x) + damping - Σ L(x,z)²·D(z).
            num = A.col_(x).value + dump - diagSum
            If Math.Abs(num) < 0.01 Then
                ' Constant damping keeps the pass going with 1 as the pivot, or with the damping
                ' itself once it is at least 0.01.
                If dumpIsConst_ Then
                    If dump < 0.01 Then
                        num = 1
                    Else
                        num = dump
                    End If
                Else
                    ' Otherwise the whole factorization restarts with more damping: below 0.01 it
                    ' jumps to 0.1, then doubles, e.g. 0 → 0.1 → 0.2 → 0.4, while dump_ itself
                    ' stays unchanged.
                    If dump < 0.01 Then
                        dump = 0.1
                        GoTo LB1
                    End If

                    dump = dump + dump
                    GoTo LB1
                End If
            End If
            pA.value = num
            invd_.x(x) = 1 / num
        Next
        Return True
    End Function

    Private Sub SolveDx()
        Dim x As Integer
        Dim count As Integer
        Dim num As Double
        Dim pL As ClassElement_c

        count = L_.rowNum_ - 1

        ' Forward substitution L·y = b with a unit diagonal, using each row's entries left of the
        ' diagonal.
        For x = 0 To count
            num = 0
            pL = L_.row_(x)

            While pL.colIndex < x
                num += pL.value * y_.x(pL.colIndex)
                pL = pL.rowNextElement
            End While

            y_.x(x) = b_.x(x) - num
        Next

        ' Back substitution dx(x) = y(x)/D(x) - Σ L(r,x)·dx(r) over r > x, walking column x below
        ' its diagonal, so later entries are already final.
        For x = count To 0 Step -1
            num = 0
            pL = L_.col_(x).colNextElement

            While pL IsNot Nothing
                num += pL.value * dx_.x(pL.rowIndex)
                pL = pL.colNextElement
            End While

            dx_.x(x) = y_.x(x) * invd_.x(x) - num
        Next

        ' Negating gives dx_ as the opposite of the damped system's solution.
        For x = 0 To count
            dx_.x(x) = -dx_.x(x)
        Next
    End Sub

    Private Sub getBestDump()
        Dim x As Integer
        Dim count As Integer

        count = JTJ_.colNum_ - 1
        ' Automatic damping is twice the largest diagonal entry, e.g. diagonals 3, 7, 5 give 14.
        dump_ = JTJ_.col_(0).value

        For x = 1 To count
            If JTJ_.col_(x).value > dump_ Then
                dump_ = JTJ_.col_(x).value
            End If
        Next
        dump_ += dump_
    End Sub

    Public Function solve(ByVal dump As Double) As Boolean
        dump_ = dump

        ' Any damping below -0.001 requests the automatic value; dx_ is left untouched when
        ' factoring fails.
        If dump_ < -0.001 Then
            getBestDump()
        End If

        If solveLLT(JTJ_, L_) = False Then
            Return False
        Else
            SolveDx()
            Return True
        End If
    End Function
End Class
