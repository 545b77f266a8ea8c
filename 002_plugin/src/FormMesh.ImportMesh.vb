' Loads node and element mesh data from comma-separated text files into the form's shared arrays,
' links neighboring hexahedra, and keeps the set list and the TreeView_Main branches in step with
' the loaded data. ImportNode fills Node and empties both element arrays, the sets and the tree
' branches built on earlier nodes. It therefore has to run before ImportElement, whose rows refer
' to nodes by their number in Node. ImportElement fills an element array, calls Connection to
' rebuild node-to-element lists and hexahedron face links, then rebuilds SetAll4 or SetAll6 from
' elements with an unlinked face and names it through FindSetPartIndex and RemoveSetPart. Both
' readers scan a file twice, first to count data rows and then to parse them, and DispElement4 and
' DispElement6 append a set's element corners to a text file.
Imports System.Windows.Forms
Imports System.IO
Imports MathSwordDraw.MathSwordDll
Partial Public Class FormMesh
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Reads rows of either x,y,z, where the node number is the row position, or n,x,y,z, where n
    ''' is an explicit number from 1 to the row count. Leading blank lines are skipped, and the data
    ''' block ends at the first blank line or at end of file. On any bad row a message is shown and
    ''' Node is cut back to one slot.
    ''' </summary>
    Private Sub ImportNode(ByRef f As String)
        Dim sr As New StreamReader(f)
        Dim s(0) As String

        ' Cleared first so that a failed import leaves no node set name; it becomes NodeAll only
        ' after every row has parsed.
        SetNode.Name = ""
        Dim Nodeadd As ClassNode
        Dim Ni, ii As Int32
        Dim stemp As String

        Ni = 0 '读取的行计数
        ' Spaces are stripped before every test, so a line of only spaces counts as blank; an
        ' empty file yields Nothing from ReadLine, which If turns into an empty string. StartIndex
        ' counts the blank lines before the first data line so that the second pass can skip them.
        stemp = If(sr.ReadLine, "").Replace(" ", "")
        Dim StartIndex As Int32 = 0
        Do While stemp = "" And sr.EndOfStream = False
            stemp = sr.ReadLine.Replace(" ", "")
            StartIndex += 1
        Loop
        ' The file is rejected when no data line exists or when the first data line is also the
        ' last line of the file.
        If sr.EndOfStream Then
            MessageBox.Show("节点信息有误")
            sr.Close()
            Exit Sub
        End If


        '读取节点每行数据量
        s = stemp.Split(",")
        ' The first data row sets the layout for every row: 3 values mean x,y,z and 4 mean a
        ' leading node number.
        If (s.Length < 3) Or (s.Length > 4) Then
            MessageBox.Show("节点每行必须为3或4个数据")
            sr.Close()
            Exit Sub
        End If

        ' Each read inside the loop adds one, and this also covers the first row because the blank
        ' line that ends the block is read and counted too. The check after the loop adds the last
        ' row when the file ends without a blank line. Example: rows a,b,c with no trailing blank
        ' give 2 in the loop plus 1 after it, so Lines = 3.
        Dim Lines As Int32 = 0
        Do While stemp <> "" And sr.EndOfStream = False
            stemp = sr.ReadLine.Replace(" ", "")
            Lines = Lines + 1
        Loop
        If stemp <> "" And sr.EndOfStream = True Then
            Lines = Lines + 1
        End If


        '读取节点数据
        sr.Close()
        ' The reader is reopened to start from the top. The counted rows set the array size, and
        ' slot 0 stays unused so that node numbers index Node directly.
        sr = New StreamReader(f)
        ReDim Node(Lines)
        ' Skips the same leading blank lines that the first pass counted.
        For Ni = 1 To StartIndex
            Call sr.ReadLine()
        Next

        If s.Length = 3 Then
            For Ni = 1 To Lines
                stemp = sr.ReadLine
                s = stemp.Split(",")
                ' Every row must have as many fields as the first one; the message names this row
                ' and the one before it.
                If s.Length <> 3 Then
                    MessageBox.Show("节点第" + Ni.ToString + "、" + (Ni - 1).ToString + "行数据个数不一致")
                    sr.Close()
                    ReDim Node(0)
                    Exit Sub
                End If
                Nodeadd = New ClassNode
                For ii = 0 To 2
                    If (Double.TryParse(s(ii), Nodeadd.Value(ii))) = False Then
                        MessageBox.Show("节点第" + Ni.ToString + "行数据有误")
                        sr.Close()
                        ReDim Node(0)
                        Exit Sub
                    End If
                Next
                ' In this layout the node number is the row's position, from 1 to Lines.
                Nodeadd.Index = Ni
                Node(Ni) = Nodeadd
            Next
        Else
            For Ni = 1 To Lines
                stemp = sr.ReadLine
                s = stemp.Split(",")
                If s.Length <> 4 Then
                    MessageBox.Show("节点第" + Ni.ToString + "、" + (Ni - 1).ToString + "行数据个数不一致")
                    sr.Close()
                    ReDim Node(0)
                    Exit Sub
                End If
                Nodeadd = New ClassNode
                ReDim Nodeadd.Value(2)
                ' StartIndex is reused here to hold the row's node number, since its skip-count
                ' role ended above.
                If Int32.TryParse(s(0), StartIndex) = False Then
                    MessageBox.Show("节点第" + Ni.ToString + "行数据索引有误")
                    sr.Close()
                    ReDim Node(0)
                    Exit Sub
                End If
                ' Node numbers must fall in 1..Lines so they land inside Node; a number repeated
                ' in two rows makes the later row replace the earlier node in that slot.
                If StartIndex < 1 Or StartIndex > Lines Then
                    MessageBox.Show("节点第" + Ni.ToString + "行数据索引有误")
                    sr.Close()
                    ReDim Node(0)
                    Exit Sub
                End If
                Nodeadd.Index = StartIndex
                For ii = 1 To 3
                    If (Double.TryParse(s(ii), Nodeadd.Value(ii - 1))) = False Then
                        MessageBox.Show("节点第" + Ni.ToString + "行数据有误")
                        sr.Close()
                        ReDim Node(0)
                        Exit Sub
                    End If
                Next
                Node(Nodeadd.Index) = Nodeadd
            Next
        End If

        sr.Close()
        MessageBox.Show("共导入节点:" + Lines.ToString + "组")

        '线条无法统一导入，重新建立节点
        SetNode.Name = "NodeAll"

        ' Elements and sets hold references to the old nodes, so everything built on them is
        ' emptied: parts, both element arrays, the variable-name lists, slices and their counters.
        ReDim SetPart(0)
        ReDim Element4(0)
        ReDim Element6(0)

        ReDim Element4VarName(0)
        ReDim Element6VarName(0)
        ReDim NodeVarName(0)
        ReDim Slice(0)

        Element4VarN = 0
        Element6VarN = 0
        NodeVarN = 0


        ' The matching TreeView_Main branches are emptied so they agree with the cleared arrays,
        ' and then the node set is listed again.
        TreeView_Main.Nodes(0).Nodes(2).Nodes.Clear()
        TreeView_Main.Nodes(0).Nodes(1).Nodes.Clear()

        TreeView_Main.Nodes(1).Nodes(0).Nodes(1).Nodes.Clear()
        TreeView_Main.Nodes(1).Nodes(0).Nodes(2).Nodes.Clear()
        TreeView_Main.Nodes(1).Nodes(1).Nodes(1).Nodes.Clear()
        TreeView_Main.Nodes(1).Nodes(1).Nodes(2).Nodes.Clear()

        TreeView_Main.Nodes(6).Nodes.Clear()

        TreeView_Main.Nodes(0).Nodes(2).Nodes.Add(SetNode.Name)
        ' The tooltip shows Node.Length, which includes the unused slot 0. Example: 3 imported
        ' rows show 4.
        TreeView_Main.Nodes(0).Nodes(2).Nodes(0).ToolTipText = Node.Length.ToString


        ' The selected tree node is relabelled with the row count, so a node must be selected when
        ' this runs.
        TreeView_Main.SelectedNode.Text = "节点:" + Lines.ToString + "组"
        NodeVarN = 0
    End Sub
    ''' <summary>
    ''' Finds a set by name among SetAll4, SetAll6, SetNode and SetPart(1..), ignoring letter case.
    ''' Spaces are removed from the requested name only, not from stored names. Returns the first
    ''' match, or Nothing when no set matches.
    ''' </summary>
    Private Function FindSetPartIndex(ByVal names As String) As ClassSet
        Dim I As Int32
        Dim s As String = names.ToLower.Replace(" ", "")

        If SetAll4.Name.ToLower = s Then Return SetAll4
        If SetAll6.Name.ToLower = s Then Return SetAll6
        If SetNode.Name.ToLower = s Then Return SetNode
        ' SetPart slot 0 is never searched, because entries start at 1.
        For I = 1 To SetPart.Length - 1
            If SetPart(I).Name.ToLower = s Then Return SetPart(I)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Deletes the first SetPart entry whose name matches, ignoring case and spaces in the request,
    ''' by shifting later entries down one slot and shrinking the array. Returns False only for the
    ''' names of SetAll4 and SetAll6; a name found nowhere still returns True.
    ''' </summary>
    Private Function RemoveSetPart(ByVal names As String) As Boolean
        Dim I, J As Int32
        Dim s As String = names.ToLower.Replace(" ", "")

        If SetAll4.Name.ToLower = s Then Return False
        If SetAll6.Name.ToLower = s Then Return False
        For I = 1 To SetPart.Length - 1
            If SetPart(I).Name.ToLower = s Then
                J = I
                ' Example: slots 0..3 with a match at 1 copy slot 2 to 1 and slot 3 to 2, then
                ' keep slots 0..2.
                Do While (J < SetPart.Length - 1)
                    SetPart(J) = SetPart(J + 1)
                    J = J + 1
                Loop
                J = SetPart.Length - 2
                ReDim Preserve SetPart(J)
                Return True
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Reads rows of node numbers into obj: 4 per row when Is4, otherwise 8, optionally preceded by
    ''' an element number. Each element gets its node references, its centroid in Value and a
    ''' placeholder for every face neighbor. Connection then links faces, and the unlinked-face set
    ''' of the imported kind is rebuilt and renamed in the tree.
    ''' </summary>
    Private Sub ImportElement(ByRef f As String, ByRef obj() As ClassElement, ByRef Is4 As Boolean)
        Dim s(0) As String

        Dim Elementadd As ClassElement
        Dim Nodeadd As ClassNode
        Dim Ni, Ei, ii, Ki, Li, Ti, StartIndex, TT As Int32
        Dim stemp As String
        Dim Value1, Value2, Value3 As Double
        Dim sr As New StreamReader(f)

        ' Slices and their tree branch are cleared on every element import, whichever kind is
        ' read.
        ReDim Slice(0)
        TreeView_Main.Nodes(6).Nodes.Clear()
        '=============================================
        '清空，也可以在导入前自动清空，但是否等于删除了
        '=============================================
        If Is4 Then
            ReDim Element4VarName(0)
            Element4VarN = 0
            TreeView_Main.Nodes(1).Nodes(0).Nodes(1).Nodes.Clear()
            TreeView_Main.Nodes(1).Nodes(0).Nodes(2).Nodes.Clear()
            ' TT first holds the set type to purge, 4 or 6, matching the kind being imported.
            TT = 4
            SetAll4.Name = ""
        Else
            ReDim Element6VarName(0)
            Element6VarN = 0
            TreeView_Main.Nodes(1).Nodes(1).Nodes(1).Nodes.Clear()
            TreeView_Main.Nodes(1).Nodes(1).Nodes(2).Nodes.Clear()
            TT = 6
            SetAll6.Name = ""
        End If
        '删除自定义单元
        Ti = 1
        ' Two-pointer compaction over SetPart(1..Li): Li walks down past entries of type TT, Ti
        ' walks up, and a TT entry at Ti is overwritten by the entry at Li. Kept entries end in
        ' slots 1..Li, not in their original order. Example: types [4,2,4,3] in slots 1..4 with TT
        ' = 4 give slot 1 the type-3 entry and drop slot 3, leaving [3,2] and Li = 2.
        Li = SetPart.Length - 1
        '查找自定义单元，也可以在导入前自动清空，但是否等于删除了
        Do
            Do While Ti < Li
                If SetPart(Li).SetType = TT Then 'Li 从后面指针组成
                    Li = Li - 1
                ElseIf SetPart(Ti).SetType = TT Then 'Ti  从最前面向后指针组成
                    SetPart(Ti) = SetPart(Li)
                    Li = Li - 1
                Else
                    Ti = Ti + 1
                End If
            Loop
            ' When the pointers meet, the last unchecked slot is tested on its own.
            If Li = Ti Then
                If SetPart(Li).SetType = TT Then
                    Li = Li - 1
                End If
            End If
            ' A second pass with the same Li also removes entries of type 128, and the loop ends
            ' after that pass.
            If TT <> 128 Then
                '单独对节点和主集合进行处理
                TT = 128
                Ti = 1
            Else
                Exit Do
            End If
        Loop

        ' Li is at least 0 here, so the array keeps slot 0 plus the compacted entries.
        If Li >= 0 Then
            ReDim Preserve SetPart(Li)
        End If


        ' Same blank-line skip and row count as in ImportNode: StartIndex counts leading blank
        ' lines and Ei counts data rows.
        stemp = If(sr.ReadLine, "").Replace(" ", "")
        StartIndex = 0
        Do While stemp = "" And sr.EndOfStream = False
            stemp = sr.ReadLine.Replace(" ", "")
            StartIndex = StartIndex + 1
        Loop
        If sr.EndOfStream Then
            MessageBox.Show("单元信息有误")
            sr.Close()
            Exit Sub
        End If


        s = stemp.Split(",")
        ' The first row sets the column count; 5 or 9 columns mean a leading element number
        ' followed by 4 or 8 node numbers.
        If Is4 Then
            If (s.Length < 4) Or (s.Length > 5) Then
                MessageBox.Show("四面体单元每行必须为4或5个数据")
                sr.Close()
                Exit Sub
            End If
        Else
            If (s.Length < 8) Or (s.Length > 9) Then
                MessageBox.Show("四面体单元每行必须为8或9个数据")
                sr.Close()
                Exit Sub
            End If
        End If

        Ei = 0
        Do While stemp <> "" And sr.EndOfStream = False
            stemp = sr.ReadLine.Replace(" ", "")
            Ei = Ei + 1
        Loop
        If stemp <> "" And sr.EndOfStream = True Then
            Ei = Ei + 1
        End If

        sr.Close()
        sr = New StreamReader(f)
        ' Li now keeps the first row's column count, and an odd count selects the numbered layout
        ' below.
        Li = s.Length
        ReDim obj(Ei)
        ' obj(0) is a fresh element used as the shared placeholder neighbor. Faces that still
        ' point to it (Index = 0) are treated as unlinked by Connection and by the set-building
        ' code below.
        obj(0) = New ClassElement

        For Ni = 1 To StartIndex
            Call sr.ReadLine()
        Next

        ' Ti is the highest valid node number. StartIndex becomes the last corner slot (3 or 7)
        ' and TT the last face slot (3 or 5), which gives 4 corners and 4 faces, or 8 corners and
        ' 6 faces.
        Ti = Node.Length - 1
        If Is4 Then
            StartIndex = 3
            TT = 3
        Else
            StartIndex = 7
            TT = 5
        End If

        ' Numbered layout: column 0 is the element number and the following columns are node
        ' numbers.
        If Li Mod 2 = 1 Then
            For Ni = 1 To Ei
                Elementadd = New ClassElement
                Elementadd.Index = Ni
                stemp = sr.ReadLine
                ReDim Elementadd.Node(StartIndex)
                ReDim Elementadd.Connection_Element(TT)
                ReDim Elementadd.Value(2)
                s = stemp.Split(",")
                ' Every row must match the first row's column count Li.
                If s.Length <> Li Then
                    MessageBox.Show("第" + (Ni - 1).ToString + "、" + Ni.ToString + "行数据个数不一致")
                    sr.Close()
                    ReDim obj(0)
                    TreeView_Main.SelectedNode.Text = "索引"
                    Exit Sub
                End If
                If Int32.TryParse(s(0), Ki) = False Then
                    GoTo LimitF0
                Else
                    ' Element numbers must be in 1..Ei so they address a slot of obj; a repeated
                    ' number makes the later row replace the earlier element.
                    If Ki < 1 Or Ki > Ei Then GoTo LimitF0
                End If
                Elementadd.Index = Ki
                Value1 = 0
                Value2 = 0
                Value3 = 0
                For ii = 0 To StartIndex
                    If Int32.TryParse(s(ii + 1), Ki) = False Then
                        GoTo LimitF1
                    Else
                        ' Node numbers must be in 1..Node.Length-1. The node object itself is
                        ' stored, so the element shares it with Node.
                        If Ki < 1 Or Ki > Ti Then GoTo LimitF1
                    End If
                    Nodeadd = Node(Ki)
                    Elementadd.Node(ii) = Nodeadd

                    Value1 += Nodeadd.Value(0)
                    Value2 += Nodeadd.Value(1)
                    Value3 += Nodeadd.Value(2)
                Next
                obj(Elementadd.Index) = Elementadd
                ' The centroid is the mean of the corner coordinates. Example: a tetrahedron with
                ' corner x values 0,1,0,0 gets x = 1/4 = 0.25.
                Elementadd.Value(0) = Value1 / (1 + StartIndex)
                Elementadd.Value(1) = Value2 / (1 + StartIndex)
                Elementadd.Value(2) = Value3 / (1 + StartIndex)
                ' Every face starts out linked to the placeholder obj(0).
                For ii = 0 To TT
                    Elementadd.Connection_Element(ii) = obj(0)
                Next
            Next
        Else
            ' Unnumbered layout: the row position Ni is the element number, and every column is a
            ' node number.
            For Ni = 1 To Ei
                Elementadd = New ClassElement
                Elementadd.Index = Ni
                stemp = sr.ReadLine
                ReDim Elementadd.Node(StartIndex)
                ReDim Elementadd.Connection_Element(TT)
                s = stemp.Split(",")
                If s.Length <> Li Then
                    MessageBox.Show("第" + (Ni - 1).ToString + "、" + Ni.ToString + "行数据个数不一致")
                    sr.Close()
                    ReDim obj(0)
                    Exit Sub
                End If
                Value1 = 0
                Value2 = 0
                Value3 = 0
                For ii = 0 To StartIndex
                    If Int32.TryParse(s(ii), Ki) = False Then
                        GoTo LimitF2
                    Else
                        If Ki < 1 Or Ki > Ti Then GoTo LimitF2
                    End If

                    Nodeadd = Node(Ki)
                    Elementadd.Node(ii) = Nodeadd
                    Value1 += Nodeadd.Value(0)
                    Value2 += Nodeadd.Value(1)
                    Value3 += Nodeadd.Value(2)
                Next
                Elementadd.Value(0) = Value1 / (1 + StartIndex)
                Elementadd.Value(1) = Value2 / (1 + StartIndex)
                Elementadd.Value(2) = Value3 / (1 + StartIndex)
                obj(Ni) = Elementadd
                For ii = 0 To TT
                    Elementadd.Connection_Element(ii) = obj(0)
                Next
            Next
        End If

        sr.Close()
        stemp = "索引:" + Ei.ToString + "组"

        ' The selected tree node shows the element count. Connection, called next, works on the
        ' Element4 and Element6 fields rather than on obj.
        TreeView_Main.SelectedNode.Text = stemp

        '=====================================================
        '单元连接
        '=====================================================
        Call Connection()

        Dim tn As TreeNode
        If Is4 Then
            Element4VarN = 0
            Ni = Element4.Length - 1
            Ei = 0
            ' The first pass counts elements with at least one face still on the placeholder. The
            ' second pass fills their element numbers into SetAll4.Index from slot 0, walking from
            ' the last element down, so the list comes out in descending order. When no element
            ' qualifies, the array keeps one unfilled slot.
            Do While Ni > 0

                Elementadd = Element4(Ni)
                Ni = Ni - 1
                For ii = 0 To 3
                    If Elementadd.Connection_Element(ii).Index = 0 Then
                        Ei = Ei + 1
                        Exit For
                    End If
                Next
            Loop
            ' Turns the count into the last slot number for ReDim; a count of 0 also gives one
            ' slot.
            If Ei > 0 Then Ei = Ei - 1

            ReDim SetAll4.Index(Ei)
            Ni = Element4.Length - 1
            Ei = 0
            Do While Ni > 0
                Elementadd = Element4(Ni)
                Ni = Ni - 1
                For ii = 0 To 3
                    If Elementadd.Connection_Element(ii).Index = 0 Then
                        SetAll4.Index(Ei) = Elementadd.Index
                        Ei = Ei + 1
                        Exit For
                    End If
                Next
            Loop
            SetAll4.SetType = -4

            ' Tree children after the first name custom sets of this kind, and each one is deleted
            ' from SetPart before the branch is emptied.
            tn = TreeView_Main.Nodes(1).Nodes(0).Nodes(2)
            '添加四面体总集合
            For Ni = 1 To tn.Nodes.Count - 1
                Call RemoveSetPart(tn.Nodes(Ni).Text)
            Next
            tn.Nodes.Clear()
            stemp = "Element4_All"

            ' The name is cleared first so that FindSetPartIndex does not match the set's own old
            ' name. If Element4_All is already used, digits from 0 upward are appended until a
            ' free name is found. Example: with Element4_All and Element4_All0 taken, the result
            ' is Element4_All1.
            SetAll4.Name = ""
            If FindSetPartIndex(stemp) Is Nothing Then
                SetAll4.Name = stemp
            Else
                Ni = 0
                Do While Not FindSetPartIndex(stemp + Ni.ToString) Is Nothing
                    Ni = Ni + 1
                Loop
                SetAll4.Name = stemp + Ni.ToString
            End If

            tn.Nodes.Add(SetAll4.Name)
            ' The tooltip holds Element4.Length, which counts slot 0.
            tn.Nodes(0).ToolTipText = Element4.Length.ToString
        Else
            ' Same set build as the tetrahedron branch, over six faces per element, with set type
            ' -6 and the Element6_All name.
            Element6VarN = 0
            Ei = 0
            Ni = Element6.Length - 1
            Do While Ni > 0
                Elementadd = Element6(Ni)
                Ni = Ni - 1
                For ii = 0 To 5
                    If Elementadd.Connection_Element(ii).Index = 0 Then
                        Ei = Ei + 1
                        Exit For
                    End If
                Next
            Loop
            If Ei > 0 Then Ei = Ei - 1
            ReDim SetAll6.Index(Ei)
            SetAll6.SetType = -6

            Ei = 0
            Ni = Element6.Length - 1
            Do While Ni > 0
                Elementadd = Element6(Ni)
                Ni = Ni - 1
                For ii = 0 To 5
                    If Elementadd.Connection_Element(ii).Index = 0 Then
                        SetAll6.Index(Ei) = Elementadd.Index
                        Ei = Ei + 1
                        Exit For
                    End If
                Next
            Loop


            tn = TreeView_Main.Nodes(1).Nodes(1).Nodes(2)
            '添加六面体总集合
            For Ni = 1 To tn.Nodes.Count - 1
                Call RemoveSetPart(tn.Nodes(Ni).Text)
            Next
            tn.Nodes.Clear()
            stemp = "Element6_All"

            SetAll6.Name = ""
            If FindSetPartIndex(stemp) Is Nothing Then
                SetAll6.Name = stemp
            Else
                Ni = 0
                Do While Not FindSetPartIndex(stemp + Ni.ToString) Is Nothing
                    Ni = Ni + 1
                Loop
                SetAll6.Name = stemp + Ni.ToString
            End If

            tn.Nodes.Add(SetAll6.Name)
            tn.Nodes(0).ToolTipText = Element6.Length.ToString
        End If

        ' obj.Length - 1 leaves out the placeholder slot 0.
        MessageBox.Show("共导入单元:" + (obj.Length - 1).ToString + "组")
        Exit Sub


' All three index-error jumps share this exit. Ni still holds the row being parsed, and obj is cut
' back to one slot.
LimitF0:
LimitF1:
LimitF2:

        MessageBox.Show("第" + Ni.ToString + "行索引有误")
        TreeView_Main.SelectedNode.Text = "索引"
        sr.Close()
        ReDim obj(0)
    End Sub
    ''' <summary>
    ''' For each node, builds the list of elements that use it, tetrahedra first and then hexahedra.
    ''' It then links hexahedra that share a face and recomputes SetAll4 and SetAll6 from elements
    ''' with an unlinked face. Node and element arrays are read from slot 1, so slot 0 is skipped.
    ''' </summary>
    Private Sub Connection()
        Dim Nodeadd As ClassNode
        Dim Elementadd, Elementadd2 As ClassElement
        Dim ni, ii As Int32
        Dim Ki0 As Int32


        ' ElementN holds the last used slot, so -1 means none. The next two loops count how many
        ' elements each node belongs to.
        ni = Node.Length - 1
        For ii = 1 To ni
            Node(ii).ElementN = -1
        Next

        ni = Element4.Length - 1
        For ii = 1 To ni
            Elementadd = Element4(ii)
            For Each Nodeadd In Elementadd.Node
                Nodeadd.ElementN += 1
            Next
        Next
        ni = Element6.Length - 1
        For ii = 1 To ni
            Elementadd = Element6(ii)
            For Each Nodeadd In Elementadd.Node
                Nodeadd.ElementN += 1
            Next
        Next


        ' Each node's Element array is sized exactly; a node in no element is given ReDim to -1,
        ' which makes an empty array.
        ni = Node.Length - 1
        For ii = 1 To ni
            Nodeadd = Node(ii)
            ReDim Nodeadd.Element(Nodeadd.ElementN)
            Nodeadd.ElementN = -1
        Next

        ' Tetrahedra are stored first so that Element4Sum can mark where they end.
        ni = Element4.Length - 1
        For ii = 1 To ni
            Elementadd = Element4(ii)
            For Each Nodeadd In Elementadd.Node
                Nodeadd.ElementN += 1
                Nodeadd.Element(Nodeadd.ElementN) = Elementadd
            Next
        Next

        '单独提取4面体的个数，用于在后面建立网格时，集合4面体，如果没有集合6直接将6作为4面体的同类
        '通过这个防止建立三角面经过6面体
        ni = Node.Length - 1
        ' Element4Sum is the last slot holding a tetrahedron, and hexahedra occupy
        ' Element4Sum+1..ElementN. Example: a node in 2 tetrahedra and 3 hexahedra has tetrahedra
        ' in slots 0..1, Element4Sum = 1, and hexahedra in slots 2..4.
        For ii = 1 To ni
            Nodeadd = Node(ii)
            Nodeadd.Element4Sum = Nodeadd.ElementN
        Next


        ni = Element6.Length - 1
        For ii = 1 To ni
            Elementadd = Element6(ii)
            For Each Nodeadd In Elementadd.Node
                Nodeadd.ElementN += 1
                Nodeadd.Element(Nodeadd.ElementN) = Elementadd
            Next
        Next

        ni = Element4.Length - 1
        If ni > 0 Then
            For ii = 1 To ni
                Elementadd = Element4(ii)
            Next
        End If

        ' Face links are made only between hexahedra, with faces paired as 0 with 1, 2 with 3, and
        ' 4 with 5. A face is searched only while it is still unlinked, and only among the
        ' hexahedra at one of its own corners, since any neighbor sharing that face must contain
        ' that corner.
        ni = Element6.Length - 1
        If ni > 0 Then
            For ii = 1 To ni
                Elementadd = Element6(ii)
                If Elementadd.Connection_Element(0).Index = 0 Then
                    Nodeadd = Elementadd.Node(0)
                    For Ki0 = Nodeadd.Element4Sum + 1 To Nodeadd.ElementN
                        Elementadd2 = Nodeadd.Element(Ki0)
                        ' Face 0 (corners 0,4,7,3) matches a neighbor's face 1 only when those
                        ' corners equal the neighbor's corners 1,5,6,2 position by position. The
                        ' same four nodes in another order are therefore not linked. Both sides
                        ' are set, so the neighbor's face 1 is not searched again.
                        If Elementadd2.Index <> Elementadd.Index AndAlso Elementadd2.Connection_Element(1).Index = 0 AndAlso Elementadd.Node(0).Index = Elementadd2.Node(1).Index AndAlso Elementadd.Node(4).Index = Elementadd2.Node(5).Index AndAlso Elementadd.Node(7).Index = Elementadd2.Node(6).Index AndAlso Elementadd.Node(3).Index = Elementadd2.Node(2).Index Then
                            Elementadd.Connection_Element(0) = Elementadd2
                            Elementadd2.Connection_Element(1) = Elementadd
                        End If
                    Next
                End If
                If Elementadd.Connection_Element(1).Index = 0 Then
                    Nodeadd = Elementadd.Node(1)
                    For Ki0 = Nodeadd.Element4Sum + 1 To Nodeadd.ElementN
                        Elementadd2 = Nodeadd.Element(Ki0)
                        If Elementadd2.Index <> Elementadd.Index AndAlso Elementadd2.Connection_Element(0).Index = 0 AndAlso Elementadd2.Node(0).Index = Elementadd.Node(1).Index AndAlso Elementadd2.Node(4).Index = Elementadd.Node(5).Index AndAlso Elementadd2.Node(7).Index = Elementadd.Node(6).Index AndAlso Elementadd2.Node(3).Index = Elementadd.Node(2).Index Then
                            Elementadd.Connection_Element(1) = Elementadd2
                            Elementadd2.Connection_Element(0) = Elementadd
                        End If
                    Next

                End If
                If Elementadd.Connection_Element(2).Index = 0 Then
                    Nodeadd = Elementadd.Node(4)
                    For Ki0 = Nodeadd.Element4Sum + 1 To Nodeadd.ElementN
                        Elementadd2 = Nodeadd.Element(Ki0)
                        ' Face 2 is the side with corners 4..7; it matches a neighbor whose
                        ' corners 0..3 are the same nodes in the same order.
                        If Elementadd2.Index <> Elementadd.Index AndAlso Elementadd2.Connection_Element(3).Index = 0 AndAlso Elementadd2.Node(0).Index = Elementadd.Node(4).Index AndAlso Elementadd2.Node(1).Index = Elementadd.Node(5).Index AndAlso Elementadd2.Node(2).Index = Elementadd.Node(6).Index AndAlso Elementadd2.Node(3).Index = Elementadd.Node(7).Index Then
                            Elementadd.Connection_Element(2) = Elementadd2
                            Elementadd2.Connection_Element(3) = Elementadd
                        End If
                    Next

                End If
                If Elementadd.Connection_Element(3).Index = 0 Then
                    Nodeadd = Elementadd.Node(0)
                    For Ki0 = Nodeadd.Element4Sum + 1 To Nodeadd.ElementN
                        Elementadd2 = Nodeadd.Element(Ki0)
                        If Elementadd2.Index <> Elementadd.Index AndAlso Elementadd2.Connection_Element(2).Index = 0 AndAlso Elementadd.Node(0).Index = Elementadd2.Node(4).Index AndAlso Elementadd.Node(1).Index = Elementadd2.Node(5).Index AndAlso Elementadd.Node(2).Index = Elementadd2.Node(6).Index AndAlso Elementadd.Node(3).Index = Elementadd2.Node(7).Index Then
                            Elementadd.Connection_Element(3) = Elementadd2
                            Elementadd2.Connection_Element(2) = Elementadd
                        End If
                    Next

                End If
                If Elementadd.Connection_Element(4).Index = 0 Then
                    Nodeadd = Elementadd.Node(0)
                    For Ki0 = Nodeadd.Element4Sum + 1 To Nodeadd.ElementN
                        Elementadd2 = Nodeadd.Element(Ki0)
                        ' Face 4 (corners 0,1,5,4) pairs with the neighbor's face 5 (corners
                        ' 3,2,6,7).
                        If Elementadd2.Index <> Elementadd.Index AndAlso Elementadd2.Connection_Element(5).Index = 0 AndAlso Elementadd.Node(0).Index = Elementadd2.Node(3).Index AndAlso Elementadd.Node(1).Index = Elementadd2.Node(2).Index AndAlso Elementadd.Node(5).Index = Elementadd2.Node(6).Index AndAlso Elementadd.Node(4).Index = Elementadd2.Node(7).Index Then
                            Elementadd.Connection_Element(4) = Elementadd2
                            Elementadd2.Connection_Element(5) = Elementadd
                        End If
                    Next

                End If
                If Elementadd.Connection_Element(5).Index = 0 Then
                    Nodeadd = Elementadd.Node(3)
                    For Ki0 = Nodeadd.Element4Sum + 1 To Nodeadd.ElementN
                        Elementadd2 = Nodeadd.Element(Ki0)
                        If Elementadd2.Index <> Elementadd.Index AndAlso Elementadd2.Connection_Element(4).Index = 0 AndAlso Elementadd.Node(3).Index = Elementadd2.Node(0).Index AndAlso Elementadd.Node(2).Index = Elementadd2.Node(1).Index AndAlso Elementadd.Node(6).Index = Elementadd2.Node(5).Index AndAlso Elementadd.Node(7).Index = Elementadd2.Node(4).Index Then
                            Elementadd.Connection_Element(5) = Elementadd2
                            Elementadd2.Connection_Element(4) = Elementadd
                        End If
                    Next

                End If
            Next
        End If


        ' Counts tetrahedra with any face still on the placeholder, then lists their element
        ' numbers in ascending order.
        ni = Element4.Length - 1
        Ki0 = 0

        For ii = 1 To ni
            Elementadd = Element4(ii)
            For Each Elementadd2 In Elementadd.Connection_Element
                If Elementadd2.Index = 0 Then
                    Ki0 += 1
                    Exit For
                End If
            Next
        Next

        ' This fill starts at slot 0. ImportElement then replaces the array for the kind just
        ' read with its own 0-based list.
        ReDim SetAll4.Index(Math.Max(Ki0 - 1, 0))
        ' With no such element the array keeps one unfilled slot, because Math.Max holds the bound
        ' at 0.
        If Ki0 <> 0 Then
            Ki0 = 0
            For ii = 1 To ni
                Elementadd = Element4(ii)
                For Each Elementadd2 In Elementadd.Connection_Element
                    If Elementadd2.Index = 0 Then
                        Ki0 += 1
                        SetAll4.Index(Ki0 - 1) = Elementadd.Index
                        Exit For
                    End If
                Next
            Next
        End If


        ' Same count and fill for hexahedra, into SetAll6.
        ni = Element6.Length - 1
        Ki0 = 0
        For ii = 1 To ni
            Elementadd = Element6(ii)
            For Each Elementadd2 In Elementadd.Connection_Element
                If Elementadd2.Index = 0 Then
                    Ki0 += 1

                    Exit For
                End If
            Next
        Next

        ReDim SetAll6.Index(Math.Max(Ki0 - 1, 0))
        If Ki0 <> 0 Then

            Ki0 = 0
            For ii = 1 To ni
                Elementadd = Element6(ii)
                For Each Elementadd2 In Elementadd.Connection_Element
                    If Elementadd2.Index = 0 Then
                        Ki0 += 1
                        SetAll6.Index(Ki0 - 1) = Elementadd.Index

                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Creates the three fixed sets with their set types and empty names before any import can use
    ''' them.
    ''' </summary>
    Private Sub FormMesh_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetAll4 = New ClassSet
        SetAll6 = New ClassSet
        SetAll4.SetType = -4
        SetAll6.SetType = -6
        SetNode = New ClassSet
        SetNode.SetType = -2
        SetAll4.Name = ""
        SetAll6.Name = ""
        SetNode.Name = ""

        ' The four pages are kept in TabPages and then every page is removed from TabControl_Main.
        ' The loop bound is evaluated once, so removing slot 0 Count times empties the control.
        TabPages(0) = TabPage_Set
        TabPages(1) = TabPage_Export
        TabPages(2) = TabPage_Disp
        TabPages(3) = TabPage_Apply

        For I As Int32 = 0 To TabControl_Main.TabPages.Count - 1
            TabControl_Main.TabPages.RemoveAt(0)
        Next

    End Sub

    ''' <summary>
    ''' Writes one line per set entry with its four corner node indices. f.Index holds indices into
    ''' Element4. The lines are appended to the file at FIndex.
    ''' </summary>
    Private Sub DispElement4(ByRef f As ClassSet, ByRef FIndex As String)
        Dim Elementadd As ClassElement
        Dim sw As StreamWriter
        Dim ii As Integer
        ' True opens the file for appending and creates it if it does not exist.
        sw = New StreamWriter(FIndex, True)
        For ii = 0 To f.Index.Length - 1
            Elementadd = Element4(f.Index(ii))
            ' The written values are the nodes' Index numbers, which the node import makes equal
            ' to their Node slots.
            sw.WriteLine(Elementadd.Node(0).Index.ToString + "," + Elementadd.Node(1).Index.ToString + "," + Elementadd.Node(2).Index.ToString + "," + Elementadd.Node(3).Index.ToString)
        Next
        sw.Close()
    End Sub
    ''' <summary>
    ''' Appends six four-corner rows per hexahedron in the set to FIndex, in DispElement4's comma
    ''' layout. Every row contains corner 6; the first three rows also share corner 4, and the last
    ''' three share corner 1.
    ''' </summary>
    Private Sub DispElement6(ByRef f As ClassSet, ByRef FIndex As String)
        Dim Elementadd As ClassElement
        Dim sw As StreamWriter
        Dim ii As Integer
        sw = New StreamWriter(FIndex, True)
        For ii = 0 To f.Index.Length - 1
            Elementadd = Element6(f.Index(ii))
            sw.WriteLine(Elementadd.Node(4).Index.ToString + "," + Elementadd.Node(7).Index.ToString + "," + Elementadd.Node(3).Index.ToString + "," + Elementadd.Node(6).Index.ToString)
            sw.WriteLine(Elementadd.Node(4).Index.ToString + "," + Elementadd.Node(3).Index.ToString + "," + Elementadd.Node(0).Index.ToString + "," + Elementadd.Node(6).Index.ToString)
            sw.WriteLine(Elementadd.Node(4).Index.ToString + "," + Elementadd.Node(0).Index.ToString + "," + Elementadd.Node(5).Index.ToString + "," + Elementadd.Node(6).Index.ToString)
            sw.WriteLine(Elementadd.Node(1).Index.ToString + "," + Elementadd.Node(3).Index.ToString + "," + Elementadd.Node(2).Index.ToString + "," + Elementadd.Node(6).Index.ToString)
            sw.WriteLine(Elementadd.Node(1).Index.ToString + "," + Elementadd.Node(3).Index.ToString + "," + Elementadd.Node(6).Index.ToString + "," + Elementadd.Node(0).Index.ToString)
            sw.WriteLine(Elementadd.Node(1).Index.ToString + "," + Elementadd.Node(6).Index.ToString + "," + Elementadd.Node(5).Index.ToString + "," + Elementadd.Node(0).Index.ToString)
        Next
        sw.Close()

    End Sub

End Class
