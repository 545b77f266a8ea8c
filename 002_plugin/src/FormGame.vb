' Runs a 9×9 sudoku window. LoadS paints the board onto the form background and builds the grid of
' 81 text boxes, so it must run before any button handler touches TextBox. CreatData fills Value
' with a random full grid and shows some of its digits. The player types into the boxes,
' Button_Test checks for conflicts, and Button_Solve backtracks from the digits on screen. TextBox
' is 0-based while Value is 1-based, so cell (r, c) on screen is Value(r + 1, c + 1), and every
' programmatic write to the boxes sets IsOK first so the input filter leaves it alone.
Imports System.Text.RegularExpressions

Public Class FormGame
#Region "窗体变量"
    ''' <summary>
    ''' Matches the first digit 1 to 9 in a box's text; 0 and other characters never match.
    ''' </summary>
    Dim reg As Regex = New Regex("[1-9]")
    ''' <summary>
    ''' Re-entry flag for TextBox_TextChanged. While True the handler does nothing, which lets code
    ''' write text and colours without them being filtered or recoloured.
    ''' </summary>
    Dim IsOK As Boolean = False
    ''' <summary>
    ''' Holds the 81 input boxes as (row, column) from 0 to 8. (0, 0) is the designer's
    ''' TextBox_Main, and LoadS creates the rest.
    ''' </summary>
    Dim TextBox(8, 8) As TextBox
    ''' <summary>
    ''' Index 0 of each dimension is unused, so rows and columns run 1 to 9. A 0 in a cell means it
    ''' is empty.
    ''' </summary>
    Dim Value(9, 9) As Integer
    ''' <summary>
    ''' Holds the Environment.TickCount value from when the current puzzle was generated. It feeds
    ''' the timer label and the solve time.
    ''' </summary>
    Dim StartTime As Integer
    ''' <summary>
    ''' Stays True while Button_New_Click is generating, so a click handled during that time returns
    ''' at once.
    ''' </summary>
    Dim IsDone As Boolean = False
#End Region

    Private Sub FormGame_Load(sender As Object, e As EventArgs) Handles Me.Load
        Application.DoEvents()
        Me.TopMost = FormNumber.TopMost
        LoadS()
        Button_New_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Setting sender.Text inside the handler raises TextChanged again. Raising IsOK first makes
    ''' that nested call a no-op. For example, typing "a70" leaves "7", and typing "0" leaves "".
    ''' </summary>
    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Main.TextChanged
        If IsOK = False Then
            IsOK = True
            Dim S = reg.Match(sender.Text).Value
            If CheckBox_Gauss.Checked Then
                sender.ForeColor = Color.Blue
            Else
                sender.ForeColor = Color.Black
            End If
            sender.Text = S
            ' Puts the caret after the single remaining digit.
            sender.SelectionStart = 1
            IsOK = False
        End If
    End Sub

    Private Sub LoadS()
        Dim ti As New Bitmap(Me.Width, Me.Height)
        Me.BackgroundImage = ti
        Dim g As Graphics = Graphics.FromImage(Me.BackgroundImage)
        g.Clear(Me.BackColor)
        SetHQForGraph(g)
        ' These are the left or top offsets of the nine cells. Cells sit 42 px apart, with 60 px
        ' between 3×3 blocks (99 to 159, 243 to 303).
        Dim L() As Integer = {15, 57, 99, 159, 201, 243, 303, 345, 387}
        Dim gg As Bitmap, y As Integer, x As Integer
        Dim S0, XX, YY, i, j As Integer
        Dim Pp As Point
        Dim SF As New StringFormat
        Dim FF As New Font(Me.Font.FontFamily, 12)
        Dim tp As Bitmap = DirectCast(Me.BackgroundImage, Bitmap)
        SF.Alignment = StringAlignment.Center
        S0 = 30
        Y = 30
        X = 15
        ' Gives the right and bottom edges of the frame: 30 + 15 + 387 + 15 + 10 = 457.
        XX = S0 + X + L(8) + 15 + 10
        YY = Y + X + L(8) + 15 + 10

        g.DrawLine(Pens.Black, S0, Y, XX, Y)
        g.DrawLine(Pens.Black, S0, Y, S0, YY)
        g.DrawLine(Pens.Black, XX, YY, S0, YY)
        g.DrawLine(Pens.Black, XX, YY, XX, Y)
        i = 1
        For j = 0 To 8
            Pp.X = L(j) + S0 + X
            Pp.Y = Y - 24
            ' Draws each column number centred at L(j) + 45, with a short tick from y = 30 to 40
            ' below it. The matching row number and tick are drawn next.
            g.DrawString(i.ToString, FF, Brushes.Black, Pp, SF)
            g.DrawLine(Pens.Black, Pp.X, Y, Pp.X, Y + X - 5)

            Pp.Y = L(j) + Y + X
            Pp.X = S0 - 20
            g.DrawString(i.ToString, FF, Brushes.Black, Pp.X, Pp.Y - 11)
            g.DrawLine(Pens.Black, S0, Pp.Y, S0 + X - 5, Pp.Y)
            i += 1
        Next
        g.Save()

        ' With X reset to 0, each box's left edge is L(j) + 30. A 29 px wide box then sits under
        ' the label centred at L(j) + 45.
        X = 0
        TextBox_Main.Left = L(0) + S0 + X
        TextBox_Main.Top = L(0) + Y + X
        TextBox(0, 0) = TextBox_Main
        TextBox(0, 0).BackColor = Color.White
        For j = 1 To 8
            Dim tx As New TextBox
            tx.Font = TextBox_Main.Font
            tx.Width = 29
            tx.TextAlign = TextBox_Main.TextAlign
            AddHandler tx.TextChanged, AddressOf TextBox_TextChanged
            tx.Left = L(j) + S0 + X
            tx.Top = TextBox(0, 0).Top
            Me.Controls.Add(tx)
            TextBox(0, j) = tx
            TextBox(0, j).BackColor = Color.White
        Next

        ' Rows 1 to 8 copy each column's Left from row 0 and take Top from the same offset table.
        For i = 1 To 8
            For j = 0 To 8
                Dim tx As New TextBox
                tx.Font = TextBox_Main.Font
                tx.Width = 29
                tx.TextAlign = TextBox_Main.TextAlign
                AddHandler tx.TextChanged, AddressOf TextBox_TextChanged
                tx.Left = TextBox(0, j).Left
                tx.Top = L(i) + Y + X
                Me.Controls.Add(tx)
                TextBox(i, j) = tx
                TextBox(i, j).BackColor = Color.White
            Next
        Next
        '按钮的背景设置
        y = Button_New.Width : x = Button_New.Height
        gg = New Bitmap(y, x)
        YY = Button_New.Top + 100
        x -= 1 : y -= 1
        Dim C0 As Color
        For i = 0 To x
            C0 = tp.GetPixel(1, YY)
            For j = 0 To y
                gg.SetPixel(j, i, C0)
            Next
            YY += 1
        Next
        Button_New.BackgroundImage = gg

        y = Button_Test.Width : x = Button_Test.Height
        gg = New Bitmap(y, x)
        YY = Button_Test.Top + 100
        x -= 1 : y -= 1
        For i = 0 To x
            C0 = tp.GetPixel(1, YY)
            For j = 0 To y
                gg.SetPixel(j, i, C0)
            Next
            YY += 1
        Next
        Button_Test.BackgroundImage = gg

        y = Button_Solve.Width : x = Button_Solve.Height
        gg = New Bitmap(y, x)
        YY = Button_Solve.Top + 100
        x -= 1 : y -= 1
        For i = 0 To x
            C0 = tp.GetPixel(1, YY)
            For j = 0 To y
                gg.SetPixel(j, i, C0)
            Next
            YY += 1
        Next
        Button_Solve.BackgroundImage = gg

        ' Button_Redo reuses Button_New's bitmap rather than sampling its own.
        Button_Redo.BackgroundImage = Button_New.BackgroundImage
        Me.Visible = True
    End Sub

#Region "自动生成"
    ''' <summary>
    ''' Marks every digit already used in row i, column j and the 3×3 block starting at (ki + 1, kj
    ''' + 1). It then picks one unused digit by k. With free digits {2, 5, 8} and k = 7, tot goes
    ''' from 3 to 3 − (7 mod 3) = 2, so the second free digit, 5, is written. If no digit is free,
    ''' Value(i, j) is left as it was.
    ''' </summary>
    Private Sub GetValue(ByRef IsOK() As Boolean, ByRef i As Integer, ByRef j As Integer, ByRef k As Integer, ByRef ki As Integer, ByRef kj As Integer)
        Dim m0, n0, tot As Integer
        For m0 = 1 To 9
            IsOK(m0) = False
        Next
        For m0 = 1 To 9
            If Value(i, m0) <> 0 Then
                IsOK(Value(i, m0)) = True
            End If
            If Value(m0, j) <> 0 Then
                IsOK(Value(m0, j)) = True
            End If
        Next

        For m0 = ki + 1 To ki + 3
            For n0 = kj + 1 To kj + 3
                ' Empty block cells mark IsOK(0); index 0 is never read afterwards.
                IsOK(Value(m0, n0)) = True
            Next
        Next

        tot = 0
        For m0 = 1 To 9
            If IsOK(m0) = False Then tot += 1
        Next

        If tot <> 0 Then
            tot -= (k Mod tot)
            For m0 = 1 To 9
                If IsOK(m0) = False Then
                    If tot = 1 Then
                        Value(i, j) = m0
                        Exit Sub
                    Else
                        tot -= 1
                    End If
                End If
            Next
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Fills Value(1..9, 1..9) with a full grid, row by row, GetValue taking a random free digit
    ''' for each cell. A row that meets a cell with no free digit is tried again; after 100 failed
    ''' tries the grid starts over. Then NumericUpDown_n random cells are shown as fixed digits and
    ''' the others are left empty to fill.
    ''' </summary>
    Private Sub CreatData()
        Dim r As New Random
        Dim ok(9) As Boolean
        Dim i As Integer = 1, j, t As Integer
        Do While i <= 9
            ' CreatData zeroes the row before each attempt and fills the grid top-down, so cells
            ' right of j and rows below i are still 0 when GetValue reads them.
            For t = 1 To 100
                For j = 1 To 9 : Value(i, j) = 0 : Next
                For j = 1 To 9
                    GetValue(ok, i, j, r.Next(1, 10), ((i - 1) \ 3) * 3, ((j - 1) \ 3) * 3)
                    If Value(i, j) = 0 Then Exit For
                Next
                ' j only passes 9 when the For loop ran to the end, meaning every cell of the row
                ' got a digit.
                If j > 9 Then Exit For
            Next
            ' After all 100 attempts at a row fail, t ends at 101. The whole grid is then cleared
            ' and generation restarts from row 1.
            If t > 100 Then
                Array.Clear(Value, 0, Value.Length) : i = 1
            Else
                i += 1
            End If
        Loop

        ' Cell number c maps to box (c \ 9, c Mod 9). For example, c = 40 is box (4, 4) and
        ' Value(5, 5).
        Dim cells As New List(Of Integer)(Enumerable.Range(0, 81))
        IsOK = True
        For Each c As Integer In cells
            TextBox(c \ 9, c Mod 9).Text = ""
            TextBox(c \ 9, c Mod 9).ReadOnly = False
            TextBox(c \ 9, c Mod 9).ForeColor = Color.Black
        Next
        For t = 1 To CInt(NumericUpDown_n.Value)
            Dim c As Integer = cells(r.Next(cells.Count))
            ' Removing each drawn cell from the list keeps the shown cells distinct.
            cells.Remove(c)
            TextBox(c \ 9, c Mod 9).Text = Value(c \ 9 + 1, c Mod 9 + 1).ToString
            TextBox(c \ 9, c Mod 9).ReadOnly = True
        Next
        IsOK = False
    End Sub

    ''' <summary>
    ''' True when digit d may stand at row i, column j (1-based) of Value.
    ''' </summary>
    Private Function CanPlace(ByVal i As Integer, ByVal j As Integer, ByVal d As Integer) As Boolean
        ' For each k, the block walk visits cell (bi + (k − 1) \ 3 + 1, bj + (k − 1) Mod 3 + 1).
        ' For i = 5, j = 7 and k = 5 that is (5, 8). The cell (i, j) itself is skipped in all
        ' three checks, so a digit already placed there can be tested against the others.
        Dim bi As Integer = ((i - 1) \ 3) * 3, bj As Integer = ((j - 1) \ 3) * 3
        For k As Integer = 1 To 9
            If (k <> j And Value(i, k) = d) Or (k <> i And Value(k, j) = d) Then Return False
            Dim bi2 As Integer = bi + (k - 1) \ 3 + 1, bj2 As Integer = bj + (k - 1) Mod 3 + 1
            If (bi2 <> i Or bj2 <> j) And Value(bi2, bj2) = d Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Backtracking over the cells from position p (0 to 80, row by row) on.
    ''' </summary>
    Private Function SolveValue(ByVal p As Integer) As Boolean
        If p = 81 Then Return True
        Dim i As Integer = p \ 9 + 1, j As Integer = p Mod 9 + 1
        ' Cells that already hold a digit are kept and stepped over. This returns the first
        ' solution in digit order and does not test whether others exist.
        If Value(i, j) <> 0 Then Return SolveValue(p + 1)
        For d As Integer = 1 To 9
            If CanPlace(i, j, d) Then
                Value(i, j) = d
                If SolveValue(p + 1) Then Return True
            End If
        Next
        ' Restores the cell to empty before backing up, so earlier cells re-checking CanPlace do
        ' not see a stale digit.
        Value(i, j) = 0
        Return False
    End Function

    ''' <summary>
    ''' Solves from the digits now in the grid and writes the missing ones in red.
    ''' </summary>
    Private Sub Button_Solve_Click(sender As Object, e As EventArgs) Handles Button_Solve.Click
        For i = 0 To 8
            For j = 0 To 8
                ' The input filter keeps each box to empty or one digit 1 to 9, which is what CInt
                ' receives here.
                If TextBox(i, j).Text = "" Then Value(i + 1, j + 1) = 0 Else Value(i + 1, j + 1) = CInt(TextBox(i, j).Text)
            Next
        Next
        ' SolveValue never checks the digits it starts from, so conflicting entries are reported
        ' here before any search.
        For i = 1 To 9
            For j = 1 To 9
                If Value(i, j) <> 0 AndAlso Not CanPlace(i, j, Value(i, j)) Then
                    MessageBox.Show("第" + i.ToString + "行" + j.ToString + "列的数字【" + Value(i, j).ToString + "】与其他数字冲突,无法求解")
                    Exit Sub
                End If
            Next
        Next
        If Not SolveValue(0) Then
            MessageBox.Show("该数独无解")
            Exit Sub
        End If
        ' Solved digits are written in red while IsOK is True, so the input handler does not
        ' repaint them black or blue.
        IsOK = True
        For i = 0 To 8
            For j = 0 To 8
                If TextBox(i, j).Text = "" Then
                    TextBox(i, j).ForeColor = Color.Red
                    TextBox(i, j).Text = Value(i + 1, j + 1).ToString
                End If
            Next
        Next
        IsOK = False
    End Sub

    Private Sub Button_New_Click(sender As Object, e As EventArgs) Handles Button_New.Click
        ' Button_New_Click is also called from FormGame_Load with Nothing arguments.
        If IsDone = True Then Exit Sub ' 有效性
        IsDone = True
        Application.DoEvents()
        CreatData()
        StartTime = Environment.TickCount
        IsDone = False
        CheckBox_Gauss.Checked = False
        Timer1.Enabled = True
    End Sub

    Private Sub Button_Test_Click(sender As Object, e As EventArgs) Handles Button_Test.Click
        ' 检测有没有冲突
        Dim IsOK(9) As Boolean, m(9, 9) As Integer
        Dim i, j, k, z As Integer
        For i = 0 To 8
            For j = 0 To 8
                If TextBox(i, j).Text <> "" Then m(i + 1, j + 1) = TextBox(i, j).Text
            Next
        Next

        ' One pass of i checks row i and then column i, resetting the seen-flags before each.
        For i = 1 To 9
            For j = 1 To 9 : IsOK(j) = False : Next
            For j = 1 To 9
                If m(i, j) <> 0 Then
                    If IsOK(m(i, j)) Then
                        MessageBox.Show("第" + i.ToString + "行有重复数字【" + m(i, j).ToString + "】")
                        Exit Sub
                    Else
                        IsOK(m(i, j)) = True
                    End If
                End If
            Next

            For j = 1 To 9 : IsOK(j) = False : Next
            For j = 1 To 9
                If m(j, i) <> 0 Then
                    If IsOK(m(j, i)) Then
                        MessageBox.Show("第" + i.ToString + "列有重复数字【" + m(j, i).ToString + "】") : Exit Sub
                    Else
                        IsOK(m(j, i)) = True
                    End If
                End If
            Next

        Next


        '比对每一个九宫格
        Dim S, ex, ey, ez, n, Px, Py As Integer
        ' S is the row offset and ey the column offset of the current 3×3 block. ex and ez only
        ' count the three block rows and columns.
        S = 0 : ex = 1
        While ex <= 3
            ey = 0 : ez = 1
            While ez <= 3
                For k = 1 To 9 : IsOK(k) = False : Next
                For i = 1 To 3
                    For j = 1 To 3
                        n = m(S + i, ey + j)
                        If n <> 0 Then
                            If IsOK(n) Then
                                ' (Px, Py) is the repeated digit just reached. The search below
                                ' finds the first cell of the block, in row order, holding the
                                ' same digit, which is the earlier copy. Adding S and ey turns z
                                ' and k into whole-board row and column.
                                Px = S + i : Py = ey + j
                                For z = 1 To 3
                                    For k = 1 To 3
                                        If m(S + z, ey + k) = n Then GoTo EXIT_FOR
                                    Next
                                Next
EXIT_FOR:
                                z += S : k += ey
                                MessageBox.Show("数字【" + n.ToString + "】在第" + z.ToString + "行" + k.ToString + "列 与 第" + Px.ToString + "行" + Py.ToString + "列重复.")
                                Exit Sub
                            Else
                                IsOK(n) = True
                            End If
                        End If
                    Next
                Next
                ey += 3
                ez += 1
            End While
            S += 3
            ex += 1
        End While
        z = 0
        For i = 0 To 8
            For j = 0 To 8
                If TextBox(i, j).Text = "" Then z += 1
            Next
        Next

        ' Success is judged only by no conflicts and no empty box. The entries are not compared
        ' with the generated Value grid.
        If z > 0 Then
            MessageBox.Show("目前没有出现任何错误,但是还有" + z.ToString + "个空格需要填写,再接再厉!")
        Else
            ' Splits the elapsed milliseconds into minutes, seconds and milliseconds, leaving out
            ' zero parts. For example, 125340 ms gives 2, 5 and 340, shown as "2分5秒340毫秒".
            i = Environment.TickCount - StartTime
            j = i \ 1000 : z = j \ 60
            Dim S1 As String = ""
            If z <> 0 Then S1 = z.ToString + "分"
            j = j Mod (60)
            If j <> 0 Then S1 += j.ToString + "秒"
            i = i Mod 1000
            If i <> 0 Then S1 += i.ToString + "毫秒"

            MessageBox.Show("恭喜你答对了,耗时" + S1)
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Shows whole seconds since StartTime. The timer stays enabled once the first puzzle has
        ' been made.
        Label_Time.Text = ((Environment.TickCount - StartTime) \ 1000).ToString + "s"
    End Sub

    Private Sub Button_Redo_Click(sender As Object, e As EventArgs) Handles Button_Redo.Click
        ' 重置
        IsOK = True
        For i = 0 To 8
            For j = 0 To 8
                ' Only editable boxes are cleared, so the given digits stay. Red digits written by
                ' Button_Solve are in editable boxes and are cleared too. StartTime is not reset.
                If TextBox(i, j).ReadOnly = False Then
                    TextBox(i, j).Text = ""
                End If
            Next
        Next
        IsOK = False
    End Sub
End Class
