''' <summary>
''' Hosts a small script editor with syntax colouring and a solve button for optimisation problems.
''' Colouring is done on a hidden RichTextBox, rich_: the editor's Rtf is copied in, lines are
''' recoloured there, the result is copied back, and the user's selection is restored. colorAll
''' recolours every line and LineCode recolours one. Solving sends the editor text through
''' vMain_.StrConvSK into a ClassOptTool, tries the specialised solvers in a fixed order, and
''' otherwise falls back to SolveByOpt. vMain_ must be assigned before Solve is clicked, and
''' FormExample returns its choice through the public code and result fields.
''' </summary>
Public Class FormProg
    Public vMain_ As FormNumber = Nothing
    ''' <summary>
    ''' Hidden scratch box that is never shown. Load gives it the editor's font and size so it lays
    ''' out text the same way as the editor.
    ''' </summary>
    Dim rich_ As New System.Windows.Forms.RichTextBox()
    ''' <summary>
    ''' FormExample fills these through its vMain reference while its modal dialog is open.
    ''' </summary>
    Public code, result As String


    Private Sub FormProg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim nc As Integer = RichTextBox_Code.Lines.Count() ' 行数
        rich_.Font = RichTextBox_Code.Font
        rich_.Width = RichTextBox_Code.Width
        rich_.Height = RichTextBox_Code.Height
        colorAll()
        ' After the first colouring the caret goes to a fresh empty line at the end, ready for
        ' typing.
        RichTextBox_Code.AppendText(vbNewLine)
        RichTextBox_Code.SelectionStart = RichTextBox_Code.TextLength
    End Sub

    ''' <summary>
    ''' Recolours every line and is used after paste, file load and example load, where many lines
    ''' can change at once. Doing the work on rich_ means the editor's Rtf is replaced only once.
    ''' </summary>
    Private Sub colorAll()
        Dim ss, sl As Integer
        ss = RichTextBox_Code.SelectionStart    '记住用户的选择
        sl = RichTextBox_Code.SelectionLength
        ' Copying Rtf rather than Text keeps the existing formatting, so only the recoloured
        ' ranges change.
        rich_.Rtf = RichTextBox_Code.Rtf        '给加颜色的文本赋值 正常

        For i As Integer = 0 To rich_.Lines.Count - 1 '要判断的文本的行数

            Dim a As Integer = rich_.SelectionStart
            Dim idx As Integer = rich_.GetFirstCharIndexFromLine(i)
            Dim line_str As String = rich_.Lines(i)

            rich_.SelectionStart = idx '设置选择的起始位置，以便直接设置字体颜色，不会有其他影响   
            rich_.SelectionLength = line_str.Length '选择长度
            ' The whole line is reset to black first, so colours left over from text that no
            ' longer matches are cleared.
            rich_.SelectionColor = Color.Black '设置默认所有文本变为黑色 

            '处理关键词颜色
            Dim reg As New System.Text.RegularExpressions.Regex("(?i)(?<=\[)[ a-z]+(?=\])")
            Dim m As System.Text.RegularExpressions.Match

            ' 变量
            m = Nothing
            ' Every bracketed name on the line is coloured, one match at a time.
            For Each m In reg.Matches(line_str)
                rich_.SelectionStart = idx + m.Index
                rich_.SelectionLength = m.Length
                rich_.SelectionColor = Color.DarkRed
            Next
            m = Nothing

            '注释
            reg = New System.Text.RegularExpressions.Regex("//")
            ' Only the first "//" counts. From it to the end of the line is coloured green, which
            ' overrides any dark red applied above.
            m = reg.Match(line_str)
            ' A failed Match has length 0, so the length test is what tells whether "//" was
            ' found.
            If m IsNot Nothing AndAlso m.Length > 0 Then
                rich_.SelectionStart = idx + m.Index
                ' For example, with "a // [b]" the match index is 2, so 8 - 2 = 6 characters turn
                ' green.
                rich_.SelectionLength = line_str.Length - m.Index
                rich_.SelectionColor = Color.DarkGreen
            End If
        Next

        ' Replacing the editor's Rtf moves its caret, so the saved selection is put back right
        ' after.
        RichTextBox_Code.Rtf = rich_.Rtf  '赋值给原控件 

        RichTextBox_Code.SelectionStart = ss    '恢复用户的选择
        RichTextBox_Code.SelectionLength = sl
    End Sub

    ''' <summary>
    ''' Recolours a single line, by default the one holding the editor caret, using the same rules
    ''' as colorAll. It is called on every text change so typing stays cheap.
    ''' </summary>
    Private Sub LineCode(Optional ByVal i As Integer = -1)
        '处理注释
        Dim ss, sl As Integer
        Dim nc As Integer ' 行数
        Dim a As Integer

        ss = RichTextBox_Code.SelectionStart    '记住用户的选择
        sl = RichTextBox_Code.SelectionLength

        rich_.Rtf = RichTextBox_Code.Rtf        '给加颜色的文本赋值 正常

        ' The caret position is read from the editor, but the line number comes from rich_, which
        ' holds the same text.
        If i = -1 Then i = rich_.GetLineFromCharIndex(RichTextBox_Code.SelectionStart) '按下回车时的行号

        nc = rich_.Lines.Count()

        Try
            ' An index outside the line range leaves the editor untouched.
            If i >= 0 And i < nc Then

                a = RichTextBox_Code.SelectionStart
                Dim idx As Integer = rich_.GetFirstCharIndexFromLine(i)
                Dim line_str As String = rich_.Lines(i)


                rich_.SelectionStart = idx '设置选择的起始位置，以便直接设置字体颜色，不会有其他影响   
                rich_.SelectionLength = line_str.Length '选择长度
                rich_.SelectionColor = Color.Black '设置默认所有文本变为黑色 
                '处理关键词颜色
                Dim reg As New System.Text.RegularExpressions.Regex("(?i)(?<=\[)[ a-z]+(?=\])")
                Dim m As System.Text.RegularExpressions.Match

                ' 变量
                For Each m In reg.Matches(line_str)
                    rich_.SelectionStart = idx + m.Index
                    rich_.SelectionLength = m.Length
                    rich_.SelectionColor = Color.DarkRed
                Next
                m = Nothing

                '注释
                reg = New System.Text.RegularExpressions.Regex("//")
                m = reg.Match(line_str)
                If m IsNot Nothing AndAlso m.Length > 0 Then
                    rich_.SelectionStart = idx + m.Index
                    rich_.SelectionLength = line_str.Length - m.Index
                    rich_.SelectionColor = Color.DarkGreen
                End If

                RichTextBox_Code.Rtf = rich_.Rtf  '赋值给原控件 
            End If



        Catch ex As Exception
        End Try
        RichTextBox_Code.SelectionStart = ss    '恢复用户的选择
        RichTextBox_Code.SelectionLength = sl

    End Sub

    Private Sub Button_Solve_Click(sender As Object, e As EventArgs) Handles Button_Solve.Click
        Dim Opt As New ClassOptTool '优化问题求解工具
        Dim str_ As String
        Dim b_, Bloom_ As Boolean

        str_ = vMain_.StrConvSK(RichTextBox_Code.Text)
        ' A separator line keeps the output of each run apart in the results box.
        RichTextBox_Res.AppendText("------------------------------------" + vbNewLine)
        ' Init returns a non-empty message when the text cannot be set up, and that message is
        ' shown instead of solving.
        str_ = Opt.Init(str_)
        If str_ <> "" Then
            RichTextBox_Res.AppendText(str_ + vbNewLine)
            RichTextBox_Res.SelectionStart = RichTextBox_Res.TextLength
            RichTextBox_Res.ScrollToCaret()
            Exit Sub
        End If


        '// 处理规划问题，先判断量是否全部是存量
        If Opt.AllConstIsLine Then
            '若存量中有最值问题
            If Opt.maxExpress IsNot Nothing Then
                If Opt.maxExpress.IsLineExpress Then
                    ''// 所有存量是线性表达式，且求解问题是取最大值(取最小值类似)，则先求普通线性规划
                    str_ = Opt.SolveLineProg(b_)
                    If b_ Then
                        RichTextBox_Res.AppendText(str_ + vbNewLine)
                        RichTextBox_Res.SelectionStart = RichTextBox_Res.TextLength
                        RichTextBox_Res.ScrollToCaret()
                        Exit Sub
                    End If
                ElseIf Opt.maxExpress.IsQuadExpress And Opt.AllVarIsFloat Then
                    ''// 目标是二次表达式且所有变量为实数，则求二次规划
                    str_ = Opt.SolveQuadProg(Bloom_)
                    ' The same rule applies here: if Bloom_ is false, control falls through to
                    ' SolveByOpt.
                    If Bloom_ Then
                        RichTextBox_Res.AppendText(str_ + vbNewLine)
                        RichTextBox_Res.SelectionStart = RichTextBox_Res.TextLength
                        RichTextBox_Res.ScrollToCaret()
                        Exit Sub
                    End If
                End If
            ElseIf Opt.AllVarIsFloat And Opt.AllConstIsEqu Then
                '// 没有最值问题，所有存量是线性等式且变量为实数，则求解线性方程组
                RichTextBox_Res.AppendText(Opt.SolveLineEqu() + vbNewLine)
                RichTextBox_Res.SelectionStart = RichTextBox_Res.TextLength
                RichTextBox_Res.ScrollToCaret()
                Exit Sub
            End If
        End If

        ' This is the fallback for every case the branches above did not finish, and it needs
        ' vMain_.
        RichTextBox_Res.AppendText(Opt.SolveByOpt(vMain_) + vbNewLine)

        RichTextBox_Res.SelectionStart = RichTextBox_Res.TextLength
        RichTextBox_Res.ScrollToCaret()
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
        RichTextBox_Code.Copy()
    End Sub

    Private Sub 粘贴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem.Click
        RichTextBox_Code.Paste()
        ' Pasted text may span many lines, so the whole editor is recoloured.
        colorAll()
    End Sub

    Private Sub 全选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem.Click
        RichTextBox_Code.SelectAll()
    End Sub

    Private Sub 情况ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 情况ToolStripMenuItem.Click
        ' Clears the editor.
        RichTextBox_Code.Clear()
    End Sub

    Private Sub 剪切ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem.Click
        RichTextBox_Code.Cut()
    End Sub

    Private Sub RichTextBox_Code_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox_Code.TextChanged
        LineCode()
    End Sub


    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click
        Dim file As String
        Dim opr As New SaveFileDialog


        opr.Filter = "*.txt|*.txt"
        If opr.ShowDialog = Windows.Forms.DialogResult.OK Then
            file = opr.FileName
            ' Passing False overwrites any existing file.
            My.Computer.FileSystem.WriteAllText(file, RichTextBox_Code.Text, False)
        End If
    End Sub


    Private Sub 随机案例ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 随机案例ToolStripMenuItem.Click
        Dim F As New FormExample
        F.vMain = Me
        F.Icon = Me.Icon
        ' Clearing these first means a dialog closed without a choice leaves code at length 0 or
        ' less than 3, so the editor is not touched.
        Me.code = ""
        Me.result = ""
        F.ShowDialog()
        If code.Length > 2 Then
            RichTextBox_Code.Text = code
            colorAll()
            RichTextBox_Res.Text = result
        End If
    End Sub


    Private Sub 文本换行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 文本换行ToolStripMenuItem.Click
        ' Toggles word wrapping in the editor.
        RichTextBox_Code.WordWrap = Not RichTextBox_Code.WordWrap
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        Dim file As String
        Dim opr As New OpenFileDialog

        opr.Filter = "*.txt|*.txt"
        If opr.ShowDialog = Windows.Forms.DialogResult.OK Then
            file = opr.FileName
            ' The file is read with the system default encoding, and the whole editor is then
            ' recoloured.
            RichTextBox_Code.Text = My.Computer.FileSystem.ReadAllText(file, System.Text.Encoding.Default)
            colorAll()
        End If
    End Sub
End Class
