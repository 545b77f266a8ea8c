' Implements four command handlers of the numeric form. Each handler takes string arguments and
' resolves each one either as the name of a stored symbol, reading its value vector from
' SymValue_, or as a literal. The real work is then handed to Run_Function or ModuleFun. WinRAR
' pairs source and archive paths to compress or extract and reports a success count;
' CompileVBNETCode gathers code text or .vb files into one compile and reports 1 or 0;
' ReflectionNET inspects an assembly file or a stored object's type; Ping fills the result vectors
' named in Names. Results are shown through ShowMatrix, DispSyms or DispSymVector, and errors
' through DispContant.
Imports System.Text

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' K counts the calls to Run_Function.WinRAR that returned True and is shown at the end. Each
    ''' early Exit Sub that follows a DispContant message skips that display, so nothing is shown
    ''' for a rejected call. isCompress is ByRef but is only read.
    ''' </summary>
    Private Sub WinRAR(ByVal src As String, ByVal rar As String, ByVal winrarPath As String, ByRef isCompress As Boolean)
        '第一个参数为需要压缩或者解压的文件或者目录名称，第二个参数为压缩的目标目录（文件），如src=d:\dd1.doc，rar=“”，则压缩为d:\dd1.doc.rar；第2个参数如果为目录（目录存在），取src的文件名＋后缀名.rar,如d:\，则压缩为d:\dd1.doc.rar 第4个参数指示压缩或解压缩，true为压缩
        '第三个参数为winrar的安装路径
        Dim T_Num As Integer = GetSymIndex(src), Tr_Num As Integer = GetSymIndex(rar), K As Integer = 0
        ' T_Num and Tr_Num are -1 when the argument is not a symbol name, and then the argument
        ' string itself is used as the path.
        Dim I As Integer, llen As Integer
        ' A symbol name given for the WinRAR path is replaced by that symbol's first value; a
        ' literal path or an empty string is passed on unchanged.
        If winrarPath <> "" Then
            Dim t_win As Integer = GetSymIndex(winrarPath)
            If t_win <> -1 Then
                winrarPath = SymValue_(t_win).ArryValue.item(0)
            End If
        End If
        ' Compression has three cases: a vector source with a vector target, a vector source with
        ' one target, and a single source.
        If isCompress Then
            '压缩方式
            If T_Num <> -1 AndAlso SymValue_(T_Num).ArryValue.count <> 1 Then
                '第1个参数是向量，每个对象都作为一个目录或者文件压缩
                If Tr_Num <> -1 AndAlso SymValue_(Tr_Num).ArryValue.count <> 1 Then
                    '目的压缩文件或者目录也是向量，则遍历
                    If SymValue_(Tr_Num).ArryValue.count <> SymValue_(T_Num).ArryValue.count Then
                        ' The vectors must pair element for element; for example, 3 sources and 2
                        ' targets stop here before any archive is made.
                        DispContant("第1、2个参数向量个数不一致", False)
                        Exit Sub
                    End If
                    llen = SymValue_(T_Num).ArryValue.count - 1
                    I = 0
                    Do While I <= llen
                        '遍历
                        src = SymValue_(T_Num).ArryValue.Item(I)
                        rar = SymValue_(Tr_Num).ArryValue.Item(I)
                        ' Each target is resolved on its own. An empty target gives src + ".rar",
                        ' so "d:\dd1.doc" becomes "d:\dd1.doc.rar". An existing directory gets the
                        ' archive placed inside it, and any other value is used as the archive
                        ' file name as given.
                        If rar = "" Then
                            '目的压缩文件名为空  使用默认的方式
                            rar = src + ".rar"
                        ElseIf My.Computer.FileSystem.DirectoryExists(rar) Then
                            '是目录
                            If Not rar.EndsWith("\") Then
                                '判断是不是\结尾的，否则添加 \
                                rar = rar + "\" + GetFileOrDirectoryName(src) + ".rar"
                            Else
                                rar = rar + GetFileOrDirectoryName(src) + ".rar"
                            End If
                        End If
                        If Run_Function.WinRAR(winrarPath, src, rar, True) Then
                            K += 1
                        End If
                        I += 1
                    Loop
                Else
                    ' With one target, an empty value means each source gets its own archive
                    ' beside it; any other value must be an existing directory.
                    If Tr_Num <> -1 Then
                        '变量个数为1 认为是目录
                        rar = SymValue_(Tr_Num).ArryValue.item(0)
                    End If
                    If rar = "" Then
                        '目的压缩文件名为空  使用默认的方式
                        llen = SymValue_(T_Num).ArryValue.count - 1
                        I = 0
                        Do While I <= llen
                            src = SymValue_(T_Num).ArryValue.Item(I)
                            If Run_Function.WinRAR(winrarPath, src, src + ".rar", True) Then
                                K += 1
                            End If
                            I += 1
                        Loop
                    Else
                        If Not My.Computer.FileSystem.DirectoryExists(rar) Then
                            DispContant("第2个参数有误", False)
                            Exit Sub
                        End If
                        ' Adding the trailing backslash once lets every loop step build directory
                        ' + name + ".rar"; for example, "d:\out" becomes "d:\out\" before the
                        ' names are appended.
                        If Not rar.EndsWith("\") Then
                            '判断是不是\结尾的，否则添加 \
                            rar += "\"
                        End If
                        llen = SymValue_(T_Num).ArryValue.count - 1
                        I = 0
                        Do While I <= llen
                            src = SymValue_(T_Num).ArryValue.Item(I)
                            If Run_Function.WinRAR(winrarPath, src, rar + GetFileOrDirectoryName(src) + ".rar", True) Then
                                K += 1
                            End If
                            I += 1
                        Loop
                    End If
                End If
            Else
                ' A single source is either a literal or a symbol whose count is exactly 1 here,
                ' so Item(0) is its only value.
                If T_Num <> -1 Then
                    '是变量，获取目录信息
                    src = SymValue_(T_Num).ArryValue.Item(0)
                End If
                If Tr_Num <> -1 Then
                    rar = SymValue_(Tr_Num).ArryValue.item(0)
                End If
                If rar = "" Then
                    '目的压缩文件名为空  使用默认的方式
                    rar = src + ".rar"
                End If
                If Run_Function.WinRAR(winrarPath, src, rar, True) Then
                    ' Only one archive is attempted in this case, so K is set rather than
                    ' incremented.
                    K = 1
                End If
            End If
        Else
            '解压方式
            If T_Num <> -1 AndAlso SymValue_(T_Num).ArryValue.Count <> 1 Then
                '第1个参数是向量，与第2个参数一一对应
                If Tr_Num = -1 OrElse SymValue_(T_Num).ArryValue.Count <> SymValue_(Tr_Num).ArryValue.Count Then
                    ' Extracting a vector of sources needs a symbol of the same length for the
                    ' archives; a literal archive (Tr_Num = -1) is rejected here as well.
                    DispContant("第1,2个参数向量大小不一致", False)
                    Exit Sub
                End If
                llen = SymValue_(T_Num).ArryValue.count - 1
                I = 0
                Do While I <= llen
                    '遍历
                    src = SymValue_(T_Num).ArryValue.Item(I)
                    rar = SymValue_(Tr_Num).ArryValue.Item(I)
                    If Not My.Computer.FileSystem.FileExists(rar) OrElse src = "" OrElse My.Computer.FileSystem.DirectoryExists(src) Then
                        If Run_Function.WinRAR(winrarPath, src, rar, False) Then
                            K += 1
                        End If
                    End If
                    I += 1
                Loop
            Else
                If T_Num <> -1 Then
                    src = SymValue_(T_Num).ArryValue.Item(0)
                End If
                ' An empty destination is still passed as src = "" to Run_Function.WinRAR. A
                ' literal archive must exist or the call stops with a message, while in a vector
                ' any missing archive file is skipped silently.
                If src = "" Then
                    '目标为空
                    If Tr_Num = -1 Then
                        '目标为文件名称
                        If Not My.Computer.FileSystem.FileExists(rar) Then
                            DispContant("第1个参数有误", False)
                            Exit Sub
                        End If
                        If Run_Function.WinRAR(winrarPath, src, rar, False) Then
                            K = 1
                        End If
                    Else
                        '目的是变量 是向量
                        llen = SymValue_(Tr_Num).ArryValue.count - 1
                        I = 0
                        Do While I <= llen
                            '遍历
                            rar = SymValue_(Tr_Num).ArryValue.Item(I)
                            If My.Computer.FileSystem.FileExists(rar) Then
                                If Run_Function.WinRAR(winrarPath, src, rar, False) Then
                                    K += 1
                                End If
                            End If
                            I += 1
                        Loop
                    End If
                Else
                    '目标不为空
                    If My.Computer.FileSystem.DirectoryExists(src) Then
                        '目标是文件夹
                        ' A literal archive name is one archive, as in the branch above.
                        If Tr_Num = -1 Then
                            If My.Computer.FileSystem.FileExists(rar) AndAlso Run_Function.WinRAR(winrarPath, src, rar, False) Then K = 1
                        End If
                        ' Setting llen to -1 for a literal archive keeps the loop from running, so
                        ' SymValue_(-1) is never indexed. For a symbol, every archive file that
                        ' exists is extracted into the same folder.
                        llen = If(Tr_Num = -1, -1, SymValue_(Tr_Num).ArryValue.count - 1)
                        I = 0
                        Do While I <= llen
                            '遍历
                            rar = SymValue_(Tr_Num).ArryValue.Item(I)
                            If My.Computer.FileSystem.FileExists(rar) Then
                                If Run_Function.WinRAR(winrarPath, src, rar, False) Then
                                    K += 1
                                End If
                            End If
                            I += 1
                        Loop
                    Else
                        ' A non-empty destination that is not an existing directory is rejected
                        ' before any extraction.
                        DispContant("第2个参数有误", False)
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' The displayed value is the number of successful operations, which can be 0 when every
        ' call failed.
        ShowMatrix(K, 0)
    End Sub
    ''' <summary>
    ''' Returns nothing directly; the outcome is shown as 1 or 0, and on failure the compiler's
    ''' error text may also be stored, as handled at the end.
    ''' </summary>
    Private Sub CompileVBNETCode(ByVal code As String, ByVal path As String)
        '编译vb.net语言，第一个参数可以为代码或者文件，为空时选择.vb文件；第二个为输出的exe、dll文件名称，如果为空则弹出保存对话框，vbcode函数vbcode("code","path")
        '返回值为1表示正确执行，0表示有错误
        Dim T_Num As Integer = GetSymIndex(code), llen As Integer, I As Integer
        Dim strtemp(0) As String, T_b As Boolean
        If T_Num = -1 Then
            strtemp(0) = code
        Else
            I = SymValue_(T_Num).ArryValue.count - 1
            ' A count of 0 gives ReDim strtemp(-1), an empty array. That leaves T_b True below, so
            ' the file dialog opens.
            ReDim strtemp(I)
            llen = strtemp.Length - 1
            I = 0
            Do While I <= llen
                strtemp(I) = SymValue_(T_Num).ArryValue.Item(I)
                I += 1
            Loop
        End If
        '必须全部是为空才说明没有输入 输入的可能为一对双引号，不过这应该无所谓，毕竟这个代码出现的概率性太小
        T_b = True

        ' Input counts as given as soon as any entry is non-empty; only an all-empty list falls
        ' through to the dialog.
        llen = strtemp.Length - 1 : T_Num = 0
        Do While T_Num <= llen
            If strtemp(T_Num) <> "" Then
                T_b = False
                Exit Do
            End If
            T_Num += 1
        Loop
        If T_b Then
            Dim OpenFileDialog1 As New OpenFileDialog
            OpenFileDialog1.Multiselect = True '允许打开多个文件
            OpenFileDialog1.Filter = "*.vb|*.vb"
            If OpenFileDialog1.ShowDialog <> DialogResult.OK Then
                Exit Sub
            End If
            ' The selected file names replace the empty inputs, and each is read as a file below.
            T_Num = OpenFileDialog1.FileNames.Length - 1
            ReDim strtemp(T_Num)
            llen = strtemp.Length - 1
            T_Num = 0
            Do While T_Num <= llen
                strtemp(T_Num) = OpenFileDialog1.FileNames(T_Num)
                T_Num += 1
            Loop
        End If

        T_Num = GetSymIndex(path)
        '第2个参数是保存的文件的名称
        If T_Num <> -1 Then
            path = SymValue_(T_Num).ArryValue.Item(0)
        End If
        Dim str As New StringBuilder
        For T_Num = 0 To strtemp.Length - 1
            str.Append(vbCrLf)
            '每段前要添加回车，因为有可能文件内容在最后一行有注释，这样添加回车后，就可以去除对其它文件影响
            If My.Computer.FileSystem.FileExists(strtemp(T_Num)) Then
                ' An entry that names an existing file is replaced by its text, read with the
                ' encoding chosen by Run_Function.GetFileEncoding. Any other entry is taken as
                ' source code itself, so a mix of files and code strings compiles as one unit.
                str.Append(My.Computer.FileSystem.ReadAllText(strtemp(T_Num), Run_Function.GetFileEncoding(strtemp(T_Num))))
            Else
                str.Append(strtemp(T_Num))
            End If
        Next
        If path = "" Then
            Dim OpenFileDialog1 As New SaveFileDialog
            OpenFileDialog1.Filter = "*.exe|*.exe|*.dll|*.dll"
            If OpenFileDialog1.ShowDialog <> DialogResult.OK Then
                Exit Sub
            End If
            path = OpenFileDialog1.FileName
        End If
        Dim okb As Double = 1.0R
        Dim [assembly] As System.Reflection.Assembly = Nothing
        ' RunVBCode receives the joined text and the output path. Its return string is stored back
        ' in code, where empty means success; the ByRef assembly is not used afterwards.
        code = ModuleFun.RunVBCode(str.ToString(), [assembly], path)
        ' Length is converted to Boolean, so any non-zero length, meaning any error text, sets the
        ' result to 0.
        If code.Length Then okb = 0.0R
        ShowMatrix(okb, 0)
        ' The error text is appended to the second output symbol only when the command names one;
        ' the 0 result has already been shown by then.
        If okb < 1.0R Then
            If Names.Length > 1 Then
                T_Num = SymIndex(Names(1))
                SymValue_(T_Num).ArryValue.Add(code)
                DispSyms(T_Num)
            End If
        End If
    End Sub
    Private Sub ReflectionNET(ByVal f As String, ByRef e As KeyEventArgs)
        ' An object name takes priority. Only when GetObjIndex returns -1 is f tried as a symbol
        ' and then as a file path.
        Dim I As Integer = GetObjIndex(f)
        If I = -1 Then
            '变量或  符号
            I = GetSymIndex(f)
            If I <> -1 Then
                '是符号
                f = SymValue_(I).ArryValue.Item(0)
            End If
            ' An empty path, either literal or from the symbol's first value, opens a picker for
            ' .exe or .dll files; cancelling exits without output.
            If f = "" Then
                Dim op1 As New OpenFileDialog
                op1.Filter = "*.exe;*.dll|*.exe;*.dll"
                If op1.ShowDialog <> DialogResult.OK Then
                    Exit Sub
                Else
                    f = op1.FileName
                End If
            ElseIf Not My.Computer.FileSystem.FileExists(f) Then
                '否则是错误 文件不存在
                DispContant("文件不存在:" + f, False)
                Exit Sub
            End If
            ' Only failure produces output here (0); success leaves the display to
            ' Run_Function.ReflectionNET.
            If Run_Function.ReflectionNET(f) Then
            Else
                ShowMatrix(0.0R, 0)
                Exit Sub
            End If
        Else
            If Run_Function.ReflectionNET(ObjVar_(I).Value.GetType, ObjVar_(I).name) Then
            Else
                ShowMatrix(0.0R, 0)
                Exit Sub
            End If
        End If
        ' e is Nothing when the call did not come from a key handler. Otherwise the key press is
        ' suppressed and a line break is appended to the editor instead.
        If Not e Is Nothing Then
            e.SuppressKeyPress = True
            RichTextBox_math1.AppendText(vbCrLf)
        End If
    End Sub
    Private Sub Ping(ByVal a As String, ByVal t As String, ByVal tn As String)
        'ping地址，并且返回ping是否成功，第一个参数为地址 或者sym变量，第二个参数为超时时间 可以为空
        '第3个参数为ping包的大小
        'd=ping("","2000","")获取ping是否成功
        Dim I As Integer = GetSymIndex(a), Tout As Integer = 200, Num As Integer = 32
        Dim ss(0) As String
        tn = getSymMatrix(tn)
        ' TryParse leaves 0 on failure, so both non-numeric text such as "abc" and values below 1
        ' such as "-5" fall back to 32 bytes.
        Integer.TryParse(tn, Num) : If Num < 1 Then Num = 32
        If I = -1 Then
            '非变量
            ss(0) = a
        Else
            ' Only the first value of a symbol is pinged, because ss always holds exactly one
            ' address.
            ss(0) = SymValue_(I).ArryValue.Item(0)
        End If
        ' An empty timeout keeps 200. A failed parse resets it to 200, because TryParse would
        ' otherwise have left 0.
        If t <> "" Then
            t = getSymMatrix(t)
            If Integer.TryParse(t, Tout) = False Then Tout = 200
        End If

        Dim addr As New ArrayList, ping1 As New ArrayList, pi As New ArrayList
        ' Run_Function.PingFun fills three parallel lists: addresses, success results and further
        ' per-host data.
        Run_Function.PingFun(ss, Tout, Num, addr, ping1, pi)
        '主机地址
        I = SymIndex(Names(0))
        ' The list object itself is assigned to the symbol. Names(0) must exist, while the second
        ' and third vectors are filled only when the command names them.
        SymValue_(I).ArryValue = addr
        DispSymVector(I)
        If Names.Length > 1 Then
            '向量2 ping是否成功 为小时什么原因失败
            I = SymIndex(Names(1))
            SymValue_(I).ArryValue = ping1
            DispSymVector(I)
        End If
        If Names.Length > 2 Then
            '向量3 ping是否成功 为小时什么原因失败
            I = SymIndex(Names(2))
            SymValue_(I).ArryValue = pi
            DispSymVector(I)
        End If
    End Sub
End Class
