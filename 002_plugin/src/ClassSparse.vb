''' <summary>
''' Solves and multiplies with a sparse real matrix whose nonzeros are nodes linked two ways: each
''' node sits in its row's list, sorted by column through Next_j/Previous_j, and in its column's
''' list, sorted by row through Next_i/Previous_i. GetValue must run first, since it sets m, n, Row
''' and Col, which every other method reads. Mul and MulT walk those lists to form A·x and Aᵀ·x, and
''' each solver for square A·X = B is built on those products. Most solvers share one contract: X is
''' the start and the result, Error_ is a tolerance on the squared residual norm and comes back as
''' the best squared norm reached, LoopSum caps the passes and returns the count run, and Find_Index
''' reports the pass whose iterate was kept. SolveLineEquationLDL instead factors the lower profile
''' directly, and GetMaxEigtorEigValue runs power iteration on the same products.
''' </summary>
Public Class ClassSparse
    ''' <summary>
    ''' After GetValue, A holds the nodes in the order their triplets appeared in X; the products
    ''' and solvers reach nodes only through Row and Col.
    ''' </summary>
    Public A(0) As ClassSparseMatrix
    ''' <summary>
    ''' m and n are the highest zero-based row and column indices, so the matrix is (m+1)×(n+1) and
    ''' every row loop runs 0..m and every column loop 0..n.
    ''' </summary>
    Public m, n As Integer
    ''' <summary>
    ''' Row(r) is the head of row r's list (smallest column first) and Col(c) the head of column c's
    ''' list (smallest row first); an entry is Nothing when that row or column has no stored value.
    ''' </summary>
    Public Row(0), Col(0) As ClassSparseMatrix
    ''' <summary>
    ''' Reads X as rows of (value, 1-based row, 1-based column) and returns -1 for an index below 1,
    ''' 0 when X has no rows, -2 when two triplets share a position, and 1 on success. The size
    ''' comes from the largest indices seen, so a trailing row or column with no triplet does not
    ''' exist in the result.
    ''' </summary>
    Public Function GetValue(ByRef X(,) As Double) As Integer
        Dim i, j, k, M1, N1 As Integer
        ' Number of triplets minus one, assuming X has exactly three columns: 4 triplets give
        ' X.Length 12, so 12 \ 3 - 1 = 3.
        Dim ELE_Sum As Integer = X.Length \ 3 - 1
        Dim Sum_ As Integer = 0
        M1 = 0 : N1 = 0
        For i = 0 To ELE_Sum
            j = CInt(X(i, 1))
            k = CInt(X(i, 2))
            ' This check runs before anything is reallocated, so on -1 (and on 0 below) the
            ' previous matrix is left as it was.
            If j < 1 Or k < 1 Then GetValue = -1 : Exit Function
            Sum_ = Sum_ + 1
            If j > M1 Then M1 = j
            If k > N1 Then N1 = k
        Next
        ' Sum_ counts every triplet that passed, so it is 0 only when X has no rows.
        If Sum_ = 0 Then GetValue = 0 : Exit Function
        Sum_ = Sum_ - 1
        ' Example: triplets reaching row 4 and column 3 give m = 3 and n = 2.
        m = M1 - 1 : n = N1 - 1
        ' ReDim drops the previous matrix; after this point a -2 return leaves Row and Col holding
        ' only the entries linked before the duplicate.
        ReDim A(0 To Sum_), Row(0 To m), Col(0 To n)
        Sum_ = 0
        For i = 0 To ELE_Sum
            M1 = CInt(X(i, 1))
            N1 = CInt(X(i, 2))

            Dim PK As New ClassSparseMatrix
            ' Converts to zero-based: the triplet (5.0, 2, 3) becomes a node with Value 5, i = 1,
            ' j = 2, linked into Row(1) and Col(2).
            PK.Value = X(i, 0) : PK.i = M1 - 1 : PK.j = N1 - 1
            Dim PM As ClassSparseMatrix
            PM = Row(PK.i)
            ' The row list is kept in ascending column order: a node becomes the new head when its
            ' column is smaller than the head's, and otherwise is inserted after the last node
            ' with a smaller column.
            If PM Is Nothing Then
                Row(PK.i) = PK
            Else
                If PM.j > PK.j Then
                    PK.Next_j = PM
                    PM.Previous_j = PK
                    Row(PK.i) = PK
                ElseIf PM.j = PK.j Then
                    GetValue = -2 : Exit Function
                Else
                    ' PM trails PN, so when PN passes the new column the node goes between them;
                    ' equal columns mean a duplicate position.
                    Dim PN As ClassSparseMatrix = PM.Next_j
                    Do While PN IsNot Nothing
                        If PN.j < PK.j Then
                            PM = PN : PN = PM.Next_j
                        ElseIf PN.j = PK.j Then
                            GetValue = -2 : Exit Function
                        Else
                            PM.Next_j = PK : PK.Previous_j = PM
                            PK.Next_j = PN : PN.Previous_j = PK
                            Exit Do
                        End If
                    Loop
                    ' The walk ran off the end without finding a larger column, so the node is
                    ' appended after the tail PM.
                    If PN Is Nothing Then
                        PM.Next_j = PK : PK.Previous_j = PM
                    End If
                End If
            End If
            ' The same ordered insertion in the column list, keyed on the row index i instead of
            ' the column index j.
            PM = Col(PK.j)
            If PM Is Nothing Then
                Col(PK.j) = PK
            Else
                If PM.i > PK.i Then
                    PK.Next_i = PM
                    PM.Previous_i = PK
                    Col(PK.j) = PK
                ElseIf PM.i = PK.i Then
                    GetValue = -2 : Exit Function
                Else
                    Dim PN As ClassSparseMatrix = PM.Next_i
                    Do While PN IsNot Nothing
                        If PN.i < PK.i Then
                            PM = PN : PN = PM.Next_i
                        ElseIf PN.i = PK.i Then
                            GetValue = -2 : Exit Function
                        Else
                            PM.Next_i = PK : PK.Previous_i = PM
                            PN.Previous_i = PK : PK.Next_i = PN
                            Exit Do
                        End If
                    Loop
                    If PN Is Nothing Then
                        PM.Next_i = PK : PK.Previous_i = PM
                    End If
                End If
            End If
            ' Sum_ advances only after both links succeed, so A(0..Sum_-1) are exactly the linked
            ' nodes.
            A(Sum_) = PK
            Sum_ = Sum_ + 1
        Next
        GetValue = 1
    End Function
    ''' <summary>
    ''' Y = A·B, one row list per entry of Y: B needs indices 0..n and Y 0..m, a row with no nodes
    ''' gives 0, and the cost grows with the number of nonzeros rather than (m+1)(n+1).
    ''' </summary>
    Public Sub Mul(ByRef B() As Double, ByRef Y() As Double)
        Dim i As Integer
        Dim PE As ClassSparseMatrix
        Dim Yi As Double
        For i = 0 To m
            PE = Row(i)
            Yi = 0
            Do While PE IsNot Nothing
                Yi = Yi + PE.Value * B(PE.j) : PE = PE.Next_j
            Loop
            Y(i) = Yi
        Next
    End Sub
    ''' <summary>
    ''' Y = Aᵀ·B, walking column lists: B needs indices 0..m and Y 0..n, and Y(i) is the dot product
    ''' of column i with B.
    ''' </summary>
    Public Sub MulT(ByRef B() As Double, ByRef Y() As Double)
        Dim i As Integer
        Dim PE As ClassSparseMatrix
        Dim Yi As Double
        For i = 0 To n
            PE = Col(i)
            Yi = 0
            Do While PE IsNot Nothing
                Yi = Yi + PE.Value * B(PE.i) : PE = PE.Next_i
            Loop
            Y(i) = Yi
        Next
    End Sub
    ''' <summary>
    ''' Same product as the vector MulT but takes B as an (m+1)×1 column and returns a new (n+1)×1
    ''' column.
    ''' </summary>
    Public Function MulT(ByRef B(,) As Double) As Double(,)
        Dim i As Integer
        Dim PE As ClassSparseMatrix
        Dim Yi As Double
        Dim Y(n, 0) As Double
        For i = 0 To Me.n
            PE = Col(i)
            Yi = 0
            Do While PE IsNot Nothing
                Yi = Yi + PE.Value * B(PE.i, 0) : PE = PE.Next_i
            Loop
            Y(i, 0) = Yi
        Next
        Return Y
    End Function
    ''' <summary>
    ''' Returns the 1×(m+1) row b·Aᵀ for a row vector B: entry i is row i of A dotted with B(0, ·),
    ''' which needs B(0, 0..n).
    ''' </summary>
    Public Function MulT2(ByRef B(,) As Double) As Double(,)
        Dim i As Integer
        Dim PE As ClassSparseMatrix
        Dim Yi As Double
        Dim Y(0, m) As Double
        For i = 0 To Me.m
            PE = Row(i)
            Yi = 0
            Do While PE IsNot Nothing
                Yi = Yi + PE.Value * B(0, PE.j) : PE = PE.Next_j
            Loop
            Y(0, i) = Yi
        Next
        Return Y
    End Function

    ''' <summary>
    ''' Returns the 1×(n+1) row b·A for a row vector B: entry i is column i of A dotted with B(0,
    ''' ·), which needs B(0, 0..m).
    ''' </summary>
    Public Function Mul2(ByRef B(,) As Double) As Double(,)
        Dim i As Integer
        Dim PE As ClassSparseMatrix
        Dim Yi As Double
        Dim Y(0, n) As Double
        For i = 0 To Me.n
            PE = Col(i)
            Yi = 0
            Do While PE IsNot Nothing
                Yi = Yi + PE.Value * B(0, PE.i) : PE = PE.Next_i
            Loop
            Y(0, i) = Yi
        Next
        Return Y
    End Function
    ''' <summary>
    ''' Conjugate gradients on AᵀA·x = Aᵀb: search directions are built from Aᵀr, while steps and
    ''' stopping use the real residual r = b − A·x, updated by recurrence. Returns False only for a
    ''' non-square matrix or wrong B or X lengths.
    ''' </summary>
    Public Function SolveLineEquation_CGNR(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Boolean
        Dim i, j As Integer
        Dim R(), Z(), Q(), NQ(), PHI(), Xm() As Double
        Dim Ta, BetaT, BetaB, AlphaA, A As Double
        If m <> n Or B.Length <> m + 1 Or X.Length <> n + 1 Then Return False
        ReDim R(n), Z(n), Q(n), NQ(n), PHI(n), Xm(n)
        ' The local A, a Double, hides the field A here and holds the smallest squared residual
        ' norm found so far.
        Call Mul(X, Q) : A = 0 : j = 0
        For i = 0 To n
            AlphaA = B(i) - Q(i) : R(i) = AlphaA : Xm(i) = X(i) : A = A + AlphaA * AlphaA
        Next
        ' When the start already meets the tolerance, the loop is skipped: Error_ returns that
        ' squared norm, LoopSum returns 0 and X returns a copy of itself.
        If A > Error_ Then
            Call MulT(R, Q) : Ta = 0
            For i = 0 To n
                Ta = Ta + Q(i) * Q(i)
            Next
            Do While j < LoopSum And A > Error_
                ' From the second pass on, AlphaA becomes ‖Aᵀr_new‖² / ‖Aᵀr_old‖², because BetaT
                ' was set to the previous Ta at the end of the prior pass.
                If j > 0 Then
                    Call MulT(R, Q) : Ta = 0
                    For i = 0 To n
                        Ta = Ta + Q(i) * Q(i)
                    Next
                    AlphaA = Ta / BetaT
                End If
                ' On the first pass Z is all zeros, so whatever AlphaA holds from the setup loop
                ' drops out and Z starts as Aᵀr.
                For i = 0 To n
                    Z(i) = Q(i) + AlphaA * Z(i)
                Next
                Call Mul(Z, NQ) : BetaT = 0
                For i = 0 To n
                    BetaT = BetaT + NQ(i) * NQ(i)
                Next
                ' Step length ‖Aᵀr‖² / ‖A·Z‖²; after this BetaT holds ‖A·Z‖² until it is reset to
                ' Ta below.
                AlphaA = Ta / BetaT : BetaB = 0
                For i = 0 To n
                    X(i) = X(i) + AlphaA * Z(i) : PHI(i) = R(i) : R(i) = R(i) - AlphaA * NQ(i)
                    BetaB = BetaB + R(i) * R(i)
                Next
                ' Xm records the best iterate; X keeps moving, so a pass whose residual grows does
                ' not lose the earlier best.
                If BetaB <= A Then
                    A = BetaB : Find_Index = j
                    For i = 0 To n : Xm(i) = X(i) : Next
                End If
                BetaT = Ta : j = j + 1
            Loop

        End If
        ' Because X is ByRef, X = Xm makes the caller's variable refer to the Xm array holding the
        ' best iterate.
        Error_ = A : LoopSum = j : X = Xm : Return True
    End Function
    ''' <summary>
    ''' Conjugate gradients in the form that minimises the error over directions built from Aᵀr:
    ''' each pass steps by ‖r‖² / ‖Z‖² along Z, and r is updated by recurrence.
    ''' </summary>
    Public Function SolveLineEquation_CGNE(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Boolean
        Dim i, j As Integer
        Dim R(), Z(), Q(), Xm() As Double
        Dim BetaT, A As Double
        ' B only needs at least m+1 entries here, while X must have exactly n+1.
        If m <> n Or B.Length <= m Or X.Length <> n + 1 Then Return False
        ReDim R(n), Z(n), Q(n), Xm(n)
        Call Mul(X, Q) : A = 0 : j = 0
        For i = 0 To n
            R(i) = B(i) - Q(i) : A = A + R(i) * R(i) : Xm(i) = X(i)
        Next
        If A > Error_ Then
            ' Beta starts at 0 so that the first direction is Z = Aᵀr, and Alpha starts at the
            ' initial ‖r‖².
            Dim Alpha As Double = A, Beta As Double = 0
            Do While j < LoopSum And A > Error_
                Call MulT(R, Q)
                If j > 0 Then
                    Alpha = 0
                    For i = 0 To n
                        Alpha = Alpha + R(i) * R(i)
                    Next
                    ' BetaT holds the previous ‖r‖² (set below), so Beta = ‖r_new‖² / ‖r_old‖².
                    Beta = Alpha / BetaT
                End If
                BetaT = 0
                For i = 0 To n
                    Z(i) = Q(i) + Beta * Z(i) : BetaT = BetaT + Z(i) * Z(i)
                Next
                ' Beta is reused as the step length ‖r‖² / ‖Z‖²; Q then holds A·Z for the residual
                ' update.
                Beta = Alpha / BetaT : Call Mul(Z, Q)
                BetaT = Alpha : Alpha = 0
                For i = 0 To n
                    X(i) = X(i) + Beta * Z(i) : R(i) = R(i) - Beta * Q(i) : Alpha = Alpha + R(i) * R(i)
                Next
                If Alpha <= A Then
                    A = Alpha : Find_Index = j
                    For i = 0 To n : Xm(i) = X(i) : Next
                End If
                j = j + 1
            Loop
        End If
        Error_ = A : LoopSum = j : X = Xm : Return True
    End Function
    ''' <summary>
    ''' Runs plain conjugate gradients when A passes a symmetry test, otherwise biconjugate
    ''' gradients with a shadow residual. Returns False only for a size mismatch, and Error_ returns
    ''' the smallest recurrence residual rather than one recomputed from X.
    ''' </summary>
    Public Function SolveLineEquation_BICG(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Boolean
        If m <> n Or X.Length <> n + 1 Or B.Length <= m Then Return False
        Dim i, j As Integer
        Dim rot, rot1, rot2, rau, rau0, Temp As Double
        Dim r(), rb(), p(), p1(), Zb(), Sx0() As Double
        ReDim r(n), rb(n), p(n), p1(n), Zb(n), Sx0(n)
        Dim Ok As Boolean = True
        Dim PM, PN As ClassSparseMatrix
        ' Symmetry test: row i and column i are walked together and must agree node by node in
        ' position (PM.j = PN.i) and in exact Double value; a column with no nodes is accepted
        ' only if the matching row is empty too.
        For i = 0 To n
            PN = Col(i) : PM = Row(i)
            If PN Is Nothing Then
                If PM Is Nothing Then Continue For
                Ok = False : Exit For
            Else
                Do While PN IsNot Nothing
                    If PM Is Nothing OrElse PM.j <> PN.i OrElse PM.Value <> PN.Value Then
                        Ok = False : Exit For
                    End If
                    PN = PN.Next_i : PM = PM.Next_j
                Loop
            End If
        Next

        ' Sx0 is the running iterate and r, p start as the residual b − A·x; rot relies on VB's
        ' zero initialisation of Doubles.
        For i = 0 To n : Sx0(i) = X(i) : Next
        Call Mul(Sx0, r)
        For i = 0 To n
            Temp = B(i) - r(i)
            p(i) = Temp : r(i) = Temp : rot = rot + Temp * Temp
        Next
        ' rau carries r·r in the symmetric branch and r·r̃ in the other; at the start both equal
        ' ‖r‖² because the shadow starts as r.
        j = 0 : rau = rot
        If Ok Then
            Do While rot > Error_ And j < LoopSum
                Call Mul(p, p1)
                rot1 = 0
                For i = 0 To n
                    rot1 = rot1 + p1(i) * p(i)
                Next
                ' rot1 becomes the step α = rau / (p·A·p).
                rot1 = rau / rot1
                rot2 = 0
                For i = 0 To n
                    r(i) = r(i) - rot1 * p1(i) : rot2 = rot2 + r(i) * r(i)
                Next
                ' rau0 is the direction weight ‖r_new‖² / ‖r_old‖², and rau then keeps the new
                ' value for the next pass.
                rau0 = rot2 / rau : rau = rot2
                For i = 0 To n
                    Sx0(i) = Sx0(i) + rot1 * p(i) : p(i) = r(i) + rau0 * p(i)
                Next
                ' X is copied only when this pass's recurrence residual is no larger than the
                ' best, so X always holds the best iterate seen.
                If rot2 <= rot Then
                    rot = rot2
                    For i = 0 To n : X(i) = Sx0(i) : Next
                End If
                j = j + 1
            Loop
        Else
            ' Shadow residual rb and shadow direction p1 start equal to r and p, which makes the
            ' first step match the symmetric case.
            For i = 0 To n
                rb(i) = r(i) : p1(i) = p(i)
            Next
            Do While rot > Error_ And j < LoopSum
                Call Mul(p, Zb)
                rot1 = 0
                For i = 0 To n
                    rot1 = rot1 + Zb(i) * p1(i)
                Next
                rot1 = rau / rot1
                For i = 0 To n
                    r(i) = r(i) - rot1 * Zb(i)
                Next
                ' The shadow vectors are advanced with Aᵀ, using the same α as the primary
                ' residual; Zb is reused as the buffer for both products.
                Call MulT(p1, Zb)
                Temp = 0 : rot2 = 0
                For i = 0 To n
                    rb(i) = rb(i) - rot1 * Zb(i) : Temp = Temp + r(i) * rb(i)
                Next
                ' rau0 = (r·r̃)_new / (r·r̃)_old weights both the primary and shadow directions.
                rau0 = Temp / rau : rau = Temp
                For i = 0 To n
                    Sx0(i) = Sx0(i) + rot1 * p(i) : p(i) = r(i) + rau0 * p(i)
                    p1(i) = rb(i) + rau0 * p1(i) : rot2 = rot2 + r(i) * r(i)
                Next
                If rot2 <= rot Then
                    rot = rot2 : Find_Index = j
                    For i = 0 To n : X(i) = Sx0(i) : Next
                End If
                j = j + 1
            Loop
        End If
        LoopSum = j : Error_ = rot
        Return True
    End Function
    ''' <summary>
    ''' Stabilised biconjugate gradients: each pass takes a BiCG step with weight α and then a
    ''' one-parameter minimal-residual step with weight ω. The vector r never changes after setup
    ''' and serves as the fixed shadow, while rb is the working residual.
    ''' </summary>
    Public Function SolveLineEquation_BICGS(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Boolean
        If m <> n Or X.Length <> n + 1 Or B.Length <= n Then Return False
        Dim i, j As Integer
        Dim rot, rot1, rot2, rau, rau0, Temp As Double
        Dim r(), rb(), p(), Zb(), S(), Sx(), Sx0() As Double
        ReDim r(n), rb(n), p(n), Zb(n), S(n), Sx(n), Sx0(n)
        Call Mul(X, Sx)
        Temp = 0
        For i = 0 To n
            ' rot and r hold the initial residual, Temp its squared norm; Temp then tracks the
            ' best squared residual.
            Sx0(i) = X(i) : rot = B(i) - Sx(i) : Temp = Temp + rot * rot
            r(i) = rot : rb(i) = rot
        Next
        j = 0 : rau = 0
        ' The count test is <=, so up to LoopSum + 1 passes can run.
        Do While j <= LoopSum And Temp > Error_
            rot = 0
            For i = 0 To n
                rot = rot + r(i) * rb(i)
            Next
            ' Direction weight β = ρ_new / (ω·(A·p)·r̂), which equals (ρ_new/ρ_old)(α/ω); on the
            ' first pass rau is 0, so p becomes rb.
            If j <> 0 Then rau = rot / (rot1 * rot2)
            rau0 = rot
            For i = 0 To n
                ' S still holds A·p from the previous pass here, so p − ω·S is the old direction
                ' corrected by the previous ω.
                p(i) = rb(i) + rau * (p(i) - rot1 * S(i))
            Next
            Call Mul(p, S)
            rot2 = 0 : For i = 0 To n : rot2 = rot2 + S(i) * r(i) : Next
            ' α = ρ / (A·p · r̂), with rau0 holding ρ.
            rau = rau0 / rot2
            For i = 0 To n : Zb(i) = rb(i) - rau * S(i) : Next
            Call Mul(Zb, Sx)
            rot1 = 0 : rot = 0
            For i = 0 To n
                rot1 = rot1 + Zb(i) * Sx(i) : rot = rot + Sx(i) * Sx(i)
            Next
            ' ω = (s·A·s) / ‖A·s‖², the weight that minimises ‖s − ω·A·s‖.
            rot1 = rot1 / rot : rot = 0
            For i = 0 To n
                ' Both weights go into the iterate: x += α·p + ω·s, and the new residual is s −
                ' ω·A·s.
                rb(i) = Zb(i) - rot1 * Sx(i) : Sx0(i) = Sx0(i) + (rau * p(i) + rot1 * Zb(i))
                rot = rot + rb(i) * rb(i)
            Next
            If rot <= Temp Then
                Temp = rot : Find_Index = j
                For i = 0 To n : X(i) = Sx0(i) : Next
            End If
            j = j + 1
        Loop
        LoopSum = j : Error_ = Temp
        Return True
    End Function
    ''' <summary>
    ''' Conjugate gradients for symmetric A: returns 0 for a size mismatch, -1 when the symmetry
    ''' test fails, and 1 after iterating; the residual is updated by recurrence.
    ''' </summary>
    Public Function SolveLineEquation_CG(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Integer
        If m <> n Or X.Length <> n + 1 Or B.Length <= m Then Return 0
        Dim j As Integer
        Dim r(), XS(), p(), Sxk() As Double
        ReDim r(n), XS(n), p(n), Sxk(n)
        Dim PM, PN As ClassSparseMatrix
        ' Row j and column j must have the same nodes in the same order with exactly equal values,
        ' and both lists must end together; any difference returns -1 before X is touched.
        For j = 0 To n
            PN = Col(j) : PM = Row(j)

            If PN Is Nothing Then
                If PM Is Nothing Then Continue For
                Return -1
            ElseIf PM Is Nothing Then
                Return -1
            End If
            Do While PN IsNot Nothing
                If PN.i <> PM.j OrElse PN.Value <> PM.Value Then Return -1
                PN = PN.Next_i : PM = PM.Next_j
                If PN Is Nothing Then
                    If PM Is Nothing Then Exit Do
                    Return -1
                ElseIf PM Is Nothing Then
                    Return -1
                End If
            Loop
        Next
        Dim pap, z0, z, zb, Err_xk As Double
        Dim Sum_Loop As Integer
        pap = 0
        Call Mul(X, XS)
        For j = 0 To n
            Sxk(j) = X(j)
            Err_xk = B(j) - XS(j) : r(j) = Err_xk : pap = pap + Err_xk * Err_xk
        Next
        ' z0 = 1 with p still all zeros makes the first direction p = r; afterwards z0 and z hold
        ' the old and new ‖r‖².
        Sum_Loop = 0 : z0 = 1 : z = pap
        Do While Sum_Loop < LoopSum And pap > Error_
            Sum_Loop = Sum_Loop + 1 : zb = z / z0
            For j = 0 To n
                p(j) = r(j) + zb * p(j)
            Next
            Call Mul(p, XS)
            zb = 0
            For j = 0 To n
                zb = zb + p(j) * XS(j)
            Next
            ' zb is reused as the step α = ‖r‖² / (p·A·p).
            zb = z / zb
            z0 = z
            z = 0
            For j = 0 To n
                Sxk(j) = Sxk(j) + zb * p(j)
                Err_xk = r(j) - zb * XS(j) : r(j) = Err_xk : z = z + Err_xk * Err_xk
            Next
            If z <= pap Then
                pap = z
                For j = 0 To n : X(j) = Sxk(j) : Next
                ' Sum_Loop was already incremented, so subtracting one gives the zero-based pass
                ' index.
                Find_Index = Sum_Loop - 1
            End If
        Loop
        LoopSum = Sum_Loop : Error_ = pap : Return 1
    End Function
    ''' <summary>
    ''' Returns A·B as a new (m+1)×1 column for B given as an (n+1)×1 column.
    ''' </summary>
    Public Function Mul(ByRef B(,) As Double) As Double(,)
        Dim i As Integer
        Dim PE As ClassSparseMatrix
        Dim Yi As Double
        Dim X(m, 0) As Double
        For i = 0 To Me.m
            PE = Row(i)
            Yi = 0
            Do While PE IsNot Nothing
                Yi = Yi + PE.Value * B(PE.j, 0) : PE = PE.Next_j
            Loop
            X(i, 0) = Yi
        Next
        Return X
    End Function
    ''' <summary>
    ''' Solves symmetric A·X = B by an LDLᵀ factorisation of the lower profile (columns up to the
    ''' diagonal); upper entries are never read. Returns -2 for a size mismatch, 0 when a row is
    ''' empty or has no usable entry or the first pivot is within Error_, and 1 after solving. B is
    ''' overwritten, and Error_ is only an input here.
    ''' </summary>
    Public Function SolveLineEquationLDL(ByRef B() As Double, ByRef X() As Double, ByRef Error_ As Double) As Integer
        If B.Length <> n + 1 Or m <> n Then Return -2
        Dim PM As ClassSparseMatrix
        Dim Sum_ As Integer = n
        Dim i, j, k, k1, j1, j2, SM, SN, SK As Integer
        Dim We() As Integer
        Dim C, W As Double
        ReDim We(n + 1)
        '*******************记录第i行第一个非零元的位置**********************
        j = n
        ' Scanning from the last row up, j keeps the smallest first-usable column seen so far, so
        ' We(i) is never larger than We(i+1) and a row's profile can reach further left than its
        ' own first nonzero.
        For i = n To 0 Step -1
            PM = Row(i)
            If PM Is Nothing Then Return 0
            Do While PM.j < j
                C = Math.Abs(PM.Value)
                ' Entries with magnitude at or below Error_ do not start the profile, but they are
                ' still copied into D later if they fall inside it.
                If C <= Error_ Then
                    PM = PM.Next_j
                    If PM Is Nothing Then Return 0
                    ' Only entries at or left of the diagonal count; reaching one beyond the
                    ' diagonal leaves this row's start unchanged.
                    If PM.j > i Then PM = Nothing : Exit Do
                Else
                    Exit Do
                End If
            Loop
            If PM IsNot Nothing AndAlso PM.j < j Then j = PM.j
            ' Sum_ ends as total stored entries minus one: for n = 2 with rows starting at columns
            ' 0, 0, 1 it is 2 + 0 + 1 + 1 = 4, so D gets 5 slots.
            We(i) = j : Sum_ = Sum_ + (i - j)
        Next

        '*******************记录第i行第一个非零元的值**********************
        Dim D(Sum_) As Double
        ' k holds the pending profile start of row i, because We(i+1) is overwritten with an
        ' offset before row i+1 is read.
        Sum_ = 0 : k = We(0)
        For i = 0 To n
            j = k
            PM = Row(i)
            Do While PM.j < j
                PM = PM.Next_j
            Loop
            ' Copies row i's entries from the profile start through the diagonal into D, placed by
            ' their column offset; profile positions with no node stay 0.
            Do While PM.j <= i
                j1 = PM.j - j + Sum_
                D(j1) = PM.Value
                PM = PM.Next_j
                If PM Is Nothing Then Exit Do
            Loop
            ' After this pass We(i+1) is the D offset one past row i: in the n = 2 example We
            ' becomes 0, 1, 3, 5.
            Sum_ = Sum_ + i - j + 1 : k = We(i + 1) : We(i + 1) = Sum_
        Next
        ' From here We(i) is where row i starts in D, We(i+1) − 1 is its diagonal, and i + 1 −
        ' (We(i+1) − We(i)) is its first stored column.
        We(0) = 0
        C = Math.Abs(D(0))
        If C <= Error_ Then Return 0

        ' Row by row, each stored off-diagonal becomes L(i,k1) = (A(i,k1) − Σ d(t)·L(i,t)·L(k1,t))
        ' / d(k1), and the diagonal becomes d(i) = A(i,i) − Σ d(t)·L(i,t)², overwriting D in
        ' place.
        For i = 1 To n
            j2 = We(i + 1) : j = We(i)
            k1 = i + 1 - (j2 - j) : k = j : SM = k1
            Do While k1 < i
                W = D(j)
                SN = We(k1) : j1 = k1 + 1 - (We(k1 + 1) - SN)
                ' The sum only covers columns inside both row i's and row k1's profiles, so SN and
                ' SK are moved to the larger of the two start columns.
                If SM > j1 Then
                    SN = SN + SM - j1 : j1 = SM : SK = k
                Else
                    SK = k + j1 - SM
                End If
                Do While j1 < k1
                    W = W - D(We(j1 + 1) - 1) * D(SK) * D(SN)
                    j1 = j1 + 1 : SK = SK + 1 : SN = SN + 1
                Loop
                ' The divisor is d(k1), the already factored diagonal of row k1.
                D(j) = W / D(We(k1 + 1) - 1)
                k1 = k1 + 1 : j = j + 1
            Loop
            W = D(We(i + 1) - 1)
            Do While SM < i
                C = D(k)
                W = W - D(We(SM + 1) - 1) * C * C
                SM = SM + 1 : k = k + 1
            Loop
            D(We(i + 1) - 1) = W
        Next
        ' Forward substitution with unit-lower L, overwriting B with L⁻¹·B; only columns inside
        ' row i's profile contribute.
        For i = 0 To n
            W = B(i) : j = We(i)
            k = i + 1 - (We(i + 1) - j)
            Do While k < i
                W = W - D(j) * B(k)
                k = k + 1 : j = j + 1
            Loop
            B(i) = W
        Next
        ' Back substitution X(i) = B(i)/d(i) − Σ L(k,i)·X(k) over later rows k; L(k,i) is read
        ' from row k, and only when column i lies inside row k's profile.
        For i = n To 0 Step -1
            W = B(i) / D(We(i + 1) - 1)
            For k = i + 1 To n
                j2 = We(k) : k1 = k + 1 - (We(k + 1) - j2)
                If k1 <= i Then W = W - D(j2 + i - k1) * X(k)
            Next
            X(i) = W
        Next
        Return 1
    End Function
    ''' <summary>
    ''' Product-type BiCG with two weights per pass: the single-weight step is used on the first
    ''' pass and on the first Type_m passes of every Type_m + Type_l cycle, and a two-weight
    ''' least-squares step on the rest. RR is the fixed shadow residual; after the loop Error_ is
    ''' recomputed as the true squared residual of the returned X.
    ''' </summary>
    Public Function SolveLineEquation_GPBICG(ByRef B() As Double, ByRef X() As Double, ByRef Type_m As Integer, ByRef Type_l As Integer, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef Find_Index As Integer) As Integer
        If B.Length <> n + 1 Or m <> n Then Return -1
        Dim i As Integer
        Dim X1() As Double
        Dim RR() As Double
        Dim R() As Double
        Dim P() As Double
        Dim RP() As Double
        Dim Y() As Double
        Dim Y1() As Double
        Dim Z() As Double
        Dim Z1() As Double
        Dim XX() As Double
        Dim XXi() As Double
        Dim PP() As Double
        Dim VX() As Double
        ReDim X1(n), RR(n), R(n), P(n), RP(n), Y(n), Y1(n), Z(n), Z1(n), XX(n), XXi(n), PP(n), VX(n)
        Call Mul(X, XXi)
        Dim AA, RHO, RHO1, GETA, GETA1 As Double
        RHO = 0
        For i = 0 To n
            X1(i) = X(i) : AA = B(i) - XXi(i) : R(i) = AA : RR(i) = AA
            RHO = RHO + AA * AA
        Next
        Dim NLoop As Integer = 0
        ' RHO1 carries r·r̃ between passes, while RHO is the best squared residual norm and drives
        ' the stopping test.
        RHO1 = RHO
        Dim ss, zz, zy, aa1, aa2, DOT_AB, ETA As Double
        Dim kesu As Integer = 0
        Do While NLoop < LoopSum And RHO > Error_
            ' GETA is 0 and Z1 empty on the first pass, so P starts as R.
            For i = 0 To n : P(i) = R(i) + GETA * (P(i) - Z1(i)) : Next
            Call Mul(P, PP)
            GETA1 = 0 : For i = 0 To n : GETA1 = GETA1 + RR(i) * PP(i) : Next
            ' GETA1 is the BiCG step α = (r·r̃) / (r̃·A·p).
            GETA1 = RHO1 / GETA1
            For i = 0 To n
                Y(i) = R(i) - GETA1 * PP(i)
                Z(i) = RP(i) - Y(i) - GETA1 * XX(i)
            Next
            Call Mul(Y, VX)
            aa1 = 0 : aa2 = 0
            For i = 0 To n
                aa1 = aa1 + VX(i) * VX(i) : aa2 = aa2 + VX(i) * Y(i)
            Next
            ' VB's Or evaluates both sides, so Type_m + Type_l must be nonzero even though kesu =
            ' 0 already picks this branch. With Type_m = 1 and Type_l = 1, passes 0, 2, 4 take the
            ' single-weight step and passes 1, 3, 5 the two-weight step.
            If kesu = 0 Or (kesu Mod (Type_l + Type_m)) < Type_m Then
                ' Single weight ζ = (A·y·y) / ‖A·y‖², minimising ‖y − ζ·A·y‖.
                DOT_AB = aa2 / aa1
                For i = 0 To n
                    Z1(i) = DOT_AB * PP(i) : Y1(i) = DOT_AB * R(i) - GETA1 * Z1(i) : R(i) = Y(i) - DOT_AB * VX(i)
                Next
            Else
                ss = 0 : zy = 0 : zz = 0
                For i = 0 To n
                    ss = ss + Z(i) * VX(i)
                    zz = zz + Z(i) * Z(i)
                    zy = zy + Z(i) * Y(i)
                Next
                ' Two weights from the 2×2 normal equations for minimising ‖y − ζ·A·y − η·z‖; AA
                ' is the determinant, so collinear A·y and z make it zero.
                AA = aa1 * zz - ss * ss : ETA = (aa1 * zy - ss * aa2) / AA : DOT_AB = (zz * aa2 - zy * ss) / AA
                For i = 0 To n
                    Z1(i) = DOT_AB * PP(i) + ETA * (RP(i) - R(i) + GETA * Z1(i))
                    Y1(i) = DOT_AB * R(i) + ETA * Y1(i) - GETA1 * Z1(i)
                    R(i) = Y(i) - ETA * Z(i) - DOT_AB * VX(i)
                Next
            End If

            AA = 0
            For i = 0 To n : AA = AA + R(i) * RR(i) : Next
            ' New β = α·(r·r̃)_new / (ζ·(r·r̃)_old), computed before RHO1 takes the new dot
            ' product.
            GETA = GETA1 * AA / (DOT_AB * RHO1)
            RHO1 = AA : AA = 0
            For i = 0 To n
                X1(i) = X1(i) + (GETA1 * P(i) + Y1(i))
                XX(i) = VX(i) + GETA * PP(i)
                AA = AA + R(i) * R(i)
            Next
            If AA <= RHO Then
                RHO = AA
                For i = 0 To n : X(i) = X1(i) : Next
                Find_Index = kesu
                If RHO <= Error_ Then Exit Do
            End If
            ' RP keeps this pass's Y for the z and correction terms of the next pass.
            For i = 0 To n
                RP(i) = Y(i)
            Next
            NLoop = NLoop + 1 : kesu = kesu + 1
        Loop

        ' Recomputes b − A·X for the best X instead of reporting the recurrence value, so Error_
        ' matches the returned vector.
        Call Mul(X, X1) : Error_ = 0
        For i = 0 To n : AA = B(i) - X1(i) : Error_ = Error_ + AA * AA : Next
        LoopSum = NLoop : Return 1
    End Function
    ''' <summary>
    ''' Cyclic row projection: pass k takes row k mod (n+1) and moves X along that row so as to
    ''' satisfy its equation, scaled by w, then measures the full residual and keeps the best X.
    ''' </summary>
    Public Function SolveLineEquation_NESOR(ByRef B() As Double, ByRef X() As Double, ByRef w As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef Find_Index As Integer) As Integer
        If n <> m Or m + 1 <> B.Length Then Return -1
        Dim NLoop As Integer = 0
        Dim i, nj As Integer
        Dim C, D As Double
        Dim E As Double
        Dim Sx_k(n), Sx_k1(n) As Double
        Dim F As ClassSparseMatrix

        For i = 0 To n
            Sx_k(i) = X(i)
        Next
        nj = 0
        ' The huge starting value makes the first measured residual count as the best.
        C = 1.0E+200
        Do While NLoop < LoopSum And C > Error_
            ' Row nj is rebuilt into a dense vector by searching each column list for row nj,
            ' which costs a walk over the stored nonzeros per pass.
            For i = 0 To n
                F = Col(i)
                E = 0
                Do While F IsNot Nothing
                    If F.i < nj Then
                        F = F.Next_i
                    ElseIf F.i = nj Then
                        E = F.Value : Exit Do
                    Else
                        Exit Do
                    End If
                Loop
                Sx_k1(i) = E
            Next
            E = 0
            D = 0
            For i = 0 To n
                E = E + Sx_k1(i) * Sx_k(i) : D = D + Sx_k1(i) * Sx_k1(i)
            Next
            ' Step (b_nj − a·x) / ‖a‖² times w: for a = (2, 0), x = (0, 0), b_nj = 4 and w = 1, E
            ' = 4/4 = 1 and x becomes (2, 0), which satisfies that row.
            E = w * (B(nj) - E) / D
            For i = 0 To n : Sx_k(i) += E * Sx_k1(i) : Next
            ' Sx_k1 is reused to hold A·x, which is why the row is rebuilt at the start of each
            ' pass.
            Mul(Sx_k, Sx_k1)
            D = 0
            For i = 0 To n
                E = B(i) - Sx_k1(i) : D = D + E * E
            Next
            If C >= D Then
                C = D : Find_Index = NLoop
                For i = 0 To n
                    X(i) = Sx_k(i)
                Next
            End If
            nj += 1
            If nj > n Then nj = 0
            NLoop = NLoop + 1
        Loop
        LoopSum = NLoop : Error_ = C : Return 1
    End Function
    ''' <summary>
    ''' Cyclic column correction: pass k adjusts only X(k mod (n+1)), by w times the value that
    ''' minimises the residual along column k, keeping the residual D up to date and the best X.
    ''' Error_ is recomputed from the returned X at the end.
    ''' </summary>
    Public Function SolveLineEquation_NRSOR(ByRef B() As Double, ByRef X() As Double, ByRef w As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef Find_Index As Integer) As Integer
        If n <> m Or m + 1 <> B.Length Then Return -1
        Dim NLoop As Integer = 0
        Dim i, nj As Integer
        Dim E, C, C1 As Double
        Dim Sx_k(n), Sx_b(n), D() As Double
        ReDim D(n)
        Dim F As ClassSparseMatrix
        E = 0
        Call Mul(X, Sx_b)
        For i = 0 To n
            Sx_k(i) = X(i) : D(i) = B(i) - Sx_b(i) : E = E + D(i) * D(i)
        Next
        nj = 0
        Do While NLoop < LoopSum And E > Error_
            For i = 0 To n
                ' Column nj is rebuilt into Sx_b by searching each row list for column nj.
                F = Row(i) : C = 0
                Do While F IsNot Nothing
                    If F.j < nj Then
                        F = F.Next_j
                    ElseIf F.j = nj Then
                        C = F.Value : Exit Do
                    Else
                        Exit Do
                    End If
                Loop
                Sx_b(i) = C
            Next
            C = 0 : C1 = 0
            For i = 0 To n
                C = C + Sx_b(i) * D(i) : C1 = C1 + Sx_b(i) * Sx_b(i)
            Next
            ' Minimising ‖D − c·a‖ over c gives c = (a·D) / ‖a‖²; only entry nj of the iterate
            ' changes, scaled by w.
            C = w * C / C1 : Sx_k(nj) = Sx_k(nj) + C
            Mul(Sx_k, Sx_b)
            C1 = 0
            For i = 0 To n
                D(i) = B(i) - Sx_b(i) : C1 = C1 + D(i) * D(i)
            Next
            If E >= C1 Then
                E = C1 : Find_Index = NLoop
                For i = 0 To n : X(i) = Sx_k(i) : Next
            End If
            nj += 1 : If nj > n Then nj = 0
            NLoop = NLoop + 1
        Loop
        Mul(X, Sx_b) : E = 0
        For i = 0 To n
            C = B(i) - Sx_b(i) : E = E + C * C
        Next
        LoopSum = NLoop : Error_ = E : Return 1
    End Function
    ''' <summary>
    ''' Transpose-free quasi-minimal-residual iteration: pairs of half-steps share one α, computed
    ''' on even passes, and a smoothing with a cosine factor turns them into the iterate Sxk. The
    ''' true residual of Sxk is computed every pass and the best iterate is kept.
    ''' </summary>
    Public Function SolveLineEquation_TFQMR(ByRef B() As Double, ByRef X() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef Find_Index As Integer) As Integer
        If m <> n Or B.Length <> m + 1 Then Return -1
        Dim i, j As Integer
        Dim y(), y1(), r_star(), w(), v(), u(), d(), Sxk(), u_Sx_k() As Double
        Dim qtr, qt, dtate, err, tr0, ter0, tezi, qdelt, qU, qyita, dtate_1, Cs As Double
        ReDim y(n), y1(n), r_star(n), w(n), v(n), u(n), d(n), Sxk(n), u_Sx_k(n)
        j = 0
        Call Mul(X, v)
        tr0 = 0
        For i = 0 To n
            err = B(i) - v(i) : tr0 = tr0 + err * err : y(i) = err
            ' r_star is the fixed shadow vector; w and y start as the residual.
            r_star(i) = err : w(i) = err : Sxk(i) = X(i)
        Next
        If tr0 > Error_ Then
            Call Mul(y, v)
            For i = 0 To n : u(i) = v(i) : Next
            j = 0 : qtr = 0 : tezi = 0
            ' dtate starts as ‖r‖ (τ) and qdelt as r·r_star (ρ).
            dtate = Math.Sqrt(tr0) : qdelt = tr0
            Do While j < LoopSum And Error_ < tr0
                ' On even passes α = ρ / (u·r*) is computed and y1 takes the next half-step y −
                ' α·u.
                If j Mod 2 = 0 Then
                    err = 0
                    For i = 0 To n
                        err = err + u(i) * r_star(i)
                    Next
                    qt = qdelt / err : qU = qt
                    For i = 0 To n
                        y1(i) = y(i) - qt * u(i)
                    Next
                End If
                ' qtr is 0 on the first pass, so d starts equal to y.
                err = qtr * qtr * tezi / qt
                For i = 0 To n
                    d(i) = y(i) + d(i) * err
                Next
                ter0 = 0
                For i = 0 To n
                    err = w(i) - qt * v(i) : ter0 = ter0 + err * err
                Next
                dtate_1 = Math.Sqrt(ter0)
                ' Cs = τ / √(τ² + ‖w − α·v‖²) is the smoothing cosine; the new τ and the step
                ' Cs²·α follow from it.
                err = Math.Sqrt(Math.Pow(dtate, 2) + ter0)
                Cs = dtate / err
                dtate = Cs * dtate_1 : qyita = Cs * Cs * qt : qtr = -dtate_1 / err
                For i = 0 To n : Sxk(i) = Sxk(i) + qyita * d(i) : w(i) = w(i) - qt * v(i) : Next
                ' The true residual of the smoothed iterate decides whether X and Find_Index are
                ' updated, independently of the recurrences.
                Call Mul(Sxk, u_Sx_k)
                ter0 = 0
                For i = 0 To n
                    err = B(i) - u_Sx_k(i) : ter0 = ter0 + err * err
                Next
                If ter0 <= tr0 Then
                    tr0 = ter0 : Find_Index = j
                    For i = 0 To n : X(i) = Sxk(i) : Next
                    If tr0 <= Error_ Then Exit Do
                End If
                ' Odd passes finish the pair: ρ_new = w·r*, β = ρ_new / ρ_old, a new y1 and u,
                ' with v reset to A·y1.
                If j Mod 2 = 1 Then
                    ter0 = 0
                    For i = 0 To n
                        ter0 = ter0 + w(i) * r_star(i)
                    Next
                    err = qdelt : qdelt = ter0 : err = qdelt / err
                    For i = 0 To n
                        y1(i) = w(i) + err * y(i)
                    Next
                    Call Mul(y1, u_Sx_k)
                    For i = 0 To n
                        u(i) = u_Sx_k(i) + err * (v(i) + err * u(i))
                    Next
                    For i = 0 To n : v(i) = u_Sx_k(i) : Next
                Else
                    Call Mul(y1, v)
                End If
                For i = 0 To n : y(i) = y1(i) : Next

                ' tezi keeps the α used this pass for the next d weight, and qt is restored to the
                ' α from the last even pass.
                tezi = qt : qt = qU : j = j + 1

            Loop
        End If
        LoopSum = j : Error_ = tr0
        Return 1
    End Function
    ''' <summary>
    ''' Conjugate gradients squared with r recomputed as b − A·x after every update: R is the fixed
    ''' shadow, t, pt and p are the recurrence vectors. LoopSum is a Double here, and the count test
    ''' alone ends the loop unless the tolerance is met at an improving pass.
    ''' </summary>
    Public Function SolveLineEquation_CGS(ByRef B() As Double, ByRef X() As Double, ByRef LoopSum As Double, ByRef Error_ As Double, ByRef FindIndex As Integer) As Integer
        If m <> n Or B.Length <> m + 1 Then Return -1
        Dim i As Integer
        Dim R(), r0(), p(), pt(), Z(), Sxk(), t() As Double
        Dim uk1, qt, deta, deta_k, Temp As Double
        ReDim R(n), r0(n), p(n), pt(n), Z(n), Sxk(n), t(n)
        Call Mul(X, Sxk)
        deta = 0
        Dim j As Integer
        For i = 0 To n
            Z(i) = X(i) : Temp = B(i) - Sxk(i) : R(i) = Temp : r0(i) = Temp : p(i) = Temp
            t(i) = Temp : deta = deta + Temp * Temp
        Next
        If deta > Error_ Then
            uk1 = deta
            j = 0
            Do While j < LoopSum
                Call Mul(p, Sxk)
                qt = 0
                For i = 0 To n
                    qt = qt + Sxk(i) * R(i)
                Next
                ' α = ρ / (A·p · r̂), with uk1 holding ρ.
                qt = uk1 / qt
                For i = 0 To n
                    pt(i) = t(i) - qt * Sxk(i)
                    ' The iterate advances by α·(t + pt), covering both halves of the squared
                    ' step.
                    Z(i) = Z(i) + qt * (t(i) + pt(i))
                Next
                Call Mul(Z, Sxk)
                qt = 0 : deta_k = 0
                For i = 0 To n
                    ' r0 is the true residual, qt the new ρ = r·r̂, and deta_k its squared norm.
                    Temp = B(i) - Sxk(i) : r0(i) = Temp : qt = qt + Temp * R(i) : deta_k = deta_k + Temp * Temp
                Next
                If deta_k <= deta Then
                    deta = deta_k
                    For i = 0 To n : X(i) = Z(i) : Next
                    FindIndex = j
                    If deta <= Error_ Then Exit Do
                End If
                Temp = qt / uk1
                uk1 = qt
                For i = 0 To n
                    ' With β = ρ_new / ρ_old, t = r + β·pt and p = t + β·(pt + β·p).
                    t(i) = r0(i) + Temp * pt(i) : p(i) = t(i) + Temp * (pt(i) + Temp * p(i))
                Next
                j = j + 1

            Loop
        End If
        Error_ = deta : LoopSum = j : Return 1
    End Function
    ''' <summary>
    ''' Each pass makes two BiCG steps and then a two-weight minimal-residual correction (om1, om2)
    ''' over R and A·R. After each pass R is recomputed as b − A·x, so every comparison uses the
    ''' true residual.
    ''' </summary>
    Public Function SolveLineEquation_BICGS2(ByRef B() As Double, ByRef X() As Double, ByRef LoopSum As Double, ByRef Error_ As Double, ByRef FindIndex As Integer) As Integer
        If m <> n Or m + 1 <> B.Length Then Return -1
        Dim R(n) As Double, r0(n) As Double, p(n) As Double, s(n) As Double, Xm(n) As Double, r_t(n) As Double, st(n) As Double, Sxk(n) As Double
        ' With r_1 = 1, om2 = 1 and aplha still 0, the first β is 0, so p starts as R.
        Dim r_1 As Double = 1, om2 As Double = 1
        Dim r0_n, r0_n1, alphat, betat, aplha, qt, qt_min, om1, mu, nu, tau As Double
        Dim i As Integer
        Call Mul(X, Sxk)
        For i = 0 To n
            Xm(i) = X(i) : qt = B(i) - Sxk(i) : r0(i) = qt : R(i) = qt : qt_min = qt_min + qt * qt
        Next
        Dim loopl As Integer = 0 : r0_n1 = qt_min
        Do While qt_min > Error_ And loopl < LoopSum
            ' r_1 becomes −ω₂·ρ_old, so β = α·ρ_new / (−ω₂·ρ_old); r_1 then holds ρ_new for the
            ' next step.
            r_1 = -om2 * r_1 : r0_n = r0_n1 : betat = aplha * r0_n / r_1 : r_1 = r0_n
            For i = 0 To n
                p(i) = R(i) - betat * p(i)
            Next
            Call Mul(p, s)
            alphat = 0
            For i = 0 To n
                alphat = alphat + r0(i) * s(i)
            Next
            ' First BiCG weight α = ρ / (r̂·A·p); R then takes that step and st = A·R.
            aplha = r_1 / alphat
            For i = 0 To n
                R(i) = R(i) - aplha * s(i)
            Next
            Call Mul(R, st)
            For i = 0 To n
                Xm(i) = Xm(i) + aplha * p(i)
            Next
            r0_n = 0
            For i = 0 To n
                r0_n = r0_n + r0(i) * st(i)
            Next
            ' Second BiCG step: β from r̂·A·R and a new s = A·R − β·s whose product r_t gives the
            ' second α.
            betat = aplha * r0_n / r_1 : r_1 = r0_n
            For i = 0 To n
                s(i) = st(i) - betat * s(i)
            Next
            Call Mul(s, r_t)
            alphat = 0
            For i = 0 To n
                alphat = alphat + r0(i) * r_t(i)
            Next
            aplha = r_1 / alphat
            For i = 0 To n
                p(i) = R(i) - betat * p(i) : R(i) = R(i) - aplha * s(i)
                st(i) = st(i) - aplha * r_t(i)
            Next
            ' For the two weights: st ends as A·R and Sxk as A·st, and the five dot products below
            ' form the 2×2 system.
            Call Mul(st, Sxk)
            om1 = 0 : mu = 0 : nu = 0 : tau = 0 : om2 = 0
            For i = 0 To n
                om1 = om1 + R(i) * st(i)
                mu = mu + st(i) * st(i)
                nu = nu + st(i) * Sxk(i)
                tau = tau + Sxk(i) * Sxk(i)
                om2 = om2 + R(i) * Sxk(i)
            Next
            ' mu = 0 when the two BiCG steps have already reached the answer (R = 0); om1 and om2
            ' then stay 0.
            If mu > 0 Then
                ' Gram–Schmidt on the pair (st, A·st): tau becomes the part of ‖A·st‖² orthogonal
                ' to st, then om2 and om1 are solved in that order.
                tau = tau - nu * nu / mu
                om2 = (om2 - nu * om1 / mu) / tau
                om1 = (om1 - nu * om2) / mu
            End If
            For i = 0 To n
                ' The iterate takes both weights plus the second BiCG step α·p, and p is corrected
                ' the same way for the next pass.
                Xm(i) = Xm(i) + om1 * R(i) + om2 * st(i) + aplha * p(i)
                p(i) = p(i) - om1 * s(i) - om2 * r_t(i)
            Next
            Call Mul(Xm, Sxk)
            r0_n1 = 0 : r0_n = 0
            For i = 0 To n
                qt = B(i) - Sxk(i)
                ' r0_n1 = r·r̂ becomes the ρ of the next pass; r0_n is the true squared residual.
                R(i) = qt : r0_n1 = r0_n1 + qt * r0(i) : r0_n = r0_n + qt * qt
            Next
            If r0_n <= qt_min Then
                qt_min = r0_n : FindIndex = loopl
                For i = 0 To n : X(i) = Xm(i) : Next
            End If
            loopl = loopl + 1
        Loop

        Error_ = qt_min : LoopSum = loopl : Return 1
    End Function
    ''' <summary>
    ''' Relaxation sweeps over the rows with a diagonal Dg chosen per row, which may differ from A's
    ''' diagonal, and X1(i) holding A(i,i) − Dg(i), which is moved to the right-hand side. Each
    ''' sweep is followed by a true residual measurement, and the best X is kept.
    ''' </summary>
    Public Function SolveLineEquation_SOR(ByRef B() As Double, ByRef X() As Double, ByRef w As Double, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef Findi As Integer) As Integer
        If m <> n Or B.Length <> m + 1 Then Return -1
        Dim PM1 As ClassSparseMatrix
        Dim i, loop_i As Integer
        Dim Ax1(n), D(n), X1(n), Dg(n), A, AB, C, Om As Double

        For i = 0 To n
            PM1 = Row(i)
            ' A row with no nodes gets Dg = −max(|b_i|, 1) and X1 = max(|b_i|, 1): for b_i = −3,
            ' Dg = −3 and X1 = 3, keeping A(i,i) − Dg = X1 with A(i,i) = 0.
            If PM1 Is Nothing Then
                C = Math.Abs(B(i))
                If C >= 1.0 Then
                    X1(i) = C : Dg(i) = -C
                Else
                    X1(i) = 1 : Dg(i) = -1
                End If
            Else
                AB = 0 : A = 0
                Do While PM1 IsNot Nothing
                    If PM1.j = i Then
                        A = PM1.Value
                    Else
                        AB = AB + Math.Abs(PM1.Value)
                    End If
                    PM1 = PM1.Next_j
                Loop
                C = Math.Abs(B(i))
                If C > AB Then AB = C
                ' If |A(i,i)| is below the larger of Σ|off-diagonals| and |b_i|, Dg is that larger
                ' value, carrying A(i,i)'s sign; with A(i,i) = 1, off-diagonals 2 and −3 and b_i =
                ' 4, Dg = 5 and X1 = −4.
                If Math.Abs(A) < AB Then
                    If A < 0 Then AB = -AB
                    Dg(i) = AB : X1(i) = A - AB
                Else
                    Dg(i) = A
                End If
            End If
        Next
        Om = 1 - w
        loop_i = 0 : A = 0
        Call Mul(X, D)
        For i = 0 To n
            Ax1(i) = X(i) : C = B(i) - D(i) : A = A + C * C
        Next
        Do While loop_i < LoopSum And A > Error_
            ' Ax1 is updated in place, so rows later in the sweep already read the new values of
            ' earlier rows.
            For i = 0 To n
                PM1 = Row(i)
                AB = B(i) - Ax1(i) * X1(i)
                Do While PM1 IsNot Nothing
                    If PM1.j <> i Then
                        AB = AB - PM1.Value * Ax1(PM1.j)
                    End If
                    PM1 = PM1.Next_j
                Loop
                ' Ax1(i) = (1 − w)·old + w·(b_i − X1(i)·old − Σ A(i,j)·x_j) / Dg(i).
                Ax1(i) = Om * Ax1(i) + w * AB / Dg(i)
            Next
            AB = 0
            Call Mul(Ax1, D)
            For i = 0 To n
                C = B(i) - D(i) : AB = AB + C * C
            Next
            If AB <= A Then
                A = AB : Findi = loop_i
                For i = 0 To n : X(i) = Ax1(i) : Next
            End If
            loop_i = loop_i + 1
        Loop
        LoopSum = loop_i : Error_ = A
        Return 1
    End Function
    ''' <summary>
    ''' Each pass moves X along Aᵀr by Beta = ‖Aᵀr‖² / ‖A·Aᵀr‖². The residual is measured at the top
    ''' of a pass, so the update made in the last pass is never measured or returned.
    ''' </summary>
    Public Function SolveLineEquation_RNSD(ByRef B() As Double, ByRef X() As Double, ByRef LoopSuma As Integer, ByRef Error_ As Double, ByRef Findi As Integer) As Integer
        Dim Xsb(n) As Double, r(n) As Double, Q(n) As Double, P(n) As Double
        If m <> n Or B.Length <> m + 1 Then Return -1
        Dim find_error_xk, Beta, Error_xk As Double
        Dim i, index As Integer
        For i = 0 To n
            Xsb(i) = X(i)
        Next
        find_error_xk = 1.0E+200 : index = 0
        ' find_error_xk starts huge so that the starting X counts as the first best.
        Do While index < LoopSuma And find_error_xk > Error_
            Call Mul(Xsb, Q)
            Error_xk = 0
            For i = 0 To n
                Beta = B(i) - Q(i) : r(i) = Beta : Error_xk = Error_xk + Beta * Beta
            Next
            If find_error_xk >= Error_xk Then
                find_error_xk = Error_xk : Findi = index
                For i = 0 To n : X(i) = Xsb(i) : Next
                If find_error_xk <= Error_ Then Exit Do
            End If
            ' P = Aᵀr; minimising ‖r − β·A·P‖ gives β = (r·A·P) / ‖A·P‖² = ‖P‖² / ‖A·P‖², which is
            ' the Beta formed below.
            MulT(r, P)
            Call Mul(P, Q)
            Beta = 0 : Error_xk = 0
            For i = 0 To n
                Beta = Beta + P(i) * P(i)
                Error_xk = Error_xk + Q(i) * Q(i)
            Next
            Beta = Beta / Error_xk
            For i = 0 To n
                Xsb(i) += Beta * P(i)
            Next
            index += 1
        Loop
        Error_ = find_error_xk : LoopSuma = index : Return 1
    End Function
    ''' <summary>
    ''' Restarted full orthogonalisation: each outer pass measures the true residual, keeps the best
    ''' X, builds up to m0 + 1 orthonormal basis vectors with Arnoldi, solves the square Hessenberg
    ''' system H·y = ‖r‖·e₁ with SolveGauss, and adds V·y to the iterate.
    ''' </summary>
    Public Function SolveLineEquation_FOM(ByRef B() As Double, ByRef X() As Double, ByRef m0 As Integer, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef FindIndex As Integer) As Integer
        Dim i, k, j, idx As Integer
        Dim V(n, m0), r(), Xs(), H(m0, m0), Beta_e(m0), Beta(), Temp, Error_xk, find_Error_x As Double
        If m <> n Or B.Length <> m + 1 Then Return -1
        ReDim r(n), Xs(n), Beta(m0)

        Dim f(n) As Double
        For i = 0 To n : Xs(i) = X(i) : Next
        find_Error_x = 1.0E+200 : k = 0
        Do While k < LoopSum

            Call Mul(Xs, f)
            Error_xk = 0
            For i = 0 To n
                Temp = B(i) - f(i) : r(i) = Temp
                Error_xk = Error_xk + Temp * Temp
            Next

            If Error_xk <= find_Error_x Then
                FindIndex = k : find_Error_x = Error_xk
                For i = 0 To n : X(i) = Xs(i) : Next
                If find_Error_x <= Error_ Then Exit Do
            End If
            ' r becomes the unit vector r/‖r‖, the first column of V, and Beta(0) keeps ‖r‖.
            Error_xk = Math.Sqrt(Error_xk)
            For i = 0 To n
                r(i) = r(i) / Error_xk : V(i, 0) = r(i)
            Next
            Beta(0) = Error_xk

            ' Modified Gram–Schmidt: A·v_j is orthogonalised against v_0..v_j one at a time, with
            ' the coefficients stored in column j of H.
            For j = 0 To m0
                Call Mul(r, f)
                For i = 0 To j
                    Temp = 0
                    For idx = 0 To n
                        Temp = Temp + f(idx) * V(idx, i)
                    Next
                    H(i, j) = Temp
                    For idx = 0 To n
                        f(idx) = f(idx) - Temp * V(idx, i)
                    Next
                Next
                If j = m0 Then Exit For
                Temp = 0
                For i = 0 To n
                    Temp = Temp + f(i) * f(i)
                Next
                ' The breakdown test uses the squared norm, so it means ‖f‖ ≤ 1e−8; j then stays
                ' at the last finished column.
                If Temp <= 1.0E-16 Then Exit For
                Temp = Math.Sqrt(Temp) : i = j + 1 : H(i, j) = Temp
                For idx = 0 To n
                    r(idx) = f(idx) / Temp : V(idx, i) = r(idx)
                Next

            Next
            ' SolveGauss overwrites its right-hand side, so entries 1..j are cleared and Beta(0)
            ' is set again each pass to rebuild ‖r‖·e₁.
            For i = 1 To j : Beta(i) = 0 : Next
            Call SolveGauss(H, Beta, Beta_e, j)
            ' Iterate update x += Σ V(:,c)·y(c) over the j + 1 basis vectors just built.
            For i = 0 To n
                Temp = Xs(i)
                For idx = 0 To j
                    Temp = Temp + V(i, idx) * Beta_e(idx)
                Next
                Xs(i) = Temp
            Next
            k += 1
        Loop
        Error_ = find_Error_x : LoopSum = k : Return 1
    End Function
    ''' <summary>
    ''' Restarted GMRES: the same Arnoldi basis as FOM, but the (j+2)×(j+1) Hessenberg least-squares
    ''' problem min ‖‖r‖·e₁ − H·y‖ is solved through its normal equations HᵀH·y = Hᵀ·‖r‖·e₁ with
    ''' SolveGauss.
    ''' </summary>
    Public Function SolveLineEquation_GMRES(ByRef B() As Double, ByRef X() As Double, ByRef m0 As Integer, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef FindIndex As Integer) As Integer
        Dim i, k, j, C, V_i, idx As Integer
        Dim V(n, m0), r(), xs(), H(m0 + 1, m0), R1(m0, m0), beta1(m0), beta(m0), Temp, error_x, find_Error_x As Double
        If m <> n Or B.Length <> m + 1 Then Return -1
        ReDim r(n), xs(n)
        Dim f(n) As Double
        For i = 0 To n : xs(i) = X(i) : Next

        find_Error_x = 1.0E+200 : k = 0
        Do While k < LoopSum
            Call Mul(xs, f)
            error_x = 0
            For i = 0 To n
                Temp = B(i) - f(i) : r(i) = Temp : error_x = error_x + Temp * Temp
            Next

            If error_x <= find_Error_x Then
                FindIndex = k : find_Error_x = error_x
                For i = 0 To n : X(i) = xs(i) : Next
                If find_Error_x <= Error_ Then Exit Do
            End If

            error_x = Math.Sqrt(error_x)
            For i = 0 To n
                r(i) = r(i) / error_x : V(i, 0) = r(i)
            Next
            beta1(0) = error_x
            For j = 0 To m0
                Call Mul(r, f)
                For i = 0 To j
                    error_x = 0
                    For C = 0 To n : error_x = error_x + f(C) * V(C, i) : Next
                    H(i, j) = error_x
                    For C = 0 To n
                        f(C) = f(C) - error_x * V(C, i)
                    Next
                Next
                error_x = 0
                For i = 0 To n : error_x = error_x + f(i) * f(i) : Next
                error_x = Math.Sqrt(error_x)
                ' The subdiagonal entry H(j+1, j) is always stored, because the least-squares
                ' problem includes that extra row.
                i = j + 1 : H(i, j) = error_x
                If error_x <= 1.0E-16 Or j = m0 Then
                    ' Clears the rest of row j+1 so values from an earlier pass cannot enter HᵀH.
                    For C = i To m0 : H(i, C) = 0.0 : Next
                    Exit For
                End If
                For C = 0 To n
                    r(C) = f(C) / error_x : V(C, i) = r(C)
                Next
            Next
            ' R1 = HᵀH over columns 0..j and rows 0..j+1; beta1(i) = H(0,i)·‖r‖ is Hᵀ applied to
            ' ‖r‖·e₁.
            Temp = beta1(0)
            For i = 0 To j
                For C = 0 To j
                    error_x = 0 : idx = j + 1
                    For V_i = 0 To idx
                        error_x = error_x + H(V_i, i) * H(V_i, C)
                    Next
                    R1(i, C) = error_x
                Next
                beta1(i) = H(0, i) * Temp
            Next
            Call SolveGauss(R1, beta1, beta, j)
            For i = 0 To n
                Temp = xs(i)
                For C = 0 To j
                    Temp = Temp + V(i, C) * beta(C)
                Next
                xs(i) = Temp
            Next
            k = k + 1
        Loop
        Error_ = find_Error_x : LoopSum = k : Return 1
    End Function
    ''' <summary>
    ''' Restarted generalized conjugate residual: V keeps up to m0 + 1 directions, W their products
    ''' with A and Sum_i the squared norms of those products. Each step minimises the residual along
    ''' the newest direction, and x and r are updated by recurrence. Findi reports the cycle number
    ''' Lk, not the step.
    ''' </summary>
    Public Function SolveLineEquation_GCR(ByRef B() As Double, ByRef X() As Double, ByRef m0 As Integer, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef Findi As Integer) As Integer
        If m <> n Or B.Length <> m + 1 Then Return -1
        Dim r(n), Q(n), Ar(n), P(n), x_p(n), V(n, m0), W(n, m0), Sum_i(m0), V_x(m0), Error_xk, Error_x, Beta As Double
        Dim J, Jn, K1, T1, Lk As Integer
        Call Mul(X, Q)
        For K1 = 0 To n
            x_p(K1) = X(K1) : Error_xk = B(K1) - Q(K1) : r(K1) = Error_xk : P(K1) = Error_xk
            V(K1, 0) = Error_xk : Error_x = Error_x + Error_xk * Error_xk
        Next
        Lk = 0
        If Error_x > Error_ Then
            ' Q = A·P for the first direction, whose squared norm is Sum_i(0).
            Call Mul(P, Q)
            Error_xk = 0
            For K1 = 0 To n : Error_xk = Error_xk + Q(K1) * Q(K1) : W(K1, 0) = Q(K1) : Next
            Sum_i(0) = Error_xk
            Do While Lk < LoopSum
                J = 0
                Do While J <= m0
                    Error_xk = 0
                    For K1 = 0 To n : Error_xk = Error_xk + r(K1) * Q(K1) : Next
                    ' Beta = (r·A·p_J) / ‖A·p_J‖² minimises ‖r − Beta·A·p_J‖.
                    Beta = Error_xk / Sum_i(J)
                    Error_xk = 0
                    For K1 = 0 To n
                        x_p(K1) = x_p(K1) + Beta * P(K1)
                        r(K1) = r(K1) - Beta * Q(K1)
                        Error_xk = Error_xk + r(K1) * r(K1)
                    Next
                    If Error_xk <= Error_x Then
                        Error_x = Error_xk : Findi = Lk
                        For K1 = 0 To n : X(K1) = x_p(K1) : Next
                        ' Exit Do leaves only the inner loop; the outer loop then sees the same
                        ' tolerance test.
                        If Error_x <= Error_ Then Exit Do
                    End If

                    Call Mul(r, Ar)
                    For K1 = 0 To J
                        Error_xk = 0
                        For T1 = 0 To n
                            Error_xk = Error_xk + Ar(T1) * W(T1, K1)
                        Next
                        ' V_x(K1) = (A·r · A·p_K1) / ‖A·p_K1‖², so the new P = r − Σ V_x·p_K1 has
                        ' A·P orthogonal to the stored A·p while those are mutually orthogonal.
                        V_x(K1) = Error_xk / Sum_i(K1)
                    Next
                    For K1 = 0 To n
                        Error_xk = r(K1)
                        For T1 = 0 To J
                            Error_xk = Error_xk - V_x(T1) * V(K1, T1)
                        Next
                        P(K1) = Error_xk
                    Next
                    Call Mul(P, Q)
                    Error_xk = 0
                    For K1 = 0 To n : Error_xk = Error_xk + Q(K1) * Q(K1) : Next
                    ' Once all m0 + 1 slots are used, the newest direction goes into slot 0 and J
                    ' passes m0, which ends the cycle; the next cycle starts from that direction.
                    Jn = J + 1
                    If Jn <= m0 Then
                        For K1 = 0 To n
                            W(K1, Jn) = Q(K1) : V(K1, Jn) = P(K1)
                        Next
                        Sum_i(Jn) = Error_xk
                    Else
                        For K1 = 0 To n
                            W(K1, 0) = Q(K1) : V(K1, 0) = P(K1)
                        Next
                        Sum_i(0) = Error_xk
                    End If
                    J = Jn
                Loop
                If Error_x <= Error_ Then Exit Do
                Lk = Lk + 1
            Loop
        End If
        LoopSum = Lk : Error_ = Error_x
        Return 1
    End Function
    ''' <summary>
    ''' Biconjugate gradients in which the primary residual is recomputed as b − A·x after each
    ''' step, while the shadow residual rb and both direction sets are carried by recurrence; ρ is
    ''' rb·r.
    ''' </summary>
    Public Function SolveLineEquation_BCG(ByRef B() As Double, ByRef X() As Double, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef Findi As Integer) As Integer
        Dim Xs(n), p(n), pb(n), r(n), rb(n), Ap(n) As Double
        Dim alpha, Err_min, Temp, rho As Double
        Dim i, loopi As Integer
        If m <> n Or B.Length <> m + 1 Then Return -1
        Call Mul(X, Ap)
        For i = 0 To n
            alpha = B(i) - Ap(i) : Xs(i) = X(i) : r(i) = alpha : rb(i) = alpha : p(i) = alpha : pb(i) = alpha
            Err_min = Err_min + alpha * alpha
        Next
        If Err_min > Error_ Then
            loopi = 0 : rho = Err_min
            Do While loopi < LoopSum
                Call Mul(p, Ap)
                Temp = 0
                For i = 0 To n
                    Temp = Temp + Ap(i) * pb(i)
                Next
                ' α = ρ / (p̃·A·p).
                alpha = rho / Temp : Temp = 0
                For i = 0 To n
                    Xs(i) = Xs(i) + alpha * p(i)
                Next
                Call Mul(Xs, r)
                For i = 0 To n
                    r(i) = B(i) - r(i) : Temp = Temp + r(i) * r(i)
                Next
                If Temp <= Err_min Then
                    Err_min = Temp : Findi = loopi
                    For i = 0 To n : X(i) = Xs(i) : Next
                    If Err_min <= Error_ Then Exit Do
                End If
                ' The shadow residual advances with Aᵀ·p̃ and the same α.
                Call MulT(pb, Ap)
                Temp = 0
                For i = 0 To n
                    rb(i) = rb(i) - alpha * Ap(i) : Temp = Temp + rb(i) * r(i)
                Next
                ' alpha is reused as β = ρ_new / ρ_old before both directions are updated.
                alpha = Temp / rho : rho = Temp
                For i = 0 To n
                    p(i) = r(i) + alpha * p(i) : pb(i) = rb(i) + alpha * pb(i)
                Next
                loopi = loopi + 1
            Loop
        End If
        LoopSum = loopi : Error_ = Err_min
        Return 1
    End Function
    ''' <summary>
    ''' Solves the leading (M0+1)×(M0+1) block of H·y = B by Gaussian elimination with a pivot
    ''' chosen from column i below the diagonal or row i right of it. Column swaps are tracked in
    ''' y_id, and H and B are overwritten. Example with M0 = 1, H = [[0, 2], [3, 0]]: the column
    ''' maximum 3 beats the row entry 2, so rows swap, and y = (B1/3, B0/2) in the original B.
    ''' </summary>
    Public Sub SolveGauss(ByRef H(,) As Double, ByRef B() As Double, ByRef y() As Double, ByRef M0 As Integer)

        '求解H*y=B y为解,H为Hessenberg矩阵，y_id为y的索引
        Dim y_id(M0), i_max, j_max, j_id, M, j, i As Integer
        Dim tmp_max, tmp As Double
        M = M0
        For i = 0 To M 'Y的索引
            y_id(i) = i
        Next
        For i = 0 To M
            ' The column search runs first; a row entry is used only if it is strictly larger than
            ' the best column entry, and then a column swap is made instead of a row swap.
            tmp_max = Math.Abs(H(i, i))
            i_max = i : j_max = i
            For j = i + 1 To M
                tmp = Math.Abs(H(j, i))
                If tmp > tmp_max Then
                    tmp_max = tmp : i_max = j
                End If
            Next
            For j = i + 1 To M
                tmp = Math.Abs(H(i, j))
                If tmp > tmp_max Then
                    tmp_max = tmp : j_max = j
                End If
            Next
            If j_max > i Then
                j_id = y_id(j_max) : y_id(j_max) = y_id(i) : y_id(i) = j_id
                For j = 0 To M
                    tmp = H(j, j_max) : H(j, j_max) = H(j, i) : H(j, i) = tmp
                Next
            ElseIf i_max > i Then
                ' Row swaps start at column i, because columns to the left are never read again.
                tmp = B(i) : B(i) = B(i_max) : B(i_max) = tmp
                For j = i To M
                    tmp = H(i, j) : H(i, j) = H(i_max, j) : H(i_max, j) = tmp
                Next
            End If
            tmp_max = H(i, i)
            ' A zero pivot skips elimination for this column and leaves the rows below unchanged.
            If tmp_max <> 0.0 Then
                For j = i + 1 To M
                    tmp = H(j, i) / tmp_max
                    For j_max = i + 1 To M
                        H(j, j_max) -= H(i, j_max) * tmp
                    Next
                    B(j) -= B(i) * tmp
                Next
            End If
        Next
        For j = M To 0 Step -1
            tmp_max = H(j, j)
            ' A zero pivot sets that unknown to 0 instead of dividing.
            If tmp_max = 0.0 Then
                B(j) = 0.0
            Else
                tmp = B(j)
                For j_id = j + 1 To M
                    tmp = tmp - H(j, j_id) * B(j_id)
                Next
                B(j) = tmp / tmp_max
            End If
        Next
        ' B(j) is the solution for the column moved to position j, so y_id maps it back to the
        ' original unknown.
        For j = 0 To M
            y(y_id(j)) = B(j)
        Next
    End Sub
    ''' <summary>
    ''' Power iteration on A for the eigenvalue of largest magnitude and its unit eigenvector.
    ''' EigValue is the last Rayleigh quotient a·A·a, and Error_ returns its last relative change.
    ''' Returns False only for a non-square matrix.
    ''' </summary>
    Public Function GetMaxEigtorEigValue(ByRef LoopSun As Integer, ByRef Error_ As Double, ByRef EigTor(,) As Double, ByRef EigValue As Double) As Boolean
        If m <> n Then Return False
        Dim i, j As Integer
        Dim a(), Rot, Rot0, Nrm, Err1, C() As Double
        ReDim a(m), C(m)
        Rot0 = 1.0E+200 : EigValue = Rot0
        Err1 = 1.0E+200
        ' 将最大特征值的开始值，统一赋值为1/sqrt(N)
        Nrm = 1 / Math.Sqrt(m + 1)
        For i = 0 To m : a(i) = Nrm : Next
        ' Runs up to LoopSun + 1 passes; when none meets the tolerance, j ends at LoopSun + 1,
        ' which is the value LoopSun returns.
        For j = 0 To LoopSun
            Call Mul(a, C)
            Rot = 0 : Nrm = 0
            ' Because a has unit length, Rot = a·A·a is the Rayleigh quotient, and Nrm collects
            ' ‖A·a‖² to normalise the next vector.
            For i = 0 To m : Rot += C(i) * a(i) : Nrm += C(i) * C(i) : Next
            Nrm = Math.Sqrt(Nrm)
            For i = 0 To m : a(i) = C(i) / Nrm : Next
            ' Relative change of the estimate between passes: going from 2.0 to 2.1 gives |0.1 /
            ' 2.1| ≈ 0.048.
            Err1 = Math.Abs((Rot - Rot0) / Rot)
            Rot0 = Rot
            If Err1 <= Error_ Then
                Exit For
            End If
        Next
        ' 将最大值的特征向量拷贝到EigTor中
        ReDim EigTor(m, 0)
        For i = 0 To m : EigTor(i, 0) = a(i) : Next
        LoopSun = j : EigValue = Rot0 : Error_ = Err1 : Return True
    End Function
End Class
