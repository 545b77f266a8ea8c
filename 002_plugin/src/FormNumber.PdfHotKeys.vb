' Implements script commands of this form: PDF page extraction, removal and insertion, global hot
' keys, batch file renaming, TSP routines, 0-1 linear programming and nonlinear fitting. Each
' command takes its arguments as strings and resolves them through the form's symbol and matrix
' variable tables (GetSymIndex/SymValue_, GetMathIndex/Math1, getSymMatrix, GetMatrixFromVar). It
' then passes the work to ModuleFun, a native api_ routine or a solver class, and reports through
' ShowMatrix, or through DispContant for messages. Hot keys live in hostKey_, which maps a per-key
' code to the Keys value, the id given to RegisterHotKey and the stored command text. FormClosing
' unregisters every entry and quits the Matlab object.
Imports System.Text.Encoding
Imports System.Drawing
Imports System.Math


Partial Public Class FormNumber
    Inherits Form

#Region "----------------------------------400-------------------------------------"
#Region "-------------------------------410----------------------"
    ''' <summary>
    ''' Copies pages strindex to endindex of a PDF into a new file, reporting 1 on success and 0 on
    ''' failure or cancellation; empty path arguments are filled from file dialogs.
    ''' </summary>
    Private Sub ExtractPDFInRange(src As String, dst As String, strindex As String, endindex As String)
        ' The PDF work depends on itextsharp.dll in the plugin folder, so the command stops with a
        ' message, without a 0 result, when that file is absent.
        If Not My.Computer.FileSystem.FileExists(ApplicationDirectoryName + "plugin\itextsharp.dll") Then
            DispContant("plugin中缺少itextsharp.dll插件")
            Exit Sub
        End If
        ' Resolves a path argument: a symbol variable name yields the first item of its value
        ' list, and any other non-empty text is used as a literal path. Empty text opens an open
        ' dialog (isopen True) or a save dialog preset with a time-based name; cancelling returns
        ' the empty text, which the caller treats as failure.
        Dim GetStr As Func(Of String, Boolean, String) = Function(x As String, isopen As Boolean) As String
                                                             Dim index As Integer = GetSymIndex(x)
                                                             If index <> -1 Then Return SymValue_.Item(index).ArryValue.Item(0)
                                                             If x <> "" Then Return x
                                                             If isopen Then
                                                                 Dim openfileDialog As New OpenFileDialog
                                                                 openfileDialog.Filter = "*.pdf|*.pdf"
                                                                 If openfileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Return x
                                                                 Return openfileDialog.FileName
                                                             Else
                                                                 Dim savefileDialog As New SaveFileDialog
                                                                 savefileDialog.Filter = "*.pdf|*.pdf"
                                                                 savefileDialog.FileName = GetTimeString()
                                                                 If savefileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                                                                     Return savefileDialog.FileName
                                                                 Else
                                                                     Return x
                                                                 End If
                                                             End If
                                                         End Function
        ' Turns a page argument into a 1-based page number: empty gives the default i, and text
        ' that fails to parse or is below 1 gives the sentinel 100000000. Callers reject anything
        ' above 10000000. For example, "" for the end gives 100000, "3" gives 3, and "0" or "abc"
        ' give the sentinel and a 0 result.
        Dim GetIndexNum As Func(Of String, Integer, Integer) = Function(x As String, i As Integer) As Integer
                                                                   x = getSymMatrix(x)
                                                                   If x = "" Then Return i Else If Not Integer.TryParse(x, i) Then Return 100000000 Else If i < 1 Then Return 100000000 Else Return i
                                                               End Function
        src = GetStr(src, True)
        If src = "" Then ShowMatrix(0) : Exit Sub
        dst = GetStr(dst, False)
        If dst = "" Then ShowMatrix(0) : Exit Sub
        Dim indexStart As Integer = GetIndexNum(strindex, 1)
        If indexStart > 10000000 Then ShowMatrix(0) : Exit Sub
        Dim indexend As Integer = GetIndexNum(endindex, 100000)
        If indexend > 10000000 Then ShowMatrix(0) : Exit Sub
        ' Only the boolean from ModuleFun.ExtractPDFInRange decides between the 1 and 0 results;
        ' page bounds beyond the document are left to it.
        If ModuleFun.ExtractPDFInRange(src, dst, indexStart, indexend) Then ShowMatrix(1) Else ShowMatrix(0)
    End Sub
    ''' <summary>
    ''' Deletes pages from a PDF and writes the rest to dst; v is either a matrix variable whose
    ''' elements are all taken as page numbers, or one number.
    ''' </summary>
    Private Sub RemovePDF(src As String, dst As String, v As String)
        If Not My.Computer.FileSystem.FileExists(ApplicationDirectoryName + "plugin\itextsharp.dll") Then
            DispContant("plugin中缺少itextsharp.dll插件")
            Exit Sub
        End If
        ' Same path resolution as in ExtractPDFInRange: a symbol variable gives its first item,
        ' literal text is kept, and empty text opens a dialog whose cancellation yields empty.
        Dim GetPDFPath As Func(Of String, Boolean, String) = Function(x As String, isopen As Boolean) As String
                                                                 Dim symIndex As Integer = GetSymIndex(x)
                                                                 If symIndex <> -1 Then Return SymValue_.Item(symIndex).ArryValue.Item(0)
                                                                 If x <> "" Then Return x
                                                                 If isopen Then
                                                                     Dim openfileDialog As New OpenFileDialog
                                                                     openfileDialog.Filter = "*.pdf|*.pdf"

                                                                     If openfileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Return x
                                                                     Return openfileDialog.FileName
                                                                 Else
                                                                     Dim savefileDialog As New SaveFileDialog
                                                                     savefileDialog.Filter = "*.pdf|*.pdf"
                                                                     savefileDialog.FileName = GetTimeString()
                                                                     If savefileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                                                                         Return savefileDialog.FileName
                                                                     Else
                                                                         Return x
                                                                     End If
                                                                 End If
                                                             End Function
        src = GetPDFPath(src, True)
        If src = "" Then ShowMatrix(0) : Exit Sub
        dst = GetPDFPath(dst, False)
        If dst = "" Then ShowMatrix(0) : Exit Sub
        ' Starts with one element, so the single-number branch can parse straight into index(0);
        ' the matrix branch replaces the whole array.
        Dim index(0) As Double

        Dim i As Integer = GetMathIndex(v)
        If i <> -1 Then
            ' Flattens the matrix so every element, whatever its shape, becomes a page index; for
            ' example a 2x2 matrix of 1, 2, 5, 7 gives four pages.
            index = CopyArry2DTo1D(Math1(i).K1)
        Else
            ' Text that is neither a matrix variable nor a number ends the command with a 0
            ' result.
            If Not Double.TryParse(v, index(0)) Then ShowMatrix(0) : Exit Sub
        End If

        If ModuleFun.RemovePDF(src, dst, index) Then ShowMatrix(1) Else ShowMatrix(0)
    End Sub
    ''' <summary>
    ''' Combines two existing PDFs into a third file at a 1-based position si, default 1; src and
    ''' dst are both chosen with open dialogs, and pdf, the third path, with a save dialog.
    ''' </summary>
    Private Sub InsertPDF(src As String, dst As String, pdf As String, si As String)
        If Not My.Computer.FileSystem.FileExists(ApplicationDirectoryName + "plugin\itextsharp.dll") Then
            DispContant("plugin中缺少itextsharp.dll插件")
            Exit Sub
        End If
        Dim GetPDFPath As Func(Of String, Boolean, String) = Function(x As String, isopen As Boolean) As String
                                                                 Dim symIndex As Integer = GetSymIndex(x)
                                                                 If symIndex <> -1 Then Return SymValue_.Item(symIndex).ArryValue.Item(0)
                                                                 If x <> "" Then Return x
                                                                 If isopen Then
                                                                     Dim openfileDialog As New OpenFileDialog
                                                                     openfileDialog.Filter = "*.pdf|*.pdf"
                                                                     If openfileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Return x
                                                                     Return openfileDialog.FileName
                                                                 Else
                                                                     Dim savefileDialog As New SaveFileDialog
                                                                     savefileDialog.Filter = "*.pdf|*.pdf"
                                                                     savefileDialog.FileName = GetTimeString()
                                                                     If savefileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                                                                         Return savefileDialog.FileName
                                                                     Else
                                                                         Return x
                                                                     End If
                                                                 End If
                                                             End Function
        src = GetPDFPath(src, True)
        If src = "" Then ShowMatrix(0) : Exit Sub
        dst = GetPDFPath(dst, True)
        If dst = "" Then ShowMatrix(0) : Exit Sub
        pdf = GetPDFPath(pdf, False)
        If pdf = "" Then ShowMatrix(0) : Exit Sub

        Dim index As Integer = 1
        If si <> "" Then
            si = getSymMatrix(si)
            ' A failed parse leaves index at 0, so the index < 1 test also rejects non-numeric
            ' text.
            If Not Integer.TryParse(si, index) Or index < 1 Then ShowMatrix(0) : Exit Sub
        End If
        If ModuleFun.InsertPDF(src, dst, pdf, index) Then ShowMatrix(1) Else ShowMatrix(0)
    End Sub
#End Region
#End Region
#Region "-----------------------------------------------600-------------------------"
    ''' <summary>
    ''' Late-bound object; FormClosing calls its Quit method when it is set.
    ''' </summary>
    Private Matlab As Object
    ''' <summary>
    ''' Releases every hot key by the id stored in its hostKey_ entry, so the ids must stay
    ''' unchanged while registered.
    ''' </summary>
    Private Sub FormNumber_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        For Each item As KeyValuePair(Of Integer, KeyValuePair(Of Keys, KeyValuePair(Of Integer, String))) In hostKey_
            UnRegisterHotKey(Handle, item.Value.Value.Key)
        Next
        If Matlab IsNot Nothing Then Matlab.Quit() : Matlab = Nothing

        ' LoadInformation(True) runs only when isRunExe_ is False.
        If Not isRunExe_ Then
            LoadInformation(True)
        End If
    End Sub
    Private Sub SetNoFreeVar(v As String)
        freeVar_ = v
    End Sub
    ''' <summary>
    ''' Maps a key argument to a Keys value and to keyValue, the code used as the hostKey_ key. An
    ''' integer n becomes "fn" and 0 becomes "esc", and other text is compared case-insensitively.
    ''' For example, "5" and "F5" both give Keys.F5, while "12" gives "f12", which has no case, so
    ''' the command reports a bad first argument and returns False.
    ''' </summary>
    Private Function HotKeyCall(x As String, ByRef key As Keys, ByRef keyValue As Integer) As Boolean
        x = getSymMatrix(x)
        Dim d As Integer
        If Integer.TryParse(x, d) Then
            If d = 0 Then x = "esc" Else x = "f" & d.ToString
        Else
            x = x.ToLower
        End If
        ' The accepted names are esc and f1 to f11, each with a distinct keyValue, so one key maps
        ' to exactly one hostKey_ entry.
        Select Case x
            Case "esc"
                key = Keys.Escape : keyValue = 1769472
            Case "f1"
                key = Keys.F1 : keyValue = 7340032
            Case "f2"
                key = Keys.F2 : keyValue = 7405568

            Case "f3"
                key = Keys.F3 : keyValue = 7471104

            Case "f4"
                key = Keys.F4 : keyValue = 7536640

            Case "f5"
                key = Keys.F5 : keyValue = 7602176

            Case "f6"
                key = Keys.F6 : keyValue = 7667712

            Case "f7"
                key = Keys.F7 : keyValue = 7733248

            Case "f8"
                key = Keys.F8 : keyValue = 7798784


            Case "f9"
                key = Keys.F9 : keyValue = 7864320


            Case "f10"
                key = Keys.F10 : keyValue = 7929856


            Case "f11"
                key = Keys.F11 : keyValue = 7995392

            Case Else
                DispContant("第1个参数有误") : Return False
        End Select

        Return True
    End Function
    ''' <summary>
    ''' Binds a command text to a global hot key; re-binding a key that is already registered only
    ''' replaces its stored code and keeps the existing system registration and id.
    ''' </summary>
    Private Sub API_RegisterHotKey(k As String, code As String)
        Dim key As Keys = Keys.Enter
        Dim keyvalue As Integer = 0
        If Not HotKeyCall(k, key, keyvalue) Then Exit Sub
        ' The code is resolved through the symbol table first, so an empty result, from either
        ' empty input or an empty variable, is rejected before any registration.
        code = getSymMatrix(code)
        If code = "" Then DispContant("第2个参数有误") : Exit Sub
        Dim keymod As Integer = 0
        If hostKey_.ContainsKey(keyvalue) Then
            ' Keeps the old id, because FormClosing and API_UnRegisterHotKey unregister by the id
            ' stored in the entry.
            keymod = hostKey_.Item(keyvalue).Value.Key
            hostKey_.Remove(keyvalue)
            hostKey_.Add(keyvalue, New KeyValuePair(Of Keys, KeyValuePair(Of Integer, String))(key, New KeyValuePair(Of Integer, String)(keymod, code)))
            ShowMatrix(1)
        Else
            ' The id is the key code, unique per key, and is stored in the entry so the same value
            ' can later be used to unregister.
            keymod = CInt(key)
            ' Passes 0 for the modifiers; the entry is added only when registration succeeds, so
            ' hostKey_ holds only keys the system accepted.
            If RegisterHotKey(Handle, keymod, 0, key) Then
                hostKey_.Add(keyvalue, New KeyValuePair(Of Keys, KeyValuePair(Of Integer, String))(key, New KeyValuePair(Of Integer, String)(keymod, code)))
                ShowMatrix(1)
            Else
                ShowMatrix(0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unregisters one hot key, or all of them when the argument resolves to the integer -1.
    ''' </summary>
    Private Sub API_UnRegisterHotKey(k As String)
        If hostKey_.Count = 0 Then DispContant("当前程序没有注册任何热键,因此不必注销") : Exit Sub
        k = getSymMatrix(k)
        Dim i As Integer
        ' Checked before HotKeyCall, which would turn -1 into "f-1" and reject it.
        If Integer.TryParse(k, i) AndAlso i = -1 Then
            For Each item As KeyValuePair(Of Integer, KeyValuePair(Of Keys, KeyValuePair(Of Integer, String))) In hostKey_
                UnRegisterHotKey(Handle, item.Value.Value.Key)
            Next
            ' Clears the map whatever each UnRegisterHotKey call returned, so after "-1" nothing
            ' stays tracked.
            hostKey_.Clear()
            ShowMatrix(1)
            Exit Sub
        End If
        Dim key As Keys = Keys.Enter
        Dim keyvalue As Integer = 0
        If Not HotKeyCall(k, key, keyvalue) Then Exit Sub
        If Not hostKey_.ContainsKey(keyvalue) Then
            DispContant("当前程序不包括此热键") : Exit Sub
        Else
            ' The entry is removed only when the system call succeeds; on failure it stays and the
            ' result is 0.
            If UnRegisterHotKey(Handle, hostKey_.Item(keyvalue).Value.Key) Then
                hostKey_.Remove(keyvalue)
                ShowMatrix(1)
            Else
                ShowMatrix(0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Renames a set of files by replacing matches of reg with v, reporting 1 or 0 from
    ''' ModuleFun.FileReplaceName.
    ''' </summary>
    Private Sub FileReplaceName(f As String, reg As String, v As String)
        Dim sa As ArrayList
        ' With no file argument, a multi-select dialog supplies the list; cancelling ends the
        ' command with no result shown.
        If f = "" Then
            Dim openfileDialog As New OpenFileDialog
            openfileDialog.Multiselect = True
            openfileDialog.Filter = "*.mp4|*.mp4|*.mkv|*.mkv|*.mp3|*.mp3|*.xls|*.xls|*.pdf|*.pdf|*.png|*.png|*.jpeg|*.jpeg|*.txt|*.txt|*.docx|*.docx|*.ppt|*.ppt|*.zip|*.zip|*.rar|*.rar|*.*|*.*"
            If openfileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            sa = New ArrayList
            For Each iitem In openfileDialog.FileNames
                sa.Add(iitem)
            Next
        Else
            Dim index As Integer = GetSymIndex(f)
            If index <> -1 Then
                ' Unlike the PDF commands, a symbol variable contributes its whole value list, so
                ' one variable can rename many files.
                sa = SymValue_.Item(index).ArryValue
            Else
                sa = New ArrayList
                sa.Add(f)
            End If
        End If
        ' The pattern and replacement are resolved only after the file list, so cancelling the
        ' dialog skips resolving them.
        reg = getSymMatrix(reg) : v = getSymMatrix(v)
        If ModuleFun.FileReplaceName(sa, reg, v) Then ShowMatrix(1) Else ShowMatrix(0)
    End Sub
#Region "--------------------------------------810-------------------"
    ''' <summary>
    ''' Runs a native TSP routine on a square distance matrix s, showing the returned value as the
    ''' main result and the array a as the second output.
    ''' </summary>
    Private Sub LinProgTSPbyGreedy(s As String, x As String, y As String, tp As Byte)
        Dim index As Integer = GetMathIndex(s)
        Dim m1 As Matrix
        ' An unknown name jumps into the If block to the square-matrix message, so a missing
        ' variable and a non-square one report the same text.
        If index = -1 Then GoTo lop1
        m1 = Math1(index)
        ' A matrix is square when its element count equals rows squared, for example 16 elements
        ' with m = 4; a 1x1 matrix is rejected by the next test.
        If m1.K1.Length <> m1.m ^ 2 Then
lop1:       DispContant("参数必须为方阵") : Exit Sub
        ElseIf m1.m = 1 Then
            DispContant(s & "矩阵变量维度必须大于1") : Exit Sub
        End If
        Dim p As Matrix = Nothing
        ' An empty x skips GetMatrixFromVar; a non-empty x that fails to load ends the command
        ' without output.
        If x = "" OrElse GetMatrixFromVar(x, 2, p) Then
            ' Default option vector; a matrix variable in y replaces it, flattened, and q.Length
            ' tells the native routine how many values were given.
            Dim q() As Double = {1, 1, 1, 1, 0, 1}
            If y <> "" Then
                Dim m3 As Matrix = Nothing
                ' A failed load of y jumps to the end label, so no solve is attempted.
                If Not GetMatrixFromVar(y, 3, m3) Then GoTo lop2
                q = CopyArry2DTo1D(m3.K1)
            End If

            Dim mymode As Integer = 8
            If tp = 0 Then

                ' VB upper bound m1.m gives m1.m + 1 elements for the routine's output.
                Dim a(m1.m) As Double
                ' The first elements are passed by reference so the native routine can read the
                ' matrix and options and fill a.
                Dim r As Double = api_Prog_SolveTSP(m1.K1(0, 0), q(0), a(0), m1.m, q.Length, mymode)
                ' A result of Double.MaxValue is the failure signal, shown as a message instead of
                ' a result.
                If r < Double.MaxValue Then
                    ShowMatrix(r) : ShowMatrix(a, 1)
                Else
                    DispContant("求解失败,请检查数据是否有误")
                End If
            End If
        End If
lop2:
    End Sub
    ''' <summary>
    ''' Sums matrix entries along an index sequence: with isPos the indices are validated and sent
    ''' to the native routine with the data's row and column counts, otherwise
    ''' ModuleFun.ContiIndexSum handles them. A NaN result means an index was out of range.
    ''' </summary>
    Private Sub ContiIndexSum(ByRef data As String, ByRef index As String, Optional isPos As Boolean = False)
        Dim m1 As Matrix = Nothing
        If GetMatrixFromVar(data, 1, m1) Then
            Dim m2 As Matrix = Nothing
            If GetMatrixFromVar(index, 2, m2) Then
                Dim r As Double
                If isPos Then
                    Dim n As Integer = m1.K1.GetLength(0)
                    Dim b(0) As Integer
                    Dim ic As Integer = m2.K1.Length - 1
                    ' Sizes b to exactly one slot per index, so b.Length passed below is the index
                    ' count.
                    ReDim b(ic)
                    ic = 0

                    For Each item As Double In m2.K1
                        ' Rejects values outside [0.9, n] before the conversion; the Integer
                        ' assignment rounds to the nearest integer, so with n = 5 the value 4.7
                        ' becomes 5, while 5.3 is rejected here.
                        If item < 0.9 Or item > n Then DispContant("第2个参数里的索引超出范围") : Exit Sub
                        Dim i As Integer = item
                        If i < 1 Or i > n Then DispContant("第2个参数里的索引超出范围") : Exit Sub
                        b(ic) = i : ic += 1
                    Next

                    ' Column count is derived as total elements integer-divided by rows, for
                    ' example 20 elements and 5 rows give 4.
                    r = api_TSP_clacTSP(m1.K1(0, 0), n, m1.K1.Length \ n, b(0), b.Length)
                Else
                    r = ModuleFun.ContiIndexSum(m1.K1, CopyArry2DTo1D(m2.K1))
                End If
                If Double.IsNaN(r) Then DispContant("第2个参数里的索引超出范围") : Exit Sub
                ShowMatrix(r)
            End If
        End If
    End Sub
    Private Sub GetTSPMatrix(ByRef a As String)
        Dim m1 As Matrix = Nothing
        If GetMatrixFromVar(a, 1, m1) Then
            ShowMatrix(ModuleFun.GetTSPMatrix(m1.K1))
        End If
    End Sub
    ''' <summary>
    ''' Solves a 0-1 integer program: minimise the coefficients in express subject to optional
    ''' aless·x ≤ bless style rows (type 2) and aequ·x = bequ rows (type 1). It shows the minimum,
    ''' the solution vector, and the value of GetCount as three outputs.
    ''' </summary>
    Private Sub LinProg01ByExhaust(express As String, aless As String, bless As String, aequ As String, bequ As String)
        Dim minA As Matrix = Nothing
        Dim minB As Matrix = Nothing
        Dim equA As Matrix = Nothing
        Dim equB As Matrix = Nothing
        Dim less As Matrix = Nothing
        If Not GetMatrixFromVar(express, 1, less) Then Exit Sub
        If aless <> "" AndAlso Not GetMatrixFromVar(aless, 2, minA) Then Exit Sub
        If bless <> "" AndAlso Not GetMatrixFromVar(bless, 3, minB) Then Exit Sub
        ' Each constraint matrix and its right-hand side must be given together; one without the
        ' other is reported and ends the command.
        If minA Is Nothing Then
            If minB IsNot Nothing Then DispContant("第3个参数存在时第2个参数不能为空") : Exit Sub
        ElseIf minB Is Nothing Then
            DispContant("第2个参数存在时第3个参数不能为空") : Exit Sub
        End If
        If minB IsNot Nothing Then
            ' The right-hand side must be a single column with as many rows as the matrix; the
            ' next check requires one column per variable. For example 3 variables and 2
            ' constraints need a 2x3 matrix and a 2x1 vector.
            If Not (minB.m = minA.m And minB.m = minB.K1.Length) Then DispContant("第3个参数维度有误") : Exit Sub
            If minA.m * less.K1.Length <> minA.K1.Length Then DispContant("第2个参数列数与第1个参数元素个数不一致") : Exit Sub
        End If

        If aequ <> "" AndAlso Not GetMatrixFromVar(aequ, 4, equA) Then Exit Sub
        If bequ <> "" AndAlso Not GetMatrixFromVar(bequ, 5, equB) Then Exit Sub
        If equA Is Nothing Then
            If equB IsNot Nothing Then DispContant("第5个参数存在时第4个参数不能为空") : Exit Sub
        ElseIf equB Is Nothing Then
            DispContant("第4个参数存在时第5个参数不能为空") : Exit Sub
        End If
        If equB IsNot Nothing Then
            If Not (equB.m = equA.m And equB.m = equB.K1.Length) Then DispContant("第5个参数维度有误") : Exit Sub
            If equA.m * less.K1.Length <> equA.K1.Length Then DispContant("第4个参数列数与第1个参数元素个数不一致") : Exit Sub
        End If
        ' The variable count is the number of objective coefficients, which both constraint checks
        ' above compared against.
        Dim obj As New ClassLineProgInt01(less.K1.Length)
        If equA IsNot Nothing Then
            ' Equality rows are added before inequality rows; AddConstraint returning False is
            ' reported as no solution under the constraints.
            If Not obj.AddConstraint(equA.K1, CopyArry2DTo1D(equB.K1), 1) Then DispContant("当前约束下无解") : Exit Sub
        End If

        If minA IsNot Nothing Then
            If Not obj.AddConstraint(minA.K1, CopyArry2DTo1D(minB.K1), 2) Then DispContant("当前约束下无解") : Exit Sub
        End If
        obj.AddMinFun(CopyArry2DTo1D(less.K1))
        If Not obj.Solve() Then DispContant("当前约束下无解") : Exit Sub
        ShowMatrix(obj.GetMinValue())
        ShowMatrix(obj.GetValue(), 1)
        ShowMatrix(obj.GetCount(), 2)
    End Sub
#End Region
#Region "--------------------------------486-----------------------------"
    ''' <summary>
    ''' Fits the two-column data (x, y) with n1 Gauss and n2 Lorentz peaks, showing the ModuleFun
    ''' result, the fit error, and the Gauss and Lorentz parameter matrices only for kinds with a
    ''' non-zero count.
    ''' </summary>
    Private Sub nlinFitPeakByGaussLorentz(ByRef data As String, gaussNum As String, lorentzNum As String, stoperror As String, threadNum As String, nbird As String)
        Dim m As Matrix = Nothing
        Dim n1, n2, n3, n4 As Integer
        Dim stpuerr As Double
        Dim fiterr As Double
        If GetMatrixFromVar(data, 1, m) Then
            ' Two columns means element count equals twice the row count, for example 50 rows and
            ' 100 elements.
            If m.m + m.m <> m.K1.Length Then DispContant("第1个参数必须是列数为2的矩阵变量") : Exit Sub
            If Not GetIntegerFromStr(gaussNum, n1, 0, 2) Then Exit Sub
            If n1 < 0 Then DispContant("第2个参数不能小于0") : Exit Sub
            If Not GetIntegerFromStr(lorentzNum, n2, 0, 3) Then Exit Sub
            If n2 < 0 Then DispContant("第3个参数不能小于0") : Exit Sub
            ' Both counts may be 0 individually, but at least one peak is required.
            If n1 + n2 = 0 Then DispContant("第2,3个参数设置有误") : Exit Sub

            If Not GetDoubleFromStr(stoperror, stpuerr, 0.0000000000000001, 4) Then Exit Sub
            ' The return values of these two reads are ignored; the results are forced to at least
            ' 1, and the thread count is capped at 32, so "64" gives 32.
            GetIntegerFromStr(nbird, n3, 18, 6)
            If n3 < 1 Then
                n3 = 1
            End If
            GetIntegerFromStr(threadNum, n4, 6, 5)
            If n4 < 1 Then
                n4 = 1
            ElseIf n4 > 32 Then
                n4 = 32
            End If
            Dim m1(0, 0), m2(0, 0) As Double
            ' ModuleFun takes the thread count n4 before n3, the reverse of this method's
            ' parameter order.
            ShowMatrix(ModuleFun.nlinFitPeakByGaussLorentz(m.K1, n1, n2, stpuerr, n4, n3, fiterr, m1, m2))
            ShowMatrix(fiterr, 1)
            If n1 <> 0 Then ShowMatrix(m1, 2)
            If n2 <> 0 Then ShowMatrix(m2, 3)
        End If
    End Sub
    ''' <summary>
    ''' Fits the parameters named in a of expression f to the data xy, whose columns are the
    ''' variables named in x followed by one more, and shows the best parameters and the best error.
    ''' </summary>
    Private Sub nlinFit(f As String, a As String, x As String, xy As String, a0 As String, maxa As String, mina As String, stoperr As String)
        ' Builds an n-element array from an argument. Empty text, an unknown name, or a matrix
        ' whose element count is not n all fill with the default dv. A number fills every slot
        ' with it, and only a matrix of exactly n elements is used as is. For example, with 3
        ' parameters, "5" gives 5, 5, 5, and a 2-element matrix gives dv three times.
        Dim func As Func(Of String, Integer, Double, Double()) = Function(name As String, n As Integer, dv As Double) As Double()
                                                                     Dim p As Double
                                                                     If name = "" Then
                                                                         Dim d(n - 1) As Double
                                                                         For ic = 0 To n - 1
                                                                             d(ic) = dv
                                                                         Next
                                                                         Return d
                                                                     ElseIf Double.TryParse(name, p) Then
                                                                         Dim d(n - 1) As Double
                                                                         For ic = 0 To n - 1
                                                                             d(ic) = p
                                                                         Next
                                                                         Return d
                                                                     Else
                                                                         Dim index As Integer = GetMathIndex(name)
                                                                         If index = -1 Then
                                                                             Dim d(n - 1) As Double
                                                                             For ic = 0 To n - 1
                                                                                 d(ic) = dv
                                                                             Next
                                                                             Return d
                                                                         Else
                                                                             If Math1(index).K1.Length = n Then
                                                                                 Return CopyArry2DTo1D(Math1(index).K1)
                                                                             Else
                                                                                 Dim d(n - 1) As Double
                                                                                 For ic = 0 To n - 1
                                                                                     d(ic) = dv
                                                                                 Next
                                                                                 Return d
                                                                             End If
                                                                         End If
                                                                     End If
                                                                 End Function
        f = GetSymOnlyItem(f) : a = GetSymOnlyItem(a)
        x = GetSymOnlyItem(x)
        ' Comma-separated names: the parameter count is s_a.Length and the variable count is
        ' s_x.Length.
        Dim s_a() As String = a.Split(",")
        Dim s_x() As String = x.Split(",")
        Dim m3 As Matrix = Nothing
        If Not GetMatrixFromVar(xy, 4, m3) Then Exit Sub
        ' Requires one column per variable plus one; with x = "x1,x2" the data must have 3
        ' columns.
        If m3.m * (s_x.Length + 1) <> m3.K1.Length Then DispContant("第3,4个变量维度不对应") : Exit Sub
        Dim maxa_() As Double = func(maxa, s_a.Length, 10000)
        Dim mina_() As Double = func(mina, s_a.Length, -10000)
        Dim a0_() As Double = func(a0, s_a.Length, 1.2345687)

        Dim v As Double = 0.0000000000000001
        ' The stop error defaults to 1e-16 and is replaced only when stoperr is given and parses.
        If stoperr <> "" AndAlso Not GetDoubleFromVar(stoperr, v) Then Exit Sub

        ' Assembles the solver program from the names, the xy variable name and the three bound
        ' and start arrays.
        Dim s As String = getNlinfitCode(f, s_a, s_x, xy, a0_, maxa_, mina_, v)
        Dim myobj As New ClassNonOptimizer
        ' Init returns empty text on success; any other return is reported as an error in the
        ' first argument.
        If myobj.Init(s) <> "" Then DispContant("第一个参数有误") : Exit Sub
        myobj.SetForm(Me)
        myobj.Solve()

        ' Reuses a0_ to receive the solved parameters, so the start values are overwritten before
        ' display.
        myobj.GetVar(a0_)
        ShowMatrix(a0_)
        ShowMatrix(myobj.GetBestError(), 1)
    End Sub
#End Region
#Region "-----------------------893------------------------"
    ''' <summary>
    ''' Picks columns of matrix a by the indices in b and shows the result; c is filled by
    ''' GetColDataByIndex, and a False return is reported as an index range error.
    ''' </summary>
    Private Sub GetColByIndex(a As String, b As String)
        Dim m1 As Matrix = Nothing
        If GetMatrixFromVar(a, 1, m1) Then
            Dim m2 As Matrix = Nothing
            If GetMatrixFromVar(b, 2, m2) Then
                Dim c(0, 0) As Double
                If GetColDataByIndex(m1.K1, CopyArry2DTo1D(m2.K1), c) Then
                    ShowMatrix(c)
                Else
                    DispContant("第2个参数索引范围有误") : Exit Sub
                End If
            End If
        End If
    End Sub
#End Region
#End Region
End Class
