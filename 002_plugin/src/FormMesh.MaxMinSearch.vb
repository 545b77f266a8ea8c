' Finds the largest or smallest Value(k) among objects and shows it in RichTextBox_Max, along with
' how many entries share that value and their indices. The objects are either obj(1) to the end,
' or the obj positions listed in Index from position IsIndex onward. The first pass finds the
' extreme and counts ties. A second pass, run only when several entries match, lists every
' matching index. MaxMinIndex returns the largest or smallest index itself, taken from the Index
' property of obj or from the Index array.
Partial Public Class FormMesh
    Inherits System.Windows.Forms.Form

    '最大最小值搜索
    Private Sub MaxMinCall(ByRef obj() As Object, ByRef IsMax As Boolean, ByRef k As Integer, ByRef EName As String, ByRef IsIndex As Integer, ByRef Index() As Integer)
        ' MaxI counts how many entries equal the current extreme, and NowI holds the position of
        ' the first one found.
        Dim i, NowI, MaxN, MaxI As Integer, MaxMin As Double
        Dim S As String = ""
        MaxI = 1 '最大最小值可能不止一个会出现在同一个位置
        If IsMax Then
            ' An IsIndex of -1 means scan every element of obj from 1 upward, so element 0 is
            ' never read. Otherwise the scan covers positions IsIndex to the end of Index, and
            ' each entry there is a position in obj.
            If IsIndex = -1 Then
                NowI = 1
                MaxMin = obj(1).Value(k)
                MaxN = obj.Length - 1
                For i = 2 To MaxN
                    ' The strict comparison keeps the first occurrence in NowI. A new extreme
                    ' resets the tie count to 1, and an equal value adds one. For example, values
                    ' 3, 5, 5 give MaxMin 5, NowI 2 and MaxI 2.
                    If obj(i).Value(k) > MaxMin Then
                        MaxMin = obj(i).Value(k)
                        MaxI = 1
                        NowI = i
                    ElseIf obj(i).Value(k) = MaxMin Then
                        MaxI += 1
                    End If
                Next
            Else
                NowI = IsIndex
                ' Here NowI is a position in Index, not in obj, so the report prints Index(NowI)
                ' rather than an Index property.
                MaxMin = obj(Index(IsIndex)).Value(k)
                MaxN = Index.Length - 1
                For i = IsIndex + 1 To MaxN
                    If obj(Index(i)).Value(k) > MaxMin Then
                        MaxMin = obj(Index(i)).Value(k)
                        MaxI = 1
                        NowI = i
                    ElseIf obj(Index(i)).Value(k) = MaxMin Then
                        MaxI += 1
                    End If
                Next
            End If
            ' Assigning Text replaces any earlier report, and the lines after it only append.
            RichTextBox_Max.Text = "最大[" + ComboBox_Max_Var.SelectedItem + "] = " + MaxMin.ToString + vbCrLf + EName + " : "
            ' With a single hit the index is printed directly and the listing pass is skipped.
            If MaxI = 1 Then
                If IsIndex = -1 Then
                    RichTextBox_Max.AppendText("1" + vbCrLf + "索引 : " + obj(NowI).Index.ToString)
                    Exit Sub
                Else
                    RichTextBox_Max.AppendText("1" + vbCrLf + "索引 : " + Index(NowI).ToString)
                    Exit Sub
                End If
            End If
        Else
            ' This mirrors the maximum branch, using < instead of >.
            If IsIndex = -1 Then
                NowI = 1
                MaxMin = obj(1).Value(k)
                MaxN = obj.Length - 1
                For i = 2 To MaxN
                    If obj(i).Value(k) < MaxMin Then
                        MaxMin = obj(i).Value(k)
                        MaxI = 1
                        NowI = i
                    ElseIf obj(i).Value(k) = MaxMin Then
                        MaxI += 1
                    End If
                Next
            Else
                NowI = IsIndex
                MaxMin = obj(Index(IsIndex)).Value(k)
                MaxN = Index.Length - 1
                For i = IsIndex + 1 To MaxN
                    If obj(Index(i)).Value(k) < MaxMin Then
                        MaxMin = obj(Index(i)).Value(k)
                        MaxI = 1
                        NowI = i
                    ElseIf obj(Index(i)).Value(k) = MaxMin Then
                        MaxI += 1
                    End If
                Next
            End If
            RichTextBox_Max.Text = "最小[" + ComboBox_Max_Var.SelectedItem + "] = " + MaxMin.ToString + vbCrLf + EName + " : "
            If MaxI = 1 Then
                If IsIndex = -1 Then
                    RichTextBox_Max.AppendText("1" + vbCrLf + "索引 : " + obj(NowI).Index.ToString)
                    Exit Sub
                Else
                    RichTextBox_Max.AppendText("1" + vbCrLf + "索引 : " + Index(NowI).ToString)
                    Exit Sub
                End If
            End If
        End If
        ' Ties need a second pass over the same range, because the first pass kept only the first
        ' position.
        RichTextBox_Max.AppendText(MaxI.ToString + vbCrLf + "索引 : ")
        NowI = 0
        If IsIndex = -1 Then
            For i = 1 To MaxN
                If obj(i).Value(k) = MaxMin Then
                    S += vbCrLf + obj(i).Index.ToString
                    NowI += 1
                    ' Matching lines are collected in S and flushed to the box after every 257
                    ' entries. Whatever is left is appended after the loop.
                    If NowI > 256 Then
                        NowI = 0
                        RichTextBox_Max.AppendText(S)
                        S = ""
                    End If
                End If
            Next
        Else
            For i = IsIndex To MaxN
                If obj(Index(i)).Value(k) = MaxMin Then
                    S += vbCrLf + Index(i).ToString
                    NowI += 1
                    If NowI > 256 Then
                        NowI = 0
                        RichTextBox_Max.AppendText(S)
                        S = ""
                    End If
                End If
            Next
        End If
        RichTextBox_Max.AppendText(S)
    End Sub

    '查最大最小值 MaxMinIndex
    Private Function MaxMinIndex(ByRef obj() As Object, ByRef IsMax As Boolean, ByRef StartIndex As Integer, ByRef Index() As Integer) As Integer
        ' Returns the extreme index value itself, not the position where it was found.
        Dim i, MaxN, NowI As Integer
        ' In the -1 case the Index property of obj(1) to the end is compared. Otherwise the Index
        ' array is scanned from position 0, whatever the value of StartIndex.
        If StartIndex = -1 Then
            MaxN = obj.Length - 1
            NowI = 1
            If IsMax Then
                For i = 2 To MaxN
                    ' The strict comparison keeps the first of equal values, but only the value is
                    ' returned, so ties don't change the result.
                    If obj(i).Index > obj(NowI).Index Then
                        NowI = i
                    End If
                Next
            Else
                For i = 2 To MaxN
                    If obj(i).Index < obj(NowI).Index Then
                        NowI = i
                    End If
                Next
            End If
            Return obj(NowI).Index
        Else
            MaxN = Index.Length - 1
            NowI = 0
            If IsMax Then
                For i = 1 To MaxN
                    If Index(i) > Index(NowI) Then
                        NowI = i
                    End If
                Next
            Else
                For i = 1 To MaxN
                    If Index(i) < Index(NowI) Then
                        NowI = i
                    End If
                Next
            End If
            Return Index(NowI)
        End If
    End Function

End Class
