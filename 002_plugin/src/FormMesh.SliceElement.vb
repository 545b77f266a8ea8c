' Selects the elements that the plane A·x + B·y + C·z + D = 0 passes through from a chosen group
' of elements, and returns their numbers as a new slice. For each element, the plane expression is
' evaluated at each node in turn. The element is kept when a node lies on the plane or on the
' opposite side from node 0. Entries of Element4 are tested on nodes 0 to 3 and entries of
' Element6 on nodes 0 to 7. Every branch makes two passes over the same elements: one counts the
' matches and the other fills an array sized from that count.
Imports System.Math
Imports MathSwordDraw.MathSwordDraw

Partial Public Class FormMesh
    Inherits Form

    ''' <summary>
    ''' Returns Nothing when no element matches or when SetType is not 4, 6, -4, -6 or 128.
    ''' Otherwise it returns a ClassSlice whose ElementType says which table its Index entries point
    ''' into. The plane coefficients are passed ByRef but are only read. Example: with A=0, B=0,
    ''' C=1, D=-2 the plane is z = 2. An element with node z values from 1 to 3 gives C1 values from
    ''' -1 to +1 and is kept; one with every z below 2 gives only negative values and is skipped.
    ''' </summary>
    Private Function FindSilceElement(ByRef p As ClassSet, ByRef A As Double, ByRef B As Double, ByRef C As Double, ByRef D As Double) As ClassSlice
        ' Setting the result to Nothing first means every early Exit Function, and every case that
        ' is not handled, returns no slice.
        FindSilceElement = Nothing
        Dim I As Integer, J As Integer
        Dim Element As ClassElement
        ' C1 holds the plane expression at the current node. Its sign tells which side of the
        ' plane the node lies on, and exactly zero means the node is on the plane.
        Dim C1 As Double
        ' P1 records the side of node 0 (True for positive) so that later nodes can be compared
        ' with it.
        Dim P1 As Boolean

        ' N is first the count of matching elements, then it is reused as the write position
        ' during the fill pass.
        Dim N As Integer = 0
        ' Codes 4 and 6 scan the element numbers listed in p.Index, codes -4 and -6 scan the whole
        ' Element4 or Element6 table, and code 128 scans an existing slice named by p.Index(0).
        Select Case p.SetType
            Case 4
                ' Element numbers are taken from positions 0 to M.
                Dim M As Integer = p.Index.Length - 1
                ' In the counting pass each element adds at most one to N, because every branch
                ' that increments N leaves the node loop at once.
                For I = 0 To M
                    Element = Element4(p.Index(I))
                    ' Node 0 sets the reference side. Only its first three values are combined
                    ' with A, B and C.
                    C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                            Element.Node(0).Value(2) * C + D
                    If C1 > 0 Then
                        P1 = True
                    ElseIf C1 < 0 Then
                        P1 = False
                    Else
                        ' Node 0 lying exactly on the plane is enough to select the element, so
                        ' the remaining nodes are not examined.
                        N += 1
                        Continue For
                    End If
                    ' Nodes 1 to 3 are compared with node 0, and the loop stops at the first node
                    ' that is on the opposite side or on the plane. An element whose nodes all lie
                    ' strictly on node 0's side adds nothing.
                    For J = 1 To 3
                        C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                Element.Node(J).Value(2) * C + D
                        If C1 > 0 Then
                            ' A positive node on an element whose node 0 was negative means the
                            ' plane passes between those two nodes.
                            If P1 = False Then
                                N += 1
                                Exit For
                            End If
                        ElseIf C1 < 0 Then
                            If P1 = True Then
                                N += 1
                                Exit For
                            End If
                        Else
                            ' A node with C1 exactly zero counts as a crossing. The test is an
                            ' exact floating-point comparison, so a node that is merely very close
                            ' to the plane is judged by its sign.
                            N += 1
                            Exit For
                        End If
                    Next
                Next
                ' With no crossing elements the function ends with its result still Nothing. This
                ' also covers an empty p.Index, where M is -1 and the loop never runs.
                If N = 0 Then Exit Function
                FindSilceElement = New ClassSlice
                ' ReDim takes the upper bound, so a count of N gives N slots numbered 0 to N-1;
                ' for example, 3 matches give Index(0) to Index(2).
                N -= 1
                ReDim FindSilceElement.Index(N)
                FindSilceElement.ElementType = 4
                ' The fill pass repeats exactly the same tests as the counting pass and stores
                ' each match at position N. If the two passes ever disagree, the array is either
                ' overrun or left with unfilled trailing entries, so a change to one test must be
                ' made in the other too.
                N = 0
                For I = 0 To M
                    Element = Element4(p.Index(I))
                    C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                            Element.Node(0).Value(2) * C + D
                    If C1 > 0 Then
                        P1 = True
                    ElseIf C1 < 0 Then
                        P1 = False
                    Else
                        ' The stored value is the element number taken from p.Index, not the loop
                        ' position I, so the slice refers directly into Element4.
                        FindSilceElement.Index(N) = p.Index(I)
                        N += 1
                        Continue For
                    End If
                    For J = 1 To 3
                        C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                Element.Node(J).Value(2) * C + D
                        If C1 > 0 Then
                            If P1 = False Then
                                FindSilceElement.Index(N) = p.Index(I)
                                N += 1
                                Exit For
                            End If
                        ElseIf C1 < 0 Then
                            If P1 = True Then
                                FindSilceElement.Index(N) = p.Index(I)
                                N += 1
                                Exit For
                            End If
                        Else
                            FindSilceElement.Index(N) = p.Index(I)
                            N += 1
                            Exit For
                        End If
                    Next
                Next
            ' Same two-pass selection, over the Element6 numbers listed in p.Index. These elements
            ' are checked on eight nodes, so nodes 1 to 7 are compared with node 0.
            Case 6
                Dim M As Integer = p.Index.Length - 1
                For I = 0 To M
                    Element = Element6(p.Index(I))
                    C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                            Element.Node(0).Value(2) * C + D
                    If C1 > 0 Then
                        P1 = True
                    ElseIf C1 < 0 Then
                        P1 = False
                    Else
                        N += 1
                        Continue For
                    End If
                    For J = 1 To 7
                        C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                Element.Node(J).Value(2) * C + D
                        If C1 > 0 Then
                            If P1 = False Then
                                N += 1
                                Exit For
                            End If
                        ElseIf C1 < 0 Then
                            If P1 = True Then
                                N += 1
                                Exit For
                            End If
                        Else
                            N += 1
                            Exit For
                        End If
                    Next
                Next
                If N = 0 Then Exit Function
                FindSilceElement = New ClassSlice
                N -= 1
                ReDim FindSilceElement.Index(N)
                FindSilceElement.ElementType = 6
                N = 0
                For I = 0 To M
                    Element = Element6(p.Index(I))
                    C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                            Element.Node(0).Value(2) * C + D
                    If C1 > 0 Then
                        P1 = True
                    ElseIf C1 < 0 Then
                        P1 = False
                    Else
                        FindSilceElement.Index(N) = p.Index(I)
                        N += 1
                        Continue For
                    End If
                    ' The seven further nodes are checked here exactly as in the counting loop
                    ' above, so that N ends equal to the array length.
                    For J = 1 To 7
                        C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                Element.Node(J).Value(2) * C + D
                        If C1 > 0 Then
                            If P1 = False Then
                                FindSilceElement.Index(N) = p.Index(I)
                                N += 1
                                Exit For
                            End If
                        ElseIf C1 < 0 Then
                            If P1 = True Then
                                FindSilceElement.Index(N) = p.Index(I)
                                N += 1
                                Exit For
                            End If
                        Else
                            FindSilceElement.Index(N) = p.Index(I)
                            N += 1
                            Exit For
                        End If
                    Next
                Next
            ' Scans the whole Element4 table, regardless of p.Index. The result is still typed 4,
            ' the same as in the listed case.
            Case -4
                Dim M As Integer = Element4.Length - 1
                ' The scan starts at position 1, so Element4(0) is never tested; positions 1 to
                ' Length-1 are used.
                For I = 1 To M
                    Element = Element4(I)
                    C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                            Element.Node(0).Value(2) * C + D
                    If C1 > 0 Then
                        P1 = True
                    ElseIf C1 < 0 Then
                        P1 = False
                    Else
                        N += 1
                        Continue For
                    End If
                    For J = 1 To 3
                        C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                Element.Node(J).Value(2) * C + D
                        If C1 > 0 Then
                            If P1 = False Then
                                N += 1
                                Exit For
                            End If
                        ElseIf C1 < 0 Then
                            If P1 = True Then
                                N += 1
                                Exit For
                            End If
                        Else
                            N += 1
                            Exit For
                        End If
                    Next
                Next
                If N = 0 Then Exit Function
                FindSilceElement = New ClassSlice
                N -= 1
                ReDim FindSilceElement.Index(N)
                ' ElementType 4 marks the Index entries as positions in Element4, which here are
                ' simply the loop positions.
                FindSilceElement.ElementType = 4
                N = 0
                For I = 1 To M
                    Element = Element4(I)
                    C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                            Element.Node(0).Value(2) * C + D
                    If C1 > 0 Then
                        P1 = True
                    ElseIf C1 < 0 Then
                        P1 = False
                    Else
                        FindSilceElement.Index(N) = I
                        N += 1
                        Continue For
                    End If
                    For J = 1 To 3
                        C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                Element.Node(J).Value(2) * C + D
                        If C1 > 0 Then
                            If P1 = False Then
                                FindSilceElement.Index(N) = I
                                N += 1
                                Exit For
                            End If
                        ElseIf C1 < 0 Then
                            If P1 = True Then
                                FindSilceElement.Index(N) = I
                                N += 1
                                Exit For
                            End If
                        Else
                            FindSilceElement.Index(N) = I
                            N += 1
                            Exit For
                        End If
                    Next
                Next
            Case -6
                Dim M As Integer = Element6.Length - 1
                For I = 1 To M
                    Element = Element6(I)
                    C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                            Element.Node(0).Value(2) * C + D
                    If C1 > 0 Then
                        P1 = True
                    ElseIf C1 < 0 Then
                        P1 = False
                    Else
                        N += 1
                        Continue For
                    End If
                    For J = 1 To 7
                        C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                Element.Node(J).Value(2) * C + D
                        If C1 > 0 Then
                            If P1 = False Then
                                N += 1
                                Exit For
                            End If
                        ElseIf C1 < 0 Then
                            If P1 = True Then
                                N += 1
                                Exit For
                            End If
                        Else
                            N += 1
                            Exit For
                        End If
                    Next
                Next
                If N = 0 Then Exit Function
                FindSilceElement = New ClassSlice
                N -= 1
                ReDim FindSilceElement.Index(N)
                FindSilceElement.ElementType = 6
                N = 0
                For I = 1 To M
                    Element = Element6(I)
                    C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                            Element.Node(0).Value(2) * C + D
                    If C1 > 0 Then
                        P1 = True
                    ElseIf C1 < 0 Then
                        P1 = False
                    Else
                        FindSilceElement.Index(N) = I
                        N += 1
                        Continue For
                    End If
                    For J = 1 To 7
                        C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                Element.Node(J).Value(2) * C + D
                        If C1 > 0 Then
                            If P1 = False Then
                                FindSilceElement.Index(N) = I
                                N += 1
                                Exit For
                            End If
                        ElseIf C1 < 0 Then
                            If P1 = True Then
                                FindSilceElement.Index(N) = I
                                N += 1
                                Exit For
                            End If
                        Else
                            FindSilceElement.Index(N) = I
                            N += 1
                            Exit For
                        End If
                    Next
                Next
            ' Refines an existing slice. Only p.Index(0) is read; it names an entry of Me.Slice
            ' whose elements are tested against the new plane.
            Case 128
                Dim Slice As ClassSlice
                Slice = Me.Slice(p.Index(0))
                ' The stored slice's ElementType chooses both the table and the node count. A
                ' slice typed anything other than 6 or 4 falls through both branches, and the
                ' result stays Nothing.
                If Slice.ElementType = 6 Then
                    Dim M As Integer = Slice.Index.Length - 1
                    ' Loops over the source slice's own element numbers, reading each one from
                    ' Element6.
                    For I = 0 To M
                        Element = Element6(Slice.Index(I))
                        C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                                Element.Node(0).Value(2) * C + D
                        If C1 > 0 Then
                            P1 = True
                        ElseIf C1 < 0 Then
                            P1 = False
                        Else
                            N += 1
                            Continue For
                        End If
                        For J = 1 To 7
                            C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                    Element.Node(J).Value(2) * C + D
                            If C1 > 0 Then
                                If P1 = False Then
                                    N += 1
                                    Exit For
                                End If
                            ElseIf C1 < 0 Then
                                If P1 = True Then
                                    N += 1
                                    Exit For
                                End If
                            Else
                                N += 1
                                Exit For
                            End If
                        Next
                    Next
                    ' Here an empty result is handled by skipping the allocation rather than by
                    ' Exit Function, which has the same effect of returning Nothing.
                    If N <> 0 Then
                        FindSilceElement = New ClassSlice
                        N -= 1
                        ReDim FindSilceElement.Index(N)
                        FindSilceElement.ElementType = 6
                        N = 0
                        For I = 0 To M
                            Element = Element6(Slice.Index(I))
                            C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                                    Element.Node(0).Value(2) * C + D
                            If C1 > 0 Then
                                P1 = True
                            ElseIf C1 < 0 Then
                                P1 = False
                            Else
                                ' The element number copied comes from the source slice, so the
                                ' new slice uses the same Element6 numbering and keeps the source
                                ' slice's order.
                                FindSilceElement.Index(N) = Slice.Index(I)
                                N += 1
                                Continue For
                            End If
                            For J = 1 To 7
                                C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                        Element.Node(J).Value(2) * C + D
                                If C1 > 0 Then
                                    If P1 = False Then
                                        FindSilceElement.Index(N) = Slice.Index(I)
                                        N += 1
                                        Exit For
                                    End If
                                ElseIf C1 < 0 Then
                                    If P1 = True Then
                                        FindSilceElement.Index(N) = Slice.Index(I)
                                        N += 1
                                        Exit For
                                    End If
                                Else
                                    FindSilceElement.Index(N) = Slice.Index(I)
                                    N += 1
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                ElseIf Slice.ElementType = 4 Then
                    ' Four-node counterpart of the branch above: nodes 0 to 3 of each Element4
                    ' entry listed in the source slice are tested.
                    Dim M As Integer = Slice.Index.Length - 1
                    For I = 0 To M
                        Element = Element4(Slice.Index(I))
                        C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                                Element.Node(0).Value(2) * C + D
                        If C1 > 0 Then
                            P1 = True
                        ElseIf C1 < 0 Then
                            P1 = False
                        Else
                            N += 1
                            Continue For
                        End If
                        For J = 1 To 3
                            C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                    Element.Node(J).Value(2) * C + D
                            If C1 > 0 Then
                                If P1 = False Then
                                    N += 1
                                    Exit For
                                End If
                            ElseIf C1 < 0 Then
                                If P1 = True Then
                                    N += 1
                                    Exit For
                                End If
                            Else
                                N += 1
                                Exit For
                            End If
                        Next
                    Next
                    If N <> 0 Then
                        FindSilceElement = New ClassSlice
                        N -= 1
                        ReDim FindSilceElement.Index(N)
                        ' The result takes type 4 to match the source slice, so refining it again
                        ' will keep reading Element4.
                        FindSilceElement.ElementType = 4
                        N = 0
                        For I = 0 To M
                            Element = Element4(Slice.Index(I))
                            C1 = Element.Node(0).Value(0) * A + Element.Node(0).Value(1) * B +
                                    Element.Node(0).Value(2) * C + D
                            If C1 > 0 Then
                                P1 = True
                            ElseIf C1 < 0 Then
                                P1 = False
                            Else
                                FindSilceElement.Index(N) = Slice.Index(I)
                                N += 1
                                Continue For
                            End If
                            For J = 1 To 3
                                C1 = Element.Node(J).Value(0) * A + Element.Node(J).Value(1) * B +
                                        Element.Node(J).Value(2) * C + D
                                If C1 > 0 Then
                                    If P1 = False Then
                                        FindSilceElement.Index(N) = Slice.Index(I)
                                        N += 1
                                        Exit For
                                    End If
                                ElseIf C1 < 0 Then
                                    If P1 = True Then
                                        FindSilceElement.Index(N) = Slice.Index(I)
                                        N += 1
                                        Exit For
                                    End If
                                Else
                                    FindSilceElement.Index(N) = Slice.Index(I)
                                    N += 1
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                End If
        End Select
    End Function
End Class
