' Runs the form's tree-and-tab interface for listing, creating and exporting sets kept in the
' shared SetPart array. Selecting a tree node keeps at most one tab page in TabControl_Main and
' refills that page's lists from SetPart, Node, Element4, Element6 and their whole-array entries
' SetNode, SetAll4 and SetAll6. A new set is built either by importing a text file of
' comma-separated indices or by compiling a typed Boolean expression and testing every member of
' the chosen existing sets against it. Each new set is appended to SetPart, added as a numbered
' row in ListView_SetPart, and added as a child of the selected tree node whose tooltip holds its
' member count. Index 0 of SetPart, Node, Element4 and Element6 is never read as an entry here:
' loops start at 1 and a Length of 1 counts as empty.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

Partial Public Class FormMesh
    Inherits System.Windows.Forms.Form

#Region "-----{节点基本显示设置}-----"
    ''' <summary>
    ''' The tab control is used as a single-page slot: each branch puts its page at position 0,
    ''' replacing whatever page was there. The Disp and Set branches refresh their page on every
    ''' selection. The Export, Apply, Max and Slice branches refresh only when their page was newly
    ''' shown, so reselecting the same node keeps its current list contents.
    ''' </summary>
    Private Sub TreeView_Main_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView_Main.AfterSelect
        Select Case TreeView_Main.SelectedNode.Name
            Case "Node_Disp"
                If TabControl_Main.TabPages.Count = 0 Then
                    TabControl_Main.TabPages.Add(TabPage_Disp)
                Else
                    If Object.Equals(TabControl_Main.TabPages(0), TabPage_Disp) = False Then
                        TabControl_Main.TabPages.RemoveAt(0)
                        TabControl_Main.TabPages.Add(TabPage_Disp)
                    End If
                End If
                DispPart()
            Case "Node_Export"
                If TabControl_Main.TabPages.Count = 0 Then
                    TabControl_Main.TabPages.Add(TabPage_Export)
                    ExportTab()
                Else
                    If Object.Equals(TabControl_Main.TabPages(0), TabPage_Export) = False Then
                        TabControl_Main.TabPages.RemoveAt(0)
                        TabControl_Main.TabPages.Add(TabPage_Export)
                        ExportTab() '输出页面更新
                    End If
                End If
            ' The three set nodes share one page; SetMake lists the children of whichever of them
            ' is selected, so the page content differs per node.
            Case "Node_Set6", "Node_Set4", "Node_SetNode"
                If TabControl_Main.TabPages.Count = 0 Then
                    TabControl_Main.TabPages.Add(TabPage_Set)
                Else
                    If Object.Equals(TabControl_Main.TabPages(0), TabPage_Set) = False Then
                        TabControl_Main.TabPages.RemoveAt(0)
                        TabControl_Main.TabPages.Add(TabPage_Set)
                    End If
                End If
                SetMake()
            Case "Node_Apply"
                If TabControl_Main.TabPages.Count = 0 Then
                    TabControl_Main.TabPages.Add(TabPage_Apply)
                    PageTabApply()
                Else
                    If Object.Equals(TabControl_Main.TabPages(0), TabPage_Apply) = False Then
                        TabControl_Main.TabPages.RemoveAt(0)
                        TabControl_Main.TabPages.Add(TabPage_Apply)
                        PageTabApply()
                    End If
                End If
            ' After refilling, the first list entry is selected so the page opens with a set
            ' chosen; an empty list leaves nothing selected and returns early.
            Case "Node_Max"
                If TabControl_Main.TabPages.Count = 0 Then
                    TabControl_Main.TabPages.Add(TabPage_Max)
                    AddPartNameToBox(ListBox_Max_Set)
                    If ListBox_Max_Set.Items.Count = 0 Then Exit Sub
                    ListBox_Max_Set.SelectedIndex = 0
                Else
                    If Object.Equals(TabControl_Main.TabPages(0), TabPage_Max) = False Then
                        TabControl_Main.TabPages.RemoveAt(0)
                        TabControl_Main.TabPages.Add(TabPage_Max)
                        AddPartNameToBox(ListBox_Max_Set)
                        If ListBox_Max_Set.Items.Count = 0 Then Exit Sub
                        ListBox_Max_Set.SelectedIndex = 0
                    End If
                End If
            Case "Node_Slice"
                If TabControl_Main.TabPages.Count = 0 Then
                    TabControl_Main.TabPages.Add(TabPage_Slice)
                    AddPartNameToBoxNoNode(ListBox_Slice)
                Else
                    If Object.Equals(TabControl_Main.TabPages(0), TabPage_Slice) = False Then
                        TabControl_Main.TabPages.RemoveAt(0)
                        TabControl_Main.TabPages.Add(TabPage_Slice)
                        AddPartNameToBoxNoNode(ListBox_Slice)
                    End If
                End If
            ' Any other node empties the slot, leaving no page shown.
            Case Else
                If TabControl_Main.TabPages.Count = 1 Then
                    TabControl_Main.TabPages.RemoveAt(0)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Fills a list with the names of element-type sets only, grouped in a fixed order: the SetAll4
    ''' entry followed by type 4 sets, then the SetAll6 entry followed by type 6 sets, then type 128
    ''' sets. Type 0 sets and the SetNode entry are left out.
    ''' </summary>
    Private Sub AddPartNameToBoxNoNode(ByRef obj As ListBox)
        obj.Items.Clear()
        Dim j, jend As Integer
        jend = SetPart.Length - 1
        ' A group's whole-array entry and its sets are listed only when that array holds entries
        ' beyond index 0.
        If Element4.Length <> 1 Then
            obj.Items.Add(SetAll4.Name)
            For j = 1 To jend
                If SetPart(j).SetType = 4 Then
                    obj.Items.Add(SetPart(j).Name)
                End If
            Next
        End If
        If Element6.Length <> 1 Then
            obj.Items.Add(SetAll6.Name)
            For j = 1 To jend
                If SetPart(j).SetType = 6 Then
                    obj.Items.Add(SetPart(j).Name)
                End If
            Next
        End If
        ' Type 128 sets are listed whatever the array sizes are.
        For j = 1 To jend
            If SetPart(j).SetType = 128 Then
                obj.Items.Add(SetPart(j).Name)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same grouping as AddPartNameToBoxNoNode, with the SetNode entry and the type 0 sets placed
    ''' ahead of the element groups. Each group needs its own scan of SetPart, so the list is built
    ''' in four passes.
    ''' </summary>
    Private Sub AddPartNameToBox(ByRef obj As ListBox)
        obj.Items.Clear()
        If Node.Length <> 1 Then
            obj.Items.Add(SetNode.Name)
        End If
        Dim j, jend As Integer
        jend = SetPart.Length - 1
        '添加普通集合——节点
        For j = 1 To jend
            If SetPart(j).SetType = 0 Then
                obj.Items.Add(SetPart(j).Name)
            End If
        Next
        '添加普通集合——4节点
        If Element4.Length <> 1 Then
            obj.Items.Add(SetAll4.Name)
            For j = 1 To jend
                If SetPart(j).SetType = 4 Then
                    obj.Items.Add(SetPart(j).Name)
                End If
            Next
        End If
        '添加普通集合——6节点
        If Element6.Length <> 1 Then
            obj.Items.Add(SetAll6.Name)
            For j = 1 To jend
                If SetPart(j).SetType = 6 Then
                    obj.Items.Add(SetPart(j).Name)
                End If
            Next
        End If
        '添加普通集合——single
        For j = 1 To jend
            If SetPart(j).SetType = 128 Then
                obj.Items.Add(SetPart(j).Name)
            End If
        Next
    End Sub
#End Region
#Region "-----{““应用””页 初始化}-----"
    ''' <summary>
    ''' The Apply page lists every set, node sets included.
    ''' </summary>
    Private Sub PageTabApply()
        AddPartNameToBox(ListBox_Apply)
    End Sub
#End Region
#Region "-----{““集合划分””页面}-----"
    ''' <summary>
    ''' Numbers the selected tree node's children from 1 in ListView_SetPart, with the child's text
    ''' as the second column. The counter j is both the row position used to reach the new item and
    ''' the basis of its displayed number.
    ''' </summary>
    Private Sub SetMake()
        Dim tmp1 As TreeNode
        Dim j As Integer = 0
        '开始
        ListView_SetPart.Items.Clear()
        For Each tmp1 In TreeView_Main.SelectedNode.Nodes
            ListView_SetPart.Items.Add((j + 1).ToString)
            ListView_SetPart.Items(j).SubItems.Add(tmp1.Text)
            j = j + 1
        Next
        ' Runs the radio button's CheckedChanged handler directly with Nothing for sender and
        ' arguments, so the handler must not depend on either.
        RadioButton_SetImport_CheckedChanged(Nothing, Nothing)
    End Sub
#End Region
#Region "-----{‘Export’页面}-----"
    ''' <summary>
    ''' Resets both pairs of lists (available and chosen for export) and rebuilds the available
    ''' ones. The variable list always starts with Index, x, y and z.
    ''' </summary>
    Private Sub ExportTab()
        Dim j, i As Integer
        ListBox_SetPartAll.Items.Clear()
        ListBox_SetPartExport.Items.Clear()
        ListBox_VarAll.Items.Clear()
        ListBox_VarExport.Items.Clear()
        ListBox_VarAll.Items.Add("Index")
        ListBox_VarAll.Items.Add("x")
        ListBox_VarAll.Items.Add("y")
        ListBox_VarAll.Items.Add("z")
        ' With no node entries, the function stops here: the set list stays empty and only the
        ' four fixed variable names are offered.
        If Node.Length = 1 Then Exit Sub
        ListBox_SetPartAll.Items.Add(SetNode.Name)
        Dim jend As Integer
        jend = SetPart.Length - 1
        '添加普通集合——节点
        For j = 1 To jend
            If SetPart(j).SetType = 0 Then
                ListBox_SetPartAll.Items.Add(SetPart(j).Name)
            End If
        Next
        '添加普通集合——4节点
        If Element4.Length <> 1 Then
            ListBox_SetPartAll.Items.Add(SetAll4.Name)
            For j = 1 To jend
                If SetPart(j).SetType = 4 Then
                    ListBox_SetPartAll.Items.Add(SetPart(j).Name)
                End If
            Next
        End If
        '添加普通集合——6节点
        If Element6.Length <> 1 Then
            ListBox_SetPartAll.Items.Add(SetAll6.Name)
            For j = 1 To jend
                If SetPart(j).SetType = 6 Then
                    ListBox_SetPartAll.Items.Add(SetPart(j).Name)
                End If
            Next
        End If
        '添加普通集合——single
        For j = 1 To jend
            If SetPart(j).SetType = 128 Then
                ListBox_SetPartAll.Items.Add(SetPart(j).Name)
            End If
        Next
        ' NodeVarN is tested as a Boolean, so any nonzero value adds every node variable name.
        If NodeVarN Then
            For j = 0 To NodeVarName.Length - 1
                ListBox_VarAll.Items.Add(NodeVarName(j))
            Next
        End If
        ' Element variable names are added only when no case-insensitive match is already listed.
        ' The match check covers only entries that existed before this loop began, because jend is
        ' fixed first. For example, with a node variable S11 already listed, an element name s11
        ' is skipped.
        If (Element4.Length <> 1) And (Element4VarN <> 0) Then
            jend = ListBox_VarAll.Items.Count - 1
            For j = 0 To Element4VarN - 1
                Dim tmp As String = Element4VarName(j).ToLower
                For i = 0 To jend
                    If tmp = ListBox_VarAll.Items(i).ToString.ToLower Then
                        tmp = ""
                        Exit For
                    End If
                Next
                If tmp <> "" Then
                    ListBox_VarAll.Items.Add(Element4VarName(j))
                End If
            Next
        End If
        If (Element6.Length <> 1) And (Element6VarN <> 0) Then
            jend = ListBox_VarAll.Items.Count - 1
            For j = 0 To Element6VarN - 1
                Dim tmp As String = Element6VarName(j).ToLower
                For i = 0 To jend
                    If tmp = ListBox_VarAll.Items(i).ToString.ToLower Then
                        tmp = ""
                        Exit For
                    End If
                Next
                If tmp <> "" Then
                    ListBox_VarAll.Items.Add(Element6VarName(j))
                End If
            Next
        End If

    End Sub
#End Region
    ''' <summary>
    ''' Called from Button_SetPart_Click after the set name has been checked. The chosen file is
    ''' read twice: the first pass counts index tokens so the Index array can be sized exactly, and
    ''' the second pass parses and range-checks them.
    ''' </summary>
    Private Sub ImportSet()
        Dim openfiledialog1 As New OpenFileDialog
        openfiledialog1.Filter = "*.txt|*.txt|*.*|*.*"
        If openfiledialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim sr As New StreamReader(openfiledialog1.FileName)
        Dim str, tmp1() As String
        ReDim tmp1(0)
        Dim j, i, k, jend As Integer
        '天加新的集合前需要确认导入的集合是否符合新集合要求
        Dim newset As New ClassSet
        ' The selected tree node decides the new set's type and which array its indices must fall
        ' within.
        Select Case TreeView_Main.SelectedNode.Name
            Case "Node_SetNode"
                jend = Node.Length - 1
                newset.SetType = 0
            Case "Node_Set4"
                jend = Element4.Length - 1
                newset.SetType = 4
            Case "Node_Set6"
                jend = Element6.Length - 1
                newset.SetType = 6
            Case Else
                Exit Sub
        End Select
        j = 0
        ' Spaces are stripped before splitting, so "1, 2,3" counts as three tokens. Appending an
        ' empty string keeps an empty file from giving Nothing on the first read.
        str = (sr.ReadLine & "").Replace(" ", "")
        If str <> "" Then j += str.Split(",").Count
        Do Until sr.EndOfStream
            str = sr.ReadLine.Replace(" ", "")
            If str <> "" Then
                j += str.Split(",").Count
            End If
        Loop
        sr.Close()
        If j = 0 Then MessageBox.Show("文件为空") : Exit Sub
        ' ReDim takes an upper bound, so a count of 5 becomes bound 4, giving Index(0) to
        ' Index(4).
        j -= 1
        ReDim newset.Index(j)
        ' The second pass fills Index in file order. Any token that is not an integer, including
        ' the empty token a trailing comma produces, aborts the import and nothing is added.
        sr = New StreamReader(openfiledialog1.FileName)
        str = sr.ReadLine.Replace(" ", "")
        j = 0 'j代表新集合的index
        If str <> "" Then
            tmp1 = str.Split(",")
            For i = 0 To tmp1.Length - 1
                If Not Integer.TryParse(tmp1(i), k) Then sr.Close() : MessageBox.Show("文件里有不能识别的索引") : Exit Sub
                ' The valid range is 1 to Length-1 of the array chosen by the selected tree entry.
                If k < 1 Or k > jend Then sr.Close() : MessageBox.Show("文件的索引" & k.ToString & "不在正确范围内") : Exit Sub
                newset.Index(j) = k
                j += 1
            Next
        End If
        Do Until sr.EndOfStream
            str = sr.ReadLine.Replace(" ", "")
            If str <> "" Then
                tmp1 = str.Split(",")
                For i = 0 To tmp1.Length - 1
                    If Not Integer.TryParse(tmp1(i), k) Then sr.Close() : MessageBox.Show("文件里有不能识别的索引") : Exit Sub
                    If k < 1 Or k > jend Then sr.Close() : MessageBox.Show("文件的索引" & k.ToString & "不在正确范围内") : Exit Sub
                    newset.Index(j) = k
                    j += 1
                Next
            End If
        Loop
        sr.Close()
        '增加
        newset.Name = TextBox_SetName.Text.Replace(" ", "")
        ' The new row is numbered one past the current row count, which matches SetMake's
        ' numbering.
        j = ListView_SetPart.Items.Count
        ListView_SetPart.Items.Add((j + 1).ToString)
        ListView_SetPart.Items(j).SubItems.Add(newset.Name)
        TreeView_Main.SelectedNode.Nodes.Add(newset.Name)
        TreeView_Main.SelectedNode.Nodes(TreeView_Main.SelectedNode.Nodes.Count - 1).ToolTipText = newset.Index.Length.ToString
        ' SetPart grows by one with its existing entries kept. The new set lands at the old
        ' Length, so index 0 stays unused.
        j = SetPart.Length
        ReDim Preserve SetPart(j)
        SetPart(j) = newset
    End Sub
    ''' <summary>
    ''' Either imports a set or defines one from an expression. The name, with spaces removed, must
    ''' be non-empty and must not match an existing set before either path runs.
    ''' </summary>
    Private Sub Button_SetPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_SetPart.Click
        '检查分组名必须不空，而且不能与其他分组重名
        Dim SetPartName = TextBox_SetName.Text.Replace(" ", "")
        If SetPartName = "" Then MessageBox.Show("集合名称不能为空") : Exit Sub
        If FindSetPartIndex(SetPartName) IsNot Nothing Then MessageBox.Show("集合名称已经存在") : Exit Sub
        If RadioButton_SetImport.Checked Then
            ImportSet() '导入集合
            Exit Sub
        End If
        '定义集合
        If ListView_SetPart.SelectedItems.Count = 0 Then MessageBox.Show("必须选择指定集合") : Exit Sub
        Dim i As Integer
        ' The definition is lowercased so that the variable names below, also lowercased, can
        ' match it.
        Dim define As String = TextBox_SetDefine.Text.ToLower
        Dim part As String
        Dim pfind As Integer
        ' The previous sibling of the selected tree node supplies the variable names. Each child's
        ' text is cut at the first "(", "/", "\", "[" or "{". Whole-word uses of the resulting
        ' name are then rewritten as v(i+3). For example, a first child "Stress(MPa)" turns
        ' "stress>100" into "v(3)>100".
        For i = 0 To TreeView_Main.SelectedNode.PrevNode.Nodes.Count - 1
            part = TreeView_Main.SelectedNode.PrevNode.Nodes(i).Text.ToLower
            pfind = part.IndexOf("(")
            ' Mid is 1-based, so taking pfind characters keeps exactly the text before the bracket
            ' or slash.
            If pfind <> -1 Then part = Mid(part, 1, pfind)
            pfind = part.IndexOf("/")
            If pfind <> -1 Then part = Mid(part, 1, pfind)
            pfind = part.IndexOf("\")
            If pfind <> -1 Then part = Mid(part, 1, pfind)
            pfind = part.IndexOf("[")
            If pfind <> -1 Then part = Mid(part, 1, pfind)
            pfind = part.IndexOf("{")
            If pfind <> -1 Then part = Mid(part, 1, pfind)
            ' The name is used as a regex pattern as is. If building or running the pattern
            ' throws, the exception is swallowed and that name is left unreplaced in the
            ' definition.
            Try
                define = New Regex("\b" & part & "\b").Replace(define, "v(" & (i + 3).ToString & ")")
            Catch ex As Exception

            End Try
        Next
        ' Coordinates map to the first three slots: x to v(0), y to v(1), z to v(2). They are
        ' replaced after the named variables.
        define = New Regex("\bx\b").Replace(define, "v(0)")
        define = New Regex("\by\b").Replace(define, "v(1)")
        define = New Regex("\bz\b").Replace(define, "v(2)")

        ' The expression is wrapped into a complete function text that takes a Double array v and
        ' returns the expression's Boolean value. CreateFun returning False stops here with an
        ' expression error message.
        define = "Public Function Fun(ByVal v() As Double) As Boolean" & vbCrLf _
            & "Dim z As Boolean =(" & GetShortFunctionExpress(define) & ")"
        define = define & vbCrLf & "Return z" & vbCrLf & "End Function"
        If CreateFun(define) = False Then MessageBox.Show("表达式有误") : Exit Sub
        'Asm_Fun中含有函数
        Dim mysetnew As ClassSet
        ' Invoke takes an Object array of arguments; its single element is each entry's Value,
        ' passed as the function's v array.
        Dim vtmp(0) As Object
        Dim index As Integer = 0
        Dim viewitem As ListViewItem
        Try
            ' Each branch makes two passes over the selected sets. The first counts the members
            ' for which the function returns True so mysetnew.Index can be sized exactly. The
            ' second stores those members' array indices. Both passes must evaluate the same
            ' members, otherwise the count and the fill would disagree.
            If TreeView_Main.SelectedNode.Name = "Node_SetNode" Then
                For Each viewitem In ListView_SetPart.SelectedItems
                    Dim SetTmp = FindSetPartIndex(viewitem.SubItems(1).Text)
                    ' A SetType of -2 makes the loop walk every node from 1 to Length-1 instead of
                    ' a stored Index list. -4 and -6 do the same for the element arrays below.
                    If SetTmp.SetType = -2 Then
                        For i = 1 To Node.Length - 1
                            vtmp(0) = Node(i).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then index += 1
                        Next
                    Else
                        For i = 0 To SetTmp.Index.Length - 1
                            vtmp(0) = Node(SetTmp.Index(i)).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then index += 1
                        Next
                    End If
                Next
                ' A filter that matches nothing creates no set.
                If index = 0 Then MessageBox.Show("没有满足条件的集合被找到") : Exit Sub
                mysetnew = New ClassSet
                index -= 1
                ReDim mysetnew.Index(index)
                mysetnew.SetType = 0
                ' Setting index to -1 lets each match increment it first and then write, so the
                ' first match goes to Index(0). A member found in two selected sets is stored once
                ' per set.
                index = -1
                For Each viewitem In ListView_SetPart.SelectedItems
                    Dim SetTmp = FindSetPartIndex(viewitem.SubItems(1).Text)
                    If SetTmp.SetType = -2 Then
                        For i = 1 To Node.Length - 1
                            vtmp(0) = Node(i).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then
                                index += 1
                                mysetnew.Index(index) = i
                            End If
                        Next
                    Else
                        For i = 0 To SetTmp.Index.Length - 1
                            vtmp(0) = Node(SetTmp.Index(i)).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then
                                index += 1
                                mysetnew.Index(index) = SetTmp.Index(i)
                            End If
                        Next
                    End If
                Next

            ElseIf TreeView_Main.SelectedNode.Name = "Node_Set4" Then
                ' Same two-pass filter as the node branch, reading Element4 values and producing a
                ' type 4 set.
                For Each viewitem In ListView_SetPart.SelectedItems
                    Dim SetTmp = FindSetPartIndex(viewitem.SubItems(1).Text)
                    If SetTmp.SetType = -4 Then
                        For i = 1 To Element4.Length - 1
                            vtmp(0) = Element4(i).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then index += 1
                        Next
                    Else
                        For i = 0 To SetTmp.Index.Length - 1

                            vtmp(0) = Element4(SetTmp.Index(i)).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then index += 1
                        Next
                    End If
                Next
                If index = 0 Then MessageBox.Show("没有满足条件的集合被找到") : Exit Sub
                mysetnew = New ClassSet
                index -= 1
                ReDim mysetnew.Index(index)
                mysetnew.SetType = 4
                index = -1
                For Each viewitem In ListView_SetPart.SelectedItems
                    Dim SetTmp = FindSetPartIndex(viewitem.SubItems(1).Text)
                    If SetTmp.SetType = -4 Then
                        For i = 1 To Element4.Length - 1
                            vtmp(0) = Element4(i).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then
                                index += 1
                                mysetnew.Index(index) = i
                            End If
                        Next
                    Else
                        For i = 0 To SetTmp.Index.Length - 1
                            vtmp(0) = Element4(SetTmp.Index(i)).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then
                                index += 1
                                mysetnew.Index(index) = SetTmp.Index(i)
                            End If
                        Next
                    End If
                Next
            Else
                ' Every selection other than the node and Set4 nodes takes this branch, reading
                ' Element6 values and producing a type 6 set.
                For Each viewitem In ListView_SetPart.SelectedItems
                    Dim SetTmp = FindSetPartIndex(viewitem.SubItems(1).Text)
                    If SetTmp.SetType = -6 Then
                        For i = 1 To Element6.Length - 1
                            vtmp(0) = Element6(i).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then index += 1
                        Next
                    Else
                        For i = 0 To SetTmp.Index.Length - 1
                            vtmp(0) = Element6(SetTmp.Index(i)).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then index += 1
                        Next
                    End If
                Next
                If index = 0 Then MessageBox.Show("没有满足条件的集合被找到") : Exit Sub
                mysetnew = New ClassSet
                index -= 1
                ReDim mysetnew.Index(index)
                mysetnew.SetType = 6
                index = -1
                For Each viewitem In ListView_SetPart.SelectedItems
                    Dim SetTmp = FindSetPartIndex(viewitem.SubItems(1).Text)
                    If SetTmp.SetType = -6 Then
                        For i = 1 To Element6.Length - 1
                            vtmp(0) = Element6(i).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then
                                index += 1
                                mysetnew.Index(index) = i
                            End If
                        Next
                    Else
                        For i = 0 To SetTmp.Index.Length - 1
                            vtmp(0) = Element6(SetTmp.Index(i)).Value
                            If CBool(Asm_Fun.Invoke(Nothing, vtmp)) Then
                                index += 1
                                mysetnew.Index(index) = SetTmp.Index(i)
                            End If
                        Next
                    End If
                Next
            End If
            ' The compiled function is dropped after use, so every click must compile the
            ' expression again through CreateFun.
            Asm_Fun = Nothing
            Asm = Nothing

        Catch ex As Exception
            ' Any exception while the function runs, such as a v index the entry's values do not
            ' have, discards the function, reports an error and adds nothing.
            Asm_Fun = Nothing
            Asm = Nothing
            MessageBox.Show("表达式索引有误")
            Exit Sub
        End Try
        ' The new set is appended to SetPart the same way ImportSet does it. It is then shown as a
        ' list view row and as a child of the selected tree node.
        mysetnew.Name = TextBox_SetName.Text.Replace(" ", "")
        index = SetPart.Length
        ReDim Preserve SetPart(index)
        SetPart(index) = mysetnew
        Dim tmp1 = ListView_SetPart.Items.Add((ListView_SetPart.Items.Count + 1).ToString)
        tmp1.SubItems.Add(mysetnew.Name)
        TreeView_Main.SelectedNode.Nodes.Add(mysetnew.Name)
        ' The tooltip shows how many members the new set has, matching the tooltips ImportSet
        ' sets.
        TreeView_Main.SelectedNode.Nodes(TreeView_Main.SelectedNode.Nodes.Count - 1).ToolTipText = mysetnew.Index.Length.ToString
    End Sub
End Class
