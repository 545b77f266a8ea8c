' Plots mesh sets and slice planes through MATLAB, and moves entries between the export lists on
' the mesh form. Button_Run_Click gathers the selected sets and writes node coordinates,
' tetrahedron connectivity and per-tetrahedron colour values to temporary comma-separated files.
' MATLAB then reads these with dlmread and draws them with tetramesh, and each hexahedron is drawn
' as six tetrahedra. DrawSlice cuts each hexahedron with the slice plane and writes the section
' polygon as flat, degenerate tetrahedra, so the same kind of tetramesh call draws it. The
' variable list and set list come from the shared Node, Element4, Element6 and SetPart arrays,
' whose slot 0 is unused, so a length of 1 means empty.
Imports System.IO
Imports System.Math
Imports System.Globalization

Partial Public Class FormMesh
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one "x,y,z" line per node, starting at Node(1), in invariant culture so the decimal
    ''' mark is always a dot; skipping slot 0 makes file row r hold Node(r), so a 1-based row number
    ''' equals the node's index.
    ''' </summary>
    Private Sub DispNode(ByRef f As String)
        Dim Fw_Node As New StreamWriter(f)
        For i = 1 To Node.Length - 1
            With Node(i)
                Fw_Node.WriteLine(.Value(0).ToString(CultureInfo.InvariantCulture) + "," + .Value(1).ToString(CultureInfo.InvariantCulture) + "," + .Value(2).ToString(CultureInfo.InvariantCulture))
            End With
        Next
        Fw_Node.Close()
    End Sub

    ''' <summary>
    ''' Fills the variable list for set p: node variable names in node mode, otherwise tetrahedron
    ''' or hexahedron names chosen by p.SetType, where any type other than 4 counts as hexahedral.
    ''' The list stays empty when there are no nodes, no such elements or no variables, and no entry
    ''' is selected.
    ''' </summary>
    Private Sub DispSet(ByRef p As ClassSet)
        ComboBox_DispVar.Items.Clear()
        If Node.Length = 1 Then Exit Sub
        If RadioButton_DispNode.Checked Then
            If NodeVarN = 0 Then Exit Sub
            For i = 1 To NodeVarN
                ComboBox_DispVar.Items.Add(NodeVarName(i - 1))
            Next
        Else
            If p.SetType = 4 Then
                If Element4.Length = 1 Or Element4VarN = 0 Then Exit Sub
                For i = 1 To Element4VarN
                    ComboBox_DispVar.Items.Add(Element4VarName(i - 1))
                Next
            Else
                If Element6.Length = 1 Or Element6VarN = 0 Then Exit Sub
                For i = 1 To Element6VarN
                    ComboBox_DispVar.Items.Add(Element6VarName(i - 1))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the element option turns on and when it turns off, so this
    ''' also serves node mode, and DispPart calls it directly to refresh. Unless there are no nodes
    ''' or no elements of either kind, index 0 is the plain-solid entry and variables follow from
    ''' index 1. With tetrahedron variables Stress, Temp and hexahedron variables temp, Strain,
    ''' element mode lists the solid entry, Stress, Temp, Strain.
    ''' </summary>
    Private Sub RadioButton_DispElement_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_DispElement.CheckedChanged
        Dim k As Integer
        Dim s As String
        ComboBox_DispVar.Items.Clear()
        If Node.Length = 1 Or (Element4.Length = 1 And Element6.Length = 1) Then Exit Sub

        ComboBox_DispVar.Items.Add("实体")
        If RadioButton_DispNode.Checked Then
            For i = 1 To NodeVarN
                ComboBox_DispVar.Items.Add(NodeVarName(i - 1))
            Next
        Else
            If Not (Element4.Length = 1) And Element4VarN <> 0 Then
                For i = 1 To Element4VarN
                    ComboBox_DispVar.Items.Add(Element4VarName(i - 1))
                Next
                ' Hexahedron names are compared case-insensitively only against the tetrahedron
                ' names; repeats inside the hexahedron list itself are not filtered.
                If Not (Element6.Length = 1) And Element6VarN <> 0 Then
                    For i = 1 To Element6VarN
                        s = Element6VarName(i - 1).ToLower
                        For k = 0 To Element4VarN - 1
                            If s = Element4VarName(k).ToLower Then
                                ' An emptied s marks the name as already listed.
                                s = ""
                                Exit For
                            End If
                        Next
                        If s <> "" Then
                            ComboBox_DispVar.Items.Add(Element6VarName(i - 1))
                        End If
                    Next
                End If
            ElseIf Not (Element6.Length = 1) And Element6VarN <> 0 Then
                For i = 1 To Element6VarN
                    ComboBox_DispVar.Items.Add(Element6VarName(i - 1))
                Next
            End If
        End If
        ' The plain-solid entry is the default choice after every refresh.
        ComboBox_DispVar.SelectedIndex = 0
    End Sub

    Private Sub Button_Run_Click(sender As Object, e As EventArgs) Handles Button_Run.Click
        ' Nothing selected means nothing to draw.
        If ListView_Set.SelectedItems.Count = 0 Then
            MessageBox.Show("没有任何可绘制的部件")
            Exit Sub
        End If

        ' SetName and every variable name are lower-cased before comparing, so the lookup ignores
        ' case.
        Dim SetName As String = ComboBox_DispVar.SelectedItem
        Dim DrawNode As Boolean = False
        Dim Element4DispVar As Int32 = Nothing, Element6DispVar As Int32 = Nothing
        Dim NodeColorFile As String = "", QuoteColorFile As String = "", NodeFile As String = ""
        Dim p As ClassSet
        Dim k, n As Int32
        Dim s As String
        Dim sliceSet As Boolean = False
        Dim odd1 As ListViewItem
        Dim ps As ClassSlice
        SetName = SetName.ToLower
        ' The first pass only decides what to draw: any tetrahedron or hexahedron set, with its
        ' sign ignored, goes into one tetramesh, and type 128 sets are slices drawn by a second
        ' tetramesh.
        For Each odd1 In ListView_Set.SelectedItems
            p = FindSetPartIndex(odd1.SubItems(1).Text)
            If Abs(p.SetType) = 4 Then
                DrawNode = True
            ElseIf Abs(p.SetType) = 6 Then
                DrawNode = True
            ElseIf p.SetType = 128 Then
                sliceSet = True
            End If
        Next

        ' Index 0 is the plain-solid entry added by RadioButton_DispElement_CheckedChanged, so no
        ' variable lookup is done for it. A slice is coloured by its elements' variable of the
        ' chosen name in node mode too.
        If ComboBox_DispVar.SelectedIndex <> 0 Then
            ' -1 means not found. Variable k is read from element Value(k+3), so the second name
            ' (k=1) uses Value(4). One column per element kind is shared by every selected set of
            ' that kind.
            Element4DispVar = -1
            Element6DispVar = -1
            For Each odd1 In ListView_Set.SelectedItems
                p = FindSetPartIndex(odd1.SubItems(1).Text)

                If RadioButton_DispElement.Checked AndAlso Abs(p.SetType) = 4 Then

                    For k = 0 To Element4VarN - 1
                        If Element4VarName(k).ToLower = SetName Then
                            Element4DispVar = k + 3
                            Exit For
                        End If
                    Next
                    ' One selected set lacking the variable cancels the whole plot before any file
                    ' is written.
                    If Element4DispVar = -1 Then
                        MessageBox.Show("四面体集合【" + p.Name + "】没有【" + ComboBox_DispVar.SelectedItem + "】变量")
                        Exit Sub
                    End If
                ElseIf RadioButton_DispElement.Checked AndAlso Abs(p.SetType) = 6 Then
                    For k = 0 To Element6VarN - 1
                        If Element6VarName(k).ToLower = SetName Then
                            Element6DispVar = k + 3
                            Exit For
                        End If
                    Next
                    If Element6DispVar = -1 Then
                        MessageBox.Show("六面体集合【" + p.Name + "】没有【" + ComboBox_DispVar.SelectedItem + "】变量")
                        Exit Sub
                    End If
                ElseIf p.SetType = 128 Then
                    ' A slice set keeps its slice's index in Index(0), and the variable is looked
                    ' up among the names of the element kind the slice was cut from.
                    ps = Slice(p.Index(0))
                    sliceSet = True
                    If ps.ElementType = 6 Then
                        For k = 0 To Element6VarN - 1
                            If Element6VarName(k).ToLower = SetName Then
                                Element6DispVar = k + 3
                                Exit For
                            End If
                        Next
                        If Element6DispVar = -1 Then
                            MessageBox.Show("六面体集合【" + p.Name + "】没有【" + ComboBox_DispVar.SelectedItem + "】变量")
                            Exit Sub
                        End If
                    ElseIf ps.ElementType = 4 Then
                        For k = 0 To Element4VarN - 1
                            If Element4VarName(k).ToLower = SetName Then
                                Element4DispVar = k + 3
                                Exit For
                            End If
                        Next
                        If Element4DispVar = -1 Then
                            MessageBox.Show("四面体集合【" + p.Name + "】没有【" + ComboBox_DispVar.SelectedItem + "】变量")
                            Exit Sub
                        End If
                    End If
                End If
            Next
        End If

        ' NodeFile receives the node coordinates read as x, NodeColorFile the connectivity rows
        ' read as a, and QuoteColorFile the colour rows read as c.
        If DrawNode Then
            n = 0
            NodeFile = FormNumber.Run_Function.GetTempFilePath
            DispNode(NodeFile)
            NodeColorFile = FormNumber.Run_Function.GetTempFilePath
            For Each odd1 In ListView_Set.SelectedItems
                p = FindSetPartIndex(odd1.SubItems(1).Text)
                If Abs(p.SetType) = 4 Then
                    DispElement4(p, NodeColorFile)
                    ' n counts the tetrahedron rows: one per tetrahedron and six per hexahedron,
                    ' so 10 tetrahedra plus 5 hexahedra give 40.
                    n += p.Index.Length
                ElseIf Abs(p.SetType) = 6 Then
                    DispElement6(p, NodeColorFile)
                    n += p.Index.Length * 6
                End If
            Next
            QuoteColorFile = FormNumber.Run_Function.GetTempFilePath
            ' tetramesh needs one colour per connectivity row, so the solid choice writes n
            ' identical rows.
            If ComboBox_DispVar.SelectedIndex = 0 Then
                DispColor(QuoteColorFile, n)
            Else
                ' The sets are visited in the same order as in the connectivity loop above, which
                ' keeps colour row i paired with tetrahedron row i; reordering only one of the
                ' loops would put colours on the wrong tetrahedra.
                For Each odd1 In ListView_Set.SelectedItems
                    p = FindSetPartIndex(odd1.SubItems(1).Text)
                    If RadioButton_DispNode.Checked AndAlso p.SetType <> 128 Then
                        ' In node mode each tetrahedron gets the mean of its corner values. List
                        ' index i shows NodeVarName(i-1), so i+2 is its Value column: index 2
                        ' reads Value(4), the same k+3 offset used for elements.
                        DispNodeColor(QuoteColorFile, p, ComboBox_DispVar.SelectedIndex + 2)
                    Else
                        If Abs(p.SetType) = 4 Then
                            DispElementColor(QuoteColorFile, p, Element4DispVar)
                        ElseIf Abs(p.SetType) = 6 Then
                            DispElementColor(QuoteColorFile, p, Element6DispVar)
                        End If
                    End If
                Next
            End If
        End If

        ' The COM object in Matlab is kept between runs and is created only while it is still
        ' Nothing.
        If Matlab Is Nothing Then
            Matlab = CreateObject("Matlab.Application")
            If Matlab Is Nothing Then
                MessageBox.Show("请在电脑上正确安装Matlab,方可使用本程序")
                Exit Sub
            End If
        End If
        Matlab.MinimizeCommandWindow()
        Matlab.Visible = False
        ' clear all empties the MATLAB workspace so variables from an earlier plot are not reused.
        Matlab.Execute("clear all;")
        ' s builds one MATLAB command line that runs at the end. Single quotes in paths are
        ' doubled because MATLAB string literals are delimited by them.
        s = "figure(1);"
        If DrawNode Then
            Matlab.Execute("x=dlmread('" + Replace(NodeFile, "'", "''") + "',',')")
            Matlab.Execute("a=dlmread('" + Replace(NodeColorFile, "'", "''") + "',',')")
            Matlab.Execute("c=dlmread('" + Replace(QuoteColorFile, "'", "''") + "',',')")
            ' tetramesh(a,x,c) draws each row of a as a tetrahedron over the points in x, coloured
            ' by c; 'EdgeColor','none' hides the mesh lines when the grid box is unchecked.
            s += "tetramesh(a,x,c"
            If Not (CheckBox_DispGrid.Checked) Then
                s += ",'EdgeColor','none')"
            Else
                s += ")"
            End If
        End If

        If sliceSet Then
            ' The three slice files share one temporary base name, and the mesh and colour files
            ' append M and C to it.
            NodeFile = FormNumber.Run_Function.GetTempFilePath
            NodeColorFile = NodeFile + "M"
            QuoteColorFile = NodeFile + "C"
            ' n is the 1-based row in NodeFile of the next point. DrawSlice advances it by
            ' reference, so points of later slices are indexed after those already written.
            n = 1
            For Each odd1 In ListView_Set.SelectedItems
                p = FindSetPartIndex(odd1.SubItems(1).Text)
                If p.SetType = 128 Then
                    If ComboBox_DispVar.SelectedIndex = 0 Then
                        DrawSlice(Slice(p.Index(0)), NodeFile, NodeColorFile, QuoteColorFile, n, -1)
                    ElseIf Slice(p.Index(0)).ElementType = 4 Then
                        DrawSlice(Slice(p.Index(0)), NodeFile, NodeColorFile, QuoteColorFile, n, Element4DispVar)
                    ElseIf Slice(p.Index(0)).ElementType = 6 Then
                        DrawSlice(Slice(p.Index(0)), NodeFile, NodeColorFile, QuoteColorFile, n, Element6DispVar)
                    End If
                End If
            Next
            If DrawNode Then
                ' hold on keeps the element plot in the same figure beneath the slice plot.
                s += ";hold on;"
            End If
            s += "x1=dlmread('" + Replace(NodeFile, "'", "''") + "',',');"
            s += "a1=dlmread('" + Replace(NodeColorFile, "'", "''") + "',',');"
            s += "c1=dlmread('" + Replace(QuoteColorFile, "'", "''") + "',',');"
            s += "tetramesh(a1,x1,c1"
            If Not (CheckBox_DispGrid.Checked) Then
                s += ",'EdgeColor','none')"
            Else
                s += ")"
            End If
        End If
        s += ";xlabel('x');ylabel('y');zlabel('z')"
        ' Only a variable plot gets a colour bar and the variable name as its title.
        If ComboBox_DispVar.SelectedIndex <> 0 Then
            s += ";colorbar;title('" + Replace(CStr(ComboBox_DispVar.SelectedItem), "'", "''") + "');"
        End If
        Matlab.Execute(s)
    End Sub

    ''' <summary>
    ''' Opens the three files for append, so calling this once per selected slice gathers every
    ''' slice into the same files, with NodeIndex carrying on between calls. A slice cut from
    ''' elements of another kind writes nothing.
    ''' </summary>
    Private Sub DrawSlice(ByRef p As ClassSlice, ByRef NodeFile As String, ByRef MeshFile As String, ByRef ColorFile As String, ByRef NodeIndex As Int32, ByRef ColorIndex As Int32)
        Dim Fw_Node As New StreamWriter(NodeFile, True)
        Dim Fw_Mesh As New StreamWriter(MeshFile, True)
        Dim Fw_Color As New StreamWriter(ColorFile, True)
        Dim i As Int32
        With p
            If .ElementType = 4 Then
                For i = 0 To .Index.Length - 1
                    DrawSlice_Element4(Fw_Node, Fw_Mesh, Fw_Color, Element4(.Index(i)), p, ColorIndex, NodeIndex)
                Next
            ElseIf p.ElementType = 6 Then
                For i = 0 To .Index.Length - 1
                    DrawSlice_Element6(Fw_Node, Fw_Mesh, Fw_Color, Element6(.Index(i)), p, ColorIndex, NodeIndex)
                Next
            End If
        End With
        Fw_Node.Close()
        Fw_Mesh.Close()
        Fw_Color.Close()
    End Sub

    ''' <summary>
    ''' Cuts one hexahedron with the slice plane A·x+B·y+C·z+D=0 and appends the section polygon as
    ''' flat tetrahedra. lines lists the twelve edges as corner pairs. Points come first from
    ''' corners lying on the plane, then from edges whose ends lie on opposite sides, so they arrive
    ''' in edge order rather than around the polygon. The kp branches below put them in order before
    ''' writing, and NodeIndex grows by the number of points written.
    ''' </summary>
    Private Sub DrawSlice_Element6(ByRef Fw_Node As StreamWriter, ByRef Fw_Mesh As StreamWriter, ByRef Fw_Color As StreamWriter, ByRef p As ClassElement, ByRef ps As ClassSlice, ByRef ColorIndex As Int32, ByRef NodeIndex As Int32)
        Dim Node_State(7) As UInt16
        Dim k, kp As Int32, tmp As Double
        Dim lines(,) As Int32 = {{0, 1}, {0, 3}, {0, 4}, {1, 5}, {1, 2}, {2, 6}, {2, 3}, {3, 7}, {4, 5}, {4, 7}, {5, 6}, {6, 7}}
        Dim x(5) As Double, y(5) As Double, z(5) As Double

        kp = 0
        k = 0
        Do
            ' tmp is the signed plane value: 1 marks the positive side, 2 the negative side, and 0
            ' a corner lying on the plane, which becomes a polygon point itself.
            tmp = p.Node(k).Value(0) * ps.A + p.Node(k).Value(1) * ps.B + p.Node(k).Value(2) * ps.C + ps.D
            If tmp > 0 Then
                Node_State(k) = 1
            ElseIf tmp < 0 Then
                Node_State(k) = 2
            Else
                Node_State(k) = 0
                x(kp) = p.Node(k).Value(0)
                y(kp) = p.Node(k).Value(1)
                z(kp) = p.Node(k).Value(2)
                kp += 1
                ' Four corners on the plane mean a whole face lies in it, so that face is the
                ' section and no edges are tested.
                If kp >= 4 Then
                    Exit Do
                End If
            End If
            k += 1
        Loop While k <= 7
        If kp < 4 Then
            k = 0
            Do
                ' An edge is cut only when neither end is on the plane, since those corners are
                ' already counted, and its ends lie on different sides.
                If Node_State(lines(k, 0)) <> 0 AndAlso Node_State(lines(k, 1)) <> 0 And Node_State(lines(k, 0)) <> Node_State(lines(k, 1)) Then
                    If GetXYZ(ps, p.Node(lines(k, 0)), p.Node(lines(k, 1)), x(kp), y(kp), z(kp)) Then
                        ' At most six points are kept. Fewer than three writes nothing for this
                        ' element.
                        If kp >= 5 Then
                            kp = 6
                            Exit Do
                        End If
                        kp += 1
                    End If
                End If
                k += 1
            Loop While k <= 11
        End If

        ' A triangle becomes one tetrahedron with its first point repeated, which tetramesh draws
        ' as a flat face; a plane cutting off one corner crosses three edges and lands here. The
        ' colour is 1 for the solid plot, otherwise the element's chosen value.
        If kp = 3 Then
            For k = 0 To 2
                Fw_Node.WriteLine(x(k).ToString(CultureInfo.InvariantCulture) + "," + y(k).ToString(CultureInfo.InvariantCulture) + "," + z(k).ToString(CultureInfo.InvariantCulture))
            Next
            Fw_Mesh.WriteLine(NodeIndex.ToString + "," + NodeIndex.ToString + "," + (NodeIndex + 1).ToString + "," + (NodeIndex + 2).ToString)
            NodeIndex += 3
            If ColorIndex = -1 Then
                Fw_Color.WriteLine("1")
            Else
                Fw_Color.WriteLine(p.Value(ColorIndex).ToString(CultureInfo.InvariantCulture))
            End If
        ElseIf kp = 4 Then
            ' If segment 1-3 is crossed by the line through points 0 and 2, then 0-2 is a diagonal
            ' rather than a side. Otherwise neighbouring points (1,2, then 2,3) are swapped until
            ' it is, so the split along 0-2 stays inside the quad.
            For k = 1 To 2
                If LineIsIntersect(x(1), y(1), z(1), x(3), y(3), z(3), x(0), y(0), z(0), x(2), y(2), z(2)) Then
                    Exit For
                End If
                tmp = x(k) : x(k) = x(k + 1) : x(k + 1) = tmp
                tmp = y(k) : y(k) = y(k + 1) : y(k + 1) = tmp
                tmp = z(k) : z(k) = z(k + 1) : z(k + 1) = tmp
            Next
            ' Two flat tetrahedra cover triangles 0-1-2 and 0-2-3, and each one gets its own
            ' colour row.
            For k = 0 To 3
                Fw_Node.WriteLine(x(k).ToString(CultureInfo.InvariantCulture) + "," + y(k).ToString(CultureInfo.InvariantCulture) + "," + z(k).ToString(CultureInfo.InvariantCulture))
            Next
            Fw_Mesh.WriteLine(NodeIndex.ToString + "," + NodeIndex.ToString + "," + (NodeIndex + 1).ToString + "," + (NodeIndex + 2).ToString)
            Fw_Mesh.WriteLine(NodeIndex.ToString + "," + NodeIndex.ToString + "," + (NodeIndex + 2).ToString + "," + (NodeIndex + 3).ToString)
            NodeIndex += 4
            If ColorIndex = -1 Then
                Fw_Color.WriteLine("1")
                Fw_Color.WriteLine("1")
            Else
                Fw_Color.WriteLine(p.Value(ColorIndex).ToString(CultureInfo.InvariantCulture))
                Fw_Color.WriteLine(p.Value(ColorIndex).ToString(CultureInfo.InvariantCulture))
            End If
        ElseIf kp > 4 Then
            ' Five or six points are ordered by angle around their centre in the plane, then
            ' split into a fan of triangles, each written as a flat tetrahedron.
            Dim cx As Double = 0, cy As Double = 0, cz As Double = 0
            Dim ang(5) As Double, m As Int32
            For k = 0 To kp - 1
                cx += x(k) : cy += y(k) : cz += z(k)
            Next
            cx /= kp : cy /= kp : cz /= kp
            ' u points from the centre to point 0, and v = (A,B,C) × u lies in the plane at right
            ' angles to u. Atan2 of the two dot products then gives each point's angle from point
            ' 0, which itself gets 0. v carries the normal's length, which changes the angles but
            ' not their order.
            Dim ux As Double = x(0) - cx, uy As Double = y(0) - cy, uz As Double = z(0) - cz
            Dim vx As Double = ps.B * uz - ps.C * uy, vy As Double = ps.C * ux - ps.A * uz, vz As Double = ps.A * uy - ps.B * ux
            For k = 0 To kp - 1
                ang(k) = Atan2((x(k) - cx) * vx + (y(k) - cy) * vy + (z(k) - cz) * vz, (x(k) - cx) * ux + (y(k) - cy) * uy + (z(k) - cz) * uz)
            Next
            ' Bubble sort on angle, swapping the coordinates along with the angles.
            For k = 0 To kp - 2
                For m = 0 To kp - 2 - k
                    If ang(m) > ang(m + 1) Then
                        tmp = ang(m) : ang(m) = ang(m + 1) : ang(m + 1) = tmp
                        tmp = x(m) : x(m) = x(m + 1) : x(m + 1) = tmp
                        tmp = y(m) : y(m) = y(m + 1) : y(m + 1) = tmp
                        tmp = z(m) : z(m) = z(m + 1) : z(m + 1) = tmp
                    End If
                Next
            Next
            For k = 0 To kp - 1
                Fw_Node.WriteLine(x(k).ToString(CultureInfo.InvariantCulture) + "," + y(k).ToString(CultureInfo.InvariantCulture) + "," + z(k).ToString(CultureInfo.InvariantCulture))
            Next
            ' Fans out from the first sorted point: kp points give kp-2 triangles, so six points
            ' write four mesh rows and four colour rows.
            For k = 1 To kp - 2
                Fw_Mesh.WriteLine(NodeIndex.ToString + "," + NodeIndex.ToString + "," + (NodeIndex + k).ToString + "," + (NodeIndex + k + 1).ToString)
                If ColorIndex = -1 Then
                    Fw_Color.WriteLine("1")
                Else
                    Fw_Color.WriteLine(p.Value(ColorIndex).ToString(CultureInfo.InvariantCulture))
                End If
            Next
            NodeIndex += kp
        End If
    End Sub

    ''' <summary>
    ''' Tells whether the line through points 3 and 4 meets segment 1-2. It solves the two lines in
    ''' the xy projection, or in yz if their directions are parallel in xy, and returns False if
    ''' they are parallel in both; only a projection is solved, so the answer fits points lying in
    ''' one plane. y ends as the negated parameter along 1→2, and x as -1 for a segment of nonzero
    ''' length, so parameters 0 to 1, ends included, pass. Example: (0,0,0),(2,0,0),(1,-1,0),(1,1,0)
    ''' give x=4, y=-0.5, then x=-1, so True.
    ''' </summary>
    Private Function LineIsIntersect(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef z3 As Double, ByRef x4 As Double, ByRef y4 As Double, ByRef z4 As Double) As Boolean
        Dim t1 As Double = x1 - x2, t2 As Double = y1 - y2, t3 As Double = z1 - z2
        Dim q2 As Double = x3 - x4, q3 As Double = y3 - y4, q4 As Double = z3 - z4
        Dim y As Double, x As Double
        x = t1 * q3 - t2 * q2
        If x <> 0 Then
            y = ((y1 - y3) * q2 - (x1 - x3) * q3) / x
        Else
            x = t3 * q3 - t2 * q4
            If x = 0 Then
                Return False
            End If
            y = ((y1 - y3) * q4 - (z1 - z3) * q3) / x
        End If
        If t1 <> 0 Then
            x = (x2 - x1) / t1
        ElseIf t2 <> 0 Then
            x = (y2 - y1) / t2
        Else
            x = (z2 - z1) / t3
        End If
        If x < 0 Then
            If y <= 0 And y >= x Then
                Return True
            End If
        Else
            If y >= 0 And y <= x Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes to x, y, z where the line through Node1 and Node2 meets the slice plane. With d =
    ''' Node1 - Node2, the point is Node1 + t·d, where t = -(plane value at Node1)/(normal·d). It
    ''' returns False and leaves x, y, z unchanged when the edge is parallel to the plane. t is not
    ''' limited to the segment; the caller checks the sides first. Example: plane z=0.5 (C=1,
    ''' D=-0.5), Node1 z=0, Node2 z=1 give normal·d=-1, t=-0.5, z=0.5.
    ''' </summary>
    Private Function GetXYZ(ByRef p As ClassSlice, ByRef Node1 As ClassNode, ByRef Node2 As ClassNode, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        Dim dx As Double = Node1.Value(0) - Node2.Value(0), dy = Node1.Value(1) - Node2.Value(1), dz As Double = Node1.Value(2) - Node2.Value(2)
        Dim t As Double = p.A * dx + p.B * dy + p.C * dz
        If t = 0 Then Return False
        t = -(p.A * Node1.Value(0) + p.B * Node1.Value(1) + p.C * Node1.Value(2) + p.D) / t
        x = Node1.Value(0) + dx * t
        y = Node1.Value(1) + dy * t
        z = Node1.Value(2) + dz * t
        Return True
    End Function

    Private Sub DrawSlice_Element4(ByRef Fw_Node As StreamWriter, ByRef Fw_Mesh As StreamWriter, ByRef Fw_Color As StreamWriter, ByRef p As ClassElement, ByRef ps As ClassSlice, ByRef ColorIndex As Int32, ByRef NodeIndex As Int32)

    End Sub

    ''' <summary>
    ''' Creates or overwrites f with n lines of 1, giving each tetrahedron the same colour for the
    ''' plain-solid plot.
    ''' </summary>
    Private Sub DispColor(ByRef f As String, ByRef n As Int32)
        Dim Fw_ColorFile As New StreamWriter(f)
        Dim i As Int32
        For i = 1 To n
            Fw_ColorFile.WriteLine("1")
        Next
        Fw_ColorFile.Close()
    End Sub

    ''' <summary>
    ''' Appends each element's value at column j for set p: one row per tetrahedron, and one value
    ''' repeated six times per hexahedron, matching the six tetrahedra counted for it in
    ''' Button_Run_Click.
    ''' </summary>
    Private Sub DispElementColor(ByRef f As String, ByRef p As ClassSet, ByRef j As Int32)
        Dim Fw_ColorFile As New StreamWriter(f, True)
        Dim i As Integer, n As Integer = p.Index.Length - 1
        Dim s As String
        If Abs(p.SetType) = 4 Then
            For i = 0 To n
                Fw_ColorFile.WriteLine(Element4(p.Index(i)).Value(j).ToString(CultureInfo.InvariantCulture))
            Next
        Else
            For i = 0 To n
                s = Element6(p.Index(i)).Value(j).ToString(CultureInfo.InvariantCulture)
                Fw_ColorFile.WriteLine(s)
                Fw_ColorFile.WriteLine(s)
                Fw_ColorFile.WriteLine(s)
                Fw_ColorFile.WriteLine(s)
                Fw_ColorFile.WriteLine(s)
                Fw_ColorFile.WriteLine(s)
            Next
        End If
        Fw_ColorFile.Close()
    End Sub

    ''' <summary>
    ''' Appends, for each tetrahedron drawn for set p, the mean of node value column k over its four
    ''' corners.
    ''' </summary>
    Private Sub DispNodeColor(ByRef f As String, ByRef p As ClassSet, ByRef k As Int32)
        Dim Fw_ColorFile As New StreamWriter(f, True)
        Dim i As Integer, n As Integer = p.Index.Length - 1
        Dim s As Double, t As Int32
        If Abs(p.SetType) = 4 Then
            For i = 0 To n
                s = 0
                With Element4(p.Index(i))
                    For t = 0 To 3
                        s += .Node(t).Value(k)
                    Next
                    s /= 4
                    Fw_ColorFile.WriteLine(s.ToString(CultureInfo.InvariantCulture))
                End With
            Next
        Else
            ' Each hexahedron gives six rows, and each row averages four corners that all include
            ' corner 6. The order of these six rows pairs them with that hexahedron's six
            ' connectivity rows.
            For i = 0 To n
                With Element6(p.Index(i))
                    s = (.Node(4).Value(k) + .Node(7).Value(k) + .Node(3).Value(k) + .Node(6).Value(k)) / 4
                    Fw_ColorFile.WriteLine(s.ToString(CultureInfo.InvariantCulture))
                    s = (.Node(4).Value(k) + .Node(3).Value(k) + .Node(0).Value(k) + .Node(6).Value(k)) / 4
                    Fw_ColorFile.WriteLine(s.ToString(CultureInfo.InvariantCulture))
                    s = (.Node(4).Value(k) + .Node(0).Value(k) + .Node(5).Value(k) + .Node(6).Value(k)) / 4
                    Fw_ColorFile.WriteLine(s.ToString(CultureInfo.InvariantCulture))
                    s = (.Node(1).Value(k) + .Node(3).Value(k) + .Node(2).Value(k) + .Node(6).Value(k)) / 4
                    Fw_ColorFile.WriteLine(s.ToString(CultureInfo.InvariantCulture))
                    s = (.Node(1).Value(k) + .Node(3).Value(k) + .Node(6).Value(k) + .Node(0).Value(k)) / 4
                    Fw_ColorFile.WriteLine(s.ToString(CultureInfo.InvariantCulture))
                    s = (.Node(1).Value(k) + .Node(6).Value(k) + .Node(5).Value(k) + .Node(0).Value(k)) / 4
                    Fw_ColorFile.WriteLine(s.ToString(CultureInfo.InvariantCulture))
                End With
            Next
        End If
        Fw_ColorFile.Close()
    End Sub

    ''' <summary>
    ''' Moves the selected entry of a to the end of b and does nothing when a has no selection; the
    ''' four buttons below use it to move sets and variables between the full lists and the export
    ''' lists.
    ''' </summary>
    Private Sub MoveSet(ByRef a As ListBox, ByRef b As ListBox)
        If a.SelectedIndex = -1 Then Exit Sub
        Dim a0 As String = a.Items(a.SelectedIndex)
        a.Items.RemoveAt(a.SelectedIndex)
        b.Items.Add(a0)
    End Sub

    Private Sub Button_SetPartAdd_Click(sender As Object, e As EventArgs) Handles Button_SetPartAdd.Click
        MoveSet(ListBox_SetPartAll, ListBox_SetPartExport)
    End Sub

    Private Sub Button_SetPartRemove_Click(sender As Object, e As EventArgs) Handles Button_SetPartRemove.Click
        MoveSet(ListBox_SetPartExport, ListBox_SetPartAll)
    End Sub

    Private Sub Button_VarAdd_Click(sender As Object, e As EventArgs) Handles Button_VarAdd.Click
        MoveSet(ListBox_VarAll, ListBox_VarExport)
    End Sub

    Private Sub Button_VarRemove_Click(sender As Object, e As EventArgs) Handles Button_VarRemove.Click
        MoveSet(ListBox_VarExport, ListBox_VarAll)
    End Sub

    ''' <summary>
    ''' Lists the child nodes of p in ListView_SetPart, numbered from 1, with the node text in the
    ''' second column. It selects the first row whenever there is one.
    ''' </summary>
    Private Sub SetNodeList(ByRef p As TreeNode)
        Dim i As TreeNode, n As Int32 = 0
        ListView_SetPart.Items.Clear()
        For Each i In p.Nodes
            n = n + 1
            Dim item As New ListViewItem(n.ToString)
            item.SubItems.Add(i.Text)
            ListView_SetPart.Items.Add(item)
        Next
        If ListView_SetPart.Items.Count <> 0 Then
            ListView_SetPart.Items(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires on unchecking, so the button label follows whichever option is now
    ''' on; the definition text box is usable only while RadioButton_SetDefine is checked.
    ''' </summary>
    Private Sub RadioButton_SetImport_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_SetImport.CheckedChanged
        If RadioButton_SetImport.Checked Then
            Button_SetPart.Text = "导入"
        Else
            Button_SetPart.Text = "执行"
        End If
        TextBox_SetDefine.Enabled = RadioButton_SetDefine.Checked
    End Sub

    ''' <summary>
    ''' Rebuilds ListView_Set as number, set name and kind. It lists the whole tetrahedron set and
    ''' its parts, then the whole hexahedron set and its parts, each group only when such elements
    ''' exist, then every slice. SetPart is read from index 1, and Button_Run_Click finds sets by
    ''' the name column. The variable list is refreshed at the end.
    ''' </summary>
    Private Sub DispPart()
        Dim n, m, k As Int32
        ListView_Set.Items.Clear()
        m = SetPart.Length - 1
        k = 0
        If Element4.Length <> 1 Then
            k += 1
            ListView_Set.Items.Add(k.ToString)
            ListView_Set.Items(k - 1).SubItems.Add(SetAll4.Name)
            ListView_Set.Items(k - 1).SubItems.Add("Element4")
            For n = 1 To m
                If SetPart(n).SetType = 4 Then
                    k += 1
                    ListView_Set.Items.Add(k.ToString)
                    ListView_Set.Items(k - 1).SubItems.Add(SetPart(n).Name)
                    ListView_Set.Items(k - 1).SubItems.Add("Element4")
                End If
            Next
        End If
        If Element6.Length <> 1 Then
            k += 1
            ListView_Set.Items.Add(k.ToString)
            ListView_Set.Items(k - 1).SubItems.Add(SetAll6.Name)
            ListView_Set.Items(k - 1).SubItems.Add("Element6")
            For n = 1 To m
                If SetPart(n).SetType = 6 Then
                    k += 1
                    ListView_Set.Items.Add(k.ToString)
                    ListView_Set.Items(k - 1).SubItems.Add(SetPart(n).Name)
                    ListView_Set.Items(k - 1).SubItems.Add("Element6")
                End If
            Next
        End If
        For n = 1 To m
            If SetPart(n).SetType = 128 Then
                k += 1
                ListView_Set.Items.Add(k.ToString)
                ListView_Set.Items(k - 1).SubItems.Add(SetPart(n).Name)
                ListView_Set.Items(k - 1).SubItems.Add("Slice")
            End If
        Next
        RadioButton_DispElement_CheckedChanged(Nothing, Nothing)
    End Sub

End Class
