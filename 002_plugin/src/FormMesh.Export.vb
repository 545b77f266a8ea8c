' Exports chosen mesh sets to a comma-separated text file with aligned columns, runs user-written
' code over every item of a set, and fills the variable list for the min/max set picker. Export
' first checks that each selected variable exists for the item kind of each selected set.
' ExportVar then appends one block per set to the same file, formatting numbers through OutString.
' All handlers share the form's Node, Element4 and Element6 arrays, whose slot 0 is never read, so
' a length of 1 means no items; they also share the per-kind variable-name lists and the Slice
' array. SetType -2, -4 and -6 cover every Node, Element4 or Element6 item, 0, 4 and 6 cover only
' the items listed in Index, and 128 defers to Slice(Index(0)) and its ElementType.
Partial Public Class FormMesh
    Inherits System.Windows.Forms.Form

#Region "Feild"

#End Region

#Region "导出文件"
#Region "导出"
    ''' <summary>
    ''' All checks run before the save dialog opens, so a rejected export never creates or touches a
    ''' file.
    ''' </summary>
    Private Sub Button_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Export.Click
        Dim VarNames(0) As String
        Dim i As Integer
        Dim flag, flag_Node, flag_Element4, flag_Element6 As Boolean
        Dim ii As Integer

        ' With both lists empty there is nothing to export; with only the chosen list empty, the
        ' user has not picked a set yet.
        If Me.ListBox_SetPartExport.Items.Count = 0 Then
            If Me.ListBox_SetPartAll.Items.Count = 0 Then
                MessageBox.Show("没有任何集合可供导出")
            Else
                MessageBox.Show("请选择导出集合")
            End If
            Exit Sub
        End If

        If Me.ListBox_VarExport.Items.Count = 0 Then
            MessageBox.Show("请选择导出变量")
            Exit Sub
        End If

        ' VarNames gets one lowercase entry per chosen variable, in list order; ExportVar pairs
        ' these entries with the list items by position when it writes its header.
        Dim k As Integer = Me.ListBox_VarExport.Items.Count - 1
        ReDim VarNames(k)

        ' A flag starts True only when its collection has real items, and it is cleared as soon as
        ' one chosen variable is missing from that kind's name list. After the loop, a True flag
        ' means every chosen variable can be written for that kind. Example: choosing x and stress
        ' when NodeVarName lacks "stress" clears flag_Node, so any node set is rejected.
        flag_Node = Not (Node.Length = 1)
        flag_Element4 = Not (Element4.Length = 1)
        flag_Element6 = Not (Element6.Length = 1)

        ' The loop direction does not change the outcome, because each flag can only go from True
        ' to False.
        For i = k To 0 Step -1
            VarNames(i) = Me.ListBox_VarExport.Items.Item(i).ToString.ToLower
            Select Case VarNames(i)
                ' x, y, z and index are built in for every kind, so they need no lookup.
                Case "x", "y", "z", "index"
                Case Else
                    If flag_Node Then
                        flag = False
                        For ii = 0 To NodeVarN - 1
                            ' Both sides are lowercased, so matching ignores case.
                            If NodeVarName(ii).ToLower = VarNames(i) Then
                                flag = True
                                Exit For
                            End If
                        Next
                        If Not flag Then flag_Node = False
                    End If
                    If flag_Element4 Then
                        flag = False
                        For ii = 0 To Element4VarN - 1
                            If Element4VarName(ii).ToLower = VarNames(i) Then
                                flag = True
                                Exit For
                            End If
                        Next
                        If Not flag Then flag_Element4 = False
                    End If
                    If flag_Element6 Then
                        flag = False
                        For ii = 0 To Element6VarN - 1
                            If Element6VarName(ii).ToLower = VarNames(i) Then
                                flag = True
                                Exit For
                            End If
                        Next
                        If Not flag Then flag_Element6 = False
                    End If
            End Select
        Next

        Dim SetPartSelect As ClassSet

        ' Each selected set is checked against the flag of the item kind it would write. The first
        ' set that fails aborts the whole export.
        For i = 0 To Me.ListBox_SetPartExport.Items.Count - 1
            SetPartSelect = Me.FindSetPartIndex(Me.ListBox_SetPartExport.Items(i))
            Select Case SetPartSelect.SetType
                Case -6
                    If Not flag_Element6 Then
                        MessageBox.Show("集合" + Me.ListBox_SetPartExport.Items(i) + "不完全具有导出变量")
                        Exit Sub
                    End If
                Case -4
                    If Not flag_Element4 Then
                        MessageBox.Show("集合" + Me.ListBox_SetPartExport.Items(i) + "不完全具有导出变量")
                        Exit Sub
                    End If
                ' -2 (all nodes) and 0 (listed nodes) are both checked against the node variable
                ' names.
                Case -2, 0
                    If Not flag_Node Then
                        MessageBox.Show("集合" + Me.ListBox_SetPartExport.Items(i) + "不完全具有导出变量")
                        Exit Sub
                    End If
                Case 4
                    If Not flag_Element4 Then
                        MessageBox.Show("集合" + Me.ListBox_SetPartExport.Items(i) + "不完全具有导出变量")
                        Exit Sub
                    End If
                Case 6
                    If Not flag_Element6 Then
                        MessageBox.Show("集合" + Me.ListBox_SetPartExport.Items(i) + "不完全具有导出变量")
                        Exit Sub
                    End If
                Case 128
                    ' For a slice, the item kind comes from the referenced slice's ElementType
                    ' rather than from the set itself.
                    Select Case Me.Slice(SetPartSelect.Index(0)).ElementType
                        Case 4
                            If Not flag_Element4 Then
                                MessageBox.Show("集合" + Me.ListBox_SetPartExport.Items(i) + "不完全具有导出变量")
                                Exit Sub
                            End If
                        Case 6
                            If Not flag_Element6 Then
                                MessageBox.Show("集合" + Me.ListBox_SetPartExport.Items(i) + "不完全具有导出变量")
                                Exit Sub
                            End If
                    End Select
            End Select
        Next

        '导出文件并切换页面
        Dim SaveFileDialog = New SaveFileDialog
        SaveFileDialog.Filter = "*.txt|*.txt"
        ' A result of 1 is DialogResult.OK, so cancelling writes nothing.
        If SaveFileDialog.ShowDialog = 1 Then
            ' The old file must be deleted here because ExportVar opens it in append mode. Without
            ' this step, a new export would land after the previous content. The sets then add
            ' their blocks one after another, in list order.
            If My.Computer.FileSystem.FileExists(SaveFileDialog.FileName) Then My.Computer.FileSystem.DeleteFile(SaveFileDialog.FileName)
            For i = 0 To Me.ListBox_SetPartExport.Items.Count - 1
                SetPartSelect = Me.FindSetPartIndex(Me.ListBox_SetPartExport.Items(i))
                ExportVar(SaveFileDialog.FileName, SetPartSelect, VarNames)
            Next
            ModuleFun.GotoFileAndSelectFile(SaveFileDialog.FileName)
        End If
    End Sub

    '按照某一个集合导出变量
    Private Sub ExportVar(ByRef f As String, ByRef p As ClassSet, ByRef VarNames() As String)
        Dim i, j, n As Integer
        Dim Reduce(0) As Integer

        Dim iOUT_File As System.IO.StreamWriter
        iOUT_File = New System.IO.StreamWriter(f, True)

        Dim Out_String As String = ""
        Dim NumVar As Short
        Dim tempNode As ClassNode
        Dim tempElement4, tempElement6 As ClassElement
        Dim tempSlice As ClassSlice

        '输出首行
        Select Case p.SetType
            Case -6
                Out_String = "Element6 , "
                NumVar = Element6VarN
            Case -4, 4
                Out_String = "Element4 , "
                NumVar = Element4VarN
            Case -2, 0
                Out_String = "Node , "
                NumVar = NodeVarN
            Case 6
                Out_String = "Element6 , "
                NumVar = Element6VarN
            Case 128 '分片
                Select Case Me.Slice(p.Index(0)).ElementType
                    Case 4
                        Out_String = "Element4 , "
                        NumVar = Element4VarN
                    Case 6
                        Out_String = "Element6 , "
                        NumVar = Element6VarN
                End Select
        End Select

        ' For example, an Element4 set gives "Element4 , Set = " followed by the set's name.
        iOUT_File.WriteLine(Out_String & "Set = " & p.Name)

        '输出变量
        Out_String = Me.ListBox_VarExport.Items(0)
        For i = 1 To VarNames.Length - 1
            Out_String = Out_String + " , " + Me.ListBox_VarExport.Items(i)
        Next
        iOUT_File.WriteLine(Out_String)

        '确定循环次序
        n = VarNames.Length - 1
        ReDim Reduce(n)
        For i = 0 To n
            Select Case VarNames(i)
                Case "x"
                    Reduce(i) = 0
                Case "y"
                    Reduce(i) = 1
                Case "z"
                    Reduce(i) = 2
                Case "index"
                    Reduce(i) = -1
                Case Else
                    ' j briefly holds |SetType| to pick a name list: 6 for -6 and 6, 4 for -4 and
                    ' 4. A slice (128) and node sets (2 or 0) fall through to the later branches,
                    ' and j is then reused as the loop counter.
                    j = Math.Abs(p.SetType)
                    If j = 6 Then
                        For j = 0 To NumVar - 1
                            If Element6VarName(j).ToLower = VarNames(i) Then
                                Reduce(i) = 3 + j
                                Exit For
                            End If
                        Next
                    ElseIf j = 4 Then
                        For j = 0 To NumVar - 1
                            If Element4VarName(j).ToLower = VarNames(i) Then
                                Reduce(i) = 3 + j
                                Exit For
                            End If
                        Next
                    ElseIf p.SetType = 128 Then
                        Select Case Me.Slice(p.Index(0)).ElementType
                            Case 6
                                For j = 0 To NumVar - 1
                                    If Element6VarName(j).ToLower = VarNames(i) Then
                                        Reduce(i) = 3 + j
                                        Exit For
                                    End If
                                Next
                            Case 4
                                For j = 0 To NumVar - 1
                                    If Element4VarName(j).ToLower = VarNames(i) Then
                                        Reduce(i) = 3 + j
                                        Exit For
                                    End If
                                Next
                        End Select
                    Else
                        For j = 0 To NumVar - 1
                            If NodeVarName(j).ToLower = VarNames(i) Then
                                Reduce(i) = 3 + j
                                Exit For
                            End If
                        Next
                    End If
            End Select
        Next

        '输出变量同时利用Reduce矩阵降维，将高维集合中的低维物体找到
        n = Reduce.Length - 1
        If p.SetType = -2 Then
            For j = 1 To Node.Length - 1
                tempNode = Node(j)
                ' The first column is written without a separator and every later column is
                ' prefixed with " , "; each field is padded to 18 characters by OutString.
                If Reduce(0) = -1 Then
                    Out_String = OutString(j, 18).ToString
                Else
                    Out_String = OutString(tempNode.Value(Reduce(0)), 18)
                End If
                For i = 1 To n
                    If Reduce(i) = -1 Then
                        Out_String = Out_String + " , " + OutString(j, 18).ToString
                    Else
                        Out_String = Out_String + " , " + OutString(tempNode.Value(Reduce(i)), 18)
                    End If
                Next
                iOUT_File.WriteLine(Out_String)
            Next
        ElseIf p.SetType = -4 Then
            For j = 1 To Element4.Length - 1
                tempElement4 = Element4(j)
                If Reduce(0) = -1 Then
                    Out_String = OutString(j, 18)
                Else
                    Out_String = OutString(tempElement4.Value(Reduce(0)), 18)
                End If
                For i = 1 To n
                    If Reduce(i) = -1 Then
                        Out_String = Out_String + " , " + OutString(j, 18)
                    Else
                        Out_String = Out_String + " , " + OutString(tempElement4.Value(Reduce(i)), 18)
                    End If
                Next
                iOUT_File.WriteLine(Out_String)
            Next
        ElseIf p.SetType = -6 Then
            For j = 1 To Element6.Length - 1
                tempElement6 = Element6(j)
                If Reduce(0) = -1 Then
                    Out_String = OutString(j, 18)
                Else
                    Out_String = OutString(tempElement6.Value(Reduce(0)), 18)
                End If
                For i = 1 To n
                    If Reduce(i) = -1 Then
                        Out_String = Out_String + " , " + OutString(j, 18)
                    Else
                        Out_String = Out_String + " , " + OutString(tempElement6.Value(Reduce(i)), 18)
                    End If
                Next
                iOUT_File.WriteLine(Out_String)
            Next
        ElseIf p.SetType = 0 Then
            ' Each entry of p.Index is a position in Node, so the index column shows the node's
            ' global number, not its place within the set.
            For j = 0 To p.Index.Length - 1
                tempNode = Node(p.Index(j))
                If Reduce(0) = -1 Then
                    Out_String = OutString(p.Index(j), 18).ToString
                Else
                    Out_String = OutString(tempNode.Value(Reduce(0)), 18)
                End If
                For i = 1 To n
                    If Reduce(i) = -1 Then
                        Out_String = Out_String + " , " + OutString(p.Index(j), 18).ToString
                    Else
                        Out_String = Out_String + " , " + OutString(tempNode.Value(Reduce(i)), 18)
                    End If
                Next
                iOUT_File.WriteLine(Out_String)
            Next
        ElseIf p.SetType = 4 Then
            For j = 0 To p.Index.Length - 1
                tempElement4 = Element4(p.Index(j))
                If Reduce(0) = -1 Then
                    Out_String = OutString(p.Index(j), 18)
                Else
                    Out_String = OutString(tempElement4.Value(Reduce(0)), 18)
                End If
                For i = 1 To n
                    If Reduce(i) = -1 Then
                        Out_String = Out_String + " , " + OutString(p.Index(j), 18)
                    Else
                        Out_String = Out_String + " , " + OutString(tempElement4.Value(Reduce(i)), 18)
                    End If
                Next
                iOUT_File.WriteLine(Out_String)
            Next
        ElseIf p.SetType = 6 Then
            For j = 0 To p.Index.Length - 1
                tempElement6 = Element6(p.Index(j))
                If Reduce(0) = -1 Then
                    Out_String = OutString(p.Index(j), 18)
                Else
                    Out_String = OutString(tempElement6.Value(Reduce(0)), 18)
                End If
                For i = 1 To n
                    If Reduce(i) = -1 Then
                        Out_String = Out_String + " , " + OutString(p.Index(j), 18)
                    Else
                        Out_String = Out_String + " , " + OutString(tempElement6.Value(Reduce(i)), 18)
                    End If
                Next
                iOUT_File.WriteLine(Out_String)
            Next
        ElseIf p.SetType = 128 Then
            tempSlice = Slice(p.Index(0))
            ' n is reused here as the last slice position, so the column loops bound themselves
            ' with Reduce.Length - 1 instead.
            n = tempSlice.Index.Length - 1
            Select Case tempSlice.ElementType
                Case 4
                    For j = 0 To n
                        tempElement4 = Element4(tempSlice.Index(j))
                        If Reduce(0) = -1 Then
                            Out_String = OutString(tempSlice.Index(j), 18)
                        Else
                            Out_String = OutString(tempElement4.Value(Reduce(0)), 18)
                        End If
                        For i = 1 To Reduce.Length - 1
                            If Reduce(i) = -1 Then
                                Out_String = Out_String + " , " + OutString(tempSlice.Index(j), 18)
                            Else
                                Out_String = Out_String + " , " + OutString(tempElement4.Value(Reduce(i)), 18)
                            End If
                        Next
                        iOUT_File.WriteLine(Out_String)
                    Next
                Case 6
                    For j = 0 To n
                        tempElement6 = Element6(tempSlice.Index(j))
                        If Reduce(0) = -1 Then
                            Out_String = OutString(tempSlice.Index(j), 18)
                        Else
                            Out_String = OutString(tempElement6.Value(Reduce(0)), 18)
                        End If
                        For i = 1 To Reduce.Length - 1
                            If Reduce(i) = -1 Then
                                Out_String = Out_String + " , " + OutString(tempSlice.Index(j), 18)
                            Else
                                Out_String = Out_String + " , " + OutString(tempElement6.Value(Reduce(i)), 18)
                            End If
                        Next
                        iOUT_File.WriteLine(Out_String)
                    Next
            End Select
        End If
        ' The blank line separates this set's block from the next one appended to the same file.
        iOUT_File.WriteLine("")
        iOUT_File.Close()
    End Sub

    '将数据调整为要求的格式以便于使用空格对齐
    Private Function OutString(ByRef d As Double, ByRef L As Integer) As String
        Dim tempString, TempC As String
        Dim k As Integer

        ' InvariantCulture keeps '.' as the decimal separator on any system locale, so the " , "
        ' column separators stay unambiguous.
        tempString = d.ToString(Globalization.CultureInfo.InvariantCulture)
        k = tempString.Length
        If k <= L Then
            OutString = StrDup(L - k, " ") + tempString
        Else
            ' IndexOf counts from zero while Mid counts from one. So Mid(tempString, k + 1, ...)
            ' starts at the 'E', and Mid(tempString, 1, k) keeps everything before it.
            k = tempString.IndexOf("E")
            If k = -1 Then
                TempC = ""
            Else
                TempC = Mid(tempString, k + 1, tempString.Length - k)
                tempString = Mid(tempString, 1, k)
            End If
            If TempC.Length > L Then
                OutString = d.ToString(Globalization.CultureInfo.InvariantCulture)
                Exit Function
            End If
            ' Without an exponent TempC is empty, and this is plain truncation to the first L
            ' characters.
            tempString = Mid(tempString, 1, L - TempC.Length) + TempC
            OutString = tempString
        End If
    End Function
#End Region
#End Region

#Region "变量与函数"

#Region "应用函数"
    '应用函数
    Private Sub Button_Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Apply.Click
        Dim i As Integer
        Dim temp As ClassSet
        Dim TempString() As Object
        If Me.ListBox_Apply.SelectedIndex = -1 Then
            MessageBox.Show("请先选择操作的集合")
            Exit Sub
        End If

        '严禁定义Private 函数
        Dim RE = New System.Text.RegularExpressions.Regex("(?i)\bPrivate\b")    'i调整忽略大小写，\b表示边界
        '创建并运行函数
        Dim Fun = RE.Replace(Me.RichTextBox_Applay_Code.Text, "Public")
        ' A failed CreateFun call and an Asm_Fun still left as Nothing are both reported as faulty
        ' code, and nothing is run in either case.
        If CreateFun(Fun) = False Then
            MessageBox.Show("代码有误")
            Exit Sub
        End If

        If Asm_Fun Is Nothing Then
            MessageBox.Show("代码有误")
            Exit Sub
        End If

        '开始执行
        ReDim TempString(0)
        temp = Me.FindSetPartIndex(Me.ListBox_Apply.Items(Me.ListBox_Apply.SelectedIndex))
        Try
            ' Item traversal follows the same SetType rules as ExportVar: whole collections from
            ' slot 1, listed sets through Index, and slices through the referenced slice's Index.
            Select Case temp.SetType
                Case -6
                    For i = 1 To Element6.Length - 1
                        TempString(0) = Element6(i).Value
                        Asm_Fun.Invoke(Nothing, TempString)
                    Next
                Case -4
                    For i = 1 To Element4.Length - 1
                        TempString(0) = Element4(i).Value
                        Asm_Fun.Invoke(Nothing, TempString)
                    Next
                Case -2
                    For i = 1 To Node.Length - 1
                        TempString(0) = Node(i).Value
                        Asm_Fun.Invoke(Nothing, TempString)
                    Next
                Case 0
                    For i = 0 To temp.Index.Length - 1
                        TempString(0) = Node(temp.Index(i)).Value
                        Asm_Fun.Invoke(Nothing, TempString)
                    Next
                Case 4
                    For i = 0 To temp.Index.Length - 1
                        TempString(0) = Element4(temp.Index(i)).Value
                        Asm_Fun.Invoke(Nothing, TempString)
                    Next
                Case 6
                    For i = 0 To temp.Index.Length - 1
                        TempString(0) = Element6(temp.Index(i)).Value
                        Asm_Fun.Invoke(Nothing, TempString)
                    Next
                Case 128
                    Dim TempSlice = Slice(temp.Index(0))
                    Select Case TempSlice.ElementType
                        Case 4
                            For i = 0 To TempSlice.Index.Length - 1
                                TempString(0) = Element4(TempSlice.Index(i)).Value
                                Asm_Fun.Invoke(Nothing, TempString)
                            Next
                        Case 6
                            For i = 0 To TempSlice.Index.Length - 1
                                TempString(0) = Element6(TempSlice.Index(i)).Value
                                Asm_Fun.Invoke(Nothing, TempString)
                            Next
                    End Select
            End Select
            MessageBox.Show("操作完毕")
        Catch ex As Exception
            MessageBox.Show("执行出错,请仔细检查代码")
        End Try
        ' Both references are cleared after every run, whether it succeeded or failed, so the next
        ' Apply compiles the text box again.
        Asm_Fun = Nothing
        Asm = Nothing
    End Sub

#End Region

#Region "函数最大MIN，MAX"
    '函数最大MIN，MAX，变化的集合
    Private Sub ListBox_Max_Set_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_Max_Set.SelectedIndexChanged
        Dim i As Integer
        Dim temp As ClassSet
        ' The combo is cleared first, so an early exit leaves it empty rather than showing names
        ' from the previous set.
        Me.ComboBox_Max_Var.Items.Clear()
        If Me.ListBox_Max_Set.Items.Count = 0 Then
            Exit Sub
        End If

        temp = Me.FindSetPartIndex(Me.ListBox_Max_Set.Items(Me.ListBox_Max_Set.SelectedIndex))
        Select Case temp.SetType
            Case -2, 0
                ' A collection holding only the unused slot 0 has no items, so no variables are
                ' offered.
                If Me.Node.Length = 1 Then Exit Sub
                Me.ComboBox_Max_Var.Items.Add("Index")
                Me.ComboBox_Max_Var.Items.Add("x")
                Me.ComboBox_Max_Var.Items.Add("y")
                Me.ComboBox_Max_Var.Items.Add("z")
                For i = 0 To Me.NodeVarN - 1
                    Me.ComboBox_Max_Var.Items.Add(Me.NodeVarName(i))
                Next
                Me.ComboBox_Max_Var.SelectedIndex = 0
            Case -4, 4
                If Me.Element4.Length = 1 Then Exit Sub
                Me.ComboBox_Max_Var.Items.Add("Index")
                Me.ComboBox_Max_Var.Items.Add("x")
                Me.ComboBox_Max_Var.Items.Add("y")
                Me.ComboBox_Max_Var.Items.Add("z")
                For i = 0 To Me.Element4VarN - 1
                    Me.ComboBox_Max_Var.Items.Add(Me.Element4VarName(i))
                Next
                Me.ComboBox_Max_Var.SelectedIndex = 0
            Case -6, 6
                If Me.Element6.Length = 1 Then Exit Sub
                Me.ComboBox_Max_Var.Items.Add("Index")
                Me.ComboBox_Max_Var.Items.Add("x")
                Me.ComboBox_Max_Var.Items.Add("y")
                Me.ComboBox_Max_Var.Items.Add("z")
                For i = 0 To Me.Element6VarN - 1
                    Me.ComboBox_Max_Var.Items.Add(Me.Element6VarName(i))
                Next
                Me.ComboBox_Max_Var.SelectedIndex = 0
            Case 128 '片
                ' A slice lists the variables of the element kind given by its ElementType.
                Select Case Me.Slice(temp.Index(0)).ElementType
                    Case 6
                        If Me.Element6.Length = 1 Then Exit Sub
                        Me.ComboBox_Max_Var.Items.Add("Index")
                        Me.ComboBox_Max_Var.Items.Add("x")
                        Me.ComboBox_Max_Var.Items.Add("y")
                        Me.ComboBox_Max_Var.Items.Add("z")
                        For i = 0 To Me.Element6VarN - 1
                            Me.ComboBox_Max_Var.Items.Add(Me.Element6VarName(i))
                        Next
                        Me.ComboBox_Max_Var.SelectedIndex = 0
                    Case 4
                        If Me.Element4.Length = 1 Then Exit Sub
                        Me.ComboBox_Max_Var.Items.Add("Index")
                        Me.ComboBox_Max_Var.Items.Add("x")
                        Me.ComboBox_Max_Var.Items.Add("y")
                        Me.ComboBox_Max_Var.Items.Add("z")
                        For i = 0 To Me.Element4VarN - 1
                            Me.ComboBox_Max_Var.Items.Add(Me.Element4VarName(i))
                        Next
                        Me.ComboBox_Max_Var.SelectedIndex = 0
                End Select
        End Select
    End Sub
#End Region

#End Region

End Class
