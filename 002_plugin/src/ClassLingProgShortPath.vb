''' <summary>
''' Finds a shortest path between two nodes through native routines and leaves the result in
''' minDist, bestPath and state. Solve2 takes edge rows of from-node, to-node and weight, while
''' Solve takes a weight matrix with 1-based node numbers. Both size bestPath to the longest
''' possible path, let the native call report the real length through path_len, then trim the array.
''' </summary>
Public Class ClassLingProgShortPath
        Public minDist As Double
        Public bestPath(0) As Integer
        Public state As SolutionState_E
        Public Sub New()
        End Sub
        Public Sub Solve2(ByRef abw As Double(,), ByVal startIndex As Integer, ByVal endIndex As Integer)
            Dim p() As Integer, q() As Integer
            Dim w() As Double
            ReDim p(0)
            ReDim q(0)
            ReDim w(0)
            Dim j As Integer
            ' Assumes three columns per row, so a 5x3 array gives 15/3 - 1 = 4, the last row
            ' index.
            j = abw.Length / 3 - 1
            ReDim p(j)
            ReDim q(j)
            ReDim w(j)
            Dim hs As HashSet(Of Integer) = New HashSet(Of Integer)()
            Dim n1 As Integer
            Dim path_len As Integer
            For i As Integer = 0 To j
                ' A node id outside plus or minus 1e8 sets ParamIsError_E and returns before any
                ' native call, leaving bestPath and minDist untouched.
                If abw(i, 0) < -100000000.0# Or abw(i, 0) > 100000000.0# Then
                    state = SolutionState_E.ParamIsError_E
                    Return
                End If
                If abw(i, 1) < -100000000.0# Or abw(i, 1) > 100000000.0# Then
                    state = SolutionState_E.ParamIsError_E
                    Return
                End If
                p(i) = abw(i, 0)
                q(i) = abw(i, 1)
                w(i) = abw(i, 2)
                ' The set holds the distinct node ids, and its count bounds how many nodes a path
                ' can visit, which sizes bestPath below.
                hs.Add(p(i))
                hs.Add(q(i))
            Next

            If hs.Contains(startIndex) = False Or hs.Contains(endIndex) = False Then
                state = SolutionState_E.ParamIsError_E
                Return
            End If
            n1 = hs.Count - 1
            ReDim bestPath(n1)

            path_len = 0

            ' Arrays go in by their first element so the native side reads contiguous buffers, and
            ' w.Length gives the edge count.
            state = progMinimumDistance1(p(0), q(0), w(0), w.Length, startIndex, endIndex, bestPath(0), path_len, minDist)
            If path_len <> 0 Then
                path_len = path_len - 1
                ' A returned path_len of 3 keeps indexes 0 to 2, and a path_len of 0 leaves
                ' bestPath at full size.
                ReDim Preserve bestPath(path_len)
            End If
        End Sub
        Public Sub Solve(ByRef weight(,) As Double, ByVal startIndex As Integer, ByVal endIndex As Integer)
            Dim n1 As Integer = weight.GetLength(0)
            Dim m1 As Integer = weight.Length / n1
            Dim n As Integer
            n = n1
            If m1 > n Then n = m1

            ReDim bestPath(n)
            Dim path_len As Integer
            path_len = 0
            ' Node numbers are shifted to 0-based here, so startIndex 1 becomes row 0.
            state = progMinimumDistance2(weight(0, 0), n1, m1, startIndex - 1, endIndex - 1, bestPath(0), path_len, minDist)

            If path_len <> 0 Then
                path_len = path_len - 1
                ReDim Preserve bestPath(path_len)

                Dim i As Integer
                For i = 0 To path_len
                    ' This turns the returned 0-based nodes back into the caller's 1-based
                    ' numbering.
                    bestPath(i) += 1
                Next
            End If
        End Sub

    End Class
