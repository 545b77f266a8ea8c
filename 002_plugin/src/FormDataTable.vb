' A dialog that turns a grid of numbers into a list of (row key, column key, value) triples. Load
' fills the grid with 16 empty rows of 8 columns, and Paste can replace it with tab-separated
' clipboard text. OK reads row 0 as column keys and column 0 as row keys, then writes one triple
' per data cell into vRes.data2D. It sets vRes.ok only if every cell parses, so callers assign
' vRes before OK is clicked.
Imports System.Text.RegularExpressions

Public Class FormDataTable
    Public vRes As ClassResultData = Nothing
    Public vForm As FormNumber = Nothing
    ''' <summary>
    ''' Converts a 1-based column number to spreadsheet-style letters, peeling off the last letter
    ''' each pass: 28 gives j=2 and i=1, so "AB"; 26 skips the loop and gives "Z"; 52 gives j=26 and
    ''' i=1, so "AZ".
    ''' </summary>
    Private Function GetColText(ByVal i As Integer) As String
        Dim t() As String = {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
        Dim rs As String = ""
        Dim j As Integer
        Do While i > 26
            j = (i - 1) Mod 26 + 1
            i = (i - j) / 26
            rs = t(j - 1) + rs
        Loop
        Return t(i - 1) + rs
    End Function

    Private Sub Button_paste_Click(sender As Object, e As EventArgs) Handles Button_paste.Click
        If Not Clipboard.ContainsText() Then
            MessageBox.Show("剪贴板没有任何文本数据", "出错")
            Exit Sub
        End If
        ' Tabs become CR so that each LF-split line holds CR-separated cells; Windows line ends
        ' leave one trailing CR per line, which the loop below strips.
        Dim s() As String = Clipboard.GetText().Replace(vbTab, vbCr).Split(vbLf)
        Dim sCnt As Integer = s.Length - 1, i As Integer, j As Integer
        For i = 0 To sCnt
            If s(i).EndsWith(vbCr) Then s(i) = Mid(s(i), 1, s(i).Length - 1)
        Next i
        ' The final newline of copied text leaves an empty last line, which is dropped; a
        ' clipboard holding only blanks does nothing.
        If s(sCnt).Replace(" ", "") = "" Then
            sCnt -= 1
            If sCnt = -1 Then Exit Sub
        End If

        i = 0
        ' A leading blank line is also skipped, unless it is the only line left.
        If s(0).Replace(" ", "") = "" Then
            If sCnt = 0 Then Exit Sub
            i = 1
        End If
        Dim r As New List(Of String())
        Dim cnt As Integer = 0
        For j = i To sCnt
            r.Add(s(j).Split(vbCr))
            ' The first row fixes the column count; any row of another width aborts before the
            ' grid is changed.
            If cnt = 0 Then
                cnt = r.Last.Length
            ElseIf cnt <> r.Last.Length Then
                MessageBox.Show("数据列数不一致", "出错")
                Exit Sub
            End If
        Next j

        DataGridView_.Rows.Clear()
        ' Columns are trimmed or added until exactly cnt remain, with new ones named by index and
        ' headed by letters.
        Do While DataGridView_.ColumnCount > cnt
            DataGridView_.Columns.RemoveAt(DataGridView_.ColumnCount - 1)
        Loop
        Do While DataGridView_.ColumnCount < cnt
            DataGridView_.Columns.Add(DataGridView_.ColumnCount.ToString, GetColText(DataGridView_.ColumnCount + 1))
        Loop

        Dim lst As New List(Of DataGridViewRow)
        For Each row As String() In r
            Dim rowN As New DataGridViewRow With {.ReadOnly = False}
            For j = 1 To cnt
                rowN.Cells.Add(New DataGridViewTextBoxCell With {.Value = row(j - 1)})
            Next
            lst.Add(rowN)
        Next row
        DataGridView_.Rows.AddRange(lst.ToArray())
        DataGridView_.BeginEdit(True)
    End Sub

    Private Sub FormDataTable_Load(sender As Object, e As EventArgs) Handles Me.Load
        If vForm IsNot Nothing Then Icon = vForm.Icon

        For i = 1 To 8
            DataGridView_.Columns.Add(CStr(i - 1), GetColText(i))
        Next
        Dim r2 As New List(Of DataGridViewRow)
        For r As Integer = 1 To 16
            Dim row As New DataGridViewRow With {.ReadOnly = False}
            For c As Integer = 1 To 8
                row.Cells.Add(New DataGridViewTextBoxCell With {.Value = ""})
            Next
            r2.Add(row)
        Next
        DataGridView_.Rows.AddRange(r2.ToArray())
        DataGridView_.BeginEdit(True)
    End Sub

    Private Sub DataGridView__CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_.CellClick
        ' Shows the clicked position as 1-based row and column numbers.
        Label_.Text = "Row:" & (e.RowIndex + 1).ToString & ", Col:" & (e.ColumnIndex + 1).ToString
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Dim rowCnt As Integer = DataGridView_.RowCount, colCnt As Integer = DataGridView_.ColumnCount
        If rowCnt < 3 Or colCnt < 3 Then
            MessageBox.Show("行列数不能小于3")
            Exit Sub
        End If
        ' Matches an optional minus, digits with an optional fraction, then an optional exponent;
        ' the first match in the lowercased, space-free text is used, so "12.5kg" yields 12.5.
        Dim r As New Regex("(-|)(\d+\.\d*|\d+\.|\d+)e((\-|\+|)\d+)|(-|)(\d+\.\d*|\d+\.|\d+)"), i As Integer, j As Integer, z As Double
        Dim row1 As New List(Of Double), col1 As New List(Of Double), s As String, row As DataGridViewRow = DataGridView_.Rows(0), cell As DataGridViewCell = Nothing
        ' From here on, header cells are skipped and loops run from index 1.
        rowCnt -= 1 : colCnt -= 1
        ' Column keys stop at the first empty or unparsable header cell, which fixes how many data
        ' columns are read.
        For i = 1 To colCnt
            cell = row.Cells(i)
            If cell.Value Is Nothing Then Exit For
            s = r.Match(cell.Value.ToLower().Replace(" ", "")).Value
            If s = "" Then Exit For
            s = s.Replace("+", "")
            If Not Double.TryParse(s, z) Then Exit For
            row1.Add(z)
        Next i
        If row1.Count = 0 Then
            MessageBox.Show("第1行没有有效数据")
            Exit Sub
        End If
        ' Row keys stop the same way down column 0, which fixes how many data rows are read.
        For i = 1 To rowCnt
            cell = DataGridView_.Rows(i).Cells(0)
            If cell.Value Is Nothing Then Exit For
            s = r.Match(cell.Value.ToLower().Replace(" ", "")).Value
            If s = "" Then Exit For
            s = s.Replace("+", "")
            If Not Double.TryParse(s, z) Then Exit For
            col1.Add(z)
        Next i
        If col1.Count = 0 Then
            MessageBox.Show("第1列没有有效数据")
            Exit Sub
        End If

        ' One triple per data cell, filled row by row: with 2 row keys and 3 column keys, data2D
        ' has 6 entries, and cell (i, x) lands at j = (i-1)*3 + (x-1).
        colCnt = row1.Count : rowCnt = col1.Count : j = 0
        ReDim vRes.data2D(rowCnt * colCnt - 1, 2)
        For i = 1 To rowCnt
            row = DataGridView_.Rows(i)
            For x As Integer = 1 To colCnt
                cell = row.Cells(x)
                If cell.Value IsNot Nothing Then
                    s = r.Match(cell.Value.ToLower().Replace(" ", "")).Value
                    If s <> "" Then
                        s = s.Replace("+", "")
                        If Double.TryParse(s, z) Then
                            vRes.data2D(j, 0) = col1(i - 1)
                            vRes.data2D(j, 1) = row1(x - 1)
                            vRes.data2D(j, 2) = z
                            j += 1
                            Continue For
                        End If
                    End If
                End If
                ' Any blank or non-numeric data cell aborts with its 1-based grid position,
                ' leaving vRes.ok unset and data2D only partly filled.
                MessageBox.Show("第" & (i + 1).ToString & "行" & (x + 1).ToString & "列无法提取有效数值")
                Exit Sub
            Next x
        Next i
        ' Reached only after every data cell has parsed; the OK result closes the modal dialog.
        vRes.ok = True
        DialogResult = DialogResult.OK
    End Sub
End Class
