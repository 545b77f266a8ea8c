' Shows the help pages kept under the Calculator\Help folder in three ways: a contents tree built
' from help.info, an alphabetical index of every file under Help whose name has no dot, and a
' regex search over those files. The chosen text file is turned into coloured HTML for the
' WebBrowser. Each local page load follows one path: read the file into Code, run Colorful, assign
' the result to DocumentText, then clear Code. Loaded paths go into PageLink, and PageCurrentIndex
' and PageSum give back and forward navigation. IsOpen tells the Navigated handler whether to act
' on a navigation, and Form1_Load must run LoadInfo before CloseOpen and LoadShow.
Imports System.IO
''' <summary>
''' 帮助文档
''' </summary>
Partial Public Class FormHelp
    ''' <summary>
    ''' <c>index.html#fun:name</c> 形式的跳转对象
    ''' </summary>
    Public SetText As String
    ''' <summary>
    ''' 窗体默认高度
    ''' </summary>
    Private Hei_Size As Integer
    ''' <summary>
    ''' 文档根目录：`Calculator/Help`
    ''' </summary>
    Private ApplicationPath As String
    ''' <summary>
    ''' 第一层：0=名字,1=绝对路径,2=相对路径
    ''' <para>第二层：文件索引</para>
    ''' </summary>
    Private IndexName(2, 1000) As String
    ''' <summary>
    ''' IndexName 第二层的容量上限
    ''' </summary>
    Private IndexN As Integer = 1000
    ''' <summary>
    ''' 用于 RegIndex 查询匹配正则表达式
    ''' </summary>
    Private reg As New Text.RegularExpressions.Regex("[\u4E00-\u9FA5a-z\dA-Z\.\-_\\:]+\[(?>[^\[\]]+|\[(?<Open>)|\](?<-Open>))*(?(Open)(?!))\]")
    ''' <summary>
    ''' 是否处理浏览器跳转，如果打开本页面需要置 <c>True</c>
    ''' </summary>
    Private IsOpen As Boolean = True
    ''' <summary>
    ''' 打开过的页面集合
    ''' </summary>
    Private PageLink(1000) As String
    ''' <summary>
    ''' 历史浏览记录总长度
    ''' </summary>
    Private PageSum As Integer
    ''' <summary>
    ''' 浏览记录当前位置
    ''' </summary>
    Private PageCurrentIndex As Integer
    ''' <summary>
    ''' 搜索到的索引号
    ''' </summary>
    Private SearchIndex() As Integer = {0}
    ''' <summary>
    ''' 判断浏览器是否为第二次打开
    ''' </summary>
    Private OpenSum As Integer = 0
    ''' <summary>
    ''' 左键按下判定
    ''' </summary>
    Private MouseLeftDown As Boolean = False
    ''' <summary>
    ''' Ctrl键按下判定
    ''' </summary>
    Private CtrlDown As Boolean = False
    ''' <summary>
    ''' 鼠标坐标
    ''' </summary>
    Private MouseLocation As Point

    ''' <summary>
    ''' 窗体坐标
    ''' </summary>
    Private MeLocation As Point

    ''' <summary>
    ''' 匹配文本：绿色
    ''' </summary>
    Private reg_Green As New Text.RegularExpressions.Regex("\/\*((?!\*\/)(?s).)*\*\/|\/\/.*|\/\*((?!\*\/)(?s).)*")
    ''' <summary>
    ''' 匹配文本：红色
    ''' </summary>
    Private reg_Red As New Text.RegularExpressions.Regex("""((?!"")(?s).)*""")
    ''' <summary>
    ''' 匹配文本：枣红色
    ''' </summary>
    Private reg_DarkRed As New Text.RegularExpressions.Regex("(?i)[a-z][a-z\d_]+ *(?=\()")
    ''' <summary>
    ''' 匹配文本：蓝色
    ''' </summary>
    Private reg_Blue As New Text.RegularExpressions.Regex("\b[\u4E00-\u9FA5]{1,2}(?=\:)")
    ''' <summary>
    ''' 匹配搜索关键词
    ''' </summary>
    Private RegS As New Text.RegularExpressions.Regex("<.+>")
    ''' <summary>
    ''' 各种颜色
    ''' </summary>
    Private color4(3) As String
    ''' <summary>
    ''' 文件内容
    ''' </summary>
    Private Code As String
    ''' <summary>
    ''' 字体
    ''' </summary>
    Private FontColor As Font
    ''' <summary>
    ''' 代换链接
    ''' <para>第一层：0=替换形式,1=链接文本,2=真实链接</para>
    ''' </summary>
    Private LinkS(2, 0) As String
    ''' <summary>
    ''' 结果中搜索
    ''' <para>第一层：0=替换形式,1=搜索关键词的原始值</para>
    ''' </summary>
    Private LinkS2(1, 0) As String
    ''' <summary>
    ''' 链接匹配正则表达式
    ''' </summary>
    Private RegLink As New Text.RegularExpressions.Regex("{[^\n}]+}")
    ''' <summary>
    ''' LinkS 指针
    ''' </summary>
    Private RegIndex As Integer
    ''' <summary>
    ''' LinkS2 指针
    ''' </summary>
    Private RegSearchIndex As Integer
    ''' <summary>
    ''' 寻找匹配的正则表达式
    ''' </summary>
    Private Reg_Search As Text.RegularExpressions.Regex

    ''' <summary>
    ''' 搜索关键词
    ''' </summary>
    Private SearchText As String
    ''' <summary>
    ''' 是否是搜索状态
    ''' <para>主要是当初搜索时，解决最后页面会显示elp@0@等字符串</para>
    ''' </summary>
    Private IsSearch As Boolean = False

    ''' <summary>
    ''' 数学公式块
    ''' </summary>
    Private regMathBlock_ As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("\$\$[^\$]+\$\$")
    ''' <summary>
    ''' 数学公式行
    ''' </summary>
    Private regMathLine_ As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("\$[^\$]+\$")
    ''' <summary>
    ''' 数学公式对应关系：占位符与公式文本
    ''' </summary>
    Private listMath_ As New List(Of KeyValuePair(Of String, String))
    ''' <summary>
    ''' 拖动调整窗体大小时，鼠标的初始坐标
    ''' </summary>
    Private H_x As Integer
    ''' <summary>
    ''' 拖动调整窗体大小时，窗体 Left 或 Top 的初始值
    ''' </summary>
    Private H_x0 As Integer
    ''' <summary>
    ''' 拖动调整窗体大小时，窗体宽或高的初始值
    ''' </summary>
    Private H_w As Integer
    ''' <summary>
    ''' 页面的纯文本 (Mono only): Mono's WebBrowser has no engine on Linux and shows nothing, so
    ''' the page text is shown in this box over it.
    ''' </summary>
    Private PageText_ As RichTextBox

    ''' <summary>
    ''' Opens the folder holding FilePath in the shell with that file selected, through the
    ''' item-list functions wrapped in ModuleFun2. ThrowExceptionForHR turns a failing HRESULT from
    ''' SHOpenFolderAndSelectItems into an exception, which is caught, so only that case makes the
    ''' result False. The Finally block frees the item list whether or not the call failed.
    ''' </summary>
    Public Function GotoFileAndSelectFile(FilePath As String) As Boolean
        Dim pidl As IntPtr = ModuleFun2.ILCreateFromPathW(FilePath)
        Dim result As Boolean = True
        If pidl <> IntPtr.Zero Then
            Try
                System.Runtime.InteropServices.Marshal.ThrowExceptionForHR(ModuleFun2.SHOpenFolderAndSelectItems(pidl, 0, IntPtr.Zero, 0))
            Catch ex As Exception
                result = False
            Finally
                ModuleFun2.ILFree(pidl)
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Wraps a match of the comment pattern in a FONT tag using color4(0), unless the match already
    ''' sits inside a coloured span. Code still holds the input of the running Replace, because the
    ''' field is assigned only after Replace returns, so match.Index points into it. InStr is
    ''' 1-based, so match.Index + 2 starts the search at the match's second character.
    ''' </summary>
    Private Function Green(match As Text.RegularExpressions.Match) As String
        Dim endPos As Integer = InStr(match.Index + 2, Code, "</FONT>")
        Dim startPos As Integer = InStr(match.Index + 2, Code, "<FONT c")
        Dim s As String = match.Value
        ' A closing tag that comes before the next opening tag means the match is inside a span an
        ' earlier pass made. For example, in the red pass over <FONT color="x">//say "hi"</FONT>,
        ' both the quoted "x" and "hi" find </FONT> first, so they stay as they are.
        If endPos > 0 Then
            If startPos > 0 And startPos < endPos Then
                s = "<FONT color=""" & color4(0) & """>" & s & "</FONT>"
            End If
        Else
            s = "<FONT color=""" & color4(0) & """>" & s & "</FONT>"
        End If
        Return s
    End Function

    ''' <summary>
    ''' Same test as Green, for quoted strings, using color4(1). Green runs first, so quotes inside
    ''' comments and the quoted attribute values of Green's tags are left alone.
    ''' </summary>
    Private Function Red(match As Text.RegularExpressions.Match) As String
        Dim endPos As Integer = InStr(match.Index + 2, Code, "</FONT>")
        Dim startPos As Integer = InStr(match.Index + 2, Code, "<FONT c")
        Dim s As String = match.Value
        If endPos > 0 Then
            If startPos > 0 And startPos < endPos Then
                s = "<FONT color=""" & color4(1) & """>" & s & "</FONT>"
            End If
        Else
            s = "<FONT color=""" & color4(1) & """>" & s & "</FONT>"
        End If
        Return s
    End Function

    ''' <summary>
    ''' Same test as Green, using color4(2), for a word of two or more letters, digits or
    ''' underscores that is followed by optional spaces and an opening parenthesis, such as sin(.
    ''' </summary>
    Private Function DarkRed(match As Text.RegularExpressions.Match) As String
        Dim endPos As Integer = InStr(match.Index + 2, Code, "</FONT>")
        Dim startPos As Integer = InStr(match.Index + 2, Code, "<FONT c")
        Dim s As String = match.Value
        If endPos > 0 Then
            If startPos > 0 And startPos < endPos Then
                s = "<FONT color=""" & color4(2) & """>" & s & "</FONT>"
            End If
        Else
            s = "<FONT color=""" & color4(2) & """>" & s & "</FONT>"
        End If
        Return s
    End Function

    ''' <summary>
    ''' Same test as Green, using color4(3), for one or two CJK characters directly before a colon.
    ''' It runs last, so such labels inside comments, strings or calls keep the earlier colour.
    ''' </summary>
    Private Function Blue(match As Text.RegularExpressions.Match) As String
        Dim endPos As Integer = InStr(match.Index + 2, Code, "</FONT>")
        Dim startPos As Integer = InStr(match.Index + 2, Code, "<FONT c")
        Dim s As String = match.Value
        If endPos > 0 Then
            If startPos > 0 And startPos < endPos Then
                s = "<FONT color=""" & color4(3) & """>" & s & "</FONT>"
            End If
        Else
            s = "<FONT color=""" & color4(3) & """>" & s & "</FONT>"
        End If
        Return s
    End Function

    ''' <summary>
    ''' Every search hit becomes the marker #s#. Colorful later replaces each marker with a
    ''' highlighted copy of SearchText, so the page shows the typed term rather than the text the
    ''' pattern matched.
    ''' </summary>
    Private Function SearchCall(match As Text.RegularExpressions.Match) As String
        Return "#s#"
    End Function

    ''' <summary>
    ''' Hides a $$...$$ formula behind the key #mN#, where N is the list count before the add, so
    ''' keys run #m0#, #m1#, ... in match order; the stored text keeps its dollar signs. Colorful
    ''' puts these back only after escaping, colouring and link handling, so those steps never touch
    ''' formula text.
    ''' </summary>
    Private Function MathCallBlock(match As Text.RegularExpressions.Match) As String
        Dim key As String = "#m" & listMath_.Count.ToString() & "#"
        listMath_.Add(New KeyValuePair(Of String, String)(key, match.Value))
        Return key
    End Function

    ''' <summary>
    ''' Handles an inline formula. Mid drops the first and last character, so $a+b$ (length 5) gives
    ''' Mid(value, 2, 3) = a+b, which is stored as \(a+b\). It shares the #mN# numbering with
    ''' MathCallBlock because both read listMath_.Count.
    ''' </summary>
    Private Function MathCallLine(match As Text.RegularExpressions.Match) As String
        Dim key As String = "#m" & listMath_.Count.ToString() & "#"
        listMath_.Add(New KeyValuePair(Of String, String)(key, "\(" & Mid(match.Value, 2, match.Value.Length - 2) & "\)"))
        Return key
    End Function

    ''' <summary>
    ''' Turns the raw help text in Code into an HTML page, in place. The steps run in a fixed order:
    ''' hide formulas, mark search hits, hide brace links, swap markup characters for placeholders,
    ''' colour, convert whitespace, write entities, then restore links, hits and formulas. Callers
    ''' must put the file text in Code first and read the finished page from Code afterwards.
    ''' </summary>
    Private Sub Colorful()
        ' The Mono text box gets the plain file text, before any of the HTML work below.
        If PageText_ IsNot Nothing Then PageText_.Text = Code
        ' RegIndex counts the links RegLinkCall stores in LinkS during this call; it is run back
        ' down to zero when they are restored.
        RegIndex = 0
        listMath_.Clear()
        ' Block formulas go first, so the single-dollar pattern never reads a $$...$$ pair as two
        ' inline formulas.
        Code = regMathBlock_.Replace(Code, AddressOf MathCallBlock)
        Code = regMathLine_.Replace(Code, AddressOf MathCallLine)
        ' Runs only when the page is opened from the search results list.
        If IsSearch Then
            RegSearchIndex = 0
            ' Each <...> run on a line is swapped for an @n@ token, with its text kept in LinkS2,
            ' so hits inside angle brackets are not marked. The search itself also ignored this
            ' text, because Search and Search2 strip it before matching.
            Code = RegS.Replace(Code, AddressOf RegLinkCall2)
            ' The capture group keeps the delimiters in the array, so tokens and formula keys sit
            ' at odd indexes and only the even-indexed plain segments are searched: ab@0@cd splits
            ' into ab, @0@, cd. A pattern such as \d therefore cannot mark the digits inside a
            ' token.
            Dim segs() As String = System.Text.RegularExpressions.Regex.Split(Code, "(@\d+@|#m\d+#)")
            For k As Integer = 0 To segs.Length - 1 Step 2
                segs(k) = Reg_Search.Replace(segs(k), AddressOf SearchCall)
            Next
            Code = String.Join("", segs)
            ' Puts the angle-bracket text back before RegLink runs, because RegLinkCall reuses the
            ' same @n@ token form and starts again from @0@.
            While RegSearchIndex > 0
                RegSearchIndex -= 1
                Code = Code.Replace(LinkS2(0, RegSearchIndex), LinkS2(1, RegSearchIndex))
            End While
            ' Shrinks LinkS2 back to one slot; RegLinkCall2 grows it again on the next search
            ' page.
            ReDim LinkS2(1, 0)
        End If
        ' Brace links are cut out before escaping, because their text holds the < and > that
        ' separate the link text from the target.
        Code = RegLink.Replace(Code, AddressOf RegLinkCall)
        ' Ampersands and angle brackets become placeholders rather than entities here. That way
        ' the colouring regexes see no entity text, and the FONT tags they add are not escaped.
        ' The entities are written only after every tag is in place.
        Code = Code.Replace("&", "￥^")
        Code = Code.Replace("<", "$^")
        Code = Code.Replace(">", "-^")
        ' Comments are coloured first, then strings, calls and labels. Each later pass leaves text
        ' inside an earlier span alone (see Green), so a whole comment stays one colour.
        Code = reg_Green.Replace(Code, AddressOf Green)
        Code = reg_Red.Replace(Code, AddressOf Red)
        Code = reg_DarkRed.Replace(Code, AddressOf DarkRed)
        Code = reg_Blue.Replace(Code, AddressOf Blue)
        ' The space inside "<FONT color" is joined for a moment so the space-to-&nbsp; step below
        ' cannot break the tags.
        Code = Code.Replace("<FONT color", "<FONTcolor")
        ' A tab becomes six non-breaking spaces.
        Code = Code.Replace(vbTab, "&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp")
        ' Every space becomes &nbsp; so runs of spaces and indentation survive HTML whitespace
        ' collapsing.
        Code = Code.Replace(" ", "&nbsp;")
        Code = Code.Replace("<FONTcolor", "<FONT color")
        ' Carriage returns are dropped and each line feed starts a new zero-margin paragraph, so
        ' CRLF and LF files both give one paragraph per source line.
        Code = Code.Replace(vbCr, "")
        Code = Code.Replace(vbLf, "&nbsp<P style=""MARGIN:0cm 0cm 0pt"">")
        ' Placeholders turn into entities only now, once every added tag is already in the text.
        Code = Code.Replace("$^", "&lt;")
        Code = Code.Replace("-^", "&gt;")
        Code = Code.Replace("￥^", "&amp;")
        ' Restores links from the highest index down. An entry with empty link text becomes an
        ' image: {<pic.png>} gives <p><img src="pic.png">. Otherwise {Home<index.html>} gives an
        ' anchor with the text Home and the href index.html.
        While RegIndex > 0
            RegIndex -= 1
            If LinkS(1, RegIndex) = "" Then
                Code = Code.Replace(LinkS(0, RegIndex), "<p><img src=""" & LinkS(2, RegIndex) & """>")
            Else
                Code = Code.Replace(LinkS(0, RegIndex), "<A href=""" & LinkS(2, RegIndex) & """>" & LinkS(1, RegIndex) & "</A>")
            End If
        End While
        ' Each #s# marker left by SearchCall becomes SearchText in bold red on a yellow
        ' background.
        If IsSearch Then
            Code = Code.Replace("#s#", "<font color=""#ff0000"" style=""background-color: rgb(255, 255, 0);""><b>" & SearchText & "</b></font>")
        End If
        ' Formulas come back last, so their text is neither escaped nor coloured.
        For Each item As KeyValuePair(Of String, String) In listMath_
            Code = Code.Replace(item.Key, item.Value)
        Next
        ' The page font comes from FontColor, which Button1 and CloseOpen can change; the meta tag
        ' sets the page charset.
        Me.Code = "<div style=""MARGIN:0cm 0cm 0pt;FONT-FAMILY:" & FontColor.Name & ";FONT-SIZE:" & FontColor.Size.ToString() & "pt;""><meta http-equiv=""content-type"" content=""text/html;charset=gbk""/><P>" & Code & "</div>"
        ' LinkS is shrunk back to one slot for the next page.
        ReDim LinkS(2, 0)
        ' ModuleFun.ConstLatexLink is put in front only when this page had at least one formula.
        If listMath_.Count <> 0 Then
            Code = ModuleFun.ConstLatexLink & Code
        End If
    End Sub

    ''' <summary>
    ''' Evaluator for RegLink. LinkS.Length \ 3 is the number of slots in the second dimension. When
    ''' RegIndex reaches it, ReDim Preserve adds 16 more, and it may only resize this last
    ''' dimension. For {Home&lt;index.html&gt;} (length 18), IndexOf gives 5, so the text is Mid(s,
    ''' 2, 4) = Home. n then becomes 7 and the target is Mid(s, 7, 10) = index.html, which drops the
    ''' closing &gt; and }.
    ''' </summary>
    Private Function RegLinkCall(match As Text.RegularExpressions.Match) As String
        Dim n As Integer = LinkS.Length \ 3
        Dim s As String
        If RegIndex >= n Then
            n += 16
            ReDim Preserve LinkS(2, n)
        End If
        s = match.Value
        LinkS(0, RegIndex) = "@" & RegIndex.ToString() & "@"
        n = s.IndexOf("<")
        ' Braces without a < are left as they are. RegIndex does not move, so the next link
        ' overwrites the token written above.
        If n = -1 Then
            Return match.Value
        Else
            LinkS(1, RegIndex) = Mid(s, 2, n - 1)
            n += 2
            LinkS(2, RegIndex) = Mid(s, n, s.Length - n - 1)
            s = LinkS(0, RegIndex)
            RegIndex += 1
            Return s
        End If
    End Function

    Private Function RegLinkCall2(match As Text.RegularExpressions.Match) As String
        Dim n As Integer = LinkS2.Length \ 2
        Dim s As String
        If RegSearchIndex >= n Then
            n += 16
            ReDim Preserve LinkS2(1, n)
        End If
        s = match.Value
        LinkS2(0, RegSearchIndex) = "@" & RegSearchIndex.ToString() & "@"
        LinkS2(1, RegSearchIndex) = s
        s = LinkS2(0, RegSearchIndex)
        RegSearchIndex += 1
        Return s
    End Function

    ''' <summary>
    ''' Saves (IsClose True) or restores (False) the window size, the splitter position and the page
    ''' font in Set.ini under ApplicationPath, which is the Help folder once LoadInfo has run.
    ''' Saving writes five Key:value lines in UTF-8 and ignores write errors.
    ''' </summary>
    Private Sub CloseOpen(IsClose As Boolean)
        Dim content As String = ""
        Dim temp As String = ApplicationPath & "Set.ini"
        If IsClose Then
            content = content & "Width:" & Me.Width.ToString() & vbCrLf
            content = content & "Height:" & Me.Height.ToString() & vbCrLf
            content = content & "LeftSize:" & SplitContainer1.Panel1.Width.ToString() & vbCrLf
            content = content & "FontName:" & FontColor.FontFamily.Name & vbCrLf
            content = content & "FontSize:" & FontColor.Size.ToString() & vbCrLf
            Try
                My.Computer.FileSystem.WriteAllText(temp, content, False, System.Text.Encoding.UTF8)
            Catch ex As Exception
            End Try
        ElseIf My.Computer.FileSystem.FileExists(temp) Then
            Try
                ' The text is lowercased so the lowercase lookbehinds below match keys written in
                ' any case; this also lowercases the font name.
                content = My.Computer.FileSystem.ReadAllText(temp, My.Forms.FormNumber.Run_Function.GetFileEncoding(temp)).ToLower()
                Dim regWidth As New Text.RegularExpressions.Regex("(?<=width:)\d+")
                temp = regWidth.Match(content).Value
                Dim n As Integer
                If temp <> "" Then
                    n = CInt(temp)
                    ' Width is kept between 400 pixels and 80% of the screen width: on a
                    ' 1920-pixel screen, a saved 2000 becomes 1536 and a saved 300 becomes 400.
                    ' Height below works the same way.
                    If n > My.Computer.Screen.Bounds.Width * 0.8 Then
                        n = CInt(My.Computer.Screen.Bounds.Width * 0.8)
                    ElseIf n < 400 Then
                        n = 400
                    End If
                    Me.Width = n
                End If
                Dim regHeight As New Text.RegularExpressions.Regex("(?<=height:)\d+")
                temp = regHeight.Match(content).Value
                If temp <> "" Then
                    n = CInt(temp)
                    If n > My.Computer.Screen.Bounds.Height * 0.8 Then
                        n = CInt(My.Computer.Screen.Bounds.Height * 0.8)
                    ElseIf n < 400 Then
                        n = 400
                    End If
                    Me.Height = n
                End If
                Dim regLeft As New Text.RegularExpressions.Regex("(?<=leftsize:)\d+")
                temp = regLeft.Match(content).Value
                If temp <> "" Then
                    ' The splitter distance is used as saved, with no range check.
                    SplitContainer1.SplitterDistance = CInt(temp)
                End If
                ' In .NET the dot stops before a line feed but not before a carriage return, so
                ' with the CRLF lines written when saving, this match ends in a carriage return.
                Dim regFontName As New Text.RegularExpressions.Regex("(?<=fontname:).+")
                temp = regFontName.Match(content).Value
                Dim fontSize As Single
                Dim fontName As String
                If temp <> "" Then
                    fontName = temp
                Else
                    fontName = TreeView_Contents.Font.Name
                End If
                Dim regFontSize As New Text.RegularExpressions.Regex("(?<=fontsize:).+")
                temp = regFontSize.Match(content).Value
                If temp <> "" Then
                    ' The font is replaced only when a size is stored, and Mid drops the last
                    ' character of the name, the carriage return left by the match above. Any
                    ' exception on the way, such as an unparsable number, ends the restore
                    ' silently and leaves the later settings unchanged.
                    fontSize = CDbl(temp)
                    fontName = Mid(fontName, 1, fontName.Length - 1)
                    FontColor = New Font(fontName, fontSize, FontStyle.Regular)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds the contents tree from help.info and the alphabetical index from the Help folder. It
    ''' then leaves ApplicationPath pointing at the Help folder, which every later page path is
    ''' joined to.
    ''' </summary>
    Private Sub LoadInfo()
        Dim root As New TreeNode
        ' The program's own folder (also when a host program loads plugin.exe).
        ApplicationPath = My.Computer.FileSystem.GetFileInfo(GetType(FormHelp).Assembly.Location).DirectoryName & "\Calculator\"
        Dim fileName As String = ApplicationPath & "help.info"
        If My.Computer.FileSystem.FileExists(fileName) Then
            Dim regLines As New Text.RegularExpressions.Regex("\n+")
            ' help.info is flattened to one line: spaces are removed, each run of line feeds
            ' becomes a comma, carriage returns are removed, and then commas on either side of a
            ' bracket are removed. For example, Group[ / A:a / B:b / ] / C:c on separate lines
            ' becomes Group[A:a,B:b]C:c. Blank CRLF lines leave doubled commas, whose empty items
            ' CallRun skips.
            Dim s As String = My.Computer.FileSystem.ReadAllText(fileName, My.Forms.FormNumber.Run_Function.GetFileEncoding(fileName))
            s = s.Replace(" ", "")
            s = regLines.Replace(s, ",")
            s = s.Replace(vbCr, "")
            Dim regBefore As New Text.RegularExpressions.Regex(",(?=[\[\]])")
            s = regBefore.Replace(s, "")
            Dim regAfter As New Text.RegularExpressions.Regex("(?<=[\[\]]),")
            s = regAfter.Replace(s, "")
            CallRun(root, s)
            UpdateFunNum(root)
            ' The top-level nodes are copied out of the temporary root into an array and added in
            ' one call; root itself, whose text also got a count, is never shown.
            Dim nodes(root.Nodes.Count - 1) As TreeNode
            Dim i, j As Integer
            For i = 0 To root.Nodes.Count - 1
                nodes(i) = root.Nodes(i)
            Next
            TreeView_Contents.Nodes.AddRange(nodes)
            ' LoadF starts at i = -1 and leaves i at the last filled index slot. The loop below
            ' therefore adds i + 1 rows numbered from 1, and row j matches IndexName column j.
            i = -1
            LoadF(ApplicationPath & "Help\", i)
            ' One layout for the whole list (Mono lays it out again at every Add otherwise).
            ListView_Index.BeginUpdate()
            For j = 0 To i
                ListView_Index.Items.Add((j + 1).ToString())
                ListView_Index.Items(j).SubItems.Add(IndexName(2, j))
            Next
            ListView_Index.EndUpdate()
        End If
        ' This is appended whether or not help.info exists, so all later paths resolve under the
        ' Help folder.
        ApplicationPath &= "Help\"
    End Sub

    ''' <summary>
    ''' Counts the leaves under node recursively and appends the count to node's text when it is not
    ''' zero. A group with two leaf children shows Group(2), and a parent holding that group plus
    ''' one more leaf shows (3). Leaves themselves get no suffix.
    ''' </summary>
    Private Function UpdateFunNum(ByRef node As TreeNode) As Integer
        Dim count As Integer = 0
        For Each child As TreeNode In node.Nodes
            If child.Nodes.Count = 0 Then
                count += 1
            Else
                count += UpdateFunNum(child)
            End If
        Next
        If count <> 0 Then
            node.Text &= "(" & count.ToString() & ")"
        End If
        Return count
    End Function

    ''' <summary>
    ''' Walks folder f and its subfolders, taking only files whose name has no dot, and keeps
    ''' IndexName columns 0..i sorted by lowercase name with an insertion sort. The new entry is
    ''' written at i and swapped left while the name before it is greater: adding beta to alpha,
    ''' gamma swaps once with gamma and stops at alpha. Equal names stop the swap, so duplicates
    ''' keep the order found.
    ''' </summary>
    Private Sub LoadF(f As String, ByRef i As Integer)
        Dim k As Integer
        Dim file, lowerName, temp As String
        Dim info As FileInfo
        For Each file In My.Computer.FileSystem.GetFiles(f)
            info = My.Computer.FileSystem.GetFileInfo(file)
            If info.Name.IndexOf(".") = -1 Then
                lowerName = info.Name.ToLower()
                k = i
                i += 1
                ' IndexName grows by 100 slots when i passes IndexN; ReDim Preserve can change
                ' only this last dimension.
                If i > IndexN Then
                    IndexN += 100
                    ReDim Preserve IndexName(2, IndexN)
                End If
                IndexName(0, i) = lowerName
                IndexName(1, i) = file
                IndexName(2, i) = info.Name
                ' All three rows are swapped together, so the lowercase name, full path and
                ' display name stay in one column.
                While k >= 0
                    If lowerName >= IndexName(0, k) Then
                        Exit While
                    End If
                    temp = IndexName(0, k)
                    IndexName(0, k) = IndexName(0, k + 1)
                    IndexName(0, k + 1) = temp
                    temp = IndexName(1, k)
                    IndexName(1, k) = IndexName(1, k + 1)
                    IndexName(1, k + 1) = temp
                    temp = IndexName(2, k)
                    IndexName(2, k) = IndexName(2, k + 1)
                    IndexName(2, k + 1) = temp
                    k -= 1
                End While
            End If
        Next
        ' Subfolders are walked after the files of this folder, but the sort spans the entries of
        ' all folders.
        For Each file In My.Computer.FileSystem.GetDirectories(f)
            LoadF(file, i)
        Next
    End Sub

    ''' <summary>
    ''' Adds one node to Fnode per bracket group and per plain item in s0. Text before a colon is
    ''' the node text, and text after it becomes the ToolTipText, which the form uses as the page
    ''' path under Help. An item with more than one colon gets no tooltip.
    ''' </summary>
    Private Sub CallRun(ByRef Fnode As TreeNode, ByRef s0 As String)
        Dim s As String
        Dim items(0) As String
        Dim parts(0) As String
        Dim n As Integer
        Dim node As TreeNode
        ' reg uses .NET balancing groups (Open), so a group match spans its whole bracket pair,
        ' nested brackets included, and only top-level groups are found here. For Group[A:a,B:b]
        ' (length 14) the [ is at index 5, so the name part is Mid(s, 1, 5) = Group. n then
        ' becomes 7, and Mid(s, 7, 7) = A:a,B:b is the inner text that is recursed into for the
        ' children.
        For Each m As Text.RegularExpressions.Match In reg.Matches(s0)
            s = m.Value
            n = s.IndexOf("[")
            parts = Mid(s, 1, n).Split(":"c)
            node = New TreeNode
            node.Text = parts(0)
            If parts.Length = 2 Then
                node.ToolTipText = parts(1)
            End If
            n += 2
            CallRun(node, Mid(s, n, s.Length - n))
            Fnode.Nodes.Add(node)
        Next
        ' With the groups cut out, what is left is the comma list of leaf items at this level; a
        ' trailing comma is dropped and empty items are skipped.
        s = reg.Replace(s0, "")
        If s.EndsWith(",") Then
            s = Mid(s, 1, s.Length - 1)
        End If
        items = s.Split(","c)
        For n = 0 To items.Length - 1
            parts = items(n).Split(":"c)
            If parts(0) <> "" Then
                node = New TreeNode
                node.Text = parts(0)
                If parts.Length = 2 Then
                    node.ToolTipText = parts(1)
                End If
                Fnode.Nodes.Add(node)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Redraws the whole container after the splitter moves.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        SplitContainer1.Refresh()
    End Sub

    ''' <summary>
    ''' Depth-first search for the first node whose lowercased ToolTipText equals s, which callers
    ''' pass already lowercased. f is a late-bound Object, so the same code takes the TreeView and
    ''' each TreeNode, since both have Nodes. IsOpen is cleared before selecting because AfterSelect
    ''' then loads the page through DocumentText, and the Navigated handler must not act on that
    ''' load. DoEvents lets pending messages run before the selection changes.
    ''' </summary>
    Private Function FindNode(ByRef f As Object, ByRef s As String) As Boolean
        For Each node As TreeNode In f.Nodes
            If node.ToolTipText.ToLower() = s Then
                IsOpen = False
                Application.DoEvents()
                TreeView_Contents.SelectedNode = node
                node.EnsureVisible()
                Return True
            End If
            If FindNode(node, s) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Scans the index from the last entry back and takes the first one whose lowercased full path
    ''' ends with s. It switches to the index tab, clears the current selection and selects that
    ''' entry, and the selection handler loads the page. Returns False when nothing matches.
    ''' </summary>
    Private Function FindIndex(ByRef s As String) As Boolean
        Dim n As Integer = ListView_Index.Items.Count
        While n > 0
            n -= 1
            If IndexName(1, n).ToLower().EndsWith(s) Then
                TabControl1.SelectedIndex = 1
                Application.DoEvents()
                If ListView_Index.SelectedItems.Count <> 0 Then
                    ListView_Index.SelectedItems(0).Selected = False
                End If
                ListView_Index.Items(n).Selected = True
                ListView_Index.Items(n).EnsureVisible()
                IsOpen = False
                Return True
            End If
        End While
        Return False
    End Function

    ''' <summary>
    ''' Opens the page named in SetText by trying, in order: a contents node whose tooltip matches,
    ''' an index entry whose path ends with it, and finally a file of that name under Help. That
    ''' file is loaded directly and becomes the next history entry, and SetText then holds the full
    ''' path. An empty SetText shows nothing.
    ''' </summary>
    Private Sub LoadShow()
        If SetText <> "" Then
            If Not FindNode(TreeView_Contents, SetText.ToLower()) Then
                If Not FindIndex(SetText.ToLower()) Then
                    SetText = ApplicationPath & SetText
                    If My.Computer.FileSystem.FileExists(SetText) Then
                        Code = My.Computer.FileSystem.ReadAllText(SetText, My.Forms.FormNumber.Run_Function.GetFileEncoding(SetText))
                        Colorful()
                        WebBrowser_Obj.DocumentText = Code
                        Code = ""
                        PageCurrentIndex += 1
                        PageLink(PageCurrentIndex) = SetText
                        PageSum = PageCurrentIndex
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setup order matters. Fonts come first, since FontColor starts as the tree font. LoadInfo
    ''' fills the tree and index and sets ApplicationPath. CloseOpen then reads Set.ini from that
    ''' path and may replace FontColor. LoadShow comes last, once the colours, the empty history
    ''' (PageCurrentIndex = -1) and the Mono text box are in place.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Button_Down.Font = New Font(My.Forms.FormNumber.ContextMenuStrip11.Font.FontFamily, Button_Down.Font.Size)
        Button_Up.Font = Button_Down.Font
        Button1.Font = Button_Down.Font
        Button2.Font = Button1.Font
        TabControl1.Font = New Font(Button1.Font.FontFamily, TabControl1.Font.Size)
        ListView_Index.Font = New Font(Button1.Font.FontFamily, ListView_Index.Font.Size)
        TreeView_Contents.Font = ListView_Index.Font
        ListView_Search.Font = ListView_Index.Font
        CheckBox_Reg.Font = ListView_Index.Font
        CheckBox_Search2.Font = ListView_Index.Font
        TextBox_Index.Font = ListView_Index.Font
        FontColor = TreeView_Contents.Font
        LoadInfo()
        CloseOpen(False)
        WebBrowser_Obj.DocumentText = ""
        color4(0) = "#009900"
        color4(1) = "#ee2200"
        color4(2) = "#aa00bb"
        color4(3) = "#222299"
        PageCurrentIndex = -1
        ' SearchIndex gets one slot per index entry, the most a full search can find.
        ReDim SearchIndex(ListView_Index.Items.Count - 1)
        ' Under Mono, a read-only text box covering the browser shows the page text (see
        ' PageText_).
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            PageText_ = New RichTextBox With {.ReadOnly = True, .BorderStyle = BorderStyle.None, .Font = FontColor,
                .Bounds = WebBrowser_Obj.Bounds, .Anchor = WebBrowser_Obj.Anchor}
            SplitContainer1.Panel2.Controls.Add(PageText_)
            PageText_.BringToFront()
        End If
        LoadShow()
        ' Centring uses the size that CloseOpen may have restored.
        Hei_Size = Me.Height
        Me.Left = CInt((My.Computer.Screen.WorkingArea.Width - Me.Width) / 2)
        Me.Top = CInt((My.Computer.Screen.WorkingArea.Height - Me.Height) / 2)
    End Sub

    ''' <summary>
    ''' Loads the page named by the selected node's tooltip, a path under Help. Selecting the page
    ''' that is already current is skipped as long as something is shown, and that early exit leaves
    ''' the display unchanged. A node without a tooltip, or whose file is missing, shows a blank
    ''' page.
    ''' </summary>
    Private Sub TreeView_Contents_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView_Contents.AfterSelect
        If TreeView_Contents.SelectedNode.ToolTipText <> "" Then
            Dim fileName As String = ApplicationPath & TreeView_Contents.SelectedNode.ToolTipText
            If My.Computer.FileSystem.FileExists(fileName) Then
                If PageCurrentIndex <> -1 AndAlso (PageLink(PageCurrentIndex) = fileName And If(PageText_ Is Nothing, WebBrowser_Obj.DocumentText, PageText_.Text) <> "") Then
                    Exit Sub
                End If
                Code = My.Computer.FileSystem.ReadAllText(fileName, My.Forms.FormNumber.Run_Function.GetFileEncoding(fileName))
                Colorful()
                ' PageLink.Length is one past the last index, so when the next slot would fall
                ' outside the array, 1000 more slots are added.
                If PageCurrentIndex + 1 = PageLink.Length Then
                    ReDim Preserve PageLink(PageLink.Length + 1000)
                End If
                PageCurrentIndex += 1
                PageLink(PageCurrentIndex) = fileName
                ' PageSum follows the new entry, so any forward history past it is dropped.
                PageSum = PageCurrentIndex
            Else
                Code = ""
            End If
        Else
            Code = ""
        End If
        WebBrowser_Obj.DocumentText = Code
        Code = ""
    End Sub

    ''' <summary>
    ''' Row indexes of ListView_Index match IndexName columns because LoadInfo added the rows in
    ''' sorted order. Unlike the tree handler, the same-page check here does not also look at what
    ''' is shown.
    ''' </summary>
    Private Sub ListView_Index_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_Index.SelectedIndexChanged
        If ListView_Index.SelectedItems.Count > 0 Then
            Dim fileName As String = IndexName(1, ListView_Index.SelectedItems(0).Index)
            If My.Computer.FileSystem.FileExists(fileName) Then
                If PageCurrentIndex <> -1 AndAlso PageLink(PageCurrentIndex) = fileName Then
                    Exit Sub
                End If
                Code = My.Computer.FileSystem.ReadAllText(fileName, My.Forms.FormNumber.Run_Function.GetFileEncoding(fileName))
                Colorful()
                If PageCurrentIndex + 1 = PageLink.Length Then
                    ReDim Preserve PageLink(PageLink.Length + 1000)
                End If
                PageCurrentIndex += 1
                PageLink(PageCurrentIndex) = fileName
                PageSum = PageCurrentIndex
            Else
                Code = ""
            End If
            WebBrowser_Obj.DocumentText = Code
            Code = ""
        End If
    End Sub

    ''' <summary>
    ''' Acts only while IsOpen is set. FindNode, FindIndex and the back and forward buttons clear it
    ''' before loading pages themselves, and it is cleared at once here so navigations this handler
    ''' starts are not handled again.
    ''' </summary>
    Private Sub WebBrowser_Obj_Navigated(sender As Object, e As WebBrowserNavigatedEventArgs) Handles WebBrowser_Obj.Navigated
        If IsOpen Then
            IsOpen = False
            OpenSum = 0
            Dim url As String = e.Url.ToString().ToLower()
            If url = "blank" Then
                IsOpen = True
                Exit Sub
            End If
            ' Mid from character 7 removes the six characters of about:, so about:fun\sin leaves
            ' fun\sin.
            If url.StartsWith("about:") Then
                url = Mid(url, 7, url.Length - 6)
            End If
            ' Web addresses go to the browser itself; DocumentCompleted later decides what to do
            ' with them.
            If url.StartsWith("http") Or url.StartsWith("www.") Then
                WebBrowser_Obj.Navigate(url)
            ElseIf url.EndsWith(".html") Or url.EndsWith(".htm") Then
                Dim fileName As String = My.Forms.FormNumber.ApplicationDirectoryName & url
                If My.Computer.FileSystem.FileExists(fileName) Then
                    Process.Start(fileName)
                    Code = My.Computer.FileSystem.ReadAllText(PageLink(PageCurrentIndex), My.Forms.FormNumber.Run_Function.GetFileEncoding(PageLink(PageCurrentIndex)))
                    Colorful()
                    WebBrowser_Obj.DocumentText = Code
                    WebBrowser_Obj.Refresh()
                    Code = ""
                    Exit Sub
                End If
                WebBrowser_Obj.Navigate(url)
            Else
                ' Anything else is taken as a help page path under Help. FindNew first selects it
                ' in the visible tab, whose handler may load it and push it to history. If the
                ' current entry moved and now equals the target, the work is done.
                Dim pageBefore As Integer = PageCurrentIndex
                FindNew(url)
                url = ApplicationPath & url
                If PageCurrentIndex <> pageBefore AndAlso String.Equals(PageLink(PageCurrentIndex), url, StringComparison.OrdinalIgnoreCase) Then
                    Exit Sub
                End If
                If My.Computer.FileSystem.FileExists(url) Then
                    Code = My.Computer.FileSystem.ReadAllText(url, My.Forms.FormNumber.Run_Function.GetFileEncoding(url))
                    Colorful()
                    WebBrowser_Obj.DocumentText = Code
                    WebBrowser_Obj.Refresh()
                    Code = ""
                Else
                    ' No such file exists, so IsOpen is set again for later clicks and history is
                    ' unchanged.
                    IsOpen = True
                    Exit Sub
                End If
            End If
            ' A target equal to the current entry is not pushed twice. Otherwise it is pushed and
            ' forward history is dropped, the same as in the selection handlers.
            If PageCurrentIndex <> -1 AndAlso String.Equals(PageLink(PageCurrentIndex), url, StringComparison.OrdinalIgnoreCase) Then
                Exit Sub
            End If
            If PageCurrentIndex + 1 = PageLink.Length Then
                ReDim Preserve PageLink(PageLink.Length + 1000)
            End If
            PageCurrentIndex += 1
            PageLink(PageCurrentIndex) = url
            PageSum = PageCurrentIndex
        End If
    End Sub

    ''' <summary>
    ''' Selects the entry for path s in whichever tab is showing: tab 0 is the contents tree, tab 1
    ''' the index, and any other the search results, where SearchIndex maps each row to its
    ''' IndexName column. Selecting fires that list's handler, which loads the page unless it is
    ''' already current.
    ''' </summary>
    Private Sub FindNew(ByRef s As String)
        If TabControl1.SelectedIndex = 0 Then
            FindNode(TreeView_Contents, s)
        ElseIf TabControl1.SelectedIndex = 1 Then
            FindIndex(s)
        Else
            Dim n As Integer = ListView_Search.Items.Count
            While n > 0
                n -= 1
                If IndexName(1, SearchIndex(n)).ToLower().EndsWith(s) Then
                    If ListView_Search.SelectedItems.Count <> 0 Then
                        ListView_Search.SelectedItems(0).Selected = False
                    End If
                    Application.DoEvents()
                    ListView_Search.Items(n).Selected = True
                    ListView_Search.Items(n).EnsureVisible()
                    Exit Sub
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Pages never open in a new window; the request is cancelled and IsOpen is set again.
    ''' </summary>
    Private Sub WebBrowser_Obj_NewWindow(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles WebBrowser_Obj.NewWindow
        e.Cancel = True
        IsOpen = True
    End Sub

    ''' <summary>
    ''' IsOpen is set again after every completed document. OpenSum counts completions since the
    ''' Navigated handler last reset it, and the browser is stopped each time.
    ''' </summary>
    Private Sub WebBrowser_Obj_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser_Obj.DocumentCompleted
        IsOpen = True
        OpenSum += 1
        WebBrowser_Obj.Stop()
        ' On the second completion, if the current history entry is a web address, it is handed to
        ' Process.Start and history steps back one entry; errors from Process.Start are ignored.
        ' The previous entry is then redrawn and selected through FindNew if it is a local file,
        ' or navigated to if it is a web address.
        If OpenSum > 1 Then
            OpenSum = 0
            Dim link As String = PageLink(PageCurrentIndex)
            If link.StartsWith("http") Or link.StartsWith("www") Then
                Try
                    Process.Start(PageLink(PageCurrentIndex))
                Catch ex As Exception
                End Try
                If PageCurrentIndex > 0 Then
                    PageSum -= 1
                    PageCurrentIndex -= 1
                    link = PageLink(PageCurrentIndex)
                    If My.Computer.FileSystem.FileExists(link) Then
                        Code = My.Computer.FileSystem.ReadAllText(link, My.Forms.FormNumber.Run_Function.GetFileEncoding(link))
                        Colorful()
                        WebBrowser_Obj.DocumentText = Code
                        Code = ""
                        ' Mid strips ApplicationPath, so FindNew gets the path relative to Help,
                        ' the form that the tooltip and index suffix checks use: ...\Help\fun\sin
                        ' becomes fun\sin.
                        link = Mid(link, ApplicationPath.Length + 1, link.Length - ApplicationPath.Length).ToLower()
                        FindNew(link)
                    ElseIf link.ToLower().StartsWith("www") Or link.ToLower().StartsWith("http") Then
                        IsOpen = False
                        WebBrowser_Obj.Navigate(link)
                    End If
                End If
            End If
            OpenSum = 0
        End If
    End Sub

    ''' <summary>
    ''' Steps back one entry without changing PageSum, so Button_Down can return to it. A local file
    ''' is drawn and selected in the side list; PageCurrentIndex already points at it, so the
    ''' same-page checks in the selection handlers treat it as current. A web address is navigated
    ''' with IsOpen cleared, so the Navigated handler does not push it again. Other entries only
    ''' move the position.
    ''' </summary>
    Private Sub Button_Up_Click(sender As Object, e As EventArgs) Handles Button_Up.Click
        If PageCurrentIndex > 0 Then
            PageCurrentIndex -= 1
            Dim link As String = PageLink(PageCurrentIndex)
            If My.Computer.FileSystem.FileExists(link) Then
                Code = My.Computer.FileSystem.ReadAllText(link, My.Forms.FormNumber.Run_Function.GetFileEncoding(link))
                Colorful()
                WebBrowser_Obj.DocumentText = Code
                Code = ""
                link = Mid(link, ApplicationPath.Length + 1, link.Length - ApplicationPath.Length).ToLower()
                FindNew(link)
            ElseIf link.ToLower().StartsWith("www") Or link.ToLower().StartsWith("http") Then
                IsOpen = False
                WebBrowser_Obj.Navigate(link)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Steps forward while there is an entry past the current one (up to PageSum); loading works as
    ''' in Button_Up_Click.
    ''' </summary>
    Private Sub Button_Down_Click(sender As Object, e As EventArgs) Handles Button_Down.Click
        If PageCurrentIndex < PageSum And PageCurrentIndex >= 0 Then
            PageCurrentIndex += 1
            Dim link As String = PageLink(PageCurrentIndex)
            If My.Computer.FileSystem.FileExists(link) Then
                Code = My.Computer.FileSystem.ReadAllText(link, My.Forms.FormNumber.Run_Function.GetFileEncoding(link))
                Colorful()
                WebBrowser_Obj.DocumentText = Code
                Code = ""
                link = Mid(link, ApplicationPath.Length + 1, link.Length - ApplicationPath.Length).ToLower()
                FindNew(link)
            ElseIf link.ToLower().StartsWith("www") Or link.ToLower().StartsWith("http") Then
                IsOpen = False
                WebBrowser_Obj.Navigate(link)
            End If
        End If
    End Sub

    ''' <summary>
    ''' After a new font is chosen, the current page is drawn again. Moving the position forward one
    ''' and calling Button_Up_Click moves it back to the same entry and redraws it with the new
    ''' FontColor.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim dialog As New FontDialog
        dialog.Font = FontColor
        If dialog.ShowDialog() = DialogResult.OK Then
            FontColor = dialog.Font
            If PageCurrentIndex <> -1 Then
                PageCurrentIndex += 1
                Button_Up_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The emptiness check uses the text with spaces removed and, when FormNumber.IsUseCov is set,
    ''' with full-width characters narrowed by StrConv. The search itself uses the text as typed.
    ''' </summary>
    Private Sub Button_Search_Click(sender As Object, e As EventArgs) Handles Button_Search.Click
        Dim s As String = ComboBox_Search.Text
        s = s.Replace(" ", "")
        If My.Forms.FormNumber.IsUseCov Then
            s = StrConv(s, VbStrConv.Narrow)
        End If
        If s = "" Then
            MessageBox.Show("本程序不对空字符串进行搜索")
            Exit Sub
        End If
        s = ComboBox_Search.Text
        ' Adds the term to the drop-down unless it is already there. n = 1 marks a hit, even one
        ' at index 0, and a loop that runs out ends with n = 0.
        Dim n As Integer = ComboBox_Search.Items.Count
        While n > 0
            n -= 1
            If ComboBox_Search.Items(n) = s Then
                n = 1
                Exit While
            End If
        End While
        If n < 1 Then
            ComboBox_Search.Items.Add(s)
        End If
        ' With CheckBox_Search2 ticked, the search runs only over the current results.
        If CheckBox_Search2.Checked Then
            Search2(s)
        Else
            Search(s)
        End If
    End Sub

    ''' <summary>
    ''' Searches again within the current result list. last is taken before the list is cleared,
    ''' since Clear resets the count. SearchIndex is compacted in place, and n never passes i, so no
    ''' unread entry is overwritten: results 4, 9, 12 where only 9 and 12 match become 9, 12. Rows
    ''' are renumbered from 1.
    ''' </summary>
    Private Sub Search2(s As String)
        Dim i, n As Integer
        Dim last As Integer = ListView_Search.Items.Count - 1
        n = -1
        ListView_Search.Items.Clear()
        SearchText = s
        ' Without the regex box ticked, the term only gets (?i) for case-insensitive matching, so
        ' it is still read as a pattern. A pattern that will not parse shows a message and leaves
        ' the results list empty.
        If Not CheckBox_Reg.Checked Then
            s = "(?i)" & s
        End If
        Try
            Reg_Search = New Text.RegularExpressions.Regex(s)
        Catch ex As Exception
            MessageBox.Show("本程序不支持此字符串的搜索")
            Exit Sub
        End Try
        For i = 0 To last
            s = IndexName(1, SearchIndex(i))
            s = My.Computer.FileSystem.ReadAllText(s, My.Forms.FormNumber.Run_Function.GetFileEncoding(s))
            ' Text inside <...> on a line is removed before matching; this is the same span
            ' Colorful protects when marking hits.
            s = RegS.Replace(s, "")
            If Reg_Search.IsMatch(s) Then
                n += 1
                SearchIndex(n) = SearchIndex(i)
                ListView_Search.Items.Add((n + 1).ToString())
                ListView_Search.Items(n).SubItems.Add(IndexName(2, SearchIndex(i)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches every index file and lists each hit. SearchIndex(n) records the IndexName column of
    ''' result row n, which the results handlers and Search2 read.
    ''' </summary>
    Private Sub Search(s As String)
        Dim i, n As Integer
        Dim last As Integer = ListView_Index.Items.Count - 1
        n = -1
        ListView_Search.Items.Clear()
        SearchText = s
        If Not CheckBox_Reg.Checked Then
            s = "(?i)" & s
        End If
        Try
            Reg_Search = New Text.RegularExpressions.Regex(s)
        Catch ex As Exception
            MessageBox.Show("本程序不支持此字符串的搜索")
            Exit Sub
        End Try
        For i = 0 To last
            s = My.Computer.FileSystem.ReadAllText(IndexName(1, i), My.Forms.FormNumber.Run_Function.GetFileEncoding(IndexName(1, i)))
            s = RegS.Replace(s, "")
            If Reg_Search.IsMatch(s) Then
                n += 1
                SearchIndex(n) = i
                ListView_Search.Items.Add((n + 1).ToString())
                ListView_Search.Items(n).SubItems.Add(IndexName(2, i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens a search result with IsSearch set only around Colorful, so hit marking, which uses
    ''' Reg_Search from the last search, applies only to pages opened from this list. History is
    ''' pushed as in the other selection handlers.
    ''' </summary>
    Private Sub ListView_Search_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_Search.SelectedIndexChanged
        If ListView_Search.SelectedItems.Count > 0 Then
            Dim fileName As String = IndexName(1, SearchIndex(ListView_Search.SelectedItems(0).Index))
            If My.Computer.FileSystem.FileExists(fileName) Then
                If PageCurrentIndex <> -1 AndAlso PageLink(PageCurrentIndex) = fileName Then
                    Exit Sub
                End If
                Code = My.Computer.FileSystem.ReadAllText(fileName, My.Forms.FormNumber.Run_Function.GetFileEncoding(fileName))
                IsSearch = True
                Colorful()
                IsSearch = False
                If PageCurrentIndex + 1 >= PageLink.Length Then
                    ReDim Preserve PageLink(PageLink.Length + 1000)
                End If
                PageCurrentIndex += 1
                PageLink(PageCurrentIndex) = fileName
                PageSum = PageCurrentIndex
            Else
                Code = ""
            End If
            WebBrowser_Obj.DocumentText = Code
            Code = ""
        End If
    End Sub

    ''' <summary>
    ''' Picks a resize mode as the cursor enters the left panel; corner is the panel's bottom-left
    ''' point on screen. Within 6 pixels of its left edge, or left of it, the window is resized
    ''' horizontally from the left, and within 6 pixels of its bottom, vertically. The starting
    ''' mouse coordinate and the window's Left or Top and width or height are recorded for the drag,
    ''' and H_x holds X or Y depending on the mode.
    ''' </summary>
    Private Sub SplitContainer1_Panel1_MouseEnter(sender As Object, e As EventArgs) Handles SplitContainer1.Panel1.MouseEnter
        Dim corner As Point = SplitContainer1.Panel1.PointToScreen(New Point(0, SplitContainer1.Panel1.Height))
        If MousePosition.X <= corner.X + 6 Then
            Me.Cursor = Cursors.SizeWE
            H_x0 = Me.Left
            H_x = MousePosition.X
            H_w = Me.Width
        ElseIf MousePosition.Y >= corner.Y - 6 Then
            Me.Cursor = Cursors.SizeNS
            H_x0 = Me.Top
            H_x = MousePosition.Y
            H_w = Me.Height
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub SplitContainer1_Panel1_MouseLeave(sender As Object, e As EventArgs) Handles SplitContainer1.Panel1.MouseLeave, SplitContainer1.Panel2.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Dragging from the left edge moves Left by the mouse offset and changes Width by the opposite
    ''' amount, so the right edge stays put: from Left 100 and Width 800, moving 20 pixels left
    ''' gives Left 80 and Width 820. A vertical drag changes Height only. DoEvents lets the window
    ''' repaint during the drag.
    ''' </summary>
    Private Sub SplitContainer1_Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles SplitContainer1.Panel1.MouseMove
        If e.Button = MouseButtons.Left Then
            If Me.Cursor = Cursors.SizeWE Then
                Dim dx As Integer = MousePosition.X - H_x
                Me.Left = H_x0 + dx
                Me.Width = H_w - dx
                Application.DoEvents()
            ElseIf Me.Cursor = Cursors.SizeNS Then
                Dim dy As Integer = MousePosition.Y - H_x
                Me.Height = H_w + dy
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the left panel, using the right panel's bottom-right corner: near its right edge
    ''' the window is resized horizontally, and near its bottom vertically.
    ''' </summary>
    Private Sub SplitContainer1_Panel2_MouseEnter(sender As Object, e As EventArgs) Handles SplitContainer1.Panel2.MouseEnter
        Dim corner As Point = SplitContainer1.Panel2.PointToScreen(New Point(SplitContainer1.Panel2.Width, SplitContainer1.Panel2.Height))
        If MousePosition.X >= corner.X - 6 Then
            Me.Cursor = Cursors.SizeWE
            H_x0 = Me.Left
            H_x = MousePosition.X
            H_w = Me.Width
        ElseIf MousePosition.Y >= corner.Y - 6 Then
            Me.Cursor = Cursors.SizeNS
            H_x0 = Me.Top
            H_x = MousePosition.Y
            H_w = Me.Height
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Both modes here keep Left and Top fixed and grow the size by the mouse offset.
    ''' </summary>
    Private Sub SplitContainer1_Panel2_MouseMove(sender As Object, e As MouseEventArgs) Handles SplitContainer1.Panel2.MouseMove
        If e.Button = MouseButtons.Left Then
            If Me.Cursor = Cursors.SizeWE Then
                Dim dx As Integer = MousePosition.X - H_x
                Me.Width = H_w + dx
                Application.DoEvents()
            ElseIf Me.Cursor = Cursors.SizeNS Then
                Dim dy As Integer = MousePosition.Y - H_x
                Me.Height = H_w + dy
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the form again and hides the tray icon.
    ''' </summary>
    Private Sub NotifyIcon1_MouseClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseClick
        MyBase.Show()
        NotifyIcon1.Visible = False
    End Sub

    ''' <summary>
    ''' Draws a selected node itself, with a DarkKhaki background and black text at the node's
    ''' top-left corner; other nodes are left to default drawing.
    ''' </summary>
    Private Sub TreeView_Contents_DrawNode(sender As Object, e As DrawTreeNodeEventArgs) Handles TreeView_Contents.DrawNode
        If e.Node.IsSelected Then
            e.Graphics.FillRectangle(Brushes.DarkKhaki, e.Bounds)
            e.Graphics.DrawString(e.Node.Text, TreeView_Contents.Font, Brushes.Black, e.Bounds.Location)
        Else
            e.DrawDefault = True
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead for the index: the text is lowercased, its spaces are removed and, when IsUseCov
    ''' is set, it is narrowed. The first entry whose lowercase name starts with it is selected,
    ''' which loads its page; because the names are sorted, that is the alphabetically first match.
    ''' </summary>
    Private Sub TextBox_Index_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Index.TextChanged
        Dim s As String = TextBox_Index.Text.Replace(" ", "").ToLower()
        If My.Forms.FormNumber.IsUseCov Then
            s = StrConv(s, VbStrConv.Narrow)
        End If
        If s <> "" Then
            For i As Integer = 0 To ListView_Index.Items.Count - 1
                If IndexName(0, i).StartsWith(s) Then
                    If ListView_Index.SelectedItems.Count <> 0 Then
                        ListView_Index.SelectedItems(0).Selected = False
                    End If
                    Application.DoEvents()
                    ListView_Index.Items(i).Selected = True
                    ListView_Index.Items(i).EnsureVisible()
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shared by both lists: selected rows get a DarkKhaki background with default text drawing.
    ''' </summary>
    Private Sub ListView_Index_DrawSubItem(sender As Object, e As DrawListViewSubItemEventArgs) Handles ListView_Index.DrawSubItem, ListView_Search.DrawSubItem
        If e.Item.Selected Then
            e.Graphics.FillRectangle(Brushes.DarkKhaki, e.Bounds)
            e.DrawText()
        Else
            e.DrawDefault = True
        End If
    End Sub

    ''' <summary>
    ''' In the tree, stepping back goes to the previous sibling, then to the parent; from the first
    ''' top-level node it wraps to the deepest last descendant of the last top-level node. Stepping
    ''' forward goes to the first child, then the next sibling, then the next sibling of the nearest
    ''' ancestor that has one, and otherwise wraps to the first top-level node. With nothing
    ''' selected, either key picks the first node or row.
    ''' </summary>
    Private Sub WebBrowser_Obj_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles WebBrowser_Obj.PreviewKeyDown
        Dim n As Integer
        Dim node As TreeNode
        ' Left/Up step back and Right/Down step forward, in whichever tab is showing. The lists
        ' wrap at both ends.
        If e.KeyValue = Keys.Left Or e.KeyValue = Keys.Up Then
            If TabControl1.SelectedIndex = 0 Then
                If TreeView_Contents.Nodes.Count <> 0 Then
                    Application.DoEvents()
                    If TreeView_Contents.SelectedNode Is Nothing Then
                        TreeView_Contents.SelectedNode = TreeView_Contents.Nodes(0)
                    ElseIf TreeView_Contents.SelectedNode.PrevNode IsNot Nothing Then
                        TreeView_Contents.SelectedNode = TreeView_Contents.SelectedNode.PrevNode
                    ElseIf TreeView_Contents.SelectedNode.Level <> 0 Then
                        TreeView_Contents.SelectedNode = TreeView_Contents.SelectedNode.Parent
                    Else
                        ' Follows the last child at each level down to a leaf.
                        n = TreeView_Contents.Nodes.Count - 1
                        node = TreeView_Contents.Nodes(n)
                        n = node.Nodes.Count
                        While n <> 0
                            node = node.Nodes(n - 1)
                            n = node.Nodes.Count
                        End While
                        TreeView_Contents.SelectedNode = node
                    End If
                    TreeView_Contents.SelectedNode.EnsureVisible()
                End If
            ElseIf TabControl1.SelectedIndex = 2 Then
                If ListView_Search.SelectedItems.Count = 0 Then
                    If ListView_Search.Items.Count <> 0 Then
                        Application.DoEvents()
                        ListView_Search.Items(0).Selected = True
                        ListView_Search.Items(0).EnsureVisible()
                    End If
                Else
                    n = ListView_Search.SelectedItems(0).Index
                    ListView_Search.SelectedItems(0).Selected = False
                    Application.DoEvents()
                    If n = 0 Then
                        n = ListView_Search.Items.Count - 1
                    Else
                        n -= 1
                    End If
                    ListView_Search.Items(n).Selected = True
                    ListView_Search.Items(n).EnsureVisible()
                End If
            ElseIf TabControl1.SelectedIndex = 1 Then
                If ListView_Index.SelectedItems.Count = 0 Then
                    If ListView_Index.Items.Count <> 0 Then
                        Application.DoEvents()
                        ListView_Index.Items(0).Selected = True
                        ListView_Index.Items(0).EnsureVisible()
                    End If
                Else
                    n = ListView_Index.SelectedItems(0).Index
                    ListView_Index.SelectedItems(0).Selected = False
                    Application.DoEvents()
                    If n = 0 Then
                        n = ListView_Index.Items.Count - 1
                    Else
                        n -= 1
                    End If
                    ListView_Index.Items(n).Selected = True
                    ListView_Index.Items(n).EnsureVisible()
                End If
            End If
        ElseIf e.KeyValue = Keys.Right Or e.KeyValue = Keys.Down Then
            If TabControl1.SelectedIndex = 0 Then
                If TreeView_Contents.Nodes.Count <> 0 Then
                    Application.DoEvents()
                    If TreeView_Contents.SelectedNode Is Nothing Then
                        TreeView_Contents.SelectedNode = TreeView_Contents.Nodes(0)
                    ElseIf TreeView_Contents.SelectedNode.Nodes.Count <> 0 Then
                        TreeView_Contents.SelectedNode = TreeView_Contents.SelectedNode.Nodes(0)
                    ElseIf TreeView_Contents.SelectedNode.NextNode IsNot Nothing Then
                        TreeView_Contents.SelectedNode = TreeView_Contents.SelectedNode.NextNode
                    Else
                        ' Climbs until an ancestor has a next sibling or the top level is reached.
                        node = TreeView_Contents.SelectedNode
                        While node.Level <> 0
                            node = node.Parent
                            If node.NextNode IsNot Nothing Then
                                Exit While
                            End If
                        End While
                        If node.NextNode IsNot Nothing Then
                            TreeView_Contents.SelectedNode = node.NextNode
                        Else
                            TreeView_Contents.SelectedNode = TreeView_Contents.Nodes(0)
                        End If
                    End If
                    TreeView_Contents.SelectedNode.EnsureVisible()
                End If
            ElseIf TabControl1.SelectedIndex = 2 Then
                If ListView_Search.SelectedItems.Count = 0 Then
                    If ListView_Search.Items.Count <> 0 Then
                        Application.DoEvents()
                        ListView_Search.Items(0).Selected = True
                        ListView_Search.Items(0).EnsureVisible()
                    End If
                Else
                    n = ListView_Search.SelectedItems(0).Index
                    ListView_Search.SelectedItems(0).Selected = False
                    Application.DoEvents()
                    If n = ListView_Search.Items.Count - 1 Then
                        n = 0
                    Else
                        n += 1
                    End If
                    ListView_Search.Items(n).Selected = True
                    ListView_Search.Items(n).EnsureVisible()
                End If
            ElseIf TabControl1.SelectedIndex = 1 Then
                If ListView_Index.SelectedItems.Count = 0 Then
                    If ListView_Index.Items.Count <> 0 Then
                        Application.DoEvents()
                        ListView_Index.Items(0).Selected = True
                        ListView_Index.Items(0).EnsureVisible()
                    End If
                Else
                    n = ListView_Index.SelectedItems(0).Index
                    ListView_Index.SelectedItems(0).Selected = False
                    Application.DoEvents()
                    If n = ListView_Index.Items.Count - 1 Then
                        n = 0
                    Else
                        n += 1
                    End If
                    ListView_Index.Items(n).Selected = True
                    ListView_Index.Items(n).EnsureVisible()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hands a fixed web address to Process.Start, which opens it with the system's default
    ''' handler.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Process.Start("www.help-portal.example")
    End Sub

    ''' <summary>
    ''' Double-clicking a node whose page file exists shows that file selected in the shell's folder
    ''' window.
    ''' </summary>
    Private Sub TreeView_Contents_DoubleClick(sender As Object, e As EventArgs) Handles TreeView_Contents.DoubleClick
        If TreeView_Contents.SelectedNode IsNot Nothing Then
            Dim fileName As String = ApplicationPath & TreeView_Contents.SelectedNode.ToolTipText
            If My.Computer.FileSystem.FileExists(fileName) Then
                GotoFileAndSelectFile(fileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the tree double-click, for the selected index entry.
    ''' </summary>
    Private Sub ListView_Index_DoubleClick(sender As Object, e As EventArgs) Handles ListView_Index.DoubleClick
        If ListView_Index.SelectedItems.Count > 0 Then
            Dim fileName As String = IndexName(1, ListView_Index.SelectedItems(0).Index)
            If My.Computer.FileSystem.FileExists(fileName) Then
                GotoFileAndSelectFile(fileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the tree double-click; the row is mapped through SearchIndex to its IndexName
    ''' column.
    ''' </summary>
    Private Sub ListView_Search_DoubleClick(sender As Object, e As EventArgs) Handles ListView_Search.DoubleClick
        If ListView_Search.SelectedItems.Count > 0 Then
            Dim fileName As String = IndexName(1, SearchIndex(ListView_Search.SelectedItems(0).Index))
            If My.Computer.FileSystem.FileExists(fileName) Then
                GotoFileAndSelectFile(fileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the window while Ctrl and the left button are both down, by the cursor's offset from
    ''' where Ctrl was pressed. With the window at (200, 150) and the cursor at (500, 400) when Ctrl
    ''' went down, a cursor now at (530, 380) puts the window at (230, 130).
    ''' </summary>
    Private Sub TreeView_Contents_MouseMove(sender As Object, e As MouseEventArgs) Handles TreeView_Contents.MouseMove, ListView_Index.MouseMove, TabPage3.MouseMove, ListView_Search.MouseMove
        If MouseLeftDown And CtrlDown Then
            Me.Left = MeLocation.X + System.Windows.Forms.Cursor.Position.X - MouseLocation.X
            Me.Top = MeLocation.Y + System.Windows.Forms.Cursor.Position.Y - MouseLocation.Y
        End If
    End Sub

    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown, TreeView_Contents.KeyDown, ListView_Index.KeyDown, ListView_Search.KeyDown
        ' The cursor and window positions are kept as the start of a Ctrl-drag move.
        If e.KeyValue = Keys.ControlKey Then
            If MouseLeftDown Then
                Me.Cursor = Cursors.SizeAll
            End If
            CtrlDown = True
            MouseLocation = System.Windows.Forms.Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
        Else
            ' Any other key leaves drag mode. The move cursor is shown only while both Ctrl and
            ' the left button are down, so it is reset only in that case.
            If CtrlDown And MouseLeftDown Then
                Me.Cursor = Cursors.Default
            End If
            CtrlDown = False
        End If
    End Sub

    ''' <summary>
    ''' Releasing any key ends drag mode.
    ''' </summary>
    Private Sub Form1_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp, TreeView_Contents.KeyUp, ListView_Index.KeyUp, ListView_Search.KeyUp
        If MouseLeftDown And CtrlDown Then
            Me.Cursor = Cursors.Default
        End If
        CtrlDown = False
    End Sub

    ''' <summary>
    ''' Redraws the browser after a size change.
    ''' </summary>
    Private Sub FormHelp_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        WebBrowser_Obj.Refresh()
    End Sub

    ''' <summary>
    ''' Leaving the form clears both drag flags, so a button or key released outside it cannot leave
    ''' drag mode on.
    ''' </summary>
    Private Sub Form1_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        MouseLeftDown = False
        CtrlDown = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Releasing the mouse ends a Ctrl-drag; the cursor returns to default only if it had been
    ''' changed.
    ''' </summary>
    Private Sub TreeView_Contents_MouseUp(sender As Object, e As MouseEventArgs) Handles TreeView_Contents.MouseUp, ListView_Index.MouseUp, TabPage3.MouseUp, ListView_Search.MouseUp
        If CtrlDown And MouseLeftDown Then
            Me.Cursor = Cursors.Default
        End If
        MouseLeftDown = False
    End Sub

    ''' <summary>
    ''' Pressing the mouse on the lists, the tree or the search tab arms the drag; if Ctrl is
    ''' already down, the move cursor shows at once.
    ''' </summary>
    Private Sub TreeView_Contents_MouseDown(sender As Object, e As MouseEventArgs) Handles TreeView_Contents.MouseDown, ListView_Index.MouseDown, TabPage3.MouseDown, ListView_Search.MouseDown
        MouseLeftDown = True
        If CtrlDown Then
            Me.Cursor = Cursors.SizeAll
        End If
    End Sub

    ''' <summary>
    ''' Enter in the search box runs the search button's handler.
    ''' </summary>
    Private Sub ComboBox_Search_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBox_Search.KeyDown
        If e.KeyValue = Keys.Enter Then
            Button_Search_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub SplitContainer1_Panel2_MouseUp(sender As Object, e As MouseEventArgs) Handles SplitContainer1.Panel2.MouseUp, SplitContainer1.Panel1.MouseUp
        If Me.Height <> Hei_Size Then
            Hei_Size = Hei_Size
        End If
    End Sub

End Class
