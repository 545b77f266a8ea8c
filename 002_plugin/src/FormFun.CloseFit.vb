' Implements the "closed" polynomial fit and the result list that shows its output. FitCloseCur
' builds candidate terms from the columns of x: each power up to the chosen degree, plus products
' of powers from different columns. CloseFunCall and CloseFunCall2 then try every combination of
' those terms within the chosen size range, fitting sum(a_k*term_k) = 1 by least squares. Each
' combination whose squared error is under the limit becomes a ListView row, and FsINfo holds its
' coefficient text at the same index as the row. Sorting, copying, saving and display all rely on
' that alignment, while the IsStop flag and Application.DoEvents let a running search be stopped.
Imports MathSword
Partial Public Class FormFun
    Inherits Global.System.Windows.Forms.Form

    '关闭时运行
    Private Sub CloseRun()
        ' A row is added only when a best result exists (MinError not above 1e40) but the list is
        ' empty. The row is built from the stored best values, and FsINfo(0) gets the matching
        ' coefficient text so that row 0 and FsINfo(0) stay paired.
        If Not (MinError > 1.0E+40) AndAlso Me.ListView_obj.Items.Count = 0 Then
            Dim CC As New ListViewItem("")
            CC.SubItems.Add(Me.bestVarN_.ToString)
            CC.SubItems.Add(MinError.ToString)
            CC.SubItems.Add(bestR2_.ToString)
            CC.SubItems.Add(bestExpress_)
            Me.ListView_obj.Items.Add(CC)
            CurrentN = 1

            FsINfo(0) = Me.bestInfo_
            Me.RichTextBox_Express.Text = bestInfo_
        End If
    End Sub

    ''' <summary>
    ''' Sorts the list by a numeric column by swapping cell text between rows rather than moving
    ''' ListViewItem objects. The FsINfo entries are swapped along with the cells, because other
    ''' handlers look up FsINfo by row Index.
    ''' </summary>
    Private Sub ListView_obj_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView_obj.ColumnClick
        Dim i, j, m, n As Integer
        Dim x() As Double
        ReDim x(0)
        If Me.ListView_obj.Items.Count = 0 Then Exit Sub
        n = Me.ListView_obj.Items.Count - 1
        ' Only columns 1–3 (term count, error, R^2) hold numbers; the ID column 0 and the
        ' expression column 4 are ignored.
        If (e.Column > 0 And e.Column < 4) = False Then Exit Sub
        Dim C As Double
        Dim A As String
        Dim Lv1 As ListViewItem
        Dim Lv2 As ListViewItem
        ' Sort3 keeps one flag per column. When it is False, the rows are selection-sorted largest
        ' first; when it is True, the current order is reversed.
        If Sort3(e.Column) = False Then
            ReDim x(n)
            For i = 0 To n
                Lv1 = Me.ListView_obj.Items(i)
                ' CDbl throws if a cell does not parse as a number.
                x(i) = CDbl(Lv1.SubItems(e.Column).Text)
            Next
            For i = 0 To n - 1
                m = i
                For j = i + 1 To n
                    ' The ">" test selects the largest remaining value, so the result is in
                    ' descending order.
                    If x(j) > x(m) Then m = j
                Next
                ' Sub-items 1–4 are swapped, but sub-item 0 (the ID) is not, so IDs stay in
                ' top-to-bottom position while the content moves. FsINfo is swapped with the same
                ' indices to stay aligned.
                If m <> i Then
                    Lv1 = Me.ListView_obj.Items(i)
                    Lv2 = Me.ListView_obj.Items(m)
                    A = Lv1.SubItems.Item(1).Text       '频数
                    Lv1.SubItems.Item(1).Text = Lv2.SubItems.Item(1).Text
                    Lv2.SubItems.Item(1).Text = A
                    A = Lv1.SubItems.Item(2).Text       '误差平方和
                    Lv1.SubItems.Item(2).Text = Lv2.SubItems.Item(2).Text
                    Lv2.SubItems.Item(2).Text = A
                    A = Lv1.SubItems.Item(3).Text
                    Lv1.SubItems.Item(3).Text = Lv2.SubItems.Item(3).Text
                    Lv2.SubItems.Item(3).Text = A
                    A = Lv1.SubItems.Item(4).Text
                    Lv1.SubItems.Item(4).Text = Lv2.SubItems.Item(4).Text
                    Lv2.SubItems.Item(4).Text = A

                    A = Me.FsINfo(i)
                    Me.FsINfo(i) = Me.FsINfo(m)
                    Me.FsINfo(m) = A


                    ' The cached key array is swapped as well, so later passes compare the values
                    ' now in each row.
                    C = x(i)
                    x(i) = x(m)
                    x(m) = C
                End If
            Next
        Else
            ' Swaps each row i with row n−i and stops at the middle. For example, with n = 4 it
            ' swaps (0,4) and (1,3), then exits at i = 2.
            For i = 0 To n
                j = n - i
                If i >= j Then Exit For

                Lv1 = Me.ListView_obj.Items(i)
                Lv2 = Me.ListView_obj.Items(j)
                A = Lv1.SubItems.Item(1).Text       '频数
                Lv1.SubItems.Item(1).Text = Lv2.SubItems.Item(1).Text
                Lv2.SubItems.Item(1).Text = A
                A = Lv1.SubItems.Item(2).Text       '误差平方和
                Lv1.SubItems.Item(2).Text = Lv2.SubItems.Item(2).Text
                Lv2.SubItems.Item(2).Text = A
                A = Lv1.SubItems.Item(3).Text
                Lv1.SubItems.Item(3).Text = Lv2.SubItems.Item(3).Text
                Lv2.SubItems.Item(3).Text = A
                A = Lv1.SubItems.Item(4).Text
                Lv1.SubItems.Item(4).Text = Lv2.SubItems.Item(4).Text
                Lv2.SubItems.Item(4).Text = A
                A = Me.FsINfo(i)
                Me.FsINfo(i) = Me.FsINfo(j)
                Me.FsINfo(j) = A
            Next
        End If
        ' Toggling the flag makes a second click on the same column reverse a descending sort into
        ' ascending, and a third click sort descending again.
        Sort3(e.Column) = Not (Sort3(e.Column))
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem.Click
        If Me.ListView_obj.SelectedItems.Count = 0 Then Exit Sub
        Dim a_string As String = ""
        Dim aitem As ListViewItem
        For Each aitem In Me.ListView_obj.SelectedItems
            ' Each selected row contributes its ID, error, R^2, expression and the FsINfo
            ' coefficient lines for its row index.
            a_string = a_string & aitem.SubItems(0).Text & " :" & vbCrLf & "Error = " & aitem.SubItems(2).Text & vbCrLf & "R^2 = " & aitem.SubItems(3).Text & vbCrLf & aitem.SubItems(4).Text & vbCrLf & Me.FsINfo(aitem.Index) & vbCrLf
        Next
        Clipboard.Clear()
        Clipboard.SetText(a_string)
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 保存ToolStripMenuItem.Click
        ' The guard checks the total row count, but the loop below writes only the selected rows.
        If Me.ListView_obj.Items.Count = 0 Then Exit Sub
        Dim dlg As New SaveFileDialog
        dlg.Filter = "*.txt|*.txt"
        ' The default file name comes from GetTimeString; the ".txt" filter adds the extension.
        dlg.FileName = FormNumber.Run_Function.GetTimeString
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        Dim sw As New System.IO.StreamWriter(dlg.FileName, False)

        Dim aitem As ListViewItem
        For Each aitem In Me.ListView_obj.SelectedItems
            sw.WriteLine(aitem.SubItems(0).Text & " : ")
            sw.WriteLine("Error = " & aitem.SubItems(2).Text)
            sw.WriteLine("R^2 = " & aitem.SubItems(3).Text)
            sw.WriteLine(aitem.SubItems(4).Text)
            sw.WriteLine(Me.FsINfo(aitem.Index))
            sw.WriteLine("---------")
        Next
        sw.Close()
        ' Opens the written file with the program the shell associates with .txt.
        Process.Start(dlg.FileName)
    End Sub

    Private Sub Button_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Stop.Click
        ' Sets the flag polled by the search loops; it takes effect on their next check, after
        ' Application.DoEvents lets this click through.
        IsStop = True
    End Sub

    ''' <summary>
    ''' Plots a fitted expression against the original y by generating a script, running it through
    ''' ObjForm, and then restyling the plot window that the script opens.
    ''' </summary>
    Private Sub ToolStripMenuItem_Draw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Draw.Click
        If Me.ListView_obj.SelectedItems.Count <> 1 Then
            MessageBox.Show("必须选择(仅)1个有效表达式.", "出错")
            Exit Sub
        End If
        Dim Sfx As String = ""
        Dim Sf As String = ""
        Dim Lv1 As ListViewItem = Me.ListView_obj.SelectedItems(0)
        Dim R1 As New System.Text.RegularExpressions.Regex("\bx(?=\d+)")
        Dim R2 As New System.Text.RegularExpressions.Regex("\ba(?=\d+)")
        Dim Old1 As String = ObjForm.History
        Sfx = Lv1.SubItems(4).Text

        Dim A As String
        Dim Index As Integer
        ' Only expressions that start with "y=" once spaces are removed are plotted; any other
        ' expression returns before the plot window is searched for.
        If Sfx.Replace(" ", "").StartsWith("y=") Then


            Dim XX As Integer = ObjForm.GetMathIndex(Me.ComboBox_y.Text)
            If XX <> -1 Then
            Else
error_:         MessageBox.Show("因变量有误", "出错")
                Exit Sub
            End If
            Dim Px As Matrix = ObjForm.Math1(XX)
            ' Px.m is the row count, so K1.Length equals m only when y has exactly one column.
            If Px.m = 1 Then
                MessageBox.Show("因变量只有1个数据,不支持绘图", "出错")
                Exit Sub
            ElseIf Px.m <> Px.K1.Length Then
                ' Jumps into the Else block above so the same "dependent variable" error is shown.
                GoTo error_
            End If
            XX = ObjForm.GetMathIndex(Me.ComboBox_x.Text)
            If XX = -1 Then
                MessageBox.Show("自变量有误", "出错")
                Exit Sub
            End If
            'px=自变量
            Dim Px1 As Matrix = ObjForm.Math1(XX)
            If Px1.m <> Px.m Then
                MessageBox.Show("因变量与自变量行数不一致", "出错")
                Exit Sub
            End If
            ' Index is the number of x columns (total elements divided by rows).
            Index = Px1.K1.Length \ Px1.m
            Dim R9 As New System.Text.RegularExpressions.Regex("(?<=\bx)\d+\b")
            Dim XList As New Dictionary(Of Integer, Boolean)
            Dim Current_Index As Integer
            Dim MC As System.Text.RegularExpressions.Match
            ' Each number that follows an "x" in the expression is checked against the column
            ' count and recorded once. For example, "x2 … x1 … x2" gives the keys 2 and 1.
            For Each MC In R9.Matches(Lv1.SubItems(4).Text)
                Current_Index = MC.Value
                If Current_Index > Index Then
                    MessageBox.Show("自变量列数与表达式当中x变量号不一致", "出错")
                    Exit Sub
                ElseIf XList.ContainsKey(Current_Index) = False Then
                    XList.Add(Current_Index, True)
                End If
            Next
            ' History is cleared while the generated script runs and restored afterwards, so the
            ' temporary lines do not remain in it.
            ObjForm.History = ""
            ' The word-boundary-plus-digits patterns prefix variables. For example, "a1*x2"
            ' becomes "sk_a1*sk_x2", which keeps them apart from the user's own names.
            Sfx = R1.Replace(Lv1.SubItems(4).Text, "sk_x")
            Sfx = R2.Replace(Sfx, "sk_a")
            Sf = R1.Replace(Me.FsINfo(Lv1.Index), "sk_x")
            Sf = R2.Replace(Sf, "sk_a")
            For i As Int32 = 0 To XList.Count - 1
                Index = XList.ElementAt(i).Key

                ' Each assignment extracts column K of the x matrix. Because each one is
                ' prepended, keys found later appear earlier, but all of them come before the
                ' coefficient lines that use them.
                Sf = "sk_x" & Index.ToString & "=" & Me.ComboBox_x.Text & "(," & Index.ToString & ")" & vbCrLf & Sf
            Next
            ' Prefixing "sk_" to "y=…" turns the expression into an assignment to sk_y.
            Sf &= vbCrLf & "sk_" & Sfx
            ' A row-number axis 1..m is made into a column vector. The fitted curve is plotted
            ' first and the original y second, which is the order later relied on when naming the
            ' lines.
            Sf &= vbCrLf & "sk_x=1:" & Px1.m.ToString & ";sk_x=sk_x';plot(sk_x,sk_y,sk_x," & Me.ComboBox_y.Text & ")"
            Sf &= vbCrLf & "die(sk_y);die(sk_x);"
            For i As Int32 = 0 To XList.Count - 1
                Index = XList.ElementAt(i).Key
                Sf &= "die(sk_x" & Index.ToString & ");"
            Next
            ' Coefficients sk_a1 through sk_aN are removed, where N is taken from the term-count
            ' column.
            Index = Lv1.SubItems(1).Text
            For i As Int32 = 1 To Index
                Sf &= "die(sk_a" & i.ToString & ");"
            Next
            ObjForm.RunProgromCode(Sf, Nothing)
            ObjForm.History = Old1
        Else
            Return
        End If

        Dim Fr As Form
        Dim MF As TalteVio.二维绘图 = Nothing
        ' Pumps messages and waits briefly so the plot window created by the script is open before
        ' Application.OpenForms is searched.
        Application.DoEvents()
        System.Threading.Thread.Sleep(128)
        For Each Fr In Application.OpenForms
            If Fr.Name = "二维绘图" Then
                MF = CType(Fr, TalteVio.二维绘图)
                ' A window is accepted only if it has exactly two lines with identical x arrays,
                ' which is the shape the generated plot command produces.
                If MF.DrawCurve1.Lines.Count <> 2 OrElse MF.DrawCurve1.Lines(0).x.Length <> MF.DrawCurve1.Lines(1).x.Length Then
                    MF = Nothing
                    Continue For
                End If
                For i As Int32 = 0 To MF.DrawCurve1.Lines(0).x.Length - 1
                    If MF.DrawCurve1.Lines(0).x(i) <> MF.DrawCurve1.Lines(1).x(i) Then
                        MF = Nothing
                        Exit For
                    End If
                Next
                If MF Is Nothing = False Then Exit For
            End If
        Next
        If MF Is Nothing = False Then


            MF.TopMost = Me.TopMost
            MF.DrawCurve1.Title = "Error=" & Lv1.SubItems(2).Text & " , R^2=" & Lv1.SubItems(3).Text

            MF.DrawCurve1.Lines(0).Name = "拟合"
            MF.DrawCurve1.Lines(1).Name = "原始"
            ' The first context-menu item's drop-down entries mirror the line names, so they are
            ' renamed as well.
            Dim TM1 As ToolStripMenuItem = MF.DrawCurve1.ContextMenuStrip.Items(0)
            TM1.DropDownItems(0).Text = MF.DrawCurve1.Lines(0).Name
            TM1.DropDownItems(1).Text = MF.DrawCurve1.Lines(1).Name

            MF.DrawCurve1.IsShowLabel = True
            MF.DrawCurve1.DrawLabel()
            MF.DrawCurve1.UpData()
            MF.TopLevel = True
            MF.Show()
        End If


    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Me.RichTextBox_Express.Copy()
    End Sub

    Private Sub 粘贴ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 粘贴ToolStripMenuItem.Click
        Me.RichTextBox_Express.Paste()
    End Sub

    Private Sub 剪切ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 剪切ToolStripMenuItem.Click
        Me.RichTextBox_Express.Cut()
    End Sub

    Private Sub ListView_obj_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView_obj.MouseUp
        ' SelectN remembers how many selected rows were last rendered, which avoids rebuilding the
        ' text on every mouse-up. SelectedIndexChanged resets it to 0 so the next multi-selection
        ' is rendered again.
        If Me.ListView_obj.SelectedItems.Count <= 1 OrElse Me.ListView_obj.SelectedItems.Count = SelectN Then Exit Sub
        SelectN = Me.ListView_obj.SelectedItems.Count
        Dim SX = ""
        RichTextBox_Express.Clear()
        If Me.ListView_obj.SelectedItems.Count = 0 Then Exit Sub


        If Me.ListView_obj.SelectedItems.Count < 50000 Then
            Dim aitem As ListViewItem
            Dim i As Int32 = 0
            Application.DoEvents()
            For Each aitem In Me.ListView_obj.SelectedItems

                SX &= "ID = " & aitem.SubItems(0).Text & vbCrLf & "Error = " & aitem.SubItems(2).Text & vbCrLf & "R^2 = " & aitem.SubItems(3).Text & vbCrLf & aitem.SubItems(4).Text & vbCrLf & Me.FsINfo(aitem.Index) & vbCrLf & vbCrLf
                i += 1
                ' The text is flushed to the box every 513 entries, which keeps the concatenated
                ' string from growing without limit.
                If i > 512 Then
                    RichTextBox_Express.AppendText(SX)
                    SX = ""
                    i = 0
                End If


            Next
            RichTextBox_Express.AppendText(SX)
        Else
            ' At 50000 or more selected rows, only the count is shown.
            RichTextBox_Express.Text = "选择表达式个数=" & Me.ListView_obj.SelectedItems.Count.ToString
        End If

    End Sub

    Private Sub ListView_obj_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView_obj.SelectedIndexChanged
        ' Resetting SelectN forces the next multi-row MouseUp to redraw. A single selection is
        ' rendered here directly.
        SelectN = 0
        If Me.ListView_obj.SelectedItems.Count <> 1 Then Exit Sub
        Dim aitem As ListViewItem = Me.ListView_obj.SelectedItems(0)
        RichTextBox_Express.Clear()
        RichTextBox_Express.AppendText("ID = " & aitem.SubItems(0).Text & vbCrLf & "Error=" & aitem.SubItems(2).Text & vbCrLf & "R^2 = " & aitem.SubItems(3).Text & vbCrLf & aitem.SubItems(4).Text & vbCrLf & Me.FsINfo(aitem.Index))
    End Sub

    '用X进行闭模拟 
    Private Sub FitCloseCur()
        ' MN is the highest power generated for each x column.
        Dim n1 As Integer = ObjForm.GetMathIndex(Me.ComboBox_x.Text)
        Dim MN As Int32 = Me.NumericUpDown_CloseN.Value
        If n1 = -1 Then
            MessageBox.Show("自变量x有误")
            Exit Sub
        End If
        If Double.TryParse(Me.ComboBox_Error.Text, LimitError) = False Then
            MessageBox.Show("误差上限有误")
            Exit Sub
        End If
        If Double.TryParse(Me.ComboBox_R2.Text, LimitR2) = False Then
            MessageBox.Show("R^2下限有误")
            Exit Sub
        End If
        ' The R^2 limit is clamped to 1.
        If LimitR2 > 1 Then
            LimitR2 = 1
        End If


        Me.IsStop = False
        Px = ObjForm.Math1(n1)

        ' Ncount is the number of rows and nIndex the number of columns of x.
        Dim Ncount As Int32 = Px.m
        Dim nIndex As Int32 = Px.K1.Length \ Ncount
        Dim FunSum As Int32 = MN * nIndex

        Dim a As Integer, b As Integer, c As Integer


        Dim X As Integer, X_N As Integer, X_R As Integer
        Dim X_A As Integer, X_B As Integer
        Dim L(0) As Double
        Dim vector_i(0) As Integer
        Dim Index(0) As Integer
        Dim LL(0, 0) As Double, LL2(0) As Double
        Dim FX(0) As String

        ' FunSum counts the candidate terms: MN powers per column, plus MN*MN products for each
        ' pair of columns. For example, with 2 columns and MN = 2 it is 4 + 4 = 8: x1, x1^2, x2,
        ' x2^2, x1*x2, x1*x2^2, x1^2*x2, x1^2*x2^2.
        For a = 1 To nIndex - 1
            FunSum = FunSum + MN * (nIndex - a) * MN
        Next

        ' The counts become the last indices, so the arrays below are sized exactly.
        Ncount = Ncount - 1
        nIndex = nIndex - 1
        FunSum -= 1
        ReDim DataX(Ncount, FunSum)
        ReDim FX(FunSum)
        X_A = 0
        X_B = 0
        ' Each column gets a block of MN consecutive entries (x^1 … x^MN) in FX and DataX.
        For a = 0 To nIndex

            Dim S123 As String = "x" & (a + 1).ToString
            For b = 1 To MN
                If b = 1 Then
                    FX(X_A) = S123
                    For c = 0 To Ncount
                        DataX(c, X_A) = Px.K1(c, a)
                    Next
                Else
                    FX(X_A) = S123 & "^" & b.ToString
                    X_B = X_A - 1
                    For c = 0 To Ncount
                        ' Each higher power is the previous entry (the next lower power of the
                        ' same column) multiplied by x, which relies on the entries being
                        ' consecutive.
                        DataX(c, X_A) = Px.K1(c, a) * DataX(c, X_B)
                    Next
                End If
                X_A += 1
            Next
        Next
        ' X_N is the index of the last single-column term. The product terms are appended after
        ' it.
        X_N = X_A - 1


        ' X walks every single-column term, and X_B marks the start of the next column's block.
        ' Each term is therefore multiplied only with terms of later columns, so no pair is
        ' produced twice and no column is multiplied with itself.
        X_B = 0 : c = 0 : X = 0
        For a = 0 To nIndex
            X_B += MN
            For b = 1 To MN

                For c = X_B To X_N
                    FX(X_A) = FX(X) & "*" & FX(c)
                    For X_R = 0 To Ncount
                        DataX(X_R, X_A) = DataX(X_R, X) * DataX(X_R, c)
                    Next
                    X_A += 1
                Next
                X += 1
            Next
        Next

        ' MN is reused as the total number of terms, the upper bound for the term-count range.
        MN = FX.Length
        X_A = Me.NumericUpDown_Down.Value
        X_B = Me.NumericUpDown_UP.Value
        ' The lower and upper bounds are swapped if they were entered in reverse.
        If X_B < X_A Then b = X_B : X_B = X_A : X_A = b : '交换
        ' Bounds are clamped to the term count. If even the lower bound exceeds it, both controls
        ' are set to the term count.
        If X_A > MN Then

            Me.NumericUpDown_Down.Value = MN
            Me.NumericUpDown_UP.Value = MN
            X_A = MN
            X_B = MN

        ElseIf X_B > MN Then
            X_B = MN
        End If

        ' The solver arrays are sized for the largest combination, X_B terms.
        MN = X_B - 1
        ReDim DataA(MN, MN)
        ReDim DataB(MN)
        ReDim Index(MN)
        ReDim DataS(MN)
        ReDim vector_i(MN)

        ReDim L(Ncount)

        ReDim FsINfo(1000)
        ReDim LL(MN, MN)
        ReDim LL2(MN)
        ' MN becomes the last term index, which is the X_n bound of the combination search.
        MN = FX.Length - 1

        MinError = 1.0E+20
        CurrentN = -1
        Me.ListView_obj.Items.Clear()
        Me.Label_BestR2.Text = ""
        Me.Label_Current_Error.Text = ""
        Me.Label_MinEror.Text = ""
        Me.Label_N.Text = ""
        Me.Label_PiPeiN.Text = ""
        Me.Label_R2.Text = ""
        Me.Label_Var.Text = ""

        ' FunSum is now the index of the last result to accept. When CurrentN reaches it, the
        ' search stops, so at most MethodN rows are produced.
        FunSum = Me.NumericUpDown_MethodN.Value - 1
        X = 0
        X_N = 0
        BestN = -1
        CurrentN = -1
        TObJLiseIndex = -1
        MinErrorIndex = -1
        ' TObjList buffers up to 513 rows before they are added to the ListView in one AddRange
        ' call.
        ReDim TObjList(512)


        For a = X_A To X_B
            Me.Label_Var.Text = a.ToString
            ' The arguments are the last data row (Px.m−1), the last position (a−1, so a terms per
            ' combination), a start at position 0 and term 0, and X and X_N as the solve counters.
            Call CloseFunCall(FX, L, DataX, vector_i, DataA, DataB, DataS, Index, Px.m - 1, a - 1, 0, 0, MN, LimitError, LimitR2, FunSum, X, X_N, LL, LL2)
            If IsStop Then Exit For
        Next

        ' Any remaining buffered rows are flushed after the buffer is trimmed to its used length.
        If TObJLiseIndex = -1 Then GoTo LL88
        ReDim Preserve TObjList(TObJLiseIndex)
        Me.ListView_obj.Items.AddRange(TObjList)
LL88:

        If MinErrorIndex <> -1 Then
            MessageBox.Show("执行完毕:" & vbCrLf & "最佳误差平方和=" & MinError.ToString & " , ID = " & (MinErrorIndex + 1).ToString, "完毕")
            ' MinErrorIndex equals CurrentN at the time of the best fit. Because the list was
            ' cleared and rows are appended in CurrentN order, this is also the row index.
            Me.ListView_obj.Items(MinErrorIndex).Selected = True
            Me.ListView_obj.Items(MinErrorIndex).EnsureVisible()
            Me.ListView_obj.Focus()
        End If
        If CurrentN = -1 Then
            CurrentN = 0
            MessageBox.Show("没有找到合适的表达式")
        End If
        ' FsINfo is trimmed so its length matches the accepted rows.
        ReDim Preserve FsINfo(CurrentN)

        SelectN = 0
    End Sub

    ''' <summary>
    ''' Recursively enumerates every strictly increasing choice of n+1 term indices from X_i..X_n,
    ''' so each combination is visited once. DataIndex(Current_i) holds the choice made at each
    ''' depth.
    ''' </summary>
    Private Sub CloseFunCall(ByRef f() As String, ByRef L() As Double, ByRef DataX(,) As Double, ByRef DataIndex() As Int32, ByRef DataA(,) As Double, ByRef DataB() As Double, ByRef DataS() As Double, ByRef Index() As Int32, ByRef m As Integer, ByRef n As Integer, ByRef Current_i As Integer, ByRef X_i As Integer, ByRef X_n As Integer, ByRef MaxError As Double, ByRef MinR2 As Double, ByRef MN As Int32, ByRef SolveN As Int32, ByRef SolveNM As Int32, ByRef LL(,) As Double, ByRef B2() As Double)
        '递归调用 求解矩阵
        Dim i As Int32
        Dim MaxN As Int32
        If Current_i = n Then
            For i = X_i To X_n
                DataIndex(n) = i
                Call CloseFunCall2(f, L, DataX, DataIndex, DataA, DataB, DataS, Index, m, n, MaxError, MinR2, MN, SolveN, SolveNM, LL, B2)
                If Me.IsStop Then Exit For
            Next
        Else

            ' Leaves room for the remaining positions. For example, with n = 1 and X_n = 3,
            ' position 0 runs 0..2 and position 1 runs i+1..3, giving the 6 pairs of C(4,2).
            MaxN = X_n - (n - Current_i)
            For i = X_i To MaxN
                DataIndex(Current_i) = i
                Call CloseFunCall(f, L, DataX, DataIndex, DataA, DataB, DataS, Index, m, n, Current_i + 1, i + 1, X_n, MaxError, MinR2, MN, SolveN, SolveNM, LL, B2)
                If Me.IsStop Then Exit For
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fits the selected terms so that their weighted sum approximates 1 on every row, records the
    ''' squared error, and adds the fit to the results when it is below MaxError.
    ''' </summary>
    Private Sub CloseFunCall2(ByRef f() As String, ByRef L() As Double, ByRef DataX(,) As Double, ByRef DataIndex() As Int32, ByRef DataA(,) As Double, ByRef DataB() As Double, ByRef DataS() As Double, ByRef Index() As Int32, ByRef m As Integer, ByRef n As Integer, ByRef MaxError As Double, ByRef MinR2 As Double, ByRef MN As Int32, ByRef SolveN As Int32, ByRef SolveNM As Int32, ByRef LL(,) As Double, ByRef B2() As Double)
        Dim X1 As Int32, Y1 As Int32
        Dim X As Int32, Y As Int32
        Dim Index_X As Int32, Index_Y As Int32
        Dim D1 As Double, D2 As Double
        Dim D3 As Double
        Dim C1 As String, C2 As String
        ' Builds the symmetric normal matrix, whose entries are the dot products of the selected
        ' term columns over rows 0..m.
        For X = 0 To n
            Index_X = DataIndex(X)
            For Y = X To n
                Index_Y = DataIndex(Y)
                D1 = 0
                For X1 = 0 To m
                    D1 += DataX(X1, Index_X) * DataX(X1, Index_Y)
                Next
                DataA(X, Y) = D1
                DataA(Y, X) = D1
                LL(X, Y) = D1
                LL(Y, X) = D1
            Next
            ' The right-hand side is the sum of each column, which is that column dotted with a
            ' vector of ones, because the target is 1 on every row.
            D1 = 0
            For X1 = 0 To m
                D1 += DataX(X1, Index_X)
            Next
            DataB(X) = D1
            ' A second copy (LL, B2) feeds the fallback Cholesky LDL solve if the first solver
            ' fails. When both fail, the combination is skipped.
            B2(X) = D1
        Next
        ' SolveN counts the systems built, and it persists across calls because it is passed
        ' ByRef.
        SolveN += 1
        Me.Label_N.Text = SolveN.ToString
        'y=ax 直接计算
        If ObjForm.Run_Function.MathSove_nlinFit(DataA, DataB, n, DataS, Index) = True Then
        ElseIf SolveCholeskyLDL(LL, B2, DataS, n) = True Then
        Else
            GoTo LL1
        End If

        ' Each residual is 1 − Σ a_k*term_k. D3 accumulates the sum of squared residuals, and L
        ' keeps the residual of each row.
        D2 = 0
        D3 = 0
        For X = 0 To m

            D1 = 1
            For Y = 0 To n
                D1 -= DataX(X, DataIndex(Y)) * DataS(Y)
            Next
            D2 += D1
            D3 += D1 * D1
            L(X) = D1
        Next
        Me.Label_Current_Error.Text = D3.ToString
        ' D2 is set to 0 before display, so both the R^2 label and the R^2 column show 0 in this
        ' mode.
        D2 = 0
        Me.Label_R2.Text = D2.ToString
        If D3 < MaxError Then

            CurrentN += 1
            Me.Label_PiPeiN.Text = CurrentN.ToString
            TObJLiseIndex += 1
            ' FsINfo grows by 200 entries whenever it is full.
            If FsINfo.Length = CurrentN Then ReDim Preserve FsINfo(FsINfo.Length + 200)
            FsINfo(CurrentN) = ""
            C1 = ""
            X1 = 1
            For X = 0 To n
                ' Coefficients that are exactly zero are left out, and the remaining ones are
                ' renumbered a1, a2, … in order.
                If DataS(X) <> 0 Then
                    C2 = "a" & X1.ToString
                    X1 += 1
                    FsINfo(CurrentN) &= C2 & " = " & DataS(X).ToString & vbCrLf
                    C1 &= C2 & "*" & f(DataIndex(X)) & " + "
                End If
            Next

            If C1 = "" Then
                C1 = "0 = 1"
            Else
                ' Drops the trailing "+ ". For example, "a1*x1 + a2*x2^2 + " becomes "a1*x1 +
                ' a2*x2^2 = 1".
                C1 = Mid(C1, 1, C1.Length - 2) & "= 1"
            End If

            ' The row ID is CurrentN+1, and the term-count column is taken from Label_Var, which
            ' holds the current combination size.
            TObjList(TObJLiseIndex) = New ListViewItem((CurrentN + 1).ToString)
            TObjList(TObJLiseIndex).SubItems.Add(Me.Label_Var.Text)
            TObjList(TObJLiseIndex).SubItems.Add(D3.ToString)
            TObjList(TObJLiseIndex).SubItems.Add(D2.ToString)
            TObjList(TObJLiseIndex).SubItems.Add(C1)
            ' When all 513 slots are filled, the buffer is added to the list and reset. New items
            ' then go into fresh ListViewItem objects in the same slots.
            If TObJLiseIndex >= 512 Then
                Application.DoEvents()
                Me.ListView_obj.Items.AddRange(TObjList)
                TObJLiseIndex = -1
            End If
            If D3 < MinError Then
                MinErrorIndex = CurrentN

                MinError = D3
                Me.Label_MinEror.Text = D3.ToString
                Call RedMin()

                Me.Label_BestR2.Text = D2.ToString
            End If
            ' Stops the search once the requested number of results has been accepted.
            If CurrentN = MN Then Me.IsStop = True
        End If

LL1:
        Application.DoEvents()
        ' Also stops once ShowNN reaches FunSum, two members kept outside this method.
        If Me.ShowNN >= FunSum Then IsStop = True
    End Sub

    ''' <summary>
    ''' Shortens a scientific-notation label to an 8-character mantissa plus the exponent. For
    ''' example, "1.23456789012E-05" becomes "1.234567E-05".
    ''' </summary>
    Private Sub RedMin()
        If Me.Label_MinEror.Text.IndexOf("E") <> -1 Then

            Dim ix As Int32 = Me.Label_MinEror.Text.IndexOf(".")
            Dim ii As Int32 = Me.Label_MinEror.Text.IndexOf("E")
            Dim Se As String = Mid(Me.Label_MinEror.Text, ii + 1, Me.Label_MinEror.Text.Length - ii)
            Dim Sk As String = Mid(Me.Label_MinEror.Text, 1, ii)
            If Sk.Length > 8 Then Sk = Mid(Sk, 1, 8)
            Me.Label_MinEror.Text = Sk & Se
        End If
    End Sub

    Private Sub ComboBox_FitType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_FitType.SelectedIndexChanged
        ' Modes 0 and 4 show the second tab page (Fun_2), adding it back if it was removed; all
        ' other modes remove it.
        If Me.ComboBox_FitType.SelectedIndex = 0 Or Me.ComboBox_FitType.SelectedIndex = 4 Then
            If Me.TabControl1.TabPages.Count = 1 Then Me.TabControl1.TabPages.Add(Me.Fun_2)
        Else
            If Me.TabControl1.TabPages.Count = 2 Then Me.TabControl1.TabPages.RemoveAt(1)
        End If
        Select Case Me.ComboBox_FitType.SelectedIndex
            Case 0
                Me.Label2.Text = "自变量x"
                Me.Label1.Text = "因变量y"
                Me.ComboBox_y.Visible = True
                Me.NumericUpDown_CloseN.Visible = False
                Me.ComboBox_R2.Enabled = True
            Case 1
                Me.Label2.Text = "自变量x"
                Me.Label1.Text = "因变量y"
                Me.ComboBox_y.Visible = True
                Me.NumericUpDown_CloseN.Visible = False
                Me.ComboBox_R2.Enabled = True
            Case 2
                Me.Label2.Text = "自变量"
                ' Mode 2 replaces the y selector with the maximum-degree control used by
                ' FitCloseCur.
                Me.Label1.Text = "最高次数"
                Me.ComboBox_y.Visible = False
                Me.NumericUpDown_CloseN.Visible = True
                Me.ComboBox_R2.Enabled = True
            Case 3
                Me.Label2.Text = "自变量x"
                Me.Label1.Text = "因变量y"
                Me.ComboBox_y.Visible = True
                Me.NumericUpDown_CloseN.Visible = False
                Me.ComboBox_R2.Enabled = True
            Case 4
                Me.Label2.Text = "自变量x"
                Me.Label1.Text = "因变量y"
                Me.ComboBox_y.Visible = True
                Me.NumericUpDown_CloseN.Visible = False
                ' Mode 4 disables the R^2 limit box.
                Me.ComboBox_R2.Enabled = False
        End Select


        '0.x  1.directNxm  2.close 3.close-x 4.big
    End Sub

End Class
