' A regex workbench form that lists, replaces or joins the matches of the pattern in
' RichTextBox_Reg against the text in RichTextBox_Text, or cuts that text to a range of characters
' or lines. Button_Apply_Click picks the operation from the selected tab and writes the result
' back into the same text box, so operations chain on each other's output. OpenFile, the save
' handler and FileEncoding share state: the encoding found when a file is read is reused when
' writing. The two "save as variable" menus hand the text to objMain, which must be assigned
' before those menus are used.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Public Class Form_Reg
    Public objMain As FormNumber
    ''' <summary>
    ''' Replacement template copied from RichTextBox_Rep just before each Replace call, and read by
    ''' Reg_rep1 and Reg_rep2.
    ''' </summary>
    Private rep As String
    ''' <summary>
    ''' On .NET Framework, Encoding.Default is the system ANSI code page. It stays in use for saving
    ''' until a file is opened.
    ''' </summary>
    Private FileEncoding As Encoding = Encoding.Default
    ''' <summary>
    ''' Path of the last file opened or dropped; it stays empty until then, and the save dialog uses
    ''' it to pick its folder, name and filter.
    ''' </summary>
    Private vSrcFile_ As String = ""
    ''' <summary>
    ''' Cuts RichTextBox_Text down to a 1-based inclusive range, by characters or by lines; the two
    ''' spinner values may be entered in either order.
    ''' </summary>
    Private Sub SelectString()
        Dim f As Integer
        Dim t As Integer
        If NumericUpDown_From.Value <= NumericUpDown_To.Value Then
            f = CType(NumericUpDown_From.Value, Integer)
            t = CType(NumericUpDown_To.Value, Integer)
        Else
            f = CType(NumericUpDown_To.Value, Integer)
            t = CType(NumericUpDown_From.Value, Integer)
        End If

        Dim src As String
        Dim c As Integer
        ' Character mode, for example: text "abcdef" with From=2 and To=4 gives c=4, t=2, then
        ' t=3, so Mid returns "bcd"; with To=10, t is clamped from 8 to 4 and then becomes 5,
        ' giving "bcdef".
        If RadioButton_ByIndex.Checked Then
            src = RichTextBox_Text.Text
            If f < 1 Then f = 1
            If t < f Then t = f
            ' A start past the end of the text leaves an empty box.
            If src.Length < f Then
                RichTextBox_Text.Clear()
                Exit Sub
            End If
            c = src.Length - f
            t = t - f
            If c < t Then
                t = c
            End If
            t = t + 1
            RichTextBox_Text.Text = Mid(src, f, t)
            Exit Sub
        End If
        ' Line mode: lines "a","b","c" with From=2 and To=5 clamp t to 3, convert both to 0-based
        ' (f=1, t=2), and give "b" CRLF "c".
        Dim ls() As String = RichTextBox_Text.Lines
        If f < 1 Then f = 1
        If f > ls.Length Then
            RichTextBox_Text.Clear()
            Exit Sub
        End If
        c = ls.Length
        ' An end past the last line is clamped; if t ends up below f, the loop does not run and
        ' only line f is kept.
        If c < t Then t = c
        t = t - 1
        f = f - 1
        Dim b As New StringBuilder
        b.Clear()
        b.Append(ls(f))
        For c = f + 1 To t
            b.Append(vbCrLf & ls(c))
        Next
        RichTextBox_Text.Text = b.ToString
    End Sub
    ''' <summary>
    ''' Tab 3 runs the range cut and needs no pattern; every other tab first compiles the pattern.
    ''' </summary>
    Private Sub Button_Apply_Click(sender As Object, e As EventArgs) Handles Button_Apply.Click
        If TabControl_Main.SelectedIndex = 3 Then
            SelectString()
            Exit Sub
        End If
        '表达式检测
        Dim r As Regex
        Dim m As System.Text.RegularExpressions.Match
        Dim mc As System.Text.RegularExpressions.MatchCollection
        Dim k(0) As ListViewItem
        Dim vt As String
        Dim t, i As Integer
        Try
            ' An invalid pattern throws here and is reported, so no tab's operation runs on it.
            r = New Regex(RichTextBox_Reg.Text)
        Catch ex As Exception
            MessageBox.Show("正则表达式有误:" + ex.Message)
            Exit Sub
        End Try
        ' Tab 0 lists each match as a row with three columns: a 1-based number, the matched text
        ' and its character index. ListView_Reg_SelectedIndexChanged reads columns 1 and 2 by
        ' position, so their order must stay as is.
        If TabControl_Main.SelectedIndex = 0 Then
            ListView_Reg.Items.Clear()
            mc = r.Matches(RichTextBox_Text.Text)
            If mc.Count Then
                ReDim k(mc.Count - 1)
                i = 0
                For Each m In mc
                    k(i) = New ListViewItem((i + 1).ToString)
                    k(i).SubItems.Add(m.Value)
                    k(i).SubItems.Add(m.Index)
                    i = i + 1
                Next
                ListView_Reg.Items.AddRange(k)
                Exit Sub
            End If
        ElseIf TabControl_Main.SelectedIndex = 1 Then
            vt = RichTextBox_Text.Text
            rep = RichTextBox_Rep.Text
            ' A MatchEvaluator's return value is inserted literally, so "$1"-style group
            ' references in the template are not expanded in either mode.
            If RadioButton_Rep.Checked Then
                vt = r.Replace(vt, AddressOf Reg_rep1)
            Else
                vt = r.Replace(vt, AddressOf Reg_rep2)
            End If
            RichTextBox_Text.Text = vt
            Exit Sub
        Else
            ' Any tab other than 0, 1 and 3 joins all matches with the separator from
            ' RichTextBox_inter. For example, matches "1","2","3" with separator "," give "1,2,3".
            vt = RichTextBox_inter.Text
            Dim src As String = RichTextBox_Text.Text
            mc = r.Matches(src)
            src = ""
            ' The box is cleared before the match count is checked, so no matches leaves it empty.
            RichTextBox_Text.Clear()
            If mc.Count = 0 Then Exit Sub
            src = mc(0).Value
            t = 0
            For i = 1 To mc.Count - 1
                src = src + vt + mc(i).Value
                If t > 128 Then
                    t = 0
                    RichTextBox_Text.AppendText(src)
                    src = ""
                End If
            Next
            RichTextBox_Text.AppendText(src)
        End If
    End Sub
    ''' <summary>
    ''' 返回找到表达式的值
    ''' </summary>
    Private Function Reg_rep1(ByVal t As Match) As String
        ' Every match is replaced by the same fixed template.
        Return rep
    End Function
    ''' <summary>
    ''' 返回找到表达式的值，配合#s识别
    ''' </summary>
    Private Function Reg_rep2(ByVal t As Match) As String
        ' Each "#s" in the template becomes the matched text, e.g. template "[#s]" on match "ab"
        ' gives "[ab]".
        Return rep.Replace("#s", t.Value)
    End Function
    ''' <summary>
    ''' 窗体加载,同步主窗体置顶状态
    ''' </summary>
    Private Sub Form_Reg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reads TopMost from FormNumber at load time only, so later changes there are not
        ' followed.
        Me.TopMost = FormNumber.TopMost
    End Sub
    Private Sub ListView_Reg_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_Reg.SelectedIndexChanged
        ' Only a single selected row is highlighted; none or several selected rows are ignored.
        If ListView_Reg.SelectedItems.Count <> 1 Then
            Exit Sub
        End If
        ' The index and the length come from the columns filled in Button_Apply_Click, so the
        ' highlighted span is exactly the match.
        Dim t As Integer = CType(ListView_Reg.SelectedItems(0).SubItems(2).Text, Integer)
        Dim l As Integer = ListView_Reg.SelectedItems(0).SubItems(1).Text.Length
        RichTextBox_Text.SelectionStart = t
        RichTextBox_Text.SelectionLength = l
        ' The text box gets focus so it scrolls to and shows the selection; DoEvents and the short
        ' sleep let that paint before focus goes back to the list.
        RichTextBox_Text.Focus()
        Application.DoEvents()
        Thread.Sleep(128)
        ListView_Reg.Focus()
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
        RichTextBox_Text.Copy()
    End Sub
    Private Sub 粘贴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem.Click
        RichTextBox_Text.Paste()
    End Sub
    Private Sub 全选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem.Click
        RichTextBox_Text.SelectAll()
    End Sub
    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        RichTextBox_Text.Clear()
    End Sub
    Private Sub 打开ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开ToolStripMenuItem.Click
        Dim f As New OpenFileDialog
        f.Filter = "*.txt|*.txt|*.*|*.*"
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            OpenFile(f.FileName)
        End If
    End Sub
    Private Sub OpenFile(ByRef f As String)
        ' Recorded before reading, so the path is kept even if the read below throws.
        vSrcFile_ = f
        ' Files over 3 MiB (3,145,728 bytes) are read line by line into the box, with the editing
        ' controls disabled while it loads.
        If My.Computer.FileSystem.GetFileInfo(f).Length > 3 * 1024 * 1024 Then
            RichTextBox_Text.Enabled = False
            Button_Apply.Enabled = False
            RichTextBox_Reg.Enabled = False
            RichTextBox_Text.Clear()
            ' True makes the reader detect the encoding from a byte order mark; CurrentEncoding is
            ' only reliable after reading has started, hence it is read after the loop.
            Dim sr As StreamReader = New StreamReader(f, True)
            Dim cot As New StringBuilder
            Dim t As Integer = 0
            Try
                cot.AppendLine(sr.ReadLine())
                Do Until (sr.EndOfStream)
                    Application.DoEvents()
                    t = t + 1
                    ' Text is flushed into the box every 512 lines, and DoEvents keeps the window
                    ' responsive between lines.
                    If t >= 512 Then
                        t = 0
                        RichTextBox_Text.AppendText(cot.ToString)
                        cot.Clear()
                    End If
                    '读取下一行数据
                    cot.AppendLine(sr.ReadLine())
                Loop
                FileEncoding = sr.CurrentEncoding
            Finally
                sr.Close()
            End Try
            RichTextBox_Text.AppendText(cot.ToString)
            RichTextBox_Text.Enabled = True
            Button_Apply.Enabled = True
            RichTextBox_Reg.Enabled = True
        Else
            ' Smaller files are read in one call with the encoding returned by
            ' Run_Function.GetFileEncoding; that same encoding is then used for saving.
            FileEncoding = FormNumber.Run_Function.GetFileEncoding(f)
            RichTextBox_Text.Text = My.Computer.FileSystem.ReadAllText(f, FileEncoding)
        End If
    End Sub
    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click
        Dim f As New SaveFileDialog
        ' With a known source file, the dialog starts in its folder with its name, and the filter
        ' uses its extension, e.g. "a.log" gives "*.log|*.log|*.*|*.*".
        If vSrcFile_.Length > 1 Then '存在原文件
            Dim s As String = My.Computer.FileSystem.GetFileInfo(vSrcFile_).Extension
            f.InitialDirectory = My.Computer.FileSystem.GetFileInfo(vSrcFile_).DirectoryName
            f.FileName = My.Computer.FileSystem.GetFileInfo(vSrcFile_).Name
            If s <> "" Then
                s = "*" & s
                f.Filter = s & "|" & s & "|*.*|*.*"
            Else
                f.Filter = "*.*|*.*"
            End If
        Else
            f.Filter = "*.txt|*.txt"
            f.FileName = GetTimeString()
        End If

        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' False overwrites any existing file instead of appending, and the text is written in
            ' the encoding of the last opened file.
            My.Computer.FileSystem.WriteAllText(f.FileName, RichTextBox_Text.Text, False, FileEncoding)
        End If
    End Sub
    Private Sub 复制ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem1.Click
        RichTextBox_Reg.Copy()
    End Sub
    Private Sub 粘贴ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem1.Click
        RichTextBox_Reg.Paste()
    End Sub
    Private Sub 剪切ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem.Click
        RichTextBox_Reg.Cut()
    End Sub
    Private Sub 全选ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem1.Click
        RichTextBox_Reg.SelectAll()
    End Sub
    Private Sub 清空ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem1.Click
        RichTextBox_Reg.Clear()
    End Sub
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        RichTextBox_Text.Cut()
    End Sub
    Private Sub Form_Reg_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub Form_Reg_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Only the first of several dropped files is opened.
            Dim s As String = e.Data.GetData(DataFormats.FileDrop, False)(0)
            OpenFile(s)
        End If
    End Sub
    Private Sub 自动换行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 自动换行ToolStripMenuItem.Click
        RichTextBox_Text.WordWrap = Not RichTextBox_Text.WordWrap
    End Sub
    Private Sub ContextMenuStrip3_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip3.Opening
        ' Stops the list's context menu from opening when no row is selected.
        If ListView_Reg.SelectedItems.Count = 0 Then e.Cancel = True
    End Sub
    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        If ListView_Reg.SelectedItems.Count = 0 Then
            MessageBox.Show("没有选择复制数据")
            Exit Sub
        End If
        Dim x As String
        Dim i As ListViewItem
        Dim sb As New StringBuilder
        sb.Clear()
        ' Copies only the matched-text column, one value per line, each followed by CRLF.
        For Each i In ListView_Reg.SelectedItems
            sb.Append(i.SubItems(1).Text & vbCrLf)
        Next
        x = sb.ToString
        Clipboard.Clear()
        Clipboard.SetText(x)
        MessageBox.Show(x, "复制")
    End Sub

    Private Sub RadioButton_ByLineN_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_ByLineN.CheckedChanged
        ' Line mode allows 0 and character mode allows -1 as the lowest value; SelectString raises
        ' either one to 1.
        If RadioButton_ByLineN.Checked Then
            '按行号
            NumericUpDown_From.Minimum = 0
            NumericUpDown_To.Minimum = 0
        Else
            '按索引
            NumericUpDown_From.Minimum = -1
            NumericUpDown_To.Minimum = -1
        End If
    End Sub

    Private Sub 另存为变量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 另存为变量ToolStripMenuItem.Click
        Dim FunName As String = InputBoxStr("输入变量名称", "另存为矩阵变量", "f", Font)
        '判断可用性
        If objMain.NameIsApply(FunName) = True Then
            Dim Cot As String = ""
            ' With no selection, the whole text is used.
            If RichTextBox_Text.SelectionLength = 0 Then
                Cot = RichTextBox_Text.Text
            Else
                Cot = RichTextBox_Text.SelectedText
            End If
            ' SymToMatrix_ returns -1 when the text cannot be turned into a matrix; otherwise the
            ' result is an index into FormNumber.Math1 that is used for the display call.
            Dim k As Integer = FormNumber.SymToMatrix_(Cot, FunName)
            If k = -1 Then
                MessageBox.Show("数据有误")
                Exit Sub
            End If
            FormNumber.显示矩阵(FormNumber.Math1(k).K1, FormNumber.Math1(k).m, k)
            objMain.RichTextBox_math1.AppendText(vbCrLf)
            ' Puts the caret after the appended line break in the main output box.
            objMain.RichTextBox_math1.SelectionStart = objMain.RichTextBox_math1.TextLength
        End If
    End Sub

    Private Sub 另存为符号变量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 另存为符号变量ToolStripMenuItem.Click
        Dim FunName As String = InputBoxStr("输入变量名称", "另存为符号变量", "f", Font)
        '判断可用性
        If objMain.NameIsApply(FunName) = True Then
            Dim Cot As String = ""
            If RichTextBox_Text.SelectionLength = 0 Then
                Cot = RichTextBox_Text.Text
            Else
                Cot = RichTextBox_Text.SelectedText
            End If
            ' The text is added as an entry in ArryValue of the symbol that SymIndex returns for
            ' the name.
            Dim k As Integer = objMain.SymIndex(FunName)
            objMain.SymValue_(k).ArryValue.Add(Cot)
            Dim vt As Boolean = objMain.IsDispConstant
            ' IsDispConstant is set to True only for this DispSyms call, then restored, so
            ' objMain's own setting is unchanged.
            objMain.IsDispConstant = True
            objMain.DispSyms(k)
            objMain.IsDispConstant = vt
            objMain.RichTextBox_math1.AppendText(vbCrLf)
            objMain.RichTextBox_math1.SelectionStart = objMain.RichTextBox_math1.TextLength
        End If
    End Sub
    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        RunFunction(1)
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        RunFunction(2)
    End Sub

    ''' <summary>
    ''' tp 1 upper-cases and tp 2 lower-cases; any other value changes nothing.
    ''' </summary>
    Private Sub RunFunction(ByVal tp As Byte)
        Dim Index As Integer
        ' Assigning Text resets the caret, so its position is saved here and restored after the
        ' change.
        If RichTextBox_Text.SelectionLength = 0 Then
            '检测是否选择文字
            Index = RichTextBox_Text.SelectionStart
            Select Case tp
                Case 1
                    RichTextBox_Text.Text = RichTextBox_Text.Text.ToUpper
                Case 2
                    RichTextBox_Text.Text = RichTextBox_Text.Text.ToLower
            End Select
            RichTextBox_Text.SelectionStart = Index
        Else
            Select Case tp
                Case 1
                    ' Assigning SelectedText replaces only the selection and leaves the rest of
                    ' the text unchanged.
                    RichTextBox_Text.SelectedText = RichTextBox_Text.SelectedText.ToUpper
                Case 2
                    RichTextBox_Text.SelectedText = RichTextBox_Text.SelectedText.ToLower
            End Select
        End If
    End Sub
    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        Dim sl As New List(Of String)
        For Each s As String In RichTextBox_Text.Lines
            ' Lines that are empty or only spaces are dropped; lines with tabs or other whitespace
            ' are kept.
            If s.Replace(" ", "") <> "" Then sl.Add(s)
        Next
        ' Ascending order using culture-aware String.CompareTo. Every line, including the last, is
        ' written back with a trailing CRLF, so "b", "", "a" becomes "a", "b".
        sl.Sort(Function(x As String, y As String) x.CompareTo(y))
        RichTextBox_Text.Clear()
        For Each s As String In sl
            RichTextBox_Text.AppendText(s & vbCrLf)
        Next
    End Sub

    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        Dim sl As New List(Of String)
        For Each s As String In RichTextBox_Text.Lines
            If s.Replace(" ", "") <> "" Then sl.Add(s)
        Next
        ' The compare arguments are swapped to give descending order; the empty-line filtering and
        ' output are the same as the ascending sort.
        sl.Sort(Function(x As String, y As String) y.CompareTo(x))
        RichTextBox_Text.Clear()
        For Each s As String In sl
            RichTextBox_Text.AppendText(s & vbCrLf)
        Next

    End Sub
End Class
