' Builds a planar slice through a mesh set from three typed-in points. The click handler turns the
' points into plane coefficients A, B, C, D, looks up the set chosen in ListBox_Slice, and hands
' it to FindSilceNode or FindSilceElement to collect the elements the plane crosses. The found
' slice is appended to the shared Slice array and registered as a new SetPart entry of type 128.
' It is then shown under the selected tree node and in ListBox_Slice, so it can itself be picked
' as a source later. FindSilceNode only reads the shared Node, Element4, Element6 and Slice arrays
' and returns the matching elements, leaving all storage to the handler.
Partial Public Class FormMesh
    Inherits Form

    ''' <summary>
    ''' Validates the selection and name, parses nine coordinates, derives the plane through the
    ''' three points and stores the resulting slice; each failed check shows a message and exits
    ''' before Slice, SetPart, the tree or the list box are touched.
    ''' </summary>
    Private Sub Button_Slice_Click(sender As Object, e As EventArgs) Handles Button_Slice.Click
        Dim RVAL1 As String
        Dim RVAL2 As String
        Dim RVAL3 As String
        Dim RVAL4 As String
        Dim RVAL5 As String
        Dim RVAL6 As String
        Dim RVAL7 As String
        Dim RVAL8 As String
        Dim RVAL9 As String
        ' Stays Nothing unless a search routine returns a slice; an unmatched SetType or slice
        ' element type also leaves it Nothing and ends in the not-found message.
        Dim RT As ClassSlice = Nothing

        RVAL1 = ""
        RVAL2 = ""
        RVAL3 = ""
        RVAL4 = ""
        RVAL5 = ""
        RVAL6 = ""
        RVAL7 = ""
        RVAL8 = ""
        RVAL9 = ""

        If ListBox_Slice.SelectedIndex = -1 Then

            MessageBox.Show("请先选择切片集合")

            Exit Sub
        End If
        If TreeView_Main.SelectedNode Is Nothing Then
            MessageBox.Show("请先选择树节点")
            Exit Sub
        End If
        ' Spaces are stripped here and again when the name is stored, so "a b" and "ab" count as
        ' the same name.
        If FindSetPartIndex(TextBox_SliceName.Text.Replace(" ", "")) IsNot Nothing Then
            MessageBox.Show("名称已经存在")
            Exit Sub
        End If


        Dim rcount As Integer
        Dim VAL As Double
        ' Coordinates land in a column layout: RVAL1..3 hold x1, x2, x3, RVAL4..6 the y values and
        ' RVAL7..9 the z values, so RVAL2, RVAL5 and RVAL8 together are the second point P2.
        Dim A As String = TextBox_Slice_x1.Text
        If Double.TryParse(A, VAL) = False Then
            Call MessageBox.Show("x1参数有误")
            Exit Sub

        End If
        RVAL1 = VAL.ToString

        A = TextBox_Slice_y1.Text
        If Double.TryParse(A, VAL) = False Then
            Call MessageBox.Show("y1参数有误")
            Exit Sub

        End If
        RVAL4 = VAL.ToString

        A = TextBox_Slice_z1.Text
        If Double.TryParse(A, VAL) = False Then
            Call MessageBox.Show("z1参数有误")
            Exit Sub

        End If
        RVAL7 = VAL.ToString


        A = TextBox_Slice_x2.Text
        If Double.TryParse(A, VAL) = False Then
            Call MessageBox.Show("x2参数有误")
            Exit Sub

        End If
        RVAL2 = VAL.ToString

        A = TextBox_Slice_y2.Text
        If Double.TryParse(A, VAL) = False Then
            Call MessageBox.Show("y2参数有误")
            Exit Sub

        End If
        RVAL5 = VAL.ToString

        A = TextBox_Slice_z2.Text
        If Double.TryParse(A, VAL) = False Then
            Call MessageBox.Show("z2参数有误")
            Exit Sub

        End If
        RVAL8 = VAL.ToString

        A = TextBox_Slice_x3.Text
        If Double.TryParse(A, VAL) = False Then
            Call MessageBox.Show("x3参数有误")
            Exit Sub

        End If
        RVAL3 = VAL.ToString

        A = TextBox_Slice_y3.Text
        If Double.TryParse(A, VAL) = False Then
            Call MessageBox.Show("y3参数有误")
            Exit Sub

        End If
        RVAL6 = VAL.ToString

        A = TextBox_Slice_z3.Text
        If Double.TryParse(A, VAL) = False Then
            Call MessageBox.Show("z3参数有误")
            Exit Sub

        End If
        RVAL9 = VAL.ToString
        ' Turns the outer columns into edge vectors u = P1 - P2 (RVAL1, RVAL4, RVAL7) and v = P3 -
        ' P2 (RVAL3, RVAL6, RVAL9); the middle column keeps P2 for the D term.
        RVAL1 = CStr(CDbl(RVAL1) - CDbl(RVAL2))
        RVAL4 = CStr(CDbl(RVAL4) - CDbl(RVAL5))
        RVAL7 = CStr(CDbl(RVAL7) - CDbl(RVAL8))
        RVAL3 = CStr(CDbl(RVAL3) - CDbl(RVAL2))
        RVAL6 = CStr(CDbl(RVAL6) - CDbl(RVAL5))
        RVAL9 = CStr(CDbl(RVAL9) - CDbl(RVAL8))

        ' The normal (A11, A22, A33) is the cross product u × v. Example: P1=(1,0,0), P2=(0,0,0),
        ' P3=(0,1,0) give u=(1,0,0) and v=(0,1,0), so A11=0, A22=0, A33=1, the plane z=0.
        Dim A11 As String = CStr(CDbl(RVAL4) * CDbl(RVAL9) - CDbl(RVAL7) * CDbl(RVAL6))
        Dim A22 As String = CStr(CDbl(RVAL7) * CDbl(RVAL3) - CDbl(RVAL1) * CDbl(RVAL9))
        Dim A33 As String = CStr(CDbl(RVAL1) * CDbl(RVAL6) - CDbl(RVAL3) * CDbl(RVAL4))


        ' A zero normal means the three points coincide or lie on one line, so they do not fix a
        ' plane.
        If CDbl(A11) ^ 2 + CDbl(A22) ^ 2 + CDbl(A33) ^ 2 = 0 Then

            MessageBox.Show("法向量不能为0")

            Exit Sub
        End If
        ' D = -(normal · P2), so A·x + B·y + C·z + D is zero at P2; in the example above D = 0.
        Dim D As String = CStr(-CDbl(A11) * CDbl(RVAL2) - CDbl(A22) * CDbl(RVAL5) - CDbl(A33) * CDbl(RVAL8))
        Dim PIX As ClassSet
        ' SetType selects the source: -4 and -6 mean the whole Element4 or Element6 array, 4 and 6
        ' an index list into those arrays, and 128 a stored slice whose own element type decides.
        PIX = FindSetPartIndex(ListBox_Slice.SelectedItem)
        If PIX.SetType = -4 Then
            ' Chooses the search routine by size: when elements × nodes per element × 2 is at most
            ' the node count, FindSilceElement is used, otherwise FindSilceNode, which classifies
            ' the nodes first. Example: 100 four-node elements give 800, so with 1000 nodes
            ' FindSilceElement is called. The string coefficients are converted to FindSilceNode's
            ' Double parameters when passed.
            If Element4.Length * 4 * 2 <= Node.Length Then
                RT = FindSilceElement(PIX, A11, A22, A33, D)
            Else
                RT = FindSilceNode(PIX, A11, A22, A33, D)
            End If
        ElseIf PIX.SetType = -6 Then
            If Element6.Length * 8 * 2 <= Node.Length Then
                RT = FindSilceElement(PIX, A11, A22, A33, D)
            Else
                RT = FindSilceNode(PIX, A11, A22, A33, D)
            End If
        ElseIf PIX.SetType = 4 Then
            If PIX.Index.Length * 4 * 2 <= Node.Length Then
                RT = FindSilceElement(PIX, A11, A22, A33, D)
            Else
                RT = FindSilceNode(PIX, A11, A22, A33, D)
            End If
        ElseIf PIX.SetType = 6 Then
            If PIX.Index.Length * 8 * 2 <= Node.Length Then
                RT = FindSilceElement(PIX, A11, A22, A33, D)
            Else
                RT = FindSilceNode(PIX, A11, A22, A33, D)
            End If

        ElseIf PIX.SetType = 128 Then
            ' For a slice source, the size test uses the slice's own element list and its
            ' per-element node count: eight for type 6, four for type 4.
            If Slice(PIX.Index(0)).ElementType = 6 Then
                If Slice(PIX.Index(0)).Index.Length * 8 * 2 <= Node.Length Then
                    RT = FindSilceElement(PIX, A11, A22, A33, D)
                Else
                    RT = FindSilceNode(PIX, A11, A22, A33, D)
                End If
            ElseIf Slice(PIX.Index(0)).ElementType = 4 Then
                If Slice(PIX.Index(0)).Index.Length * 4 * 2 <= Node.Length Then
                    RT = FindSilceElement(PIX, A11, A22, A33, D)
                Else
                    RT = FindSilceNode(PIX, A11, A22, A33, D)
                End If

            End If

        End If

        ' Reached when no element crosses the plane, or when the SetType or slice element type
        ' matches none of the branches above.
        If RT Is Nothing Then
            MessageBox.Show("在此集合中没有找到满足条件的切面")

            Exit Sub
        End If
        ' Stores the plane on the slice, since FindSilceNode returns only the element list and
        ' element type.
        RT.A = CDbl(A11)
        RT.B = CDbl(A22)
        RT.C = CDbl(A33)
        RT.D = CDbl(D)
        RT.Name = TextBox_SliceName.Text.Replace(" ", "")
        ' Grows Slice by one; the new slice's position, Slice.Length - 1, is what the SetPart
        ' entry below points at.
        rcount = Slice.Length
        ReDim Preserve Slice(rcount)
        Slice(rcount) = RT
        ' Registers the slice as a SetType 128 set whose Index(0) points into Slice, the form
        ' FindSilceNode reads back in its 128 case, so the new slice can be selected and sliced
        ' again.
        rcount = SetPart.Length
        ReDim Preserve SetPart(rcount)
        SetPart(rcount) = New ClassSet
        SetPart(rcount).Name = RT.Name
        SetPart(rcount).Index(0) = Slice.Length - 1
        SetPart(rcount).SetType = 128

        ' The child node goes under the selected tree node, and its tooltip shows how many
        ' elements the slice holds.
        TreeView_Main.SelectedNode.Nodes.Add(RT.Name)
        TreeView_Main.SelectedNode.Nodes(TreeView_Main.SelectedNode.Nodes.Count - 1).ToolTipText = RT.Index.Length.ToString
        ListBox_Slice.Items.Add(RT.Name)

    End Sub
    ''' <summary>
    ''' Classifies each node from slot 1 upward by the side of plane A·x + B·y + C·z + D it lies on.
    ''' It then returns a slice listing the elements of set p whose nodes are not all in one class,
    ''' or Nothing if there are none. Matching runs in two passes over the same test: one counts,
    ''' and one fills an exactly sized Index array.
    ''' </summary>
    Private Function FindSilceNode(ByRef p As ClassSet, ByRef A As Double, ByRef B As Double, ByRef C As Double, ByRef D As Double) As ClassSlice
        Dim STN(0) As UShort
        Dim STE(0) As UShort
        Dim i As Integer
        Dim j As Integer
        Dim RT As ClassSlice
        ' Node slots run 1..N; slot 0 is not classified and keeps class 0.
        Dim N As Integer = Node.Length - 1
        Dim E As Integer
        Dim Det As Double
        Dim RC As Integer
        FindSilceNode = Nothing
        ' E is the last position to scan: the top index of the whole element array for -4 and -6,
        ' or of the index list for subsets and slices.
        Select Case p.SetType
            Case -4
                E = Element4.Length - 1
            Case -6
                E = Element6.Length - 1
            Case 4
                E = p.Index.Length - 1
            Case 6
                E = p.Index.Length - 1
            Case 128
                E = Slice(p.Index(0)).Index.Length - 1
        End Select
        ReDim STN(N)
        ReDim STE(E)
        ' Class 1 is the positive side, 2 the negative side and 0 exactly on the plane. Example:
        ' for z = 0 (C = 1, D = 0), nodes at z = -1, 0 and 2 get 2, 0 and 1.
        For i = 1 To N
            Det = Node(i).Value(0) * A + Node(i).Value(1) * B + Node(i).Value(2) * C + D
            If Det > 0 Then
                STN(i) = 1
            ElseIf Det < 0 Then
                STN(i) = 2
            Else
                STN(i) = 0
            End If
        Next i
        RC = 0
        Select Case p.SetType
            Case 4
                For i = 0 To E
                    For j = 1 To 3
                        ' An element counts as cut when any of nodes 1 to 3 differs in class from
                        ' node 0. An element with one node on the plane and the rest on one side
                        ' also counts, because 0 differs from 1 and from 2.
                        If STN(Element4(p.Index(i)).Node(j).Index) <> STN(Element4(p.Index(i)).Node(0).Index) Then
                            RC = RC + 1
                            Exit For
                        End If
                    Next j
                Next i
                ' A nonzero RC means at least one cut element; RC - 1 becomes the top bound of
                ' Index, then RC is reset to serve as the fill position.
                If RC Then
                    RC = RC - 1
                    FindSilceNode = New ClassSlice
                    FindSilceNode.ElementType = 4
                    ReDim FindSilceNode.Index(RC)
                    RC = 0
                    For i = 0 To E
                        For j = 1 To 3
                            If STN(Element4(p.Index(i)).Node(j).Index) <> STN(Element4(p.Index(i)).Node(0).Index) Then
                                FindSilceNode.Index(RC) = p.Index(i)
                                RC = RC + 1
                                Exit For
                            End If
                        Next j
                    Next i
                End If
            Case 6
                For i = 0 To E
                    For j = 1 To 7
                        ' Eight-node elements use the same test over nodes 1 to 7.
                        If STN(Element6(p.Index(i)).Node(j).Index) <> STN(Element6(p.Index(i)).Node(0).Index) Then
                            RC = RC + 1
                            Exit For
                        End If
                    Next j
                Next i
                If RC Then
                    RC = RC - 1
                    FindSilceNode = New ClassSlice
                    FindSilceNode.ElementType = 6
                    ReDim FindSilceNode.Index(RC)
                    RC = 0
                    For i = 0 To E
                        For j = 1 To 7
                            If STN(Element6(p.Index(i)).Node(j).Index) <> STN(Element6(p.Index(i)).Node(0).Index) Then
                                FindSilceNode.Index(RC) = p.Index(i)
                                RC = RC + 1
                                Exit For
                            End If
                        Next j
                    Next i
                End If
            Case -4
                ' For the whole-array cases the scan starts at 1, matching the 1-based node loop,
                ' and the stored Index values are the array positions themselves rather than
                ' entries of p.Index.
                For i = 1 To E
                    For j = 1 To 3
                        If STN(Element4(i).Node(j).Index) <> STN(Element4(i).Node(0).Index) Then
                            RC = RC + 1
                            Exit For
                        End If
                    Next j
                Next i
                If RC Then
                    RC = RC - 1
                    FindSilceNode = New ClassSlice
                    FindSilceNode.ElementType = 4
                    ReDim FindSilceNode.Index(RC)
                    RC = 0
                    For i = 1 To E
                        For j = 1 To 3
                            If STN(Element4(i).Node(j).Index) <> STN(Element4(i).Node(0).Index) Then
                                FindSilceNode.Index(RC) = i
                                RC = RC + 1
                                Exit For
                            End If
                        Next j
                    Next i
                End If
            Case -6
                For i = 1 To E
                    For j = 1 To 7
                        If STN(Element6(i).Node(j).Index) <> STN(Element6(i).Node(0).Index) Then
                            RC = RC + 1
                            Exit For
                        End If
                    Next j
                Next i
                If RC Then
                    RC = RC - 1
                    FindSilceNode = New ClassSlice
                    FindSilceNode.ElementType = 6
                    ReDim FindSilceNode.Index(RC)
                    RC = 0
                    For i = 1 To E
                        For j = 1 To 7
                            If STN(Element6(i).Node(j).Index) <> STN(Element6(i).Node(0).Index) Then
                                FindSilceNode.Index(RC) = i
                                RC = RC + 1
                                Exit For
                            End If
                        Next j
                    Next i
                End If
            Case 128
                ' RT is the source slice; its ElementType picks the four- or eight-node test and
                ' the result keeps that type, while any other type leaves the function returning
                ' Nothing.
                RT = Slice(p.Index(0))
                If RT.ElementType = 4 Then
                    For i = 0 To E
                        For j = 1 To 3
                            If STN(Element4(RT.Index(i)).Node(j).Index) <> STN(Element4(RT.Index(i)).Node(0).Index) Then
                                RC = RC + 1
                                Exit For
                            End If
                        Next j
                    Next i
                    If RC Then
                        RC = RC - 1
                        FindSilceNode = New ClassSlice
                        FindSilceNode.ElementType = 4
                        ReDim FindSilceNode.Index(RC)
                        RC = 0
                        For i = 0 To E
                            For j = 1 To 3
                                If STN(Element4(RT.Index(i)).Node(j).Index) <> STN(Element4(RT.Index(i)).Node(0).Index) Then
                                    FindSilceNode.Index(RC) = RT.Index(i)
                                    RC = RC + 1
                                    Exit For
                                End If
                            Next j
                        Next i
                    End If

                ElseIf RT.ElementType = 6 Then
                    For i = 0 To E
                        For j = 1 To 7
                            If STN(Element6(RT.Index(i)).Node(j).Index) <> STN(Element6(RT.Index(i)).Node(0).Index) Then
                                RC = RC + 1
                                Exit For
                            End If
                        Next j
                    Next i
                    If RC Then
                        RC = RC - 1
                        FindSilceNode = New ClassSlice
                        FindSilceNode.ElementType = 6
                        ReDim FindSilceNode.Index(RC)
                        RC = 0
                        For i = 0 To E
                            For j = 1 To 7
                                If STN(Element6(RT.Index(i)).Node(j).Index) <> STN(Element6(RT.Index(i)).Node(0).Index) Then
                                    FindSilceNode.Index(RC) = RT.Index(i)
                                    RC = RC + 1
                                    Exit For
                                End If
                            Next j
                        Next i
                    End If

                End If

        End Select
    End Function
End Class
