' Holds helpers of the calculator form, each called on its own, that share the form's matrix table
' Math1, its symbol table SymValue_ and the IsHighlightF flag. The largest one turns an argument
' list into start and bound matrices and writes them to a temporary data file. It then fills the
' placeholders of a solver template and runs the text through RunCode. Finally it reads the result
' file back into the matrices named by Names. The rest recolour the caret's line of an editor box,
' reload the command history into the box picked by ToolStripComboBox_Type, run a script file into
' a symbol, redirect focus, compare two matrices' shapes before ModuleFun.DataCov, and open a link
' from an ini file.
Imports TalteVio
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Private Sub SolveImplicitFunction(ByRef arry() As String, ByRef Type1 As Short)
        Dim EquationFile As String = ""
        If Type1 = 0 Then
            EquationFile = ApplicationDirectoryName + "SolveImplicitGA.sym"
        ElseIf Type1 = 1 Then
            EquationFile = ApplicationDirectoryName + "SolveImplicitPSO.sym"
        ElseIf Type1 = 2 Then
            EquationFile = ApplicationDirectoryName + "SolveImplicitSF.sym"
        ElseIf Type1 = 3 Then
            EquationFile = ApplicationDirectoryName + "SolveImplicitDichotomy.sym"
        End If
        If My.Computer.FileSystem.FileExists(EquationFile) = False Then
            DispContant("文件丢失:" + EquationFile, False)
            Exit Sub
        End If

        Dim F_Str1 As String
        Dim X_Str1 As String
        Dim Region_1(0, 0) As Double        '区域数据创建
        Dim Region_2(0, 0) As Double        '区域数据创建
        Dim Region_3(0, 0) As Double        '区域数据创建
        Dim Max_err, Temp_val As Double
        Dim Max_gen, Pop_Num As Integer
        Dim mType, nType, Aph_Num As Integer
        Dim J, id, ii, Aph_num2, ids As Integer
        Dim randnum As New System.Random(System.Environment.TickCount)
        Dim MyTaylor(0) As Matrix
        ' Aph_Num is the argument count, and every optional argument below is read only when the
        ' count reaches its position.
        Aph_Num = arry.Length()
        ' Both start at 1 so that the first parameter matrix that isn't 1x1 fixes the shape. A 1x1
        ' matrix leaves the test true for the next one, and later matrices must be 1x1 or of that
        ' shape.
        nType = 1 : mType = 1
        If Aph_Num > 8 Then
            Aph_num2 = Aph_Num - 9 : ReDim MyTaylor(Aph_num2)
            For J = 0 To Aph_num2
                id = GetMathIndex(arry(J + 8))
                If id = -1 Then
                    DispContant("第" + (J + 9).ToString() + "个参数必须为矩阵变量", False) : Exit Sub
                End If
                MyTaylor(J) = Math1(id)
                If mType = 1 And nType = 1 Then  '第一个变量创建维数
                    mType = MyTaylor(J).m : nType = MyTaylor(J).K1.Length
                ElseIf (MyTaylor(J).m <> 1 Or MyTaylor(J).K1.Length <> 1) And (MyTaylor(J).m <> mType Or MyTaylor(J).K1.Length <> nType) Then
                    DispContant("第" + (J + 9).ToString() + "个矩阵变量维数不对应", False) : Exit Sub
                End If
            Next
        End If
        ' K1.Length is the element count, so dividing by the row count gives columns; both then
        ' become upper bounds. Example: a 3x4 matrix gives mType 2 and nType 3, and no matrices
        ' give 0 and 0, a single cell.
        nType = nType \ mType : nType -= 1 : mType -= 1
        ReDim Region_1(mType, nType) : ReDim Region_2(mType, nType) : ReDim Region_3(mType, nType)
        If Aph_Num >= 8 Then
            ' A matrix of the right shape is copied cell by cell and the scalar fill below is
            ' skipped. Otherwise the text is converted to Double, with -1000 when conversion
            ' fails.
            id = GetMathIndex(arry(7))
            If id = -1 Then
                Try
                    Temp_val = arry(7)
                Catch ex As Exception
                    Temp_val = -1000
                End Try
            Else
                If Math1(id).m <> mType + 1 Or Math1(id).K1.Length <> (mType + 1) * (nType + 1) Then
                    DispContant("第8个矩阵变量维数不对应", False) : Exit Sub
                End If
                For J = 0 To mType
                    For ii = 0 To nType
                        Region_3(J, ii) = Math1(id).K1(J, ii)
                    Next
                Next
                GoTo tag20
            End If
        Else
            Temp_val = -1000
        End If
        '生成区域数据
        For J = 0 To mType
            For ii = 0 To nType
                Region_3(J, ii) = Temp_val
            Next
        Next
tag20:
        If Aph_Num >= 7 Then
            ' The other bound, handled like the one above, defaults to 1000.
            id = GetMathIndex(arry(6))
            If id = -1 Then
                Try
                    Temp_val = arry(6)
                Catch ex As Exception
                    Temp_val = 1000
                End Try
            Else
                If Math1(id).m <> mType + 1 Or Math1(id).K1.Length <> (mType + 1) * (nType + 1) Then
                    DispContant("第7个矩阵变量维数不对应", False) : Exit Sub
                End If
                For J = 0 To mType
                    For ii = 0 To nType
                        Region_2(J, ii) = Math1(id).K1(J, ii)
                    Next
                Next
                GoTo tag30
            End If
        Else
            Temp_val = 1000
        End If
        '生成区域数据
        For J = 0 To mType
            For ii = 0 To nType
                Region_2(J, ii) = Temp_val
            Next
        Next
tag30:
        If Aph_Num >= 6 Then
            Try
                ' A negative value is made positive; anything getSymMatrix or CDbl cannot turn
                ' into a number falls back to 1e-12.
                Max_err = Math.Abs(CDbl(getSymMatrix(arry(5))))
            Catch ex As System.Exception
                Max_err = 0.000000000001
            End Try
        Else
            Max_err = 0.000000000001
        End If
        If Aph_Num >= 5 Then
            Try
                Max_gen = Math.Abs(CInt(getSymMatrix(arry(4))))
            Catch ex As System.Exception
                Max_gen = 3000
            End Try
        Else
            Max_gen = 3000
        End If
        If Aph_Num >= 4 Then
            Try
                Pop_Num = Math.Abs(CInt(getSymMatrix(arry(3))))
            Catch ex As System.Exception
                Pop_Num = 3000
            End Try
        Else
            Pop_Num = 3000
        End If
        ' Start value: a matrix is copied and a number fills every cell. An argument that is not a
        ' number, or a missing one, falls to tag10 for a random start.
        If Aph_Num >= 3 Then
            id = GetMathIndex(arry(2))
            If id = -1 Then
                Try
                    Temp_val = arry(2)
                Catch ex As Exception
                    GoTo tag10
                End Try

                '生成区域数据
                For J = 0 To mType
                    For ii = 0 To nType
                        Region_1(J, ii) = Temp_val
                    Next
                Next
            Else
                If Math1(id).m <> mType + 1 Or Math1(id).K1.Length <> (mType + 1) * (nType + 1) Then
                    DispContant("第3个矩阵变量维数不对应", False) : Exit Sub
                End If
                For J = 0 To mType
                    For ii = 0 To nType
                        Region_1(J, ii) = Math1(id).K1(J, ii)
                    Next
                Next
            End If
            GoTo tag40
        End If
tag10:
        For J = 0 To mType
            For ii = 0 To nType
                ' Random start within the middle 40% of the range: centre plus width times a value
                ' in [-0.2, 0.2). Example: bounds 1000 and -1000 give centre 0, width 2000 and a
                ' start in [-400, 400). The formula is symmetric, so unsorted bounds still work.
                Region_1(J, ii) = (Region_2(J, ii) + Region_3(J, ii)) / 2.0 + (Region_2(J, ii) - Region_3(J, ii)) * (randnum.NextDouble() - 0.5) * 0.4
            Next
        Next
tag40:
        '从命令行参数获取符号表
        If Aph_Num >= 2 Then
            ' A symbol name stands for its first stored value; otherwise the argument is the
            ' unknown's name itself, and "x" is used when it is absent.
            id = GetSymIndex(arry(1))
            If id <> -1 Then
                X_Str1 = SymValue_(id).ArryValue.item(0)
            Else
                X_Str1 = arry(1)
            End If
        Else
            X_Str1 = "x"
        End If

        '从命令行参数获取符号表
        id = GetSymIndex(arry(0))
        If id <> -1 Then
            F_Str1 = SymValue_(id).ArryValue.item(0)
        Else
            F_Str1 = arry(0)
        End If
        F_Str1 = GetShortFunctionExpress(F_Str1)
        ' After the swap Region_2 holds the upper bound and Region_3 the lower in each cell. The
        ' start is then clamped between them. Example: start 5 with bounds 2 and -3 becomes 2.
        For J = 0 To mType
            For ii = 0 To nType
                If Region_2(J, ii) < Region_3(J, ii) Then
                    Temp_val = Region_2(J, ii) : Region_2(J, ii) = Region_3(J, ii) : Region_3(J, ii) = Temp_val '确保Region_2比Region_3大
                End If
                If Region_1(J, ii) > Region_2(J, ii) Then Region_1(J, ii) = Region_2(J, ii) _
                Else If Region_1(J, ii) < Region_3(J, ii) Then Region_1(J, ii) = Region_3(J, ii)
            Next
        Next
        Dim alltext As String = ""
        ' Data file layout: start values, upper bounds and lower bounds, each row-major,
        ' comma-separated and ended by ";". Then come one such section per parameter matrix.
        Dim bigData As String = Run_Function.GetTempFilePath()
        Dim CsecNum As Integer = 0 '计数部分
        For J = 0 To mType
            For ii = 0 To nType
                ' The text is flushed to the file every 256 values, so the string never grows
                ' without limit. CsecNum carries across sections, so flushes don't line up with
                ' section ends.
                alltext = alltext & Region_1(J, ii).ToString + ",": CsecNum += 1
                If CsecNum >= 256 Then
                    CsecNum = 0 : System.IO.File.AppendAllText(bigData, alltext, System.Text.Encoding.UTF8) : alltext = ""
                End If
            Next
        Next
        alltext = alltext & ";"
        For J = 0 To mType
            For ii = 0 To nType
                alltext = alltext & Region_2(J, ii).ToString + ",": CsecNum += 1
                If CsecNum >= 256 Then
                    CsecNum = 0 : System.IO.File.AppendAllText(bigData, alltext, System.Text.Encoding.UTF8) : alltext = ""
                End If
            Next
        Next
        alltext = alltext & ";"
        For J = 0 To mType
            For ii = 0 To nType
                alltext = alltext & Region_3(J, ii).ToString + ",": CsecNum += 1
                If CsecNum >= 256 Then
                    CsecNum = 0 : System.IO.File.AppendAllText(bigData, alltext, System.Text.Encoding.UTF8) : alltext = ""
                End If
            Next
        Next
        alltext = alltext & ";"
        ' MyTaylor still holds only Nothing when no parameter matrices were given, so no parameter
        ' sections are written.
        If Not MyTaylor(0) Is Nothing Then
            For ids = 0 To MyTaylor.Length() - 1
                For J = 0 To mType
                    For ii = 0 To nType
                        ' A 1x1 parameter is repeated into every cell, so all sections have the
                        ' same length.
                        alltext = alltext & If(MyTaylor(ids).K1.Length = 1, MyTaylor(ids).K1(0, 0), MyTaylor(ids).K1(J, ii)).ToString + ",": CsecNum += 1
                        If CsecNum >= 256 Then
                            CsecNum = 0 : System.IO.File.AppendAllText(bigData, alltext, System.Text.Encoding.UTF8) : alltext = ""
                        End If
                    Next
                Next
                alltext = alltext & ";"
            Next
        End If
        System.IO.File.AppendAllText(bigData, alltext, System.Text.Encoding.UTF8)

        EquationFile = My.Computer.FileSystem.ReadAllText(EquationFile, System.Text.Encoding.UTF8)

        ' @Nx receives the element count minus one, the last cell index of the data.
        EquationFile = RegReplace(EquationFile, "@Nb", Pop_Num.ToString)
        EquationFile = RegReplace(EquationFile, "@LS", Max_gen.ToString)
        EquationFile = RegReplace(EquationFile, "@Er", Max_err.ToString)
        EquationFile = RegReplace(EquationFile, "@Nx", (Region_3.Length() - 1).ToString)
        ' The unknown is renamed with an sk_ prefix at word boundaries only. Example: x in
        ' "exp(x)-x" becomes "exp(sk_x)-sk_x" while exp stays intact.
        F_Str1 = RegReplace(F_Str1, "\b" + X_Str1 + "\b", "sk_" + X_Str1)
        ' Placeholders are filled before @f, so any placeholder-like text inside the user's
        ' expression is left untouched.
        EquationFile = RegReplace(EquationFile, "@x", "sk_" + X_Str1)
        EquationFile = RegReplace(EquationFile, "@PH", bigData)
        If MyTaylor(0) Is Nothing Then
            '各个参数赋值变量创建
            EquationFile = RegReplace(EquationFile, "@A", "")
            EquationFile = RegReplace(EquationFile, "@B", "")
            ' @Ny2 and @Ny1 are replaced before @Ny, since a pattern @Ny also matches the start of
            ' those two.
            EquationFile = RegReplace(EquationFile, "@Ny2", "-1")
            EquationFile = RegReplace(EquationFile, "@Ny1", "0")
            EquationFile = RegReplace(EquationFile, "@Ny", "0")
        Else
            EquationFile = RegReplace(EquationFile, "@Ny2", (MyTaylor.Length() - 1).ToString)
            EquationFile = RegReplace(EquationFile, "@Ny1", (Region_3.Length() - 1).ToString)
            EquationFile = RegReplace(EquationFile, "@Ny", (MyTaylor.Length() - 1).ToString)
            ' Builds a declaration such as "Dim sk_a,sk_b As Double" for the parameter names.
            Dim Symbol_str As String = "Dim "
            For J = 0 To MyTaylor.Length() - 2
                Symbol_str = Symbol_str + "sk_" + MyTaylor(J).Name + ","
            Next
            Symbol_str = Symbol_str + "sk_" + MyTaylor(MyTaylor.Length() - 1).Name + " As Double"
            Symbol_str = GetShortFunctionExpress(Symbol_str)
            Dim Symvalue_str As String = ""
            For J = 0 To MyTaylor.Length() - 1
                ' Each parameter gets an assignment reading index J of Ky, in the same order as
                ' the parameter sections of the data file. Its name in the expression is renamed
                ' to match.
                Symvalue_str = Symvalue_str + "sk_" + MyTaylor(J).Name + "=Ky(" + J.ToString + ",k)" + vbCrLf
                '将函数表达式里的特定变量TaylorX_替换
                F_Str1 = RegReplace(F_Str1, "\b" + MyTaylor(J).Name + "\b", "sk_" + MyTaylor(J).Name)
            Next
            '各个参数赋值变量创建
            EquationFile = RegReplace(EquationFile, "@A", Symvalue_str)
            EquationFile = RegReplace(EquationFile, "@B", Symbol_str)
        End If

        EquationFile = RegReplace(EquationFile, "@f", F_Str1)

        ' RunCode's non-empty return is used as the path of a result file, and an empty return
        ' means failure. The data file is deleted in both cases.
        F_Str1 = RunCode(EquationFile, False)
        System.IO.File.Delete(bigData)
        If F_Str1 = "" Then
            DispContant("运算出错,请检查输入参数是否有误", False) : Exit Sub
        End If
        EquationFile = My.Computer.FileSystem.ReadAllText(F_Str1, System.Text.Encoding.UTF8)
        ' Each ";" section of the result holds one comma-separated matrix in row-major order.
        ' Sections 0 to 2 go to Names(0) to Names(2), up to three outputs, each reshaped to the
        ' region's size.
        arry = EquationFile.Split(";")
        Dim Yi0() As String
        ReDim Yi0(0)
        Yi0 = arry(0).Split(",") '分割求解参数存字符串组
        id = MathIndex(Names(0))
        Math1(id).m = mType + 1
        ReDim Math1(id).K1(mType, nType)
        ids = 0 '当前计算单元
        For J = 0 To mType
            For ii = 0 To nType
                ' Each text value is converted to Double by assignment; a section shorter than the
                ' region raises an index error here.
                Math1(id).K1(J, ii) = Yi0(ids) : ids += 1
            Next
        Next
        显示矩阵(Math1(id).K1, mType + 1, id)
        If Names.Length() > 1 Then
            Yi0 = arry(1).Split(",") '分割求解参数存字符串组
            id = MathIndex(Names(1))
            Math1(id).m = mType + 1
            ReDim Math1(id).K1(mType, nType)
            ids = 0 '当前计算单元
            For J = 0 To mType
                For ii = 0 To nType
                    Math1(id).K1(J, ii) = Yi0(ids) : ids += 1
                Next
            Next
            显示矩阵(Math1(id).K1, mType + 1, id)

            If Names.Length() > 2 Then
                Yi0 = arry(2).Split(",") '分割求解参数存字符串组
                id = MathIndex(Names(2))
                Math1(id).m = mType + 1
                ReDim Math1(id).K1(mType, nType)
                ids = 0 '当前计算单元
                For J = 0 To mType
                    For ii = 0 To nType
                        Math1(id).K1(J, ii) = Yi0(ids) : ids += 1
                    Next
                Next
                显示矩阵(Math1(id).K1, mType + 1, id)
            End If
        End If
        ' The result file is removed only after all outputs are stored, so an exception above
        ' leaves it on disk.
        My.Computer.FileSystem.DeleteFile(F_Str1)
    End Sub

    ''' <summary>
    ''' 语法高亮方法二
    ''' </summary>
    ''' <param name="obj">语法高亮的RichTextBox</param>
    Private Sub HighlightFunction(ByRef obj As RichTextBox)
        ' IsHighlightF is cleared while the update runs, so a nested call made during it skips
        ' highlighting. Texts of 40000 characters or more are never highlighted. Only the caret's
        ' line is recoloured, in place (an RTF round trip through a second box loses the text on
        ' Mono).
        If IsHighlightF = True AndAlso obj.TextLength < 40000 Then
            IsHighlightF = False
            Try
                Dim selectionStr As Integer = obj.SelectionStart
                Dim selectionLen As Integer = obj.SelectionLength
                Dim curLine As Integer = obj.GetLineFromCharIndex(selectionStr)
                Dim lines() As String = obj.Lines
                If curLine >= 0 AndAlso curLine < lines.Length Then
                    Dim m1 As Integer = obj.GetFirstCharIndexFromLine(curLine)
                    Dim curText As String = lines(curLine)
                    ' Alternatives in order: a // comment to line end, a quoted string without
                    ' ";", an unclosed string, or a word directly before "(" in any case. The
                    ' leading "//" and quote are what the colour choice below tests.
                    Dim reg As New Regex("//.*|""[^;""]*""|""[^;""]*|(?i)\b[a-z][a-z\d]*(?=\()")
                    ' The whole line is reset to the default colour first, so text that no longer
                    ' matches loses its old colour.
                    obj.SelectionStart = m1
                    obj.SelectionLength = curText.Length
                    obj.SelectionColor = RichTextBox_math1.ForeColor
                    For Each mc As Match In reg.Matches(curText)
                        obj.SelectionStart = mc.Index + m1
                        obj.SelectionLength = mc.Length
                        If mc.Value.StartsWith("""") Then    '字符串变色
                            obj.SelectionColor = HighlightC
                        ElseIf mc.Value.StartsWith("//") Then    '注释变色
                            obj.SelectionColor = HighlightN
                        Else    '函数名变色
                            obj.SelectionColor = HighlightF
                        End If
                    Next
                    ' Restores the user's selection and default colour, so further typing isn't
                    ' coloured like the last match.
                    obj.SelectionStart = selectionStr
                    obj.SelectionLength = selectionLen
                    obj.SelectionColor = RichTextBox_math1.ForeColor
                End If
            Catch ex As Exception
            End Try
            IsHighlightF = True
        End If
        ' PopUpSk runs even when highlighting is skipped.
        PopUpSk(obj)
    End Sub

    Private Sub HistoryPluralShow()
        ' An empty History means recording was never enabled, so there is no file to show.
        If History = "" Then
            MessageBox.Show("因为之前没有设置记录命令,因此无法查看。请先右键勾选【选项设置/其它设置/记录命令】") : Exit Sub
        End If
        ' Mode 1 of ToolStripComboBox_Type shows the HistoryPlural file in RichTextBox_express.
        ' Any other mode shows History in RichTextBox_math1.
        If My.Computer.FileSystem.FileExists(If(ToolStripComboBox_Type.SelectedIndex = 1, HistoryPlural, History)) Then
            Dim object1 As RichTextBox  '目标盛放文本
            Dim text As String  '文本内容存储
            If ToolStripComboBox_Type.SelectedIndex = 1 Then
                object1 = RichTextBox_express
                text = My.Computer.FileSystem.ReadAllText(HistoryPlural, System.Text.Encoding.UTF8)
            Else
                object1 = RichTextBox_math1
                text = My.Computer.FileSystem.ReadAllText(History, System.Text.Encoding.UTF8)
            End If
            ' PopIsTrue stays set while the box text is replaced and is cleared after the final
            ' line break is appended.
            PopIsTrue = True
            ' Short texts in highlight mode are loaded into the helper box and passed to
            ' HighlitRichTextBox with the helper's first and last line indexes.
            If IsHighlightF = True AndAlso text.Length <= 10000 Then
                RichTextBox_HighlightFunction.Text = text
                HighlitRichTextBox(RichTextBox_HighlightFunction, object1, 0, RichTextBox_HighlightFunction.Lines.Count - 1)
            Else
                ' A single space is selected and given the default colour before the text is
                ' assigned, so the loaded text takes the default colour instead of leftover
                ' highlight colours.
                object1.Text = " " : object1.SelectionStart = 0 : object1.SelectionLength = 1  '强制用其他颜色来刷新控件
                object1.SelectionColor = RichTextBox_math1.ForeColor : object1.Text = text '强制用其他颜色来刷新控件
            End If
            object1.AppendText(vbCrLf) : PopIsTrue = False
        End If
    End Sub

    Private Sub RunVBNETCode(ByVal f As String, ByVal name_ As String)
        ' f may name a symbol, whose first value is then the file path. An empty f opens a file
        ' dialog, and the chosen file skips the existence check.
        Dim id As Integer = GetSymIndex(f)
        If id > -1 Then
            f = SymValue_(id).ArryValue.Item(0)
        ElseIf f = "" Then
            Dim f_open As New OpenFileDialog
            f_open.Filter = "*.txt|*.txt|*.vb|*.vb|*.*|*.*"
            If f_open.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            Else
                f = f_open.FileName
                GoTo tag10
            End If
        End If
        If Not My.Computer.FileSystem.FileExists(f) Then
            DispContant("参数有误!请确认文件存在", False) : Exit Sub
        End If
tag10:
        ' The script is read with the system's default encoding, not UTF-8.
        Dim textData As String = My.Computer.FileSystem.ReadAllText(f, System.Text.Encoding.Default)
        f = RunCode(textData, False)
        ' Only a non-empty RunCode result is appended to the value list of symbol name_ and
        ' displayed.
        If f <> "" Then
            id = SymIndex(name_)
            SymValue_(id).ArryValue.Add(f)
            DispSyms(id)
        End If
    End Sub

    Private Sub RichTextBox3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox3.Enter, RichTextBox_Note.Enter
        ' Focus is sent to the input box of the current mode, RichTextBox_express in mode 1 and
        ' RichTextBox_math1 otherwise.
        If ToolStripComboBox_Type.SelectedIndex = 1 Then
            RichTextBox_express.Focus()
        Else
            RichTextBox_math1.Focus()
        End If
    End Sub

    Private Sub MathicsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub DataCov(ByRef x As String, ByRef y As String)
        Dim x_ As Matrix = Nothing
        Dim y_ As Matrix = Nothing
        ' Both variables must resolve to matrices, and they must have equal element counts and row
        ' counts, before ModuleFun.DataCov's result is shown.
        If GetMatrixFromVar(x, 1, x_) AndAlso GetMatrixFromVar(y, 2, y_) Then
            If x_.K1.Length <> y_.K1.Length Or x_.m <> y_.m Then DispContant("两个变量维度不一致", False) : Exit Sub
            ShowMatrix(ModuleFun.DataCov(x_.K1, y_.K1), 0)
        End If
    End Sub

    Private Sub ToolStripMenuItemAdd_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim fName As String = ApplicationDirectoryName + "OnlineCalculator.ini"
        If My.Computer.FileSystem.FileExists(fName) Then
            Try


                Dim re1, re2, re3, re4 As Regex
                ' An entry is three consecutive lines, name=, tip= and link=, with the tip line
                ' allowed to be empty.
                re1 = New Regex("(?i)name\=.+\ntip\=[^=]*\nlink\=.+")  '从菜单中读取每行的name限定词
                re2 = New Regex("(?i)(?<=name\=).+") '匹配结果为name=右侧的内容,不包括=，下同
                re3 = New Regex("(?i)(?<=tip\=)[^=]*(?=\nlink\=)") '匹配tip右侧 需要不为空格
                re4 = New Regex("(?i)(?<=link\=).+") '匹配link右侧 需要不为空格
                Dim fileText As String = My.Computer.FileSystem.ReadAllText(fName, System.Text.Encoding.Default)
                ' Every space is removed, inside values too, and runs of line feeds are collapsed
                ' into one line break.
                fileText = fileText.Replace(" ", "")    '掐头去尾
                fileText = RegReplace(fileText, "\n{2,}", vbCrLf) '去掉连续的空行
                For Each mc As Match In re1.Matches(fileText)
                    Dim str1 As String = mc.Value
                    Dim sel As String = re2.Match(str1).Value
                    ' The last character of the name is dropped, the carriage return that .+ keeps
                    ' before the line feed. Example: "Calc" followed by CR gives "Calc".
                    sel = Mid(sel, 1, sel.Length - 1)
                    ' The entry must match the clicked item on both its text and its tooltip, read
                    ' late-bound from sender.
                    If sel = sender.text Then
                        If re3.Match(str1).Value = sender.ToolTipText Then
                            str1 = re4.Match(str1).Value
                            Try
                                ' A failed launch is ignored, and the first matching entry ends
                                ' the search either way.
                                Process.Start(str1)
                            Catch ex As Exception
                            End Try
                            Exit Sub
                        End If
                    End If
                Next
                MessageBox.Show("无法在文件" + fName + "里找到本链接休息")

            Catch ex As Exception
                MessageBox.Show(ex.Message, "打开出错")
            End Try
        Else
            MessageBox.Show("目录文件" + fName + "被删除.无法打开具体链接")
        End If
    End Sub

End Class
