' Runs the form's commands for external programs, text files, file dialogs, matrix counting and
' intersection, and native library calls. Each command resolves its string arguments the same way:
' a name found by GetSymIndex is replaced by the first item of that symbol's list, and a name
' found by GetMathIndex is read as a matrix from Math1. Results go into the symbol named by
' Names(0) and are shown with DispSyms, DispSymVector or ShowMatrix. Argument errors are reported
' through DispContant. RunCommand_Call borrows the shared History string as an output buffer and
' restores it before it returns.
Partial Public Class FormNumber
    Inherits Form

#Region "变量定义"
#End Region

    ''' <summary>
    ''' Resolves the path, the arguments and the wait flag, then hands them to RunCommand_Call. An
    ''' empty path opens a file picker, and cancelling it ends the command without any result.
    ''' </summary>
    Private Sub RunCommand(ObjPath As String, ObjCommand As String, isWaitExit As String)
        Dim Index As Integer
        Dim k As Object
        Dim isWait As Boolean = True
        If ObjPath = "" Then
            Dim tt As New OpenFileDialog
            tt.Filter = "*.exe|*.exe|*.*|*.*"
            If tt.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
            ObjPath = tt.FileName
        Else
            ' A path given as a symbol name becomes that symbol's first item; any other text is
            ' used literally as the path.
            Index = Me.GetSymIndex(ObjPath)
            If Index <> -1 Then
                ObjPath = SymValue_(Index).ArryValue.Item(0)
            End If
        End If
        ' A symbol used as the arguments is joined from all its items with single spaces, e.g.
        ' items a, b and c give "a b c".
        Index = GetSymIndex(ObjCommand)
        If Index <> -1 Then
            ObjCommand = SymValue_(Index).ArryValue.Item(0)
            For k = 1 To SymValue_(Index).ArryValue.Count - 1
                ObjCommand += " " + SymValue_(Index).ArryValue.Item(k)
            Next
        End If
        ' The sequence ":_/" is turned back into "://" in both path and arguments, so URLs can be
        ' written in that form.
        ObjPath = ObjPath.Replace(":_/", "://")
        ObjCommand = ObjCommand.Replace(":_/", "://")

        ' Wait flag: a matrix name takes its top-left element, an integer is used as is, and any
        ' other text counts as 1. Only zero turns waiting off, and an empty flag keeps waiting on.
        If isWaitExit <> "" Then
            Index = GetMathIndex(isWaitExit)
            If Index <> -1 Then
                Index = CInt(Math1(Index).K1(0, 0))
            ElseIf Integer.TryParse(isWaitExit, Index) = False Then
                Index = 1
            End If
            isWait = Index <> 0
        End If
        RunCommand_Call(ObjPath, ObjCommand, isWait)
    End Sub

    Private Sub RunCommand_Call(ObjPath As String, ObjCommand As String, isWait As Boolean)
        ' History is saved in Sb1 and cleared so that RunCommand_EventHandler can collect output
        ' lines into it; it is restored at the end of the method.
        Dim Sb1 As String = Me.History, Err As Integer, e As Exception, Index As Integer
        Me.History = ""
        Dim p As Process = Nothing, si As ProcessStartInfo = New ProcessStartInfo(ObjPath)
        si.Arguments = ObjCommand
        ' Redirecting standard output and standard error requires UseShellExecute to be False.
        si.UseShellExecute = False
        si.RedirectStandardOutput = True '将输出信息重定向
        si.RedirectStandardError = True '将输出信息重定向
        si.CreateNoWindow = True '不显示程序窗口
        si.RedirectStandardError = True
        si.WindowStyle = ProcessWindowStyle.Hidden
        Try
            ' A start failure sets Err to 1, which skips output capture and appends nothing to the
            ' result symbol.
            p = Process.Start(si)
        Catch re As Exception
            Err = 1
        End Try
        If Err <> 1 Then
            AddHandler p.OutputDataReceived, AddressOf RunCommand_EventHandler
            ' Standard output is read line by line through events while standard error is read to
            ' its end in the background, so neither pipe can fill up and block the child process.
            p.BeginOutputReadLine()
            Dim errText As System.Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync()
            ' Without waiting, the exit code is read only if the process has already ended, and
            ' History holds only the lines received so far.
            If isWait = True Then p.WaitForExit()
            If p.HasExited Then Err = p.ExitCode
            ' On a nonzero exit code, the captured output is replaced by the error text, which
            ' waits until standard error is closed.
            If Err <> 0 Then
                Me.History = errText.Result
            End If
            ' Trailing line breaks are trimmed, e.g. "ok" followed by two CRLFs becomes "ok".
            Do While Me.History.EndsWith(vbCrLf)
                Me.History = Mid(Me.History, 1, Me.History.Length - vbCrLf.Length)
            Loop
            p.Close()
            ' The captured text is appended as a new item to the symbol named by Names(0).
            Index = SymIndex(Me.Names(0))
            Me.SymValue_(Index).ArryValue.Add(Me.History)
            Me.DispSyms(Index)
        End If
        ' A second output name receives a status: 1 when Err is 0 (the process exited with code 0
        ' or had not yet exited), otherwise 0, including a failed start.
        If Me.Names.Length > 1 Then
            If Err <> 0 Then
                Err = 0
            Else
                Err = 1
            End If
            Me.ShowMatrix(Err, 1)
        End If
        Me.History = Sb1
    End Sub

    Private Sub RunCommand_EventHandler(Sender As Object, e As System.Diagnostics.DataReceivedEventArgs)
        ' In VB, Nothing compares equal to "", so empty lines and the end-of-stream event are both
        ' dropped; every other line is appended with CRLF.
        If e.Data = "" Then Return
        Me.History &= e.Data & vbCrLf
    End Sub

    ''' <summary>
    ''' Writes each argument after the first as one block of the file named by the first argument,
    ''' with blocks separated by CRLF. Shows 1 on success, or 0 when the dialog is cancelled or the
    ''' file cannot be created.
    ''' </summary>
    Private Sub WriteText(arry As String())
        Dim txt As String = arry(0), i, j, k, longi, indx, m As Integer
        Dim temp As Byte() = {0}, tempMatrix As Matrix, sf As SaveFileDialog, fo As System.IO.FileStream
        longi = arry.Length - 1
        i = GetSymIndex(txt)
        If i <> -1 Then txt = SymValue_(i).ArryValue.Item(0)
        ' An empty file name opens a save dialog; cancelling it shows 0.
        If txt = "" Then
            sf = New SaveFileDialog
            sf.Filter = "*.txt|*.txt|*.csv|*.csv|*.*|*.*"
            If sf.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                m = 0
                Me.ShowMatrix(m, 0)
                Return
            End If
            txt = sf.FileName
            If My.Computer.FileSystem.FileExists(txt) = True Then My.Computer.FileSystem.DeleteFile(txt)
        Else
            ' An existing file is deleted so that the append stream starts empty. A missing one is
            ' created first, which tests that the path is writable before anything is written.
            If My.Computer.FileSystem.FileExists(txt) = True Then
                My.Computer.FileSystem.DeleteFile(txt)
            Else
                Try
                    My.Computer.FileSystem.WriteAllText(txt, "", False)
                Catch ee As Exception
                    m = 0
                    Me.ShowMatrix(m, 0)
                    Return
                End Try
            End If
        End If
        fo = New System.IO.FileStream(txt, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite)
        For i = 1 To longi
            ' Each item is written as a symbol's first item, else as a matrix in CSV form, else as
            ' the literal text, always encoded as UTF-8.
            indx = GetSymIndex(arry(i))
            If indx <> -1 Then
                temp = System.Text.Encoding.UTF8.GetBytes(SymValue_(indx).ArryValue.item(0))
                fo.Write(temp, 0, temp.Length)
            Else
                k = GetMathIndex(arry(i))
                If k = -1 Then
                    temp = System.Text.Encoding.UTF8.GetBytes(arry(i))
                    fo.Write(temp, 0, temp.Length)
                Else
                    tempMatrix = Math1(k)
                    ' k is the last row index and m the last column index. For a 2x3 matrix, 6 \ 2
                    ' - 1 gives m = 2, so each row is written like "1,2,3" with commas (byte 44),
                    ' rows are joined by CRLF, and no break follows the last row.
                    k = tempMatrix.m - 1
                    m = tempMatrix.K1.Length \ tempMatrix.m - 1
                    For indx = 0 To k
                        For j = 0 To m - 1
                            temp = System.Text.Encoding.UTF8.GetBytes(tempMatrix.K1(indx, j).ToString)
                            fo.Write(temp, 0, temp.Length)
                            fo.WriteByte(44)
                        Next
                        temp = System.Text.Encoding.UTF8.GetBytes(tempMatrix.K1(indx, m).ToString)
                        fo.Write(temp, 0, temp.Length)
                        If indx < k Then
                            fo.WriteByte(13)
                            fo.WriteByte(10)
                        End If
                    Next
                End If
            End If
            If i < longi Then
                fo.WriteByte(13)
                fo.WriteByte(10)
            End If
        Next
        fo.Close()

        m = 1
        Me.ShowMatrix(m, 0)
    End Sub


    ''' <summary>
    ''' Shows a save or open dialog with an optional start folder, file name and extension, then
    ''' stores the chosen path or paths in the symbol named by Names(0). Cancelling stores an empty
    ''' string.
    ''' </summary>
    Public Sub FileDialog(IniPath As String, IniFile As String, Ents As String, ByRef IsSave As Boolean)
        Dim indx As Integer
        Dim reg As New System.Text.RegularExpressions.Regex("\.[a-z\d]+|[a-z\d]+", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If IniFile <> "" Then
            indx = GetSymIndex(IniFile)
            If indx <> -1 Then IniFile = SymValue_(indx).ArryValue.Item(0)
        End If
        If IniPath <> "" Then
            indx = GetSymIndex(IniPath)
            If indx <> -1 Then IniPath = SymValue_(indx).ArryValue.Item(0)
        End If
        If Ents <> "" Then
            indx = GetSymIndex(Ents)
            If indx <> -1 Then Ents = SymValue_(indx).ArryValue.Item(0)
            ' Only the first extension-like token of Ents is kept and a dot is prefixed, e.g.
            ' "txt;csv" gives ".txt" and later the filter "*.txt|*.txt|*.*|*.*".
            Ents = reg.Match(Ents).Value
            If Ents <> "" AndAlso Ents.StartsWith(".") = False Then Ents = "." & Ents
        End If
        If IsSave = True Then
            Dim sf As New SaveFileDialog
            If IniPath <> "" Then sf.InitialDirectory = IniPath
            If IniFile <> "" Then
                sf.FileName = IniFile
            Else
                ' Without a given name, the save dialog proposes the text returned by
                ' GetTimeString.
                sf.FileName = GetTimeString()
            End If
            If Ents <> "" Then
                Ents = "*" & Ents
                Ents = Ents & "|" & Ents & "|*.*|*.*"
            Else
                Ents = "*.txt|*.txt|*.csv|*.csv|*.xls|*.xls|*.PNG|*.png|*.JPEG|*.JPEG|*.stream|*.stream|*.fun|*.fun|*.mp4|*.mp4|*.mp3|*.mp3|*.*|*.*"
            End If
            sf.Filter = Ents
            If sf.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Ents = sf.FileName
            Else
                Ents = ""
            End If
        Else
            Dim fo As New OpenFileDialog
            fo.Multiselect = True
            If IniPath <> "" Then fo.InitialDirectory = IniPath
            If IniFile <> "" Then fo.FileName = IniFile

            If Ents <> "" Then
                If Ents.StartsWith(".") = False Then Ents = "." & Ents
                Ents = "*" & Ents
                Ents = Ents & "|" & Ents & "|*.*|*.*"
            Else
                Ents = "*.txt|*.txt|*.csv|*.csv|*.xls|*.xls|*.PNG|*.png|*.JPEG|*.JPEG|*.stream|*.stream|*.fun|*.fun|*.*|*.*"
            End If

            ' A malformed filter string makes the Filter setter throw; the dialog then falls back
            ' to showing all files.
            Try
                fo.Filter = Ents
            Catch ee As Exception
                fo.Filter = "*.*|*.*"
            End Try
            If fo.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Several picked files replace the symbol's items, one item per file, and are
                ' shown as a vector. A single file is appended like a save result.
                If fo.FileNames.Length <> 1 Then
                    indx = SymIndex(Names(0))
                    SymValue_(indx).ArryValue.Clear()
                    For Each Ents In fo.FileNames
                        SymValue_(indx).ArryValue.Add(Ents)
                    Next
                    DispSymVector(indx)
                    Return
                Else
                    Ents = fo.FileName
                End If
            Else
                Ents = ""
            End If
        End If
        indx = SymIndex(Names(0))
        SymValue_(indx).ArryValue.Add(Ents)
        Me.DispSyms(indx)
    End Sub

    ''' <summary>
    ''' Checks that the first argument is a matrix and the second a two-column matrix, then lets
    ''' Run_Function.DataCount fill tempRet, which has one row per row of the second matrix, and
    ''' shows it.
    ''' </summary>
    Private Sub DataCount(a As String, interl As String)
        Dim indx, j As Integer
        indx = GetMathIndex(a)
        If indx = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Return
        End If
        j = GetMathIndex(interl)
        ' m * 2 equal to the element count means exactly two columns, e.g. 3 rows with 6 elements.
        If j = -1 OrElse Math1(j).m * 2 <> Math1(j).K1.Length Then
            DispContant("第2个参数必须为列数为2的矩阵变量")
            Return
        End If
        Dim tempRet(0, 0) As Double
        ReDim tempRet(Math1(j).m - 1, 0)
        Run_Function.DataCount(Math1(indx).K1, Math1(j).K1, tempRet)
        ShowMatrix(tempRet)
    End Sub
    Public Sub DataIntersection(y As String, x As String, Errors As String, IsInv As Boolean)
        Dim indx, i As Integer, Err As Double, tempRet(0, 0) As Double
        ' The tolerance is resolved by getSymMatrix; text that does not convert to a number, and
        ' any negative value, becomes 0.
        If Errors = "" Then
            Err = 0
        Else
            Errors = getSymMatrix(Errors)
            Try
                Err = Errors
                If Err < 0 Then Err = 0
            Catch ee As Exception
                Err = 0
            End Try
        End If
        ' The second argument is checked before the first, so its error message appears first when
        ' both are wrong.
        indx = GetMathIndex(x)
        If indx = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Return
        End If
        i = GetMathIndex(y)
        If i = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Return
        End If

        tempRet = Run_Function.DataIntersection(Math1(i).K1, Math1(indx).K1, Err, IsInv)

        ' DataIntersection sets IsInv to whether any value was found: the result is shown only then,
        ' and otherwise a message.
        If IsInv Then ShowMatrix(tempRet) Else DispContant("没有任何数据返回")
    End Sub

#Region "原型匹配"
    ''' <summary>
    ''' Accepts only the type codes 1, 2, 4, 8 and 16 for call descriptors.
    ''' </summary>
    Public Function APIFun_Call(t As Integer) As Boolean
        Select Case t
            Case 1, 2, 4, 8, 16
                Return True
            Case Else
                Return False
        End Select

    End Function

    ''' <summary>
    ''' 函数调用
    ''' </summary>
    ''' <param name="a">dll文件路径</param>
    ''' <param name="b">函数名</param>
    ''' <param name="Type_">0.加载dll 1.卸载dll 2.获取函数地址 3.创建函数调用 4.释放函数调用</param>
    ''' <remarks></remarks>
    Public Sub APIFun(a As String, b As String, Type_ As Short)
        ' Every branch leaves its result in Err_, which is shown once at the end: a library
        ' handle, 1 or 0 for unloading, a function address, a descriptor ID, or 1 or 0 for
        ' releasing.
        Dim indx, m, i, j, k, numSize As Integer
        Dim Err_ As Long, APIVar1 As ClassAPIFun
        Select Case Type_
            Case 0
                indx = GetSymIndex(a)
                If indx <> -1 Then a = SymValue_(indx).ArryValue.Item(0)
                ' The library path may be given as a symbol name.
                Err_ = ModuleFun.ApiLoadLibrary(a)
            Case 1
                ' The handle comes from a symbol or a literal; text that does not convert to a
                ' number gives 0, and so does a failed FreeLibrary.
                a = getSymMatrix(a)
                Try
                    Err_ = a
                    If FreeLibrary(Err_) Then
                        Err_ = 1
                    Else
                        Err_ = 0
                    End If
                Catch ee As Exception
                    Err_ = 0
                End Try
            Case 2
                a = getSymMatrix(a)
                Try
                    Err_ = a
                Catch ee As Exception
                    Err_ = 0
                    Exit Select
                End Try
                indx = GetSymIndex(b)
                If indx <> -1 Then b = SymValue_(indx).ArryValue.Item(0)
                ' Looks up the address of export b in the module handle, after resolving b as a
                ' symbol name.
                Err_ = GetProcAddress(Err_, b)
            Case 3
                Dim RetValue_ As Integer
                ' Argument types are either a matrix of codes, read row by row, or a single code.
                ' Each code must pass APIFun_Call, and the first bad element is reported with its
                ' 1-based row and column.
                If a <> "" Then
                    indx = GetMathIndex(a)
                    If indx <> -1 Then
                        m = Math1(indx).m - 1
                        numSize = Math1(indx).K1.Length \ (m + 1) - 1
                        For i = 0 To m
                            For j = 0 To numSize
                                If APIFun_Call(Math1(indx).K1(i, j)) = False Then
                                    Me.DispContant("第1个参数里第" & (i + 1).ToString & "行" & (j + 1).ToString & "列元素有误")
                                    Exit Sub
                                End If
                            Next
                        Next
                    Else
                        Try
                            RetValue_ = a
                        Catch re As Exception
                            Me.DispContant("第1个参数有误")
                            Exit Sub
                        End Try
                        If APIFun_Call(RetValue_) = False Then
                            Me.DispContant("第1个参数有误")
                            Exit Sub
                        End If

                    End If
                End If
                ' The return type is a single code that must pass APIFun_Call; an empty value
                ' means the call has no return value.
                If b <> "" Then
                    b = getSymMatrix(b)
                    Try
                        RetValue_ = b
                        If APIFun_Call(RetValue_) = False Then
                            Me.DispContant("第2个参数有误")
                            Exit Sub
                        End If
                    Catch re As Exception
                        Me.DispContant("第2个参数有误")
                        Exit Sub
                    End Try
                End If
                APIVar1 = New ClassAPIFun
                If a = "" Then
                    APIVar1.IsVar = False
                Else
                    APIVar1.IsVar = True
                    If indx <> -1 Then
                        ReDim APIVar1.VarType(Math1(indx).K1.Length - 1)
                        i = 0
                        For k = 0 To m
                            For j = 0 To numSize
                                APIVar1.VarType(i) = CByte(Math1(indx).K1(k, j))
                                i += 1
                            Next
                        Next
                    Else
                        APIVar1.VarType(0) = CByte(CInt(a))
                    End If
                End If

                If b = "" Then
                    APIVar1.IsRet = False
                Else
                    APIVar1.IsRet = True
                    APIVar1.RetType = CByte(CInt(b))
                End If
                APIVar1.Initialization()

                ' The descriptor goes into the first empty slot of APIVar, or the array grows by
                ' one when no slot is free. In both cases j ends at the slot that is used.
                numSize = APIVar.Length - 1
                indx = 0
                For j = 0 To numSize
                    If APIVar(j) Is Nothing Then
                        indx = 1
                        Exit For
                    End If
                Next
                If indx = 0 Then
                    j = APIVar.Length
                    ReDim Preserve APIVar(j)
                End If
                APIVar(j) = APIVar1
                ' A random ID is drawn again until no stored descriptor has it. That ID is what
                ' the caller receives and later passes to release the descriptor.
                Dim ro As New System.Random(System.Environment.TickCount)
getID:
                i = ro.Next
                numSize = APIVar.Length - 1
                For m = 0 To numSize
                    If APIVar(m) IsNot Nothing Then
                        If APIVar(m).ID = i Then GoTo getID
                    End If
                Next
                APIVar1.ID = i
                Err_ = i
            Case 4
                ' Clears the slot whose ID matches and shows 1 if one was found. It shows 0
                ' otherwise, including when the argument is not a number.
                a = getSymMatrix(a)
                Err_ = 0
                Try
                    j = a
                    numSize = APIVar.Length - 1
                    For i = 0 To numSize
                        If APIVar(i) IsNot Nothing AndAlso APIVar(i).ID = j Then
                            APIVar(i) = Nothing
                            Err_ = 1
                            Exit For
                        End If
                    Next
                Catch ee As Exception
                End Try
        End Select
        ShowMatrix(Err_)
    End Sub

#End Region
End Class
