' Reports the largest or smallest value over a user-chosen set of nodes or elements in a mesh
' form's text box. The click handler resolves the selected set by name, then branches on its set
' type to pick the node array, the Element4 array or the Element6 array, and either an explicit
' index list or the whole array. When the first variable entry is chosen, the result is an index
' computed here and written straight into RichTextBox_Max. For any other variable, the work is
' handed to MaxMinCall with a zero-based variable position. Set types not listed in the Select
' Case leave the text box unchanged.
Partial Public Class FormMesh
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The RadioButton_Max state selects the direction in every branch: checked means maximum,
    ''' unchecked means minimum.
    ''' </summary>
    Private Sub Button_MaxMin_Click(sender As Object, e As EventArgs) Handles Button_MaxMin.Click
        Dim ind As Integer
        ' With no set selected, SelectedIndex is -1 and the handler does nothing, so the previous
        ' result text stays visible.
        If ListBox_Max_Set.SelectedIndex <> -1 Then
            ' The set is looked up by the displayed text of the list item, so the list entries
            ' must match the names FindSetPartIndex knows.
            Dim set_ As ClassSet = FindSetPartIndex(CStr(ListBox_Max_Set.SelectedItem))
            ' Positive set types carry an explicit index list in set_.Index, while the negative
            ' types -2, -4 and -6 stand for a whole array and use no list.
            Select Case set_.SetType
                Case 0
                    ' Combo entry 0 is treated as the index itself rather than a stored variable,
                    ' so its result is computed directly here and not passed to MaxMinCall.
                    If ComboBox_Max_Var.SelectedIndex = 0 Then
                        If RadioButton_Max.Checked Then
                            ' The returned index is written twice in the output, once as the value
                            ' and once as the index.
                            ind = MaxMinIndex(Node, True, 0, set_.Index)
                            RichTextBox_Max.Text = "最大[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                   "Node : 1" + vbCrLf + _
                                                   "索引 : " + ind.ToString
                        Else
                            ind = MaxMinIndex(Node, False, 0, set_.Index)
                            RichTextBox_Max.Text = "最小[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                   "Node : 1" + vbCrLf + _
                                                   "索引 : " + ind.ToString
                        End If
                    Else
                        ' This shifts past the index entry so the remaining combo entries map to
                        ' zero-based variable positions; for example, SelectedIndex 3 gives
                        ' variable 2.
                        ind = ComboBox_Max_Var.SelectedIndex - 1
                        ' The index-list branches pass 0 together with set_.Index, while the
                        ' whole-array branches pass -1 together with Nothing.
                        MaxMinCall(Node, RadioButton_Max.Checked, ind, "Node", 0, set_.Index)
                    End If
                ' For a whole-array set the extremes of the index are known without a search: the
                ' maximum is Node.Length and the minimum is 1, which assumes numbering runs from 1
                ' to the array length.
                Case -2
                    If ComboBox_Max_Var.SelectedIndex = 0 Then
                        If RadioButton_Max.Checked Then
                            RichTextBox_Max.Text = "最大[" + ComboBox_Max_Var.SelectedItem + "] = " + Node.Length.ToString + vbCrLf + _
                                                   "Node : 1" + vbCrLf + _
                                                   "索引 : " + Node.Length.ToString
                        Else
                            ' The minimum is the fixed value 1, so an empty Node array would still
                            ' report 1 here.
                            RichTextBox_Max.Text = "最小[" + ComboBox_Max_Var.SelectedItem + "] = 1" + vbCrLf + _
                                                   "Node : 1" + vbCrLf + _
                                                   "索引 : 1"
                        End If
                    Else
                        ind = ComboBox_Max_Var.SelectedIndex - 1
                        ' Nothing replaces the index list because a whole-array set has none.
                        MaxMinCall(Node, RadioButton_Max.Checked, ind, "Node", -1, Nothing)
                    End If
                ' These set types end the handler without writing any output.
                Case -5, -3, -1
                    Return
                ' This follows the same pattern as type 0 but works on Element4 instead of Node.
                Case 4
                    If ComboBox_Max_Var.SelectedIndex = 0 Then
                        If RadioButton_Max.Checked Then
                            ind = MaxMinIndex(Element4, True, 0, set_.Index)
                            RichTextBox_Max.Text = "最大[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                   "Element4 : 1" + vbCrLf + _
                                                   "索引 : " + ind.ToString
                        Else
                            ind = MaxMinIndex(Element4, False, 0, set_.Index)
                            RichTextBox_Max.Text = "最小[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                   "Element4 : 1" + vbCrLf + _
                                                   "索引 : " + ind.ToString
                        End If
                    Else
                        ind = ComboBox_Max_Var.SelectedIndex - 1
                        MaxMinCall(Element4, RadioButton_Max.Checked, ind, "Element4", 0, set_.Index)
                    End If
                ' This is the whole-array form for Element4 and mirrors the -2 node case, using
                ' Element4.Length as the maximum index.
                Case -4
                    If ComboBox_Max_Var.SelectedIndex = 0 Then
                        If RadioButton_Max.Checked Then
                            RichTextBox_Max.Text = "最大[" + ComboBox_Max_Var.SelectedItem + "] = " + Element4.Length.ToString + vbCrLf + _
                                                   "Element4 : 1" + vbCrLf + _
                                                   "索引 : " + Element4.Length.ToString
                        Else
                            RichTextBox_Max.Text = "最小[" + ComboBox_Max_Var.SelectedItem + "] = 1" + vbCrLf + _
                                                   "Element4 : 1" + vbCrLf + _
                                                   "索引 : 1"
                        End If
                    Else
                        ind = ComboBox_Max_Var.SelectedIndex - 1
                        MaxMinCall(Element4, RadioButton_Max.Checked, ind, "Element4", -1, Nothing)
                    End If
                ' This follows the same pattern as type 0, with Element6 and its own index list.
                Case 6
                    If ComboBox_Max_Var.SelectedIndex = 0 Then
                        If RadioButton_Max.Checked Then
                            ind = MaxMinIndex(Element6, True, 0, set_.Index)
                            RichTextBox_Max.Text = "最大[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                   "Element6 : 1" + vbCrLf + _
                                                   "索引 : " + ind.ToString
                        Else
                            ind = MaxMinIndex(Element6, False, 0, set_.Index)
                            RichTextBox_Max.Text = "最小[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                   "Element6 : 1" + vbCrLf + _
                                                   "索引 : " + ind.ToString
                        End If
                    Else
                        ind = ComboBox_Max_Var.SelectedIndex - 1
                        MaxMinCall(Element6, RadioButton_Max.Checked, ind, "Element6", 0, set_.Index)
                    End If
                ' This is the whole-array form for Element6, with 1 and Element6.Length as the
                ' fixed extremes.
                Case -6
                    If ComboBox_Max_Var.SelectedIndex = 0 Then
                        If RadioButton_Max.Checked Then
                            RichTextBox_Max.Text = "最大[" + ComboBox_Max_Var.SelectedItem + "] = " + Element6.Length.ToString + vbCrLf + _
                                                   "Element6 : 1" + vbCrLf + _
                                                   "索引 : " + Element6.Length.ToString
                        Else
                            RichTextBox_Max.Text = "最小[" + ComboBox_Max_Var.SelectedItem + "] = 1" + vbCrLf + _
                                                   "Element6 : 1" + vbCrLf + _
                                                   "索引 : 1"
                        End If
                    Else
                        ind = ComboBox_Max_Var.SelectedIndex - 1
                        MaxMinCall(Element6, RadioButton_Max.Checked, ind, "Element6", -1, Nothing)
                    End If
                ' A type-128 set does not hold element indices itself; its first index entry
                ' selects a Slice, and that slice supplies both the element type and the index
                ' list.
                Case 128
                    ' Only slice element types 4 and 6 are handled, and any other value writes no
                    ' output.
                    Select Case Slice(set_.Index(0)).ElementType
                        Case 4
                            If ComboBox_Max_Var.SelectedIndex = 0 Then
                                If RadioButton_Max.Checked Then
                                    ' The slice's Index list takes the place of set_.Index, so the
                                    ' search is limited to the slice's elements.
                                    ind = MaxMinIndex(Element4, True, 0, Slice(set_.Index(0)).Index)
                                    RichTextBox_Max.Text = "最大[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                           "Element4 : 1" + vbCrLf + _
                                                           "索引 : " + ind.ToString
                                Else
                                    ind = MaxMinIndex(Element4, False, 0, Slice(set_.Index(0)).Index)
                                    RichTextBox_Max.Text = "最小[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                           "Element4 : 1" + vbCrLf + _
                                                           "索引 : " + ind.ToString
                                End If
                            Else
                                ind = ComboBox_Max_Var.SelectedIndex - 1
                                ' This passes the same zero-based variable shift and index-list
                                ' mode (0) as the direct Element4 set.
                                MaxMinCall(Element4, RadioButton_Max.Checked, ind, "Element4", 0, Slice(set_.Index(0)).Index)
                            End If
                        ' This mirrors the Element4 slice branch on Element6, again using the
                        ' slice's own index list.
                        Case 6
                            If ComboBox_Max_Var.SelectedIndex = 0 Then
                                If RadioButton_Max.Checked Then
                                    ind = MaxMinIndex(Element6, True, 0, Slice(set_.Index(0)).Index)
                                    RichTextBox_Max.Text = "最大[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                           "Element6 : 1" + vbCrLf + _
                                                           "索引 : " + ind.ToString
                                Else
                                    ind = MaxMinIndex(Element6, False, 0, Slice(set_.Index(0)).Index)
                                    RichTextBox_Max.Text = "最小[" + ComboBox_Max_Var.SelectedItem + "] = " + ind.ToString + vbCrLf + _
                                                           "Element6 : 1" + vbCrLf + _
                                                           "索引 : " + ind.ToString
                                End If
                            Else
                                ind = ComboBox_Max_Var.SelectedIndex - 1
                                MaxMinCall(Element6, RadioButton_Max.Checked, ind, "Element6", 0, Slice(set_.Index(0)).Index)
                            End If
                    End Select
            End Select
        End If
    End Sub

End Class
