' Represents one residual term of a nonlinear least-squares problem. An edge owns a residual
' vector error_ with a weight per residual and links to BaseVertex_c parameter blocks. It
' estimates each free vertex's Jacobian by central differences and adds its weighted share into a
' shared sparse J^T·W·J matrix and J^T·W·e vector. The expected order is: construction, addVertex
' for every slot, each vertex's indexInJ, init, then setJTJ and setJTF. After that, each iteration
' runs calculateError, calculateJacobian and calJTJandJTF. Derived classes supply the residual in
' calculateError and may override calWeightByLossFun; chi2ByLoss and mulJg read state left by the
' last calJTJandJTF.
Imports Microsoft.VisualBasic

Public Class BaseEdge_c
    Protected error_(0) As Double
    Protected weight_(0) As Double
    ''' <summary>
    ''' Last combined weight per residual (loss weight times weight_), written by calJTJandJTF and
    ''' read by chi2ByLoss.
    ''' </summary>
    Dim realWeight_(0) As Double
    ''' <summary>
    ''' One dense errorCount × vertex-size Double(,) per vertex slot, created in init and filled by
    ''' calculateJacobian.
    ''' </summary>
    Protected jacobian_(0) As Object


    Protected vertex_(0) As BaseVertex_c
    Protected vertexCount_ As Integer
    Protected errorCount_ As Integer
    Dim id_ As Integer

    ''' <summary>
    ''' Columns of the free vertices' Jacobians placed side by side, in the same vertex order that
    ''' init used to build jacobianIndex_.
    ''' </summary>
    Dim calJacobian_(0, 0) As Double
    ''' <summary>
    ''' Number of parameter components over all non-fixed vertices; zero means the edge adds
    ''' nothing, and a positive value makes init return at once.
    ''' </summary>
    Dim calJacobianRealColNum_ As Integer
    ''' <summary>
    ''' Maps each local column of calJacobian_ to its global column, which is the vertex's indexInJ
    ''' plus the component.
    ''' </summary>
    Dim jacobianIndex_(0) As Integer
    Dim JTJ_ As ClassSparseMatrix_c
    Dim JTF_ As ClassVector_c
    ''' <summary>
    ''' Scratch parameter vector sized to the largest free vertex; it stays Nothing until the first
    ''' calculateJacobian allocates it.
    ''' </summary>
    Dim x0_ As ClassVector_c


    ''' <summary>
    ''' Saves the residual at the unperturbed point so calculateJacobian can restore error_ after
    ''' probing.
    ''' </summary>
    Dim y0_ As ClassVector_c
    ''' <summary>
    ''' Holds the residual at x + h during each probe.
    ''' </summary>
    Dim y2_ As ClassVector_c

    Public Sub New(ByVal errorCount As Integer, ByVal vertexCount As Integer)
        errorCount_ = errorCount
        vertexCount_ = vertexCount
        x0_ = Nothing

        ReDim error_(errorCount - 1)
        ReDim weight_(errorCount - 1)
        ReDim realWeight_(errorCount - 1)

        ReDim vertex_(vertexCount - 1)
        ReDim jacobian_(vertexCount - 1)
        ' Weights start at 1, so chi2 is the plain squared residual until setWeight is called.
        For i As Integer = 0 To errorCount_ - 1
            weight_(i) = 1
        Next
    End Sub



    Public Function init()
        Dim i As Integer
        ' Returns early once the column map is built; an edge whose vertices are all fixed
        ' rebuilds each time, since its count stays zero.
        If calJacobianRealColNum_ > 0 Then Return True
        Dim vertexNum As Integer = 0
        For i = 0 To vertexCount_ - 1
            If vertex_(i) Is Nothing Then
                ' A missing vertex resets the count so that a later init starts over.
                calJacobianRealColNum_ = 0
                Return False
            End If
            If Not vertex_(i).isFixed Then calJacobianRealColNum_ += vertex_(i).vertexCount
            vertexNum += vertex_(i).vertexCount
        Next

        For i = 0 To vertexCount_ - 1
            Dim j(0, 0) As Double
            ReDim j(errorCount_ - 1, vertex_(i).vertexCount() - 1)

            jacobian_(i) = j
        Next

        ' With every vertex fixed, the per-vertex Jacobians exist but no global columns do; the
        ' other methods test this zero and skip their work.
        If (calJacobianRealColNum_ = 0) Then
            Return True
        End If

        ReDim jacobianIndex_(calJacobianRealColNum_ - 1)
        ReDim calJacobian_(errorCount_ - 1, calJacobianRealColNum_ - 1)
        Dim index As Integer = 0
        For i = 0 To vertexCount_ - 1
            If Not vertex_(i).isFixed Then
                For j As Integer = 0 To vertex_(i).vertexCount - 1
                    ' Example: a free vertex of size 3 with indexInJ 6 gives global columns 6, 7
                    ' and 8.
                    jacobianIndex_(index) = j + vertex_(i).indexInJ()
                    index += 1
                Next
            End If
        Next
        Return True
    End Function

    Public Function getID() As Integer
        Return id_
    End Function

    Public Sub setID(ByVal id As Integer)
        id_ = id
    End Sub

    Public Function addVertex(ByVal index As Integer, ByRef ver As BaseVertex_c)
        vertex_(index) = ver
        Return True
    End Function

    Public Function vertex(ByVal i As Integer) As BaseVertex_c
        Return vertex_(i)
    End Function

    Public Overridable Sub setWeight(ByVal w As Double)
        For i As Integer = 0 To errorCount_ - 1
            weight_(i) = w
        Next
    End Sub

    ''' <summary>
    ''' w needs at least errorCount elements; any extra entries are ignored.
    ''' </summary>
    Public Overridable Sub setWeight(ByVal w As Double())
        For i As Integer = 0 To errorCount_ - 1
            weight_(i) = w(i)
        Next
    End Sub

    Public Sub setJTJ(ByRef jtj As ClassSparseMatrix_c)
        JTJ_ = jtj
    End Sub

    Public Sub setJTF(ByRef jtf As ClassVector_c)
        JTF_ = jtf
    End Sub

    Public Function errorCount() As Integer
        Return errorCount_
    End Function

    Public Function vertexCount() As Integer
        Return vertexCount_
    End Function

    ''' <summary>
    ''' The weight is applied before squaring, so e = 2 and w = 0.5 add 1.
    ''' </summary>
    Public Function chi2() As Double
        Dim v As Double = 0
        Dim q As Double
        For i As Integer = 0 To errorCount_ - 1
            q = error_(i) * weight_(i)
            v += q * q
        Next
        Return v
    End Function

    ''' <summary>
    ''' Uses the weights saved by the last calJTJandJTF, so its result reflects that call.
    ''' </summary>
    Public Function chi2ByLoss() As Double
        If calJacobianRealColNum_ = 0 Then
            Return 0
        End If
        Dim v As Double = 0
        Dim q As Double
        For i As Integer = 0 To errorCount_ - 1
            q = error_(i) * realWeight_(i)
            v += q * q
        Next
        Return v
    End Function

    Public Overridable Sub calculateError()
    End Sub

    Public Overridable Sub calculateJacobian()
        Dim v As BaseVertex_c
        If IsNothing(x0_) Then
            Dim lvertexSize As Integer = 0
            For Each v In vertex_
                If Not v.isFixed Then
                    If v.vertexCount > lvertexSize Then lvertexSize = v.vertexCount
                End If
            Next
            x0_ = New ClassVector_c(lvertexSize)
            y0_ = New ClassVector_c(errorCount_)
            y2_ = New ClassVector_c(errorCount_)
        End If
        Dim i, j As Integer
        Dim currentIndexInJ As Integer = 0
        Dim vTemp As Double
        ' error_ must already hold the residual at the current values, so calculateError has to
        ' run first; it is saved here and restored at the end because the probes overwrite it.
        y0_.copyFromArray(error_)
        For index As Integer = 0 To vertexCount_ - 1
            v = vertex_(index)
            If Not v.isFixed Then
                ' Uses the Double() overloads, so values pass through x0_ at local positions
                ' 0..size−1, not at indexInJ.
                v.getValue(x0_.x)
                For j = 0 To v.vertexCount - 1
                    vTemp = x0_.x(j)
                    x0_.x(j) = vTemp + 0.000001
                    v.setValue(x0_.x)
                    calculateError()
                    y2_.copyFromArray(error_)
                    ' After the second calculateError, error_ holds e(x − h) while y2_ holds e(x +
                    ' h).
                    x0_.x(j) = vTemp - 0.000001
                    v.setValue(x0_.x)
                    calculateError()
                    For i = 0 To errorCount_ - 1
                        ' 500000 is 1/(2·1e-6): the stored value is (e(x+h) − e(x−h)) / 2h with h
                        ' = 1e-6.
                        jacobian_(index)(i, j) = (y2_.x(i) - error_(i)) * 500000.0
                    Next
                    currentIndexInJ += 1
                    ' Restores the component before the next one is probed, so each column
                    ' perturbs exactly one parameter.
                    x0_.x(j) = vTemp
                Next
                ' Writes the unperturbed values back into the vertex.
                v.setValue(x0_.x)

            End If
        Next
        y0_.copyToArray(error_)
    End Sub

    ''' <summary>
    ''' For each pair of distinct global columns this edge couples, lowers the entry at the larger
    ''' index to the smaller index, giving each row the leftmost column it touches below the
    ''' diagonal; entries are only ever lowered.
    ''' </summary>
    Public Sub updateMinIndexInRowForL(ByRef minIndex As Integer())
        Dim i, j, indexI, indexJ As Integer
        For i = 0 To calJacobianRealColNum_ - 1
            indexI = jacobianIndex_(i)
            For j = i + 1 To calJacobianRealColNum_ - 1
                indexJ = jacobianIndex_(j)
                If indexI > indexJ Then
                    If minIndex(indexI) > indexJ Then
                        minIndex(indexI) = indexJ
                    End If
                Else
                    If minIndex(indexJ) > indexI Then
                        minIndex(indexJ) = indexI
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes v into the lower-triangle entry of each distinct column pair of this edge and leaves
    ''' diagonal entries alone.
    ''' </summary>
    Public Sub fillJTJValue(ByVal v As Double)
        Dim i, j As Integer
        Dim i1, j1 As Integer
        For i = 0 To calJacobianRealColNum_ - 1
            i1 = jacobianIndex_(i)
            For j = i + 1 To calJacobianRealColNum_ - 1
                j1 = jacobianIndex_(j)
                If i1 > j1 Then
                    JTJ_.element(i1, j1).value = v
                Else
                    JTJ_.element(j1, i1).value = v
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the squared norm of J·g, where g is JTF_ gathered at this edge's columns and J is
    ''' the unweighted calJacobian_ from the last calJTJandJTF.
    ''' </summary>
    Public Function mulJg() As Double
        If calJacobianRealColNum_ = 0 Then Return 0
        Dim v1, v As Double
        Dim re As Double = 0
        For i As Integer = 0 To errorCount_ - 1
            v = 0
            For j As Integer = 0 To calJacobianRealColNum_ - 1
                v += calJacobian_(i, j) * JTF_.x(jacobianIndex_(j))
            Next
            v1 = v * v
            re += v1
        Next
        Return re
    End Function

    ''' <summary>
    ''' Adds into JTJ_ and JTF_ without clearing them, so contributions from all edges accumulate.
    ''' </summary>
    Public Sub calJTJandJTF()
        If calJacobianRealColNum_ = 0 Then
            Return
        End If
        Dim i, j, indexJ, indexi As Integer
        Dim realIndex As Integer
        realIndex = 0
        For index As Integer = 0 To vertexCount_ - 1
            If Not vertex_(index).isFixed Then
                For i = 0 To vertex_(index).vertexCount - 1
                    For j = 0 To errorCount_ - 1 Step 1
                        calJacobian_(j, realIndex) = jacobian_(index)(j, i)
                    Next
                    realIndex += 1
                Next
            End If
        Next

        Dim tempV1, tempV, realWeight As Double
        For i = 0 To errorCount_ - 1
            ' The loss weight depends on the current residual; weight_ enters once, not squared,
            ' in both JTJ and JTF.
            realWeight = calWeightByLossFun(error_(i)) * weight_(i)
            realWeight_(i) = realWeight
            For j = 0 To calJacobianRealColNum_ - 1
                indexi = jacobianIndex_(j)
                tempV1 = calJacobian_(i, j) * realWeight
                ' k starts at j so the diagonal is included, and only the lower triangle is
                ' stored, at (larger index, smaller index). Example: row J = [2, 3], weight 1 and
                ' e = 0.5 add 4 and 9 on the diagonal, 6 below it, and 1 and 1.5 to JTF.
                For k As Integer = j To calJacobianRealColNum_ - 1
                    indexJ = jacobianIndex_(k)
                    tempV = tempV1 * calJacobian_(i, k)
                    If indexi > indexJ Then
                        JTJ_.element(indexi, indexJ).value += tempV
                    Else
                        JTJ_.element(indexJ, indexi).value += tempV
                    End If
                Next
                JTF_.x(indexi) += tempV1 * error_(i)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Default loss weight of 1 for every residual; an override changes both the system built in
    ''' calJTJandJTF and chi2ByLoss.
    ''' </summary>
    Public Overridable Function calWeightByLossFun(ByVal r As Double) As Double
        Return 1
    End Function

End Class
