' Lets the mesh form compile user code into a callable method and import per-node or per-element
' variable tables from text files, chosen through the tree view's context menu. The import click
' handler dispatches on the selected tree node's name, and the menu-opening handler decides
' whether the first menu entry shows for that node. ImportVar reads the file twice: a counting
' pass checks the row count against Node, Element4 or Element6, then a second pass stores the
' variable names and writes values into each item's Value array from slot 3 on. These arrays are
' walked from index 1 here, so a Length of 1 means no items.
Imports System.Reflection
Imports MathSwordDraw.ModuleSub

Partial Public Class FormMesh
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compiles code into Asm through RunVBCode, which reports success as an empty string, then
    ''' stores the type RunC.Test and its method Fun in ClassType and Asm_Fun; an exception during
    ''' the lookup returns False.
    ''' </summary>
    Private Function CreateFun(ByRef code As String) As Boolean
        'remarks:生成函数运行环境
        '参数:
        'code : 代码
        '返回值:
        'True : 成功
        'False : 失败

        If RunVBCode(code, Asm, "") <> "" Then
            Return False
        End If

        Try
            ClassType = Asm.GetType("RunC.Test")
            Asm_Fun = ClassType.GetMethod("Fun")
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Length 1 means only the unused index 0 exists, so the entry is hidden; Node_Data always
    ''' shows it and any unlisted node name hides it.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Select Case TreeView_Main.SelectedNode.Name
            Case "Node_Data" '节点
                ContextMenuStrip1.Items(0).Visible = True
                Exit Sub
            Case "Node_Data6"
                ' Both element data nodes are gated on Node, not on their own arrays, so the entry
                ' appears only once at least one node is loaded.
                If Node.Length = 1 Then ContextMenuStrip1.Items(0).Visible = False Else ContextMenuStrip1.Items(0).Visible = True
                Exit Sub
            Case "Node_Data4"
                If Node.Length = 1 Then ContextMenuStrip1.Items(0).Visible = False Else ContextMenuStrip1.Items(0).Visible = True
                Exit Sub
            Case "Node_Var_Node"
                If Node.Length <> 1 Then ContextMenuStrip1.Items(0).Visible = True Else ContextMenuStrip1.Items(0).Visible = False
                Exit Sub
            Case "Node_Var4"
                If Element4.Length <> 1 Then ContextMenuStrip1.Items(0).Visible = True Else ContextMenuStrip1.Items(0).Visible = False
                Exit Sub
            Case "Node_Var6"
                If Element6.Length <> 1 Then ContextMenuStrip1.Items(0).Visible = True Else ContextMenuStrip1.Items(0).Visible = False
                Exit Sub
            Case Else
                ContextMenuStrip1.Items(0).Visible = False
        End Select
    End Sub

    Private Sub 导入ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导入ToolStripMenuItem.Click
        Dim my_OpenFileDialog As New OpenFileDialog
        my_OpenFileDialog.Filter = "*.txt|*.txt|*.*|*.*" '设置筛选器
        ' Cancelling does nothing; unlisted node names ignore the chosen file.
        If my_OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Select Case TreeView_Main.SelectedNode.Name
                Case "Node_Data"
                    ImportNode(my_OpenFileDialog.FileName)
                Case "Node_Data6"
                    ImportElement(my_OpenFileDialog.FileName, Element6, False)
                Case "Node_Data4"
                    ImportElement(my_OpenFileDialog.FileName, Element4, True)
                Case "Node_Var_Node"
                    ImportVar(my_OpenFileDialog.FileName)
                Case "Node_Var4"
                    ImportVar(my_OpenFileDialog.FileName, 4)
                Case "Node_Var6"
                    ImportVar(my_OpenFileDialog.FileName, 6)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' 导入变量值
    ''' </summary>
    ''' <param name="f">文件路径</param>
    ''' <param name="Type_">指定待赋值节点或单元,-0表示节点cl_Node,4或6表示单元cl_Element</param>
    ''' <remarks></remarks>
    Private Sub ImportVar(ByRef f As String, Optional ByRef Type_ As Short = 0)
        Dim a As New System.IO.StreamReader(f)
        Try

        Dim i, j, k As Integer 'i计数，j列数，k导入的节点或单元的个数
        Dim s_t(0) As String, s_t1 As String
        ' ReadLine gives Nothing at end of file, and appending "" turns that into an empty string
        ' so Replace still works; stripping spaces first makes lines of spaces count as blank.
        s_t1 = (a.ReadLine & "").Replace(" ", "") '首先跳过可能存在的不含逗号的总结性字符

        j = 0
        ' j counts blank lines before the header line of variable names; the second pass skips
        ' exactly j lines to reach it again.
        While (s_t1 = "") And Not a.EndOfStream '过滤空行
            s_t1 = a.ReadLine.Replace(" ", "")
            j = j + 1
        End While

        ' Ending right after the header, or a file that is entirely blank, means no data rows.
        If a.EndOfStream Then
            MessageBox.Show("变量信息有误")
            a.Close()
            Exit Sub
        End If

        k = 0 '计算导入的个数
        ' Counts lines after the header up to the first blank line inclusive, or to end of file
        ' with the last line added below. Header plus 2 rows: the loop gives 2 and the check makes
        ' 3; with a blank line after them, that line is the third count. Either way k = rows + 1,
        ' matching an array with unused index 0.
        While s_t1 <> "" And Not a.EndOfStream
            s_t1 = a.ReadLine.Replace(" ", "")
            k = k + 1
        End While
        If s_t1 <> "" And a.EndOfStream Then k = k + 1

        a.Close()
        ' Only 0 selects Node and 4 selects Element4; any other Type_ falls to Element6 here and
        ' below.
        If Type_ = 0 Then
            If k <> Node.Length Then
                MessageBox.Show("导入变量数与节点个数不一致")
                Exit Sub
            End If
        ElseIf Type_ = 4 Then
            If k <> Element4.Length Then
                MessageBox.Show("导入变量数与单元个数不一致")
                Exit Sub
            End If
        Else
            If k <> Element6.Length Then
                MessageBox.Show("导入变量数与单元个数不一致")
                Exit Sub
            End If
        End If
        '-----------------------------------------------------------------------

        a = New System.IO.StreamReader(f)

        Dim it As Integer '变量个数
        Dim Node_temp As ClassNode
        Dim Element_temp As ClassElement
        Dim T_temp As TreeNode

        ' j still holds the leading blank-line count, so this stops just before the header.
        For i = 1 To j
            a.ReadLine()
        Next

        s_t1 = a.ReadLine() '第一行非注释行有效数据
        k = k - 1
        ' For the header "Temp, Stress", it is 1, meaning two names; a trailing comma yields an
        ' empty name, rejected below.
        s_t = s_t1.Replace(" ", "").Split(",")
        it = s_t.Length - 1
        '检查所有变量名称
        For i = 0 To it
            If s_t(i) = "" Then
                MessageBox.Show("变量名称不能为空")
                a.Close()
                Exit Sub
            End If
        Next

        '尺寸
        j = 3 + it

        ' Value is resized to upper bound 3 + it, keeping existing values up to that bound, so
        ' "Temp, Stress" gives Value(0 to 4) with Temp at 3 and Stress at 4. Names and VarN are
        ' replaced before any data row is read.
        Select Case Type_
            Case 0 '节点
                k = Node.Length - 1
                For i = 1 To k
                    ReDim Preserve Node(i).Value(j)
                Next
                ReDim NodeVarName(it)
                For i = 0 To it
                    NodeVarName(i) = s_t(i)
                Next
                NodeVarN = it + 1

            Case 4 '单元
                k = Element4.Length - 1
                For i = 1 To k
                    ReDim Preserve Element4(i).Value(j)
                Next
                ReDim Element4VarName(it)
                For i = 0 To it
                    Element4VarName(i) = s_t(i)
                Next
                Element4VarN = it + 1
            Case Else
                k = Element6.Length - 1
                For i = 1 To k
                    ReDim Preserve Element6(i).Value(j)
                Next
                ReDim Element6VarName(it)
                For i = 0 To it
                    Element6VarName(i) = s_t(i)
                Next
                Element6VarN = it + 1
        End Select

        ' A row holds the item index plus one value per variable, e.g. "5,1.2,3.4" for two
        ' variables.
        j = it + 2 '单元的列数

        ' Each row's first column picks its target, so rows may come in any order, a repeated
        ' index overwrites the earlier row, and an unnamed index keeps its preserved or zero
        ' slots.
        Select Case Type_
            Case 0 '节点
                k = Node.Length - 1
                For i = 1 To k
                    s_t1 = a.ReadLine()
                    s_t = s_t1.Split(",")

                    ' On any row error VarN is reset to 0 and the import stops; the new names,
                    ' resized arrays and values from rows already read remain.
                    If s_t.Length <> j Then
                        a.Close()
                        NodeVarN = 0
                        MessageBox.Show("第" + i.ToString + "个数据" + "的个数有误")
                        Exit Sub
                    End If

                    ' it is reused: first as the row's item index, which must lie in 1 to k, then
                    ' as the variable counter once Node(it) is taken.
                    If Int32.TryParse(s_t(0), it) = False Then
                        NodeVarN = 0
                        a.Close()
                        MessageBox.Show("第" + i.ToString + "个数据" + "的第1个索引参数有误")
                        Exit Sub
                    End If
                    If (it < 1) Or (it > k) Then
                        NodeVarN = 0
                        a.Close()
                        MessageBox.Show("第" + i.ToString + "个数据" + "的第1个索引参数有误")
                        Exit Sub
                    End If

                    Node_temp = Node(it)

                    For it = 0 To NodeVarN - 1
                        ' TryParse writes straight into the slot and leaves 0 there on failure;
                        ' the message counts columns from 1, so the first value is column 2.
                        If Double.TryParse(s_t(it + 1), Node_temp.Value(3 + it)) = False Then
                            MessageBox.Show("第" + i.ToString + "个数据" + "的第" + (it + 2).ToString + "个参数有误")
                            a.Close()
                            NodeVarN = 0
                            Exit Sub
                        End If
                    Next
                Next
            Case 4 '单元
                k = Element4.Length - 1
                For i = 1 To k
                    s_t1 = a.ReadLine()
                    s_t = s_t1.Split(",")

                    If s_t.Length <> j Then
                        a.Close()
                        Element4VarN = 0
                        MessageBox.Show("第" + i.ToString + "个数据" + "的个数有误")
                        Exit Sub
                    End If

                    If Int32.TryParse(s_t(0), it) = False Then
                        Element4VarN = 0
                        a.Close()
                        MessageBox.Show("第" + i.ToString + "个数据" + "的第1个索引参数有误")
                        Exit Sub
                    End If
                    If (it < 1) Or (it > k) Then
                        Element4VarN = 0
                        a.Close()
                        MessageBox.Show("第" + i.ToString + "个数据" + "的第1个索引参数有误")
                        Exit Sub
                    End If

                    Element_temp = Element4(it)

                    For it = 0 To Element4VarN - 1
                        If Double.TryParse(s_t(it + 1), Element_temp.Value(3 + it)) = False Then
                            MessageBox.Show("第" + i.ToString + "个数据" + "的第" + (it + 2).ToString + "个参数有误")
                            a.Close()
                            Element4VarN = 0
                            Exit Sub
                        End If
                    Next
                Next
            Case Else
                k = Element6.Length - 1
                For i = 1 To k
                    s_t1 = a.ReadLine()
                    s_t = s_t1.Split(",")

                    If s_t.Length <> j Then
                        a.Close()
                        Element6VarN = 0
                        MessageBox.Show("第" + i.ToString + "个数据" + "的个数有误")
                        Exit Sub
                    End If

                    If Int32.TryParse(s_t(0), it) = False Then
                        Element6VarN = 0
                        a.Close()
                        MessageBox.Show("第" + i.ToString + "个数据" + "的第1个索引参数有误")
                        Exit Sub
                    End If
                    If it < 1 Or it > k Then
                        Element6VarN = 0
                        a.Close()
                        MessageBox.Show("第" + i.ToString + "个数据" + "的第1个索引参数有误")
                        Exit Sub
                    End If

                    Element_temp = Element6(it)

                    For it = 0 To Element6VarN - 1
                        If Double.TryParse(s_t(it + 1), Element_temp.Value(3 + it)) = False Then
                            MessageBox.Show("第" + i.ToString + "个数据" + "的第" + (it + 2).ToString + "个参数有误")
                            a.Close()
                            Element6VarN = 0
                            Exit Sub
                        End If
                    Next
                Next
        End Select

        a.Close()

        ' Runs only when every row parsed: rebuilds the variable branch of the tree with one child
        ' per name and the count in its label.
        Select Case Type_
            Case 0 '节点
                T_temp = TreeView_Main.Nodes(0).Nodes(1)
                T_temp.Nodes.Clear()
                For i = 1 To NodeVarN
                    T_temp.Nodes.Add(NodeVarName(i - 1))
                Next
                T_temp.Text = "变量:" + NodeVarN.ToString()
            Case 4 '单元
                T_temp = TreeView_Main.Nodes(1).Nodes(0).Nodes(1)
                T_temp.Nodes.Clear()
                For i = 1 To Element4VarN
                    T_temp.Nodes.Add(Element4VarName(i - 1))
                Next
                T_temp.Text = "变量:" + Element4VarN.ToString()
            Case Else
                T_temp = TreeView_Main.Nodes(1).Nodes(1).Nodes(1)
                T_temp.Nodes.Clear()
                For i = 1 To Element6VarN
                    T_temp.Nodes.Add(Element6VarName(i - 1))
                Next
                T_temp.Text = "变量:" + Element6VarN.ToString()
        End Select
        RadioButton_DispElement_CheckedChanged(Nothing, Nothing)
        Finally
            ' Closes whichever reader a holds, on normal exit, early Exit Sub or exception.
            a.Close()
        End Try
    End Sub
End Class
