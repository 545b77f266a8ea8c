' Extends the form with script commands that do several jobs: regular-expression searches over
' text, files or folder trees; export of matrices, symbol lists and complex values to Excel or
' CSV; taking a strided slice of a matrix; loading a text file into a symbol; opening a 3D plot
' window; and applying regex replacements driven by a rule file. Several commands first check
' whether a text argument names a symbol (GetSymIndex) and, if so, use the first entry of that
' symbol's ArryValue list instead. Results are appended to the SymValue_ slot given by SymIndex
' and shown with DispSyms, or passed to ShowMatrix. Errors are reported through DispContant and
' the command exits without storing anything.
Option Strict Off
Imports TalteVio
Imports System
Imports System.IO
Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Path selects what is searched. An existing file is searched by its content. An existing
    ''' folder is handled according to Types. Otherwise, with Types "screen", the editor text is
    ''' searched. With any other Types, the Path text itself is matched.
    ''' </summary>
    Sub RegularExpressions(ByVal Regs As String, ByVal Path As String, ByVal Types As String, ByVal Name_ As String)

        Dim index As Integer = GetSymIndex(Regs)
        If index > -1 Then
            Regs = CStr(SymValue_.Item(index).ArryValue.Item(0))
        End If
        index = GetSymIndex(Path)
        If index > -1 Then
            Path = CStr(SymValue_.Item(index).ArryValue.Item(0))
        End If
        index = GetSymIndex(Types)
        If index > -1 Then
            Types = CStr(SymValue_.Item(index).ArryValue.Item(0))
        End If
        Dim Reg As Text.RegularExpressions.Regex
        ' The Regex constructor throws on a malformed pattern. That error is shown, and the
        ' command stops before any searching.
        Try
            Reg = New System.Text.RegularExpressions.Regex(Regs)
        Catch ex As Exception
            DispContant("错误的正则表达式:" + ex.Message, False)
            Exit Sub
        End Try

        Dim result As String = ""
        Dim t As Integer = 0

        ' Path is reused to hold the file's text, so the shared match loop below searches the
        ' content and not the file name.
        If My.Computer.FileSystem.FileExists(Path) Then
            '此为单文件读取
            Path = My.Computer.FileSystem.ReadAllText(Path, Run_Function.GetFileEncoding(Path))

        ElseIf My.Computer.FileSystem.DirectoryExists(Path) Then

            ' Types is compared case-sensitively. "screen" jumps into the later branch, so the
            ' editor text is searched even though the folder exists. The folder searches fill
            ' result themselves and jump to getRet, which skips the match loop.
            If Types = "screen" Then
                GoTo getscreen '全屏搜索
            ElseIf Types = "searchfile" Then
                RegularExpressions_SearchFile(Reg, Path, result, t, False)
                GoTo getRet
            ElseIf Types = "searchfilename" Then
                RegularExpressions_SearchFileName(Reg, Path, result, t, False)
                GoTo getRet
            ElseIf Types = "searchallfile" Then
                RegularExpressions_SearchFile(Reg, Path, result, t, True)
                GoTo getRet
            ElseIf Types = "searchallfilename" Then
                RegularExpressions_SearchFileName(Reg, Path, result, t, True)
                GoTo getRet
            Else
                DispContant("第三个参数有误" + vbCrLf, False)
                Exit Sub
            End If
        ElseIf Types = "screen" Then '文件（夹）不存在且为screen时，则作全屏查找
getscreen:
            Path = RichTextBox_math1.Text
        End If

        ' Matches are numbered from 1, one "n:value" line each, ending in CrLf. For example,
        ' matches "ab" and "cd" give "1:ab\r\n2:cd\r\n".
        For Each mat As Text.RegularExpressions.Match In Reg.Matches(Path)
            t += 1
            result += t.ToString + ":" + mat.Value + vbCrLf
        Next
getRet:
        ' An empty result means nothing matched, and no symbol is touched. Otherwise the final
        ' two-character CrLf is cut off, so the example above is stored as "1:ab\r\n2:cd".
        If result = "" Then
            DispContant("Find Nothing!" + vbCrLf, False)
            Exit Sub
        Else
            result = Mid(result, 1, result.Length - 2)
        End If

        ' The entire numbered list is appended as a single entry to the target symbol's list.
        Dim SymNum As Integer = SymIndex(Name_)

        SymValue_.Item(SymNum).ArryValue.Add(result)

        DispSyms(SymNum)
    End Sub
    ''' <summary>
    ''' 在文件夹内的文件内容中搜索
    ''' </summary>
    ''' <param name="IsAll">是否搜索子文件夹</param>
    Private Sub RegularExpressions_SearchFile(ByRef Reg As Text.RegularExpressions.Regex, ByRef Path As String, ByRef ret As String, ByRef n As Integer, ByRef IsAll As Boolean)
        ' Each file in the folder is read with its detected encoding. Its matches are appended to
        ' ret, and n continues from the caller's count, so numbering runs on across files. With
        ' IsAll, subfolders are visited depth-first after the current folder's files, sharing the
        ' same ret and n.
        For Each mfile As String In My.Computer.FileSystem.GetFiles(Path)
            Dim file As String = My.Computer.FileSystem.ReadAllText(mfile, Run_Function.GetFileEncoding(mfile))
            For Each mat As Text.RegularExpressions.Match In Reg.Matches(file)
                n += 1
                ret += n.ToString + ":" + mat.Value + vbCrLf
            Next
        Next

        If IsAll Then
            For Each mdir As String In My.Computer.FileSystem.GetDirectories(Path)
                RegularExpressions_SearchFile(Reg, mdir, ret, n, True)
            Next
        End If
    End Sub
    ''' <summary>
    ''' 在文件夹内按文件名搜索
    ''' </summary>
    ''' <param name="IsAll">是否搜索子文件夹</param>
    Private Sub RegularExpressions_SearchFileName(ByRef Reg As Text.RegularExpressions.Regex, ByRef Path As String, ByRef ret As String, ByRef n As Integer, ByRef IsAll As Boolean)
        ' Only the file's bare name is tested against the pattern, but the full path is written
        ' into the result line. Folder names themselves are never matched.
        Dim file As System.IO.FileInfo
        For Each mfile As String In My.Computer.FileSystem.GetFiles(Path)
            file = My.Computer.FileSystem.GetFileInfo(mfile)
            If Reg.IsMatch(file.Name) Then
                n += 1
                ret += n.ToString + ":" + mfile + vbCrLf
            End If
        Next

        If IsAll Then

            For Each mdir As String In My.Computer.FileSystem.GetDirectories(Path)
                RegularExpressions_SearchFileName(Reg, mdir, ret, n, True)
            Next

        End If

    End Sub
    ''' <summary>
    ''' Sections are stacked down the sheet using row counter t. Each matrix gets a name row, then
    ''' one row per matrix row, then a blank row. Each symbol gets a name row, one row per list
    ''' item, then a blank row. Each complex value gets a single row: name, real part, imaginary
    ''' part. Any exception closes the workbook and returns False.
    ''' </summary>
    Public Function SaveAsExcelFile(ByVal SaveFileName As String, ByRef MathIndex() As Integer, ByRef SymIndex() As Integer, ByRef PluralIndex() As Integer) As Boolean

        Dim xls As ClassExcel = Nothing
        Try
            Dim i, j, k, w, h As Integer
            Dim t As Short = 0
            Dim m1 As Matrix
            Dim k1 As Integer
            h = 0

            xls = New ClassExcel(SaveFileName)
            If MathIndex IsNot Nothing Then
                For i = 0 To MathIndex.Length - 1
                    m1 = Math1(MathIndex(i))
                    ' K1 is indexed (row, column) with m rows, so Length \ m is the column count.
                    ' For example, a 2x3 matrix gives w = 1 and h = 2, with the name at row t and
                    ' data in the next two rows. After t += 2 the following section starts one row
                    ' below a blank one.
                    k1 = m1.K1.Length \ m1.m
                    w = m1.m - 1
                    h = k1 - 1
                    xls.WriteString(t, 0, m1.Name)

                    For k = 0 To w
                        t += 1I
                        For j = 0 To h
                            xls.WriteDouble(t, j, m1.K1(k, j))
                        Next
                    Next
                    t += 2I
                Next
            End If
            If SymIndex IsNot Nothing Then
                For i = 0 To SymIndex.Length - 1
                    j = SymIndex(i)
                    xls.WriteString(t, 0, SymValue_.Item(j).Name)
                    t += 1I
                    For k = 0 To SymValue_.Item(j).ArryValue.Count - 1I
                        xls.WriteString(t, 0, SymValue_.Item(j).ArryValue.Item(k))
                        t += 1I
                    Next
                    t += 1I
                Next
            End If
            If PluralIndex IsNot Nothing Then
                For i = 0 To PluralIndex.Length - 1I
                    j = PluralIndex(i)
                    xls.WriteString(t, 0, PluralRunData(j).Name)
                    xls.WriteDouble(t, 1, PluralRunData(j).Real)
                    xls.WriteDouble(t, 2, PluralRunData(j).Imag)
                    t += 1I
                Next
            End If

            ' Close runs on both paths, so the workbook is released even when a write fails
            ' partway through.
            xls.Close()
            xls = Nothing
            Return True
        Catch ex As Exception
            If xls IsNot Nothing Then
                xls.Close()
                xls = Nothing
            End If
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Only creating the file is guarded; failure there returns False. FileMode.Create truncates an
    ''' existing file. Errors during later writes are not caught here.
    ''' </summary>
    Public Function SaveAsCSVFile(ByVal SaveFileName As String, ByRef MathIndex() As Integer, ByRef SymIndex() As Integer, ByRef PluralIndex() As Integer) As Boolean

        Dim file As FileStream
        Try
            file = New FileStream(SaveFileName, FileMode.Create)
        Catch ex As Exception
            Return False
        End Try


        Dim sw As New StreamWriter(file)

        Dim sb As New System.Text.StringBuilder

        Dim readnum As Integer = 0
        If MathIndex IsNot Nothing Then

            For Each i As Integer In MathIndex
                Dim m1 As Matrix = Math1(i)
                ' A matrix is written as a "name, = [" line, then one comma-separated line per
                ' row, then "]" and a blank line. The row count comes from GetLength(0) and the
                ' last column index from Length \ rows - 1. For example, 2x3 gives v = 2 and rows
                ' 0..1.
                sw.WriteLine(m1.Name + ", = [")
                Dim w As Integer = m1.K1.GetLength(0)
                Dim v As Integer = m1.K1.Length \ w - 1
                w -= 1
                For j As Integer = 0 To w
                    sb.Append(m1.K1(j, 0).ToString)
                    For k = 1 To v
                        sb.Append(",")
                        sb.Append(m1.K1(j, k).ToString)
                    Next
                    sw.WriteLine(sb.ToString)
                    sb.Clear()
                    ' readnum counts values written since the last flush, so the writer is flushed
                    ' about every 1024 values instead of after every row.
                    readnum += v + 1
                    If readnum > 1024 Then
                        readnum = 0
                        sw.Flush()
                    End If

                Next
                sw.WriteLine("]")
                sw.WriteLine("")
            Next
        End If
        If SymIndex IsNot Nothing Then
            For Each i As Integer In SymIndex
                Dim m1 As Integer = i

                ' The first item goes on the line "name,=,item". Each later item is prefixed with
                ' ",,", so all items fall in the third column. AppendLine ends each item, and
                ' WriteLine adds one more line break, which leaves a blank line after each symbol.
                sb.Append(SymValue_.Item(m1).Name + ",=,")
                For j = 0 To SymValue_.Item(m1).ArryValue.Count - 1I
                    If j <> 0 Then
                        sb.Append(",,")
                    End If
                    sb.AppendLine(SymValue_.Item(m1).ArryValue.Item(j))
                Next

                sw.WriteLine(sb.ToString)
                sb.Clear()
                sw.Flush()

            Next
        End If
        If PluralIndex IsNot Nothing Then
            Dim m1 As Plural
            For i As Integer = 0 To PluralIndex.Length - 1I
                m1 = PluralRunData(PluralIndex(i))
                ' Each complex value takes one line with the real and imaginary parts in separate
                ' cells, for example "z,=,1,+,2,i".
                sw.WriteLine(m1.Name + ",=," + m1.Real.ToString + ",+," + m1.Imag.ToString + ",i")
                sw.Flush()
            Next
        End If

        sw.Close()
        file.Close()
        Return True

    End Function

    ''' <summary>
    ''' 按开始索引、间隔和个数从矩阵中取数据，并保存到工作内存中
    ''' </summary>
    ''' <param name="p">矩阵变量</param>
    ''' <param name="start1">开始索引</param>
    ''' <param name="interal">间隔</param>
    ''' <param name="loopn">个数</param>
    ''' <param name="name_">结果变量名</param>
    Private Sub GetDataByIndex(ByVal p As String, ByVal start1 As String, ByVal interal As String, ByVal loopn As String, ByVal name_ As String)

        ' start is 1-based over all K1.Length elements and must lie inside that range. A step of
        ' zero or less becomes 1. total is how many elements the step reaches from start. A count
        ' of zero or less, or one above total, is clamped to total. Example: 10 elements, start 3,
        ' step 4 gives total = 7 \ 4 + 1 = 2, so a count of 5 becomes 2.
        Dim start, ta, loopi As Integer

        Dim m1 As Matrix = Nothing
        Dim index As Integer
        index = GetMathIndex(p)
        If index = -1 Then
            DispContant("无法识别的矩阵变量:" + p, False)
            Exit Sub
        Else
            m1 = Math1(index)
        End If
        ' Each argument is passed through getSymMatrix before CInt. Text that CInt cannot convert
        ' is reported, and the command exits.
        start1 = getSymMatrix(start1)
        interal = getSymMatrix(interal)
        loopn = getSymMatrix(loopn)

        Try
            start = CInt(start1)
            ta = CInt(interal)
            loopi = CInt(loopn)
        Catch ex As Exception
            DispContant("参数有误:" + ex.Message, False)
            Exit Sub

        End Try
        If start < 1 Or start > m1.K1.Length Then
            DispContant("第二个参数[开始索引]有误:" + start1, False)
            Exit Sub
        End If
        If ta <= 0 Then
            ta = 1I
        End If
        Dim total As Integer = (m1.K1.Length - start) \ ta + 1I
        If loopi <= 0 Then
            loopi = total
        ElseIf loopi > total Then
            loopi = total
        End If
        ' Converted to a 0-based index before Run_Function.GetDataByIndex, which builds the result
        ' array from start, count and step.
        start -= 1I

        Dim k1(,) As Double = Run_Function.GetDataByIndex(m1, start, loopi, ta)

        ShowMatrix(k1, name_)
    End Sub
    ''' <summary>
    ''' 从文本文件导入字符串，并保存到工作内存中
    ''' </summary>
    ''' <param name="FilePath">文件路径</param>
    ''' <param name="Name_">结果变量名</param>
    Private Sub SymFromFile(ByVal FilePath As String, ByRef Name_ As String)

        ' If the file is missing, an open dialog is offered only when IsDispConstant is set.
        ' Without it, or when the dialog is cancelled, the command returns silently. The whole
        ' file is then stored as a single list entry.
        Dim index As Integer = GetSymIndex(FilePath)
        If index > -1 Then
            FilePath = SymValue_.Item(index).ArryValue.Item(0)
        End If
        If My.Computer.FileSystem.FileExists(FilePath) = False Then
            If IsDispConstant Then
                Dim openDlg As New System.Windows.Forms.OpenFileDialog
                openDlg.Filter = "*.txt|*.txt|*.*|*.*"
                If openDlg.ShowDialog = Windows.Forms.DialogResult.OK Then

                    FilePath = openDlg.FileName
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If

        Dim stri As String
        Try
            stri = My.Computer.FileSystem.ReadAllText(FilePath, Run_Function.GetFileEncoding(FilePath))
        Catch ex As Exception
            DispContant("数据文件导入出错:" + ex.Message, False)
            Exit Sub

        End Try

        Dim SymNum As Integer = SymIndex(Name_)

        SymValue_.Item(SymNum).ArryValue.Add(stri)

        DispSyms(SymNum)
    End Sub

    ''' <summary>
    ''' var holds X, Y, Z matrix names in triplets, so its length must be a multiple of 3. All names
    ''' are resolved to Math1 indexes before any shape checks.
    ''' </summary>
    Sub Plot3D(ByVal var() As String, ByVal DrawType As Integer, ByRef e As System.Windows.Forms.KeyEventArgs)

        Dim ret(0) As Integer, i, j, k As Integer

        k = var.Length
        If k Mod 3 <> 0 Then
            DispContant("此函数接收的参数个数必须是3的整数倍", False)
            Exit Sub
        Else
            k -= 1I
            ReDim ret(k)
        End If

        For i = 0 To k
            j = GetMathIndex(var(i))
            If j = -1 Then
                DispContant("第" + (i + 1I).ToString + "个参数非矩阵变量", False)
                Exit Sub
            Else
                ret(i) = j
            End If
        Next
        ' j marks the first matrix of the current triplet. Every matrix must match that one in row
        ' count and element count, and must have more than one element. A DrawType above 7 also
        ' needs at least three columns: Length / m below 2.5 means two or fewer. After the third
        ' member of a triplet, j moves on to the next triplet.
        j = 0
        For i = 0 To k
            If Math1(ret(i)).m <> Math1(ret(j)).m Or Math1(ret(i)).K1.Length <> Math1(ret(j)).K1.Length Then
                DispContant("第" + (j + 1I).ToString + "参数与第" + (i + 1I).ToString + "个参数的矩阵维数不一致", False)
                Exit Sub
            ElseIf Math1(ret(i)).K1.Length = 1 Then
                DispContant("第" + (j + 1I).ToString + "参数与第" + (i + 1I).ToString + "矩阵元素个数不能为1", False)
                Exit Sub
            ElseIf DrawType > 7 AndAlso Math1(ret(i)).K1.Length / Math1(ret(i)).m < 2.5 Then
                DispContant("第" + (j + 1I).ToString + "矩阵变量的列数不能少于3", False)
                Exit Sub
            End If
            If (i + 1I) Mod 3I = 0 Then
                j = i + 1I
            End If
        Next

        ' j is now the last triplet index. The plot arrays are sized to one entry per triplet,
        ' filled in argument order, and all given the same DrawType.
        j = var.Length \ 3 - 1
        Dim Obj As New FormPlot3D
        ReDim Obj.DrawType(j)
        ReDim Obj.Matrix_X(j)
        ReDim Obj.Matrix_Y(j)
        ReDim Obj.Matrix_Z(j)

        k = 0
        For i = 0 To j
            Obj.Matrix_X(i) = Math1(ret(k))
            k += 1I
            Obj.Matrix_Y(i) = Math1(ret(k))
            k += 1I
            Obj.Matrix_Z(i) = Math1(ret(k))
            k += 1I
            Obj.DrawType(i) = DrawType

            ' For any DrawType other than 0 and -1, each X matrix must have more than one row and
            ' more than one column. m = 1 means one row, and Length = m means one column.
            If DrawType <> 0 And DrawType <> -1I Then
                If Obj.Matrix_X(i).m = 1I Or Obj.Matrix_X(i).K1.Length = Obj.Matrix_X(i).m Then
                    DispContant("第" + (3I * i + 1I).ToString + "矩阵的列数或行数必须大于1", False)
                    Exit Sub
                End If
            End If
        Next
        ' And binds tighter than Or, so this reads ((type 1 or 4) with a single triplet) or type 8
        ' or type 16. Those cases open with the view set to Look1 = -90, Look2 = 0.
        If (DrawType = 1I Or DrawType = 4I) And j = 0 Or DrawType = 8I Or DrawType = 16I Then

            Obj.Look1 = -90
            Obj.Look2 = 0
        End If
        If Names IsNot Nothing Then
            If Names.Count <> 0 Then
                If Names(0) <> "" Then
                    ShowObject(Obj, 0)

                End If
            End If
        End If
        ' When called from a key event outside IsRunMulComment mode, the key press is suppressed.
        ' A new line is then added to the editor, and the caret moves to its end.
        If e IsNot Nothing Then
            If Not IsRunMulComment Then
                e.SuppressKeyPress = True

                RichTextBox_math1.AppendText(vbCrLf)
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            End If
        End If
        Obj.Show()

        Obj.Focus()

    End Sub

    ''' <summary>
    ''' 按正则表达式文件中的规则替换文件内容
    ''' </summary>
    ''' <param name="RegFilePath">正则表达式文件路径</param>
    Private Sub RegularExpressionReplace(ByVal RegFilePath As String)

        ' The argument may name a symbol holding the path. A missing file leads to the same
        ' dialog-or-silent-exit rule as SymFromFile.
        Dim index As Integer = GetSymIndex(RegFilePath)
        If index <> -1 Then
            RegFilePath = SymValue_.Item(index).ArryValue.Item(0)
        End If
        '正则表达替换结构：合法性判断：reg:*******(勿出现回车 无回车则表示只有一条匹配查找，其中必须只有一条\r\nreplace:*****\r\n###########################
        If My.Computer.FileSystem.FileExists(RegFilePath) = False Then
            If IsDispConstant Then
                Dim ckse As New System.Windows.Forms.OpenFileDialog
                ckse.Filter = "*.txt|*.txt|*.*|*.*"
                ckse.Title = "选择正则表达式文件"
                If ckse.ShowDialog = Windows.Forms.DialogResult.OK Then

                    RegFilePath = ckse.FileName
                Else
                    Exit Sub


                End If
            Else
                Exit Sub

            End If
        End If

        Try
            RegFilePath = My.Computer.FileSystem.ReadAllText(RegFilePath, Run_Function.GetFileEncoding(RegFilePath))
            RegFilePath = RegReplace(RegFilePath, "^2+", "")
            ' After this normalising, every "reg:" label (any case, spaces allowed) becomes "&".
            ' Splitting on "&" then gives one block per rule. Each line-start "replace =" becomes
            ' "@=" on its own line.
            RegFilePath = RegReplace(RegFilePath, "\n{2,}", vbCrLf)
            RegFilePath = RegReplace(RegFilePath, "(?i) *reg *:", "&")

            RegFilePath = RegReplace(RegFilePath, "(?i)\n *replace *=", vbCrLf + "@=")

            Dim file, newfile, key As String
            Dim infor(1) As String
            Dim RegSource As New Regex("(?i)(?<=Source *File *=).+")
            Dim RegNewFile As New Regex("(?i)(?<=New *File *=).+")
            Dim regKeywordandreplace As New Regex("(?i)(?<=key *word *=).+\n@=.*")
            ' A block is skipped silently unless its Source File value exists as a file, and its
            ' New File value contains a backslash that is not the last character and points into
            ' an existing folder. A trailing CR left by the line match is trimmed from both
            ' values.
            For Each t As String In RegFilePath.Split("&")
                key = t
                file = RegSource.Match(key).Value
                If file.EndsWith(vbCr) Then
                    file = Mid(file, 1, file.Length - 1)
                End If
                If My.Computer.FileSystem.FileExists(file) Then
                    newfile = RegNewFile.Match(key).Value
                    If newfile.EndsWith(vbCr) Then
                        newfile = Mid(newfile, 1, newfile.Length - 1)
                    End If
                    index = InStrRev(newfile, "\")
                    If index > 0 And index < newfile.Length Then
                        If My.Computer.FileSystem.DirectoryExists(Mid(newfile, 1, index)) Then
                            file = My.Computer.FileSystem.ReadAllText(file, Run_Function.GetFileEncoding(file))
                            ' Each match covers a key word line plus the following "@=" line. With
                            ' CrLf input, "key word=a+" and "replace=b" become "a+\r\r\n@=b".
                            ' Splitting on CR gives infor(0) = "a+" and infor(2) = "\n@=b", and
                            ' Mid from position 4 yields "b". If infor(2) is just "\n@=", the
                            ' replacement is empty. Rules are applied in order to the text as it
                            ' is being changed.
                            For Each t0 As Text.RegularExpressions.Match In regKeywordandreplace.Matches(key)
                                infor = t0.Value.Split(vbCr)
                                If infor(0) <> "" Then
                                    If infor(2).Length = 3 Then
                                        infor(2) = ""
                                    Else
                                        infor(2) = Mid(infor(2), 4, infor(2).Length - 3)
                                    End If
                                    Dim re As New Regex(infor(0))
                                    file = re.Replace(file, infor(2))
                                End If
                            Next
                            ' The append flag is True, so the result is added to the end of any
                            ' existing target file rather than replacing it.
                            My.Computer.FileSystem.WriteAllText(newfile, file, True)
                        End If
                    End If
                End If
            Next
            ' Completion is reported even when every block was skipped. Any exception, such as a
            ' bad pattern or a read failure, is caught here and its message shown.
            DispContant("替换完毕", False)
        Catch ex As Exception
            DispContant("出错:" + ex.Message, False)
        End Try
    End Sub

End Class
