' Holds general helpers: a byte-level merge of two files into a third, a plotting helper that
' opens a curve window from x/y array pairs, row-major conversions between 2D and flat arrays, a
' per-column linear rescaler, a line-breaker for long expression text, and a lookup of wavelet
' filter tables. The filter lookup first parses the text file wavecoff.s in the application
' directory with regular expressions. It uses the built-in tables only when that file yields
' nothing usable. CopyArry2DTo1D and Copy1DTo2D use the same row-by-row order, so a flattened
' array can be rebuilt if its row count is known.
Imports System.IO

Partial Public Module ModuleFun
    ''' <summary>
    ''' Writes the bytes of f2 after the bytes of f1 into f. It returns False if either source
    ''' cannot be resolved to an existing file, if the save dialog is cancelled, or if the append
    ''' step fails. An empty path opens a dialog, so all three paths can come from the user.
    ''' </summary>
    Function FileMergeByBinary(ByVal f1$, ByVal f2$, ByVal f$) As Boolean
        '二进制合并文件
        Dim actgetfileinfo As _
            Func(Of String, KeyValuePair(Of String, String)) _
            = Function(x$)
                  If x = "" Then
                      '完成的是查找文件的功能
                      Dim ofg As New OpenFileDialog
                      ofg.Filter = "*.*|*.*"
                      If ofg.ShowDialog = DialogResult.OK Then x = ofg.FileName
                  End If
                  If My.Computer.FileSystem.FileExists(x) = False Then
                      Return New KeyValuePair(Of String, String)("", "")
                  Else
                      Dim exti$ = My.Computer.FileSystem.GetFileInfo(x).Extension
                      If exti = "" Then
                      Else
                          exti = "*" & exti
                          exti = exti & "|" & exti
                      End If
                      Return New KeyValuePair(Of String, String)(x, exti)
                  End If
              End Function
        Dim xinfo = actgetfileinfo(f1)
        If xinfo.Key = "" Then Return False
        Dim yinfo As KeyValuePair(Of String, String) = actgetfileinfo(f2)
        If yinfo.Key = "" Then Return False
        ' Builds the save dialog filter from the source extensions. Extensions that match ignoring
        ' case are listed once. For ".txt" and ".dat" the filter becomes
        ' "*.txt|*.txt|*.dat|*.dat|*.*|*.*". The all-files entry is always appended last.
        If f = "" Then
            Dim fty$ = ""
            Dim ssa As New SaveFileDialog
            If xinfo.Value.ToLower = yinfo.Value.ToLower Then
                If Not xinfo.Value = "" Then
                    fty = xinfo.Value & "|"
                End If
            ElseIf Not xinfo.Value = "" Then
                fty = xinfo.Value & "|"
                If Not yinfo.Value = "" Then
                    fty = fty & yinfo.Value & "|"
                End If
            Else
                If Not yinfo.Value = "" Then
                    fty = yinfo.Value & "|"
                End If
            End If
            ssa.Filter = fty & "*.*|*.*"
            If ssa.ShowDialog = DialogResult.OK Then
                f = ssa.FileName
            Else
                Return False
            End If
        End If
        ' Appends the whole of src to the end of dst in 1024-byte blocks. FileMode.Append creates
        ' dst if it does not exist.
        Dim fun As Func(Of String, String, Boolean) =
            Function(dst$, src$) As Boolean
                Dim dststream As FileStream = Nothing
                Dim srcstream As FileStream = Nothing
                Try
                    Dim bytes(1024 - 1) As Byte
                    Dim count%
                    dststream = New FileStream(dst, FileMode.Append)
                    ' FileShare.ReadWrite lets src be opened even while another handle has it open
                    ' for writing.
                    srcstream = New FileStream(src, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    dststream.Seek(0, SeekOrigin.End)
                    count = srcstream.Read(bytes, 0, 1024)
                    ' A full 1024-byte read keeps the loop going; the first shorter read ends it
                    ' and falls through to write the tail.
                    Do While count = 1024
                        dststream.Write(bytes, 0, 1024)
                        count = srcstream.Read(bytes, 0, 1024)
                    Loop
                    ' The Integer count converts to Boolean, so a tail of zero bytes is skipped
                    ' and any other length is written.
                    If count Then
                        dststream.Write(bytes, 0, count)
                    End If
                    dststream.Close()
                    srcstream.Close()

                    Return True
                Catch ex As Exception
                    ' Both streams are closed on any exception before False is returned. Bytes
                    ' already appended stay in dst.
                    If dststream IsNot Nothing Then dststream.Close()
                    If srcstream IsNot Nothing Then srcstream.Close()
                    Return False
                End Try
            End Function
        ' Switches to the resolved paths, because a dialog may have replaced an empty argument.
        f1 = xinfo.Key
        f2 = yinfo.Key
        ' Paths are compared ignoring case. Each branch below handles one way the
        ' target can coincide with the sources.
        If f1.ToLower = f2.ToLower Then
            ' All three paths name one file, so the result is that file doubled: a 10-byte file
            ' becomes 20 bytes. The copy goes through a temp file so that appending never reads
            ' from the stream it is growing.
            If f1.ToLower = f.ToLower Then
                Dim ff As String = My.Computer.FileSystem.GetTempFileName
                My.Computer.FileSystem.CopyFile(f1, ff, True)
                If fun(f1, ff) = False Then
                    Return False
                End If
                My.Computer.FileSystem.DeleteFile(ff)
                Return True
            Else
                ' CopyFile overwrites f if it already exists.
                My.Computer.FileSystem.CopyFile(f1, f, True)
                ' The target now holds a copy of f1, and f1 is appended to it a second time.
                Return fun(f, f1)
            End If
        ElseIf f1.ToLower = f.ToLower Then
            ' The target is the first source, so f2 is appended to it in place with no copy.
            Return fun(f1, f2)
        ElseIf f2.ToLower = f.ToLower Then
            ' The target is the second source, so f1 + f2 is built in a temp file first. This
            ' keeps f2 intact until it has been read in full.
            Dim ff As String = My.Computer.FileSystem.GetTempFileName
            My.Computer.FileSystem.CopyFile(f1, ff, True)
            If fun(ff, f2) = False Then
                Return False
            End If
            ' The old f2 is deleted before the move, because MoveFile without the overwrite flag
            ' fails when the destination exists.
            My.Computer.FileSystem.DeleteFile(f2)
            My.Computer.FileSystem.MoveFile(ff, f2)
            Return True
        Else
            ' This is the general case: the target is overwritten with f1, then f2 is appended.
            My.Computer.FileSystem.CopyFile(f1, f, True)
            Return fun(f, f2)
        End If
    End Function
    ''' <summary>
    ''' Shows InputBoxStr with the main form's font. PlotFun passes it to the curve control as its
    ''' input callback. It has no As clause, so it returns Object.
    ''' </summary>
    Function FunCall(ByVal Tip$, ByVal Title$, ByVal ret$)
        Return InputBoxStr(Tip, Title, ret, FormNumber.Font)
    End Function
    ''' <summary>
    ''' Opens a curve window from arguments that alternate x array and y array. Four arguments give
    ''' n = 1, which makes two curves. An odd trailing argument is ignored, since 5 \ 2 - 1 is also
    ''' 1. isPlotPoint switches each curve between drawing lines and drawing points.
    ''' </summary>
    Function PlotFun(ByVal isPlotPoint As Boolean, ByVal ParamArray xy() As Object) As 二维绘图
        Dim f As New 二维绘图
        Dim m As TalteVio.ClassLine
        Dim rand As New Random(Environment.TickCount)
        Dim n As Integer = (xy.Length) \ 2 - 1
        f.Icon = FormNumber.Icon
        f.DrawCurve1.Lines = New TalteVio.ClassLine(n) {}
        Dim index As Integer = 0
        For i = 0 To n
            m = New TalteVio.ClassLine
            m.Name = "曲线" & (i + 1).ToString
            m.YAxisIsLeft = True
            m.IsShowLine = Not isPlotPoint
            m.IsShowDataPoint = isPlotPoint
            m.x = xy(index)
            m.y = xy(index + 1)
            ' The control inspects the x data to set this flag for each curve.
            m.X_Is_Incremental = f.DrawCurve1.Data_Is_Incremental(m.x)

            Select Case i
                Case 0
                    m.Pen = New Pen(Brushes.Red, 2)
                Case 1
                    m.Pen = New Pen(Brushes.Blue, 2)
                Case 2
                    m.Pen = New Pen(Brushes.Green, 2)
                Case 3
                    m.Pen = New Pen(Brushes.Black, 2)
                Case 4
                    m.Pen = New Pen(Brushes.Gold, 2)
                Case Else
                    ' Curves after the fifth get random colours with channels 0–254. rand.Next(1,
                    ' 2) always returns 1, because the upper bound is exclusive.
                    m.Pen = New Pen(New SolidBrush(Color.FromArgb(rand.Next(0, 255), rand.Next(0, 255), rand.Next(0, 255))), rand.Next(1, 2))
            End Select
            f.DrawCurve1.Lines(i) = m
            index = index + 2
        Next
        f.Show()
        ' The control's options are set before Initialization, and then the axes, lines and update
        ' calls run in this fixed sequence. StartOK is set only after all drawing is done.
        f.DrawCurve1.FunCall = AddressOf FunCall
        f.DrawCurve1.X_IsSame = False
        f.DrawCurve1.IsDoubleYAxis = False
        f.DrawCurve1.Initialization()
        f.DrawCurve1.Title = ""
        f.DrawCurve1.Axis_X_Text = "x"
        f.DrawCurve1.Axis_Y_Left_Text = "y"
        f.DrawCurve1.GetBitSize()
        f.DrawCurve1.DrawAxis()
        f.DrawCurve1.DrawLine()
        f.DrawCurve1.UpData()
        f.DrawCurve1.StartOK = True
        f.Focus()
        Return f
    End Function
    ''' <summary>
    ''' Flattens a matrix row by row: a 2×3 array becomes x(0,0), x(0,1), x(0,2), x(1,0), x(1,1),
    ''' x(1,2). u is the last column index, worked out as total length divided by row count, minus
    ''' one.
    ''' </summary>
    Function CopyArry2DTo1D(ByRef x As Double(,)) As Double()
        Dim m%, n%, u%, v%
        m = x.GetLength(0)
        n = x.Length
        u = n \ m - 1
        m = m - 1
        n = n - 1
        Dim ret(n) As Double
        n = 0
        For j = 0 To m
            For k = 0 To u
                ret(n) = x(j, k)
                n = n + 1
            Next
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Text of 80 characters or fewer is returned unchanged. Longer text is cut just after operator
    ''' characters, and the pieces are joined again with " _" plus CRLF whenever a built-up line
    ''' passes 80 characters.
    ''' </summary>
    Function GetShortFunctionExpress(ByVal f$) As String
        Dim length = f.Length
        If length <= 80 Then Return f
        ' Each match is one character that is not e or E, followed by an operator, bracket, comma
        ' or equals sign. Leaving out e keeps exponent forms such as 1e-5 from being split.
        Dim reg As New System.Text.RegularExpressions.Regex("(?i)[^e][\+\-\*\/\\\(\)\%\^\[\}\=\,\{]")
        Dim m = reg.Matches(f).Count '运算符的数量
        Dim sub_lines(m) As String '运算符的数量m,故需分成(m+1)行以上,以缩短长度
        Dim start0% = 1, find0%
        length = 0
        For Each m0 As System.Text.RegularExpressions.Match In reg.Matches(f)
            ' Index is 0-based and Mid is 1-based, so Index + 3 is the position just after the
            ' operator. For "a+b", the match "a+" is at index 0, giving find0 = 3 and the piece
            ' "a+".
            find0 = m0.Index + 3
            sub_lines(length) = Mid(f, start0, find0 - start0)
            length = length + 1
            start0 = find0
        Next
        ' This takes the text after the last operator. If that text is empty, m is lowered so that
        ' the final append uses the last non-empty piece.
        sub_lines(length) = Mid(f, start0, f.Length + 1 - start0)
        If sub_lines(length) = "" Then m = m - 1
        Dim x$ = "", ret$ = ""
        length = 0
        ' Pieces are added until the line passes 80 characters, so each broken line is somewhat
        ' longer than 80.
        While length < m
            x = x & sub_lines(length)
            If x.Length > 80 Then
                ret = ret & x & " _" & vbCrLf
                x = ""
            End If
            length = length + 1
        End While
        ret = ret & x & sub_lines(m)
        Return ret
    End Function
    ''' <summary>
    ''' Maps each column of x linearly onto [min, max] and writes the result to y. For each column
    ''' it also stores the forward map y = range(0,j) + range(1,j)*x and the inverse x = range(2,j)
    ''' + range(3,j)*y. The caller must allocate y with the shape of x, and range with at least four
    ''' rows. Example: a column of 2..6 with min=0 and max=1 gives e=0.25, range = -0.5, 0.25, 2, 4,
    ''' and the value 4 maps to 0.5.
    ''' </summary>
    Sub DataMap(ByRef x(,) As Double, ByRef y(,) As Double, ByRef range(,) As Double, ByVal min#, ByVal max#)
        Dim m%, n%, j%, k%, xmin#, xmin1#, e#, xmax#, xmax1#
        m = x.GetLength(0)
        n = x.Length \ m - 1
        m = m - 1
        For j = 0 To n
            xmax = x(0, j)
            xmin = xmax
            ' ElseIf is enough here: a value that raises xmax is above the old xmax, so it cannot
            ' be a new minimum.
            For k = 1 To m
                If x(k, j) > xmax Then
                    xmax = x(k, j)
                ElseIf x(k, j) < xmin Then
                    xmin = x(k, j)
                End If
            Next
            e = xmax - xmin
            ' A constant column has no spread, so every y is set to the midpoint of [min, max].
            ' The inverse gets offset x(0,j) and scale 0, so it returns the constant.
            If e = 0 Then
                range(2, j) = x(0, j)
                range(3, j) = 0
                e = 0
                xmin1 = (max + min) / 2
            Else
                e = (max - min) / e
                xmin1 = min
                range(2, j) = xmin - xmin1 / e
                range(3, j) = 1 / e
            End If
            range(0, j) = xmin1 - e * xmin
            range(1, j) = e
            For k = 0 To m
                y(k, j) = xmin1 + e * (x(k, j) - xmin)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Refills out row by row from the flat array, with out_m rows and y.Length \ out_m columns,
    ''' reversing CopyArry2DTo1D. out is reallocated only when its element count differs from y's;
    ''' otherwise it is filled in place.
    ''' </summary>
    Sub Copy1DTo2D(ByRef y() As Double, ByVal out_m%, ByRef out(,) As Double)
        Dim m1%, j%, k%, n%, n1%
        m1 = out_m - 1
        n = y.Length \ out_m - 1
        If out.Length <> y.Length Then
            ReDim out(m1, n)
        End If
        n1 = 0
        For j = 0 To m1
            For k = 0 To n
                out(j, k) = y(n1)
                n1 = n1 + 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' The name is matched in lower case. The file lookup reports failure with the one-element
    ''' array {{0}}, so any other length means the file supplied the table. "haar" shares the DB1
    ''' table. An unknown name returns that one-element array.
    ''' </summary>
    Function Wavelet_FilterFun(ByVal funName$) As Double(,)
        Dim ar(,) As Double = {{0}}
        ar = Wavelet_FilterFun_Call(funName.ToLower)
        If ar.Length <> 1 Then Return ar
        Select Case funName.ToLower
            Case "db1" : Return Wavelet_FilterFun_DB1()
            Case "db2" : Return Wavelet_FilterFun_DB2()
            Case "db3" : Return Wavelet_FilterFun_DB3()
            Case "db4" : Return Wavelet_FilterFun_DB4()
            Case "db5" : Return Wavelet_FilterFun_DB5()
            Case "db6" : Return Wavelet_FilterFun_DB6()
            Case "db7" : Return Wavelet_FilterFun_DB7()

            Case "haar" : Return Wavelet_FilterFun_DB1()

            Case "sym2" : Return Wavelet_FilterFun_Sym2()
            Case "sym3" : Return Wavelet_FilterFun_Sym3()
            Case "sym4" : Return Wavelet_FilterFun_Sym4()
            Case "sym5" : Return Wavelet_FilterFun_Sym5()
            Case "sym6" : Return Wavelet_FilterFun_Sym6()

            Case "coif1" : Return Wavelet_FilterFun_Coif1()
            Case "coif2" : Return Wavelet_FilterFun_Coif2()
        End Select
        Return ar
    End Function
    ''' <summary>
    ''' Strips // comments from the lower-cased file and turns each line feed into "&amp;", which
    ''' puts the whole file on one line. It then takes the text from name = "&lt;fun&gt;" up to the
    ''' first "}". Because "&amp;" must follow the closing quote, the "{" has to open the next line.
    ''' The four lists must have equal lengths, and they fill an (N+1)×4 array with columns low_dec,
    ''' high_dec, low_re, high_re.
    ''' </summary>
    Private Function Wavelet_FilterFun_Call(ByVal fun$) As Double(,)
        Dim ret(,) As Double = {{0}}
        Dim f$ = FormNumber.ApplicationDirectoryName & "wavecoff.s"
        With My.Computer.FileSystem
            If .FileExists(f) = False Then Return ret
            f = .ReadAllText(f, System.Text.Encoding.UTF8).ToLower
        End With
        Dim reg As New System.Text.RegularExpressions.Regex("//.*")
        f = reg.Replace(f, "")
        f = f.Replace(vbCr, "").Replace(vbLf, "&")
        fun = "\bname *= *""" & fun & """ *& *\{[^\}]+"
        reg = New System.Text.RegularExpressions.Regex(fun)
        f = reg.Match(f).Value
        If f = "" Then Return ret
        ' Commas become spaces and runs of spaces collapse to one, so "0.5, 0.5" becomes "0.5 0.5"
        ' before getData_wave splits it.
        f = f.Replace(",", " ")
        reg = New System.Text.RegularExpressions.Regex("  +")
        f = reg.Replace(f, " ")
        Dim low0(0), low1(0), up0(0), up1(0) As Double
        If Not getData_wave(f, "low_dec", low0) Then Return ret
        If Not getData_wave(f, "low_re", low1) Then Return ret
        If Not getData_wave(f, "high_re", up1) Then Return ret
        If Not getData_wave(f, "high_dec", up0) Then Return ret
        If low0.Length <> low1.Length Or low1.Length <> up0.Length Or low1.Length <> up1.Length Then Return ret
        Dim N% = low0.Length - 1, j%
        ReDim ret(N, 3)
        For j = 0 To N
            ret(j, 0) = low0(j)
            ret(j, 1) = up0(j)
            ret(j, 2) = low1(j)
            ret(j, 3) = up1(j)
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Reads the numbers after "&lt;tip&gt; :" up to the next "&amp;", which is the end of that
    ''' line. Spaces have already been collapsed, so removing one leading and one trailing space
    ''' trims the match. If the key is missing, the match is "", which splits into one empty token;
    ''' TryParse rejects it and the result is False. Double.TryParse follows the current culture.
    ''' </summary>
    Private Function getData_wave(ByRef f$, ByVal tip$, ByRef data() As Double) As Boolean
        Dim reg As New System.Text.RegularExpressions.Regex("(?<=\b" & tip & " *:)[^&]+")
        Dim ret = reg.Match(f).Value
        If ret.EndsWith(" ") Then ret = Mid(ret, 1, ret.Length - 1)
        If ret.StartsWith(" ") Then ret = Mid(ret, 2, ret.Length - 1)
        Dim x$() = ret.Split(" ")
        Dim m% = x.Length - 1
        ReDim data(m)
        For i = 0 To m
            If Not Double.TryParse(x(i), data(i)) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Each built-in table has one row per tap and four columns, and it is returned in the same
    ''' place as a file-loaded table, so callers index both the same way. In every table here,
    ''' column 2 is column 0 reversed and column 3 is column 1 reversed. DBn and Symn have 2n rows.
    ''' </summary>
    Private Function Wavelet_FilterFun_DB1() As Double(,)
        Return {{0.707106781186548, -0.707106781186548, 0.707106781186548, 0.707106781186548}, {0.707106781186548, 0.707106781186548, 0.707106781186548, -0.707106781186548}}
    End Function
    Private Function Wavelet_FilterFun_DB2() As Double(,)
        Return {{-0.129409522550922, -0.48296291314469, 0.48296291314469, -0.129409522550922}, {0.224143868041857, 0.836516303737469, 0.836516303737469, -0.224143868041857}, {0.836516303737469, -0.224143868041857, 0.224143868041857, 0.836516303737469}, {0.48296291314469, -0.129409522550922, -0.129409522550922, -0.48296291314469}}
    End Function
    Private Function Wavelet_FilterFun_DB3() As Double(,)
        Return {{0.0352262918821007, -0.332670552950957, 0.332670552950957, 0.0352262918821007}, {-0.0854412738822415, 0.806891509313339, 0.806891509313339, 0.0854412738822415}, {-0.135011020010391, -0.459877502119331, 0.459877502119331, -0.135011020010391}, {0.459877502119331, -0.135011020010391, -0.135011020010391, -0.459877502119331}, {0.806891509313339, 0.0854412738822415, -0.0854412738822415, 0.806891509313339}, {0.332670552950957, 0.0352262918821007, 0.0352262918821007, -0.332670552950957}}
    End Function
    Private Function Wavelet_FilterFun_DB4() As Double(,)
        Return {{-0.0105974017849973, -0.230377813308855, 0.230377813308855, -0.0105974017849973}, {0.032883011666983, 0.714846570552542, 0.714846570552542, -0.032883011666983}, {0.030841381835987, -0.63088076792959, 0.63088076792959, 0.030841381835987}, {-0.187034811718881, -0.0279837694169838, -0.0279837694169838, 0.187034811718881}, {-0.0279837694169838, 0.187034811718881, -0.187034811718881, -0.0279837694169838}, {0.63088076792959, 0.030841381835987, 0.030841381835987, -0.63088076792959}, {0.714846570552542, -0.032883011666983, 0.032883011666983, 0.714846570552542}, {0.230377813308855, -0.0105974017849973, -0.0105974017849973, -0.230377813308855}}
    End Function
    Private Function Wavelet_FilterFun_DB5() As Double(,)
        Return {{0.00333572528500155, -0.160102397974125, 0.160102397974125, 0.00333572528500155}, {-0.0125807519990155, 0.603829269797473, 0.603829269797473, 0.0125807519990155}, {-0.00624149021301171, -0.724308528438574, 0.724308528438574, -0.00624149021301171}, {0.0775714938400651, 0.138428145901103, 0.138428145901103, -0.0775714938400651}, {-0.0322448695850295, 0.24229488706619, -0.24229488706619, -0.0322448695850295}, {-0.24229488706619, -0.0322448695850295, -0.0322448695850295, 0.24229488706619}, {0.138428145901103, -0.0775714938400651, 0.0775714938400651, 0.138428145901103}, {0.724308528438574, -0.00624149021301171, -0.00624149021301171, -0.724308528438574}, {0.603829269797473, 0.0125807519990155, -0.0125807519990155, 0.603829269797473}, {0.160102397974125, 0.00333572528500155, 0.00333572528500155, -0.160102397974125}}
    End Function
    Private Function Wavelet_FilterFun_DB6() As Double(,)
        Return {{-0.00107730108499558, -0.11154074335008, 0.11154074335008, -0.00107730108499558}, {0.00477725751101065, 0.494623890398385, 0.494623890398385, -0.00477725751101065}, {0.000553842200993802, -0.751133908021578, 0.751133908021578, 0.000553842200993802}, {-0.0315820393180312, 0.315250351709243, 0.315250351709243, 0.0315820393180312}, {0.0275228655300163, 0.226264693965169, -0.226264693965169, 0.0275228655300163}, {0.0975016055870794, -0.129766867567096, -0.129766867567096, -0.0975016055870794}, {-0.129766867567096, -0.0975016055870794, 0.0975016055870794, -0.129766867567096}, {-0.226264693965169, 0.0275228655300163, 0.0275228655300163, 0.226264693965169}, {0.315250351709243, 0.0315820393180312, -0.0315820393180312, 0.315250351709243}, {0.751133908021578, 0.000553842200993802, 0.000553842200993802, -0.751133908021578}, {0.494623890398385, -0.00477725751101065, 0.00477725751101065, 0.494623890398385}, {0.11154074335008, -0.00107730108499558, -0.00107730108499558, -0.11154074335008}}
    End Function
    Private Function Wavelet_FilterFun_DB7() As Double(,)
        Return {{0.00035371380000104, -0.0778520540850624, 0.0778520540850624, 0.00035371380000104}, {-0.00180164070399983, 0.396539319482306, 0.396539319482306, 0.00180164070399983}, {0.000429577973004703, -0.729132090846555, 0.729132090846555, 0.000429577973004703}, {0.0125509985560138, 0.469782287405359, 0.469782287405359, -0.0125509985560138}, {-0.0165745416310156, 0.143906003929106, -0.143906003929106, -0.0165745416310156}, {-0.0380299369350346, -0.224036184994166, -0.224036184994166, 0.0380299369350346}, {0.0806126091510659, -0.07130921926705, 0.07130921926705, 0.0806126091510659}, {0.07130921926705, 0.0806126091510659, 0.0806126091510659, -0.07130921926705}, {-0.224036184994166, 0.0380299369350346, -0.0380299369350346, -0.224036184994166}, {-0.143906003929106, -0.0165745416310156, -0.0165745416310156, 0.143906003929106}, {0.469782287405359, -0.0125509985560138, 0.0125509985560138, 0.469782287405359}, {0.729132090846555, 0.000429577973004703, 0.000429577973004703, -0.729132090846555}, {0.396539319482306, 0.00180164070399983, -0.00180164070399983, 0.396539319482306}, {0.0778520540850624, 0.00035371380000104, 0.00035371380000104, -0.0778520540850624}}
    End Function
    ''' <summary>
    ''' Same values in the same positions as DB2, apart from the last printed digit of one
    ''' magnitude. Sym3 relates to DB3 the same way.
    ''' </summary>
    Private Function Wavelet_FilterFun_Sym2() As Double(,)
        Return {{-0.129409522550921, -0.48296291314469, 0.48296291314469, -0.129409522550921}, {0.224143868041857, 0.836516303737469, 0.836516303737469, -0.224143868041857}, {0.836516303737469, -0.224143868041857, 0.224143868041857, 0.836516303737469}, {0.48296291314469, -0.129409522550921, -0.129409522550921, -0.48296291314469}}
    End Function
    Private Function Wavelet_FilterFun_Sym3() As Double(,)
        Return {{0.035226291882101, -0.332670552950957, 0.332670552950957, 0.035226291882101}, {-0.085441273882241, 0.806891509313339, 0.806891509313339, 0.085441273882241}, {-0.135011020010391, -0.459877502119331, 0.459877502119331, -0.135011020010391}, {0.459877502119331, -0.135011020010391, -0.135011020010391, -0.459877502119331}, {0.806891509313339, 0.085441273882241, -0.085441273882241, 0.806891509313339}, {0.332670552950957, 0.035226291882101, 0.035226291882101, -0.332670552950957}}
    End Function
    Private Function Wavelet_FilterFun_Sym4() As Double(,)
        Return {{-0.075765714789273, -0.032223100604043, 0.032223100604043, -0.075765714789273}, {-0.029635527645999, -0.012603967262038, -0.012603967262038, 0.029635527645999}, {0.497618667632015, 0.099219543576847, -0.099219543576847, 0.497618667632015}, {0.803738751805916, 0.297857795605277, 0.297857795605277, -0.803738751805916}, {0.297857795605277, -0.803738751805916, 0.803738751805916, 0.297857795605277}, {-0.099219543576847, 0.497618667632015, 0.497618667632015, 0.099219543576847}, {-0.012603967262038, 0.029635527645999, -0.029635527645999, -0.012603967262038}, {0.032223100604043, -0.075765714789273, -0.075765714789273, -0.032223100604043}}
    End Function
    ''' <summary>
    ''' Ten rows, like DB5, but different values. Column 2 reverses column 0 and column 3 reverses
    ''' column 1, as in the other tables.
    ''' </summary>
    Private Function Wavelet_FilterFun_Sym5() As Double(,)
        Return {{0.027333068345078, -0.019538882735287, 0.019538882735287, 0.027333068345078}, {0.029519490925775, -0.021101834024759, -0.021101834024759, -0.029519490925775}, {-0.039134249302383, 0.17532808990845, -0.17532808990845, -0.039134249302383}, {0.199397533977394, 0.016602105764522, 0.016602105764522, -0.199397533977394}, {0.723407690402421, -0.633978963458212, 0.633978963458212, 0.723407690402421}, {0.633978963458212, 0.723407690402421, 0.723407690402421, -0.633978963458212}, {0.016602105764522, -0.199397533977394, 0.199397533977394, 0.016602105764522}, {-0.17532808990845, -0.039134249302383, -0.039134249302383, 0.17532808990845}, {-0.021101834024759, -0.029519490925775, 0.029519490925775, -0.021101834024759}, {0.019538882735287, 0.027333068345078, 0.027333068345078, -0.019538882735287}}
    End Function
End Module
