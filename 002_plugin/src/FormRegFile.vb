' Collects a list of files, runs a user-entered regular expression over them to list the matches
' or rewrite the files, and offers export, copy and open actions on both lists. ListView_File
' holds the files, with column 0 a 1-based index and column 2 the full path; each ListView_Reg row
' points back to its file by that index in its third column. Button_Apply_Click compiles the
' pattern into reg_, copies the replacement settings into fields and starts one worker thread. The
' worker reads those fields and ListView_File, reports through SetBar and AddRes, and ends with
' HideBar. vIsRun_ is the shared busy flag that blocks a second run and the context menu while a
' worker runs.
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class FormRegFile
    ''' <summary>
    ''' These four are read back after FormAddFile closes; that dialog is handed this form as its
    ''' obj, and selectOK is reset to False before each showing.
    ''' </summary>
    Public selectDir, selectType As String
    Public selectOK As Boolean
    Public selectSub As Boolean

    ''' <summary>
    ''' Set to True when Button_Apply_Click starts a worker, and back to False only in HideBar at
    ''' the worker's end, or when the pattern fails to compile.
    ''' </summary>
    Private vIsRun_ As Boolean = False

    ''' <summary>
    ''' The compiled pattern, shared by all four workers; repText_ and repTextFlag_ are read only by
    ''' ReplaceFun.
    ''' </summary>
    Private reg_ As Regex
    Private repText_ As String
    Private repTextFlag_ As Boolean


    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        ListView_File.Items.Clear()
    End Sub

    Private Sub 打开ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开ToolStripMenuItem.Click
        ' The menu shows Open only when exactly one file is selected, so SelectedItems(0) exists;
        ' a path that Process.Start cannot launch is passed to GotoFileAndSelectFile instead.
        Dim fileName = ListView_File.SelectedItems(0).SubItems(2).Text
        Try
            Process.Start(fileName)
        Catch ex As Exception
            GotoFileAndSelectFile(fileName)
        End Try

    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Workers enumerate ListView_File.Items, so the menu that edits that list is refused for
        ' the whole run.
        If vIsRun_ Then
            e.Cancel = True
            Return
        End If
        If ListView_File.Items.Count = 0 Or ListView_File.SelectedItems Is Nothing Then
            打开ToolStripMenuItem.Visible = False
        Else
            ' Open reads SelectedItems(0) alone, so it is offered only for a single selection.
            If ListView_File.SelectedItems.Count = 1 Then
                打开ToolStripMenuItem.Visible = True
            Else
                打开ToolStripMenuItem.Visible = False
            End If
        End If
        If ListView_File.SelectedItems Is Nothing Then
            移除ToolStripMenuItem.Visible = False
        Else
            移除ToolStripMenuItem.Visible = True
        End If

    End Sub

    Private Sub 移除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 移除ToolStripMenuItem.Click
        If Not ListView_File.SelectedItems Is Nothing AndAlso ListView_File.SelectedItems.Count <> 0 Then
            ' Removing files shifts positions, so column 0 is renumbered and the results are
            ' dropped, since their file indexes would no longer match.
            For Each i In ListView_File.SelectedItems
                Me.ListView_File.Items.Remove(i)
            Next
            ' Renumbering keeps column 0 equal to position + 1; with three files and the second
            ' removed, the old third becomes 2.
            For n = 0 To ListView_File.Items.Count - 1
                ListView_File.Items(n).Text = (n + 1).ToString()
            Next
            ListView_Reg.Items.Clear()
        End If
    End Sub

    Private Sub 添加ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 添加ToolStripMenuItem.Click
        Dim test = New OpenFileDialog()
        test.Multiselect = True
        ' Entries come in description|pattern pairs, with the catch-all *.* last.
        test.Filter = "*.h|*.h|*.c|*.c|*.m|*.m|*.cc|*.cc|*.py|*.py|*.vb|*.vb|*.js|*.js|*.json|*.json|*.cs|*.cs|*.txt|*.txt|*.cpp|*.cpp|*.hpp|*.hpp|*.xml|*.xml|*.kml|*.kml|*.csv|*.csv|*.java|*.java|*.html|*.html|*.*|*.*"
        If test.ShowDialog = DialogResult.OK Then
            Dim temp = New List(Of ListViewItem)
            ' Numbers continue from the current count: with 3 files listed and 2 picked, the new
            ' rows get 4 and 5.
            Dim num = ListView_File.Items.Count
            For Each i In test.FileNames
                Dim fileInfo = My.Computer.FileSystem.GetFileInfo(i)
                num += 1
                Dim fileLV = New ListViewItem(num.ToString())
                fileLV.SubItems.Add(fileInfo.Name)
                fileLV.SubItems.Add(i)
                temp.Add(fileLV)
            Next
            ListView_File.Items.AddRange(temp.ToArray)
        End If
    End Sub

    Private Sub Button_Apply_Click(sender As Object, e As EventArgs) Handles Button_Apply.Click
        ' No run without files, and never a second run while vIsRun_ is set.
        If ListView_File.Items.Count = 0 Or vIsRun_ Then Return
        vIsRun_ = True
        Dim regtext As String = RichTextBox_Reg.Text
        Try
            ' An invalid pattern throws here; the busy flag is cleared before returning so the
            ' next click can try again.
            reg_ = New Regex(regtext)
        Catch ex As Exception
            vIsRun_ = False
            MessageBox.Show("正则表达式出错:" + ex.Message)
            Return
        End Try
        ProgressBar_.Value = 0
        ' The maximum is the file count; each worker passes its processed-file count to SetBar.
        ProgressBar_.Maximum = ListView_File.Items.Count
        ProgressBar_.Visible = True
        ' The settings are copied before the thread starts, so the worker reads these fields
        ' rather than the controls.
        repTextFlag_ = RadioButton_Rep.Checked
        repText_ = RichTextBox_Rep.Text

        ' A pattern holding a real line feed or the two characters \n goes to whole-text mode,
        ' because line mode strips line breaks and such a pattern could never match there; for
        ' example a\nb runs on whole text, and a.b runs per line.
        If regtext.IndexOf(vbLf) <> -1 Or regtext.IndexOf("\n") <> -1 Then
            '全文本
            If TabControl_Main.SelectedTab Is TabPage_Find Then
                ' Only find mode clears earlier results; replace mode leaves ListView_Reg as it
                ' is.
                ListView_Reg.Items.Clear()
                Dim th = New Thread(AddressOf FindByAllTxt)
                th.Start()
            Else
                Dim th = New Thread(AddressOf ReplaceByAllTxt)
                th.Start()
            End If
        Else
            '逐行
            If TabControl_Main.SelectedTab Is TabPage_Find Then
                ListView_Reg.Items.Clear()
                Dim th = New Thread(AddressOf FindByLine)
                th.Start()
            Else
                Dim th = New Thread(AddressOf ReplaceByLine)
                th.Start()
            End If
        End If

    End Sub

    Private Sub SetBar(v As Integer)
        Dim setV = Sub(n As Integer)
                       ProgressBar_.Value = n
                   End Sub
        ' Invoke runs the lambda on the UI thread and waits for it, so the worker blocks until the
        ' bar is updated.
        Me.Invoke(setV, v)
    End Sub

    Private Sub AddRes(ByRef data As List(Of ListViewItem))
        Dim setV = Sub(d As List(Of ListViewItem))
                       ListView_Reg.Items.AddRange(d.ToArray)
                   End Sub
        ' Invoke is synchronous and ToArray copies the list on the UI thread, which is why callers
        ' may clear the list as soon as this returns.
        Me.Invoke(setV, data)
    End Sub

    Private Sub HideBar()
        Dim hidebar = Sub(n As Boolean)
                          ProgressBar_.Hide()
                      End Sub
        Me.Invoke(hidebar, True)
        ' The flag is cleared after the bar is hidden, on the worker thread, and it is the last
        ' step of every worker.
        vIsRun_ = False
    End Sub

    Private Sub FindByAllTxt()
        '全文本匹配
        Dim cut = 0
        Dim tempSave = New List(Of ListViewItem)

        Dim num = 0
        For Each i As ListViewItem In ListView_File.Items
            Dim cont As String = ""
            Try
                ' A file that cannot be read is skipped, and cut is not advanced for it.
                cont = My.Computer.FileSystem.ReadAllText(i.SubItems(2).Text, System.Text.Encoding.Default)
            Catch ex As Exception
                Continue For
            End Try
            ' Each row holds a running number shared across all files, the matched text, and the
            ' file's column 0 index, which the result handlers later map back to a file.
            For Each j As Match In reg_.Matches(cont)
                num += 1
                Dim temp = New ListViewItem(num.ToString())
                temp.SubItems.Add(j.Value)
                temp.SubItems.Add(i.SubItems(0).Text)
                tempSave.Add(temp)
            Next
            cut += 1

            SetBar(cut)
            ' Results are sent to the UI once per file and the buffer is reused for the next file.
            If tempSave.Count <> 0 Then
                AddRes(tempSave)
                tempSave.Clear()
            End If
        Next
        HideBar()
    End Sub

    Private Sub ReplaceByAllTxt()
        '全文本替换
        Dim cut = 0
        For Each i As ListViewItem In ListView_File.Items
            Try
                Dim cont As String
                Dim enc As System.Text.Encoding
                Dim head(2) As Byte
                ' The first three bytes are read straight from the base stream before the reader
                ' buffers anything, and the position is reset so the reader still starts at byte
                ' 0; after ReadToEnd, CurrentEncoding reflects any byte-order mark the reader
                ' found.
                Using sr = New StreamReader(i.SubItems(2).Text, System.Text.Encoding.Default)
                    sr.BaseStream.Read(head, 0, 3)
                    sr.BaseStream.Position = 0
                    cont = sr.ReadToEnd()
                    enc = sr.CurrentEncoding
                End Using
                ' UTF-8 is written back with a byte-order mark only where the file had one.
                If TypeOf enc Is System.Text.UTF8Encoding AndAlso Not head.SequenceEqual(enc.GetPreamble()) Then enc = New System.Text.UTF8Encoding(False)

                ' Because a MatchEvaluator is given, $ substitutions are not expanded; the
                ' replacement is ReplaceFun's text as is.
                cont = reg_.Replace(cont, AddressOf ReplaceFun)

                ' With append False the file is overwritten in place; any exception in the Try
                ' skips the file without advancing cut.
                My.Computer.FileSystem.WriteAllText(i.SubItems(2).Text, cont, False, enc)
            Catch ex As Exception
                Continue For
            End Try
            cut += 1
            SetBar(cut)
        Next
        HideBar()
    End Sub

    Private Sub FindByLine()
        '按行匹配
        Dim cut = 0
        Dim tempSave = New List(Of ListViewItem)

        Dim num = 0
        For Each i As ListViewItem In ListView_File.Items
            Dim fs As FileStream
            Try
                ' ReadWrite sharing lets files that another program holds open for writing still
                ' be read.
                fs = New FileStream(i.SubItems(2).Text, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Catch ex As Exception
                Continue For
            End Try
            Dim sr = New StreamReader(fs, System.Text.Encoding.Default)
            While sr.EndOfStream = False
                Dim tpStr = sr.ReadLine()
                ' Each line comes without its line break, so matches never span lines.
                For Each j As Match In reg_.Matches(tpStr)
                    num += 1
                    Dim temp = New ListViewItem(num.ToString())
                    temp.SubItems.Add(j.Value)
                    temp.SubItems.Add(i.SubItems(0).Text)
                    tempSave.Add(temp)
                Next
            End While
            sr.Close()
            fs.Close()
            cut += 1

            SetBar(cut)
            If tempSave.Count <> 0 Then
                AddRes(tempSave)
                tempSave.Clear()
            End If
        Next
        HideBar()
    End Sub

    Private Sub ReplaceByLine()
        '按行替换
        Dim cut = 0
        Dim fileOld, fileTemp As FileStream
        ' GetTempFileName creates one empty file that is reused for every input: each result is
        ' written there, then moved over the original.
        Dim tempFileName = My.Computer.FileSystem.GetTempFileName()
        For Each i As ListViewItem In ListView_File.Items
            Try
                fileOld = New FileStream(i.SubItems(2).Text, FileMode.Open)
            Catch ex As Exception
                Continue For
            End Try
            ' FileMode.Create recreates the temp file after the previous MoveFile took it away.
            fileTemp = New FileStream(tempFileName, FileMode.Create)
            Dim head(2) As Byte
            fileOld.Read(head, 0, 3)
            fileOld.Position = 0
            Dim sr = New StreamReader(fileOld, System.Text.Encoding.Default)
            ' Peek makes the reader fill its buffer and detect any byte-order mark, so
            ' CurrentEncoding is settled before the writer is built with it.
            sr.Peek()
            Dim enc = sr.CurrentEncoding
            ' UTF-8 is written back with a byte-order mark only where the file had one.
            If TypeOf enc Is System.Text.UTF8Encoding AndAlso Not head.SequenceEqual(enc.GetPreamble()) Then enc = New System.Text.UTF8Encoding(False)
            Dim sw = New StreamWriter(fileTemp, enc)
            While sr.EndOfStream = False
                ' WriteLine ends every line, the last included, with the writer's newline,
                ' whatever breaks the file had.
                sw.WriteLine(reg_.Replace(sr.ReadLine(), AddressOf ReplaceFun))
            End While

            sr.Close()
            fileOld.Close()
            ' Closing the writer flushes it, so the temp file is complete before it replaces the
            ' original.
            sw.Close()
            fileTemp.Close()

            My.Computer.FileSystem.DeleteFile(i.SubItems(2).Text)
            ' The original is deleted first, then the temp file is moved onto its path.
            My.Computer.FileSystem.MoveFile(tempFileName, i.SubItems(2).Text)
            cut += 1
            SetBar(cut)
        Next
        ' Removes the temp file if no move consumed it, for instance when every file failed to
        ' open.
        If My.Computer.FileSystem.FileExists(tempFileName) Then My.Computer.FileSystem.DeleteFile(tempFileName)
        HideBar()
    End Sub

    ''' <summary>
    ''' With RadioButton_Rep checked, the replacement text is used literally; otherwise each #s in
    ''' it becomes the matched text, so [#s] with a match of abc gives [abc].
    ''' </summary>
    Private Function ReplaceFun(tmp As Match) As String
        If repTextFlag_ Then
            Return repText_
        End If
        Return repText_.Replace("#s", tmp.Value)
    End Function

    Private Sub FormRegFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = FormNumber.Icon
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click

        If ListView_Reg.Items.Count <> 0 AndAlso ListView_Reg.SelectedItems.Count <> 0 Then
            ' The result's third column holds the file's 1-based index; "3" maps to Items(2), and
            ' the count check guards indexes left stale by clearing the file list.
            Dim num = CInt(ListView_Reg.SelectedItems(0).SubItems(2).Text) - 1
            If ListView_File.Items.Count > num Then
                Dim fileName = ListView_File.Items(num).SubItems(2).Text
                Try
                    Process.Start(fileName)
                Catch ex As Exception
                    GotoFileAndSelectFile(fileName)
                End Try

            End If
        End If
    End Sub

    Private Sub 打开目录ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开目录ToolStripMenuItem.Click

        If ListView_Reg.Items.Count <> 0 AndAlso ListView_Reg.SelectedItems.Count <> 0 Then
            ' Same index mapping as the open-file handler above, passing the path to
            ' GotoFileAndSelectFile.
            Dim num = CInt(ListView_Reg.SelectedItems(0).SubItems(2).Text) - 1
            If ListView_File.Items.Count > num Then
                Dim fileName = ListView_File.Items(num).SubItems(2).Text
                GotoFileAndSelectFile(fileName)
            End If
        End If
    End Sub

    Private Sub 打开目录ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 打开目录ToolStripMenuItem1.Click
        ' Only the first selected file is used when several are selected.
        If ListView_File.SelectedItems.Count <> 0 Then
            Dim fileName = ListView_File.SelectedItems(0).SubItems(2).Text
            GotoFileAndSelectFile(fileName)
        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Dim formAdd = New FormAddFile()
        Me.selectOK = False
        formAdd.obj = Me
        formAdd.ShowDialog()
        If Me.selectOK Then
            ' The dialog's result is checked only for an empty directory string.
            If Me.selectDir = "" Then
                MessageBox.Show("选择目录不存在")
                Return
            End If
            ' The extension is the text after the first dot, lowercased: for *.CPP the dot is at
            ' index 1, so Mid starts at 3 and takes 5 - 1 - 1 = 3 characters, giving CPP and then
            ' .cpp; *.* yields * and is turned into "" meaning every file.
            Dim index = Me.selectType.IndexOf(".")
            Dim filetp = ""
            If index <> -1 Then
                filetp = Mid(Me.selectType, index + 2, Me.selectType.Length - index - 1)
            End If
            If filetp = "*" Then
                filetp = ""
            Else
                filetp = "." + filetp.ToLower
            End If
            ' New rows are numbered after the rows already listed.
            Dim num = ListView_File.Items.Count + 1
            Dim temp = New List(Of ListViewItem)
            FindFile(temp, Me.selectDir, filetp, num, Me.selectSub)
            If temp.Count <> 0 Then
                ListView_File.Items.AddRange(temp.ToArray)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Adds matching files of dir to obj, numbering from n, and returns the next unused number; the
    ''' recursion passes that value on, so numbering runs on unbroken through subdirectories.
    ''' </summary>
    Private Function FindFile(ByRef obj As List(Of ListViewItem), dir As String, tp As String, n As Integer, isSub As Boolean) As Integer

        For Each i In My.Computer.FileSystem.GetFiles(dir)
            Dim j1 = My.Computer.FileSystem.GetFileInfo(i)
            ' An empty tp accepts every file; otherwise the lowercased extension, dot included,
            ' must equal tp.
            If tp = "" OrElse j1.Extension.ToLower = tp Then
                Dim fi = New ListViewItem(n.ToString)
                fi.SubItems.Add(j1.Name)
                fi.SubItems.Add(j1.FullName)
                obj.Add(fi)
                n += 1
            End If

        Next
        If isSub = True Then
            For Each j In My.Computer.FileSystem.GetDirectories(dir)
                n = FindFile(obj, j, tp, n, isSub)
            Next
        End If

        Return n
    End Function

    Private Sub ListView_Reg_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_Reg.SelectedIndexChanged
        ' Selecting one result selects and scrolls to its file, clearing any other file selection
        ' first.
        If ListView_Reg.Items.Count <> 0 AndAlso ListView_Reg.SelectedItems.Count = 1 Then
            Dim tempListview = ListView_Reg.SelectedItems(0)
            Dim num = CInt(tempListview.SubItems(2).Text) - 1
            If num < ListView_File.Items.Count Then
                If ListView_Reg.SelectedItems.Count <> 0 Then
                    For Each i As ListViewItem In ListView_File.SelectedItems
                        i.Selected = False
                    Next
                End If
                ListView_File.Items(num).Selected = True
                ListView_File.Items(num).EnsureVisible()
                ' Focus and the result's selection are put back on ListView_Reg after the file
                ' list was changed.
                ListView_Reg.Focus()
                tempListview.Selected = True
            End If
        End If
    End Sub

    Private Sub 保存结果ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存结果ToolStripMenuItem.Click
        If ListView_Reg.Items.Count = 0 Then

            MessageBox.Show("没有任何结果需要保存", "出错")
            Return
        End If
        Dim fileDia = New SaveFileDialog()
        fileDia.Filter = "*.txt|*.txt"
        fileDia.Title = "保存文件"
        fileDia.FileName = GetTimeString()
        If fileDia.ShowDialog() = DialogResult.OK Then
            Dim fileOut = New FileStream(fileDia.FileName, FileMode.Create)
            Dim fw = New StreamWriter(fileOut)
            Dim num = 0
            For Each i As ListViewItem In ListView_Reg.Items
                ' One line is written per result, holding only the matched text from column 1.
                fw.WriteLine(i.SubItems(1).Text)
                num += 1
                ' The writer is flushed once, when the 256th line is written; Close flushes the
                ' rest.
                If num = 256 Then fw.Flush()
            Next
            fw.Close()
            fileOut.Close()
            MessageBox.Show("保存完毕", "成功")
        End If
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        If ListView_Reg.SelectedItems.Count = 1 Then
            Dim txt = ListView_Reg.SelectedItems(0).SubItems(1).Text
            ' The clipboard is cleared before the matched text is set, and the text is also shown
            ' in a message box.
            Clipboard.Clear()
            Clipboard.SetText(txt)
            MessageBox.Show(txt, "内容")
        End If
    End Sub

    Private Sub 保存路径ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存路径ToolStripMenuItem.Click
        If ListView_File.Items.Count = 0 Then

            MessageBox.Show("没有任何路径需要保存", "出错")
            Return
        End If
        Dim fileDia = New SaveFileDialog()
        fileDia.Filter = "*.txt|*.txt"
        fileDia.FileName = GetTimeString()
        If fileDia.ShowDialog() = DialogResult.OK Then
            Dim fileOut = New FileStream(fileDia.FileName, FileMode.Create)
            Dim fw = New StreamWriter(fileOut)
            Dim num = 0
            For Each i As ListViewItem In ListView_File.Items
                ' One full path is written per line, in list order.
                fw.WriteLine(i.SubItems(2).Text)
                num += 1
                If num = 256 Then fw.Flush()
            Next
            fw.Close()
            fileOut.Close()
            MessageBox.Show("保存完毕", "成功")
        End If
    End Sub

    Private Sub 复制到目录ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制到目录ToolStripMenuItem.Click
        If ListView_File.Items.Count = 0 Then

            MessageBox.Show("没有任何路径需要复制", "出错")
            Return
        End If
        Dim fileDia = New FolderBrowserDialog()

        If fileDia.ShowDialog() = DialogResult.OK Then

            ' A name clash is resolved by prefixing a counter: with a.txt and 0_a.txt already in
            ' the target, the copy becomes 1_a.txt.
            Dim pre = fileDia.SelectedPath + "\"
            For Each i As ListViewItem In ListView_File.Items
                Dim tempf = i.SubItems(2).Text
                Dim fileName = My.Computer.FileSystem.GetFileInfo(tempf).Name
                Dim nowname = pre + fileName
                Dim num = 0
                While My.Computer.FileSystem.FileExists(nowname)
                    nowname = pre + num.ToString() + "_" + fileName
                    num += 1
                End While
                My.Computer.FileSystem.CopyFile(tempf, nowname)
            Next

            MessageBox.Show("复制完毕", "完毕")
        End If
    End Sub

    Private Sub ListView_File_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles ListView_File.DrawItem
        ' Selected rows are painted white on dark red, and the sub-item handler below does the
        ' same, so the whole row matches; other rows use the default drawing.
        If e.Item.Selected Then
            e.Graphics.FillRectangle(Brushes.DarkRed, e.Bounds)
            e.Graphics.DrawString(e.Item.Text, e.Item.Font, Brushes.White, e.Bounds)
        Else
            e.DrawBackground()
            e.DrawText()
        End If
    End Sub

    Private Sub ListView_File_DrawSubItem(sender As Object, e As DrawListViewSubItemEventArgs) Handles ListView_File.DrawSubItem
        If e.Item.Selected Then
            e.Graphics.FillRectangle(Brushes.DarkRed, e.Bounds)
            e.Graphics.DrawString(e.SubItem.Text, e.Item.Font, Brushes.White, e.Bounds)
        Else
            e.DrawBackground()
            e.DrawText()
        End If
    End Sub
End Class
