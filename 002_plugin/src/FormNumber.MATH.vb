' Provides matrix and file commands for the form: a sine-driven sequence generator, an image
' watermark call, batch file encryption, file splitting and file merging, and trapezoidal
' integration. Each command takes its arguments as strings and parses or looks them up before
' doing any work. Named matrices are found through GetMathIndex, and named symbols through
' GetSymIndex, with -1 meaning not found. Bad input is reported through DispContant and the
' command stops there. Matrix results go to ShowMatrix under the caller's name. FileMerg expects
' the numbered ".0", ".1", … pieces that FileSplit writes.
Imports System.Collections
Imports System.Math
Imports System.Windows.Forms
Imports System.Xml

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Fills an m×n matrix with a sequence in which each value is fed back as the next x0. y0 and r
    ''' stay fixed for the whole run. Each of the first four arguments is parsed and checked in
    ''' order, and the first failure reports its position and exits. The counts must be at least 1.
    ''' The two bounds go through CInt, so fractional bounds are rounded to whole numbers.
    ''' </summary>
    Private Sub Chaos(ByRef m1 As String, ByRef n1 As String, ByRef a01 As String, ByRef x1 As String, ByRef y1 As Double, ByRef min1 As Double, ByRef max1 As String, ByRef name_ As String)
        Dim i, j, m, n As Integer
        Dim x0, y0, Y_min, N_Max, k As Double
        Dim y(,) As Double
        Dim r, max11 As Double

        Try
            m = CInt(m1)
            If m < 1 Then
                DispContant("第1个参数有误", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第1个参数有误", False)
            Exit Sub
        End Try
        Try
            n = CInt(n1)
            If n < 1 Then
                DispContant("第2个参数有误", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第2个参数有误", False)
            Exit Sub
        End Try
        Try
            x0 = CDbl(a01)
        Catch ex As Exception
            DispContant("第3个参数有误", False)
            Exit Sub
        End Try
        Try
            y0 = CDbl(x1)
        Catch ex As Exception
            DispContant("第4个参数有误", False)
            Exit Sub
        End Try
        Try
            r = y1
        Catch ex As Exception
            DispContant("第5个参数有误", False)
            Exit Sub
        End Try
        Try
            Y_min = CInt(min1)
        Catch ex As Exception
            DispContant("第6个参数有误", False)
            Exit Sub
        End Try
        Try
            N_Max = CInt(max1)
        Catch ex As Exception
            DispContant("第7个参数有误", False)
            Exit Sub
        End Try


        ' Turns the counts into upper bounds for ReDim, so m1 = "3" gives rows 0..2.
        m -= 1
        n -= 1
        ReDim y(m, n)
        ' Puts the bounds in order, with y(0,0) used as a swap slot. For example, min1 = "5" and
        ' max1 = "2" become Y_min = 2 and N_Max = 5, so max11 = 3.
        If N_Max < Y_min Then
            y(0, 0) = N_Max
            N_Max = Y_min
            Y_min = y(0, 0)
        End If
        max11 = N_Max - Y_min

        y(0, 0) = x0
        For i = 0 To m
            For j = 0 To n
                ' The absolute value of math_sin is scaled by the range and offset by Y_min.
                k = math_sin(x0 * y0 + r)
                k = Y_min + max11 * Abs(k)
                ' If the new value equals the previous one, the sequence would repeat that value
                ' forever. It is nudged with a different math_sin argument: one built from y0 when
                ' x0 is zero, otherwise math_sin(x0) alone.
                If x0 = k Then
                    If x0 = 0.0# Then
                        k = Y_min + max11 * Abs(math_sin(y0 * 1.23456 + r + 0.23))
                    Else
                        k = Y_min + max11 * Abs(math_sin(x0))
                    End If
                End If
                y(i, j) = k
                x0 = k
            Next
        Next
        ShowMatrix(y, name_)
    End Sub
    ''' <summary>
    ''' Collects the arguments for Run_Function.ImageToWaterMark and shows the matrix it returns.
    ''' Position, size and zoom arguments that cannot be parsed fall back to defaults rather than
    ''' failing.
    ''' </summary>
    Private Sub ImageWaterMark(LoadImage0 As String, WaterMark0 As String, LoadImage_x0 As String,
                               LoadImage_y0 As String, width0 As String, height0 As String, zoon0 As String, key0 As String,
                               ByRef name_ As String)
        Dim math0, mathWater, w, h, lx, ly, zoon, x0, y0, i, j, kw, kh, key() As Integer
        Dim ImageMartix(,) As Double

        math0 = GetMathIndex(LoadImage0)
        If math0 = -1 Then
            DispContant("第1个参数有误", False)
            Exit Sub
        End If
        mathWater = GetMathIndex(WaterMark0)
        If mathWater = -1 Then
            DispContant("第2个参数有误", False)
            Exit Sub
        End If
        Try
            lx = Math.Abs(CInt(LoadImage_x0))
        Catch ex As Exception
            lx = 0
        End Try
        Try
            ly = Math.Abs(CInt(LoadImage_y0))
        Catch ex As Exception
            ly = 0
        End Try
        ' An empty or unparseable width falls back to the watermark entry's M, and the height
        ' falls back to K1.Length \ M.
        If width0 = "" Then
            w = Math1(mathWater).M
        Else
            Try
                w = Math.Abs(CInt(width0))
            Catch ex As Exception
                w = Math1(mathWater).M
            End Try
        End If
        If height0 = "" Then
            h = Math1(mathWater).K1.Length \ Math1(mathWater).M
        Else
            Try
                h = Math.Abs(CInt(height0))
            Catch ex As Exception
                h = Math1(mathWater).K1.Length \ Math1(mathWater).M
            End Try
        End If
        ' A zoom of 0 becomes 1, and one that cannot be parsed becomes 4.
        Try
            zoon = Math.Abs(CInt(zoon0))
            If zoon = 0 Then zoon = 1
        Catch ex As Exception
            zoon = 4
        End Try

        ReDim key(0)
        ' An empty key passes Nothing. Otherwise the key matrix is flattened row by row. For
        ' example, if M = 2 and K1.Length = 6, then kh = 2 and key(0..5) holds (0,0), (0,1),
        ' (0,2), (1,0), (1,1), (1,2).
        If key0 = "" Then
            key = Nothing
        Else
            x0 = GetMathIndex(key0)
            If x0 = -1 Then
                DispContant("最后一个参数有误", False)
                Exit Sub
            End If
            ReDim key(Math1(x0).K1.Length - 1)
            y0 = 0
            kw = Math1(x0).M
            kh = Math1(x0).K1.Length \ kw - 1
            kw -= 1
            For i = 0 To kw
                For j = 0 To kh
                    key(y0) = CInt(Math1(x0).K1(i, j))
                    y0 += 1
                Next
            Next
        End If
        ReDim ImageMartix(0, 0)
        ' Width and height are passed as zoomed upper bounds, so w = 10 with zoon = 4 gives 39. A
        ' Nothing result is treated as bad parameters.
        ImageMartix = Run_Function.ImageToWaterMark(Math1(math0).K1, Math1(mathWater).K1, lx, ly, w * zoon - 1, h * zoon - 1, key, zoon)
        If ImageMartix Is Nothing Then
            DispContant("请仔细检查你输入的参数是否有误", False)
            Exit Sub
        End If
        ShowMatrix(ImageMartix, name_)
    End Sub
    ''' <summary>
    ''' Encrypts or decrypts files with Keys, chosen by IsEncry. Encryption writes each file to its
    ''' path plus ".Encryption". Decryption passes the same path as both source and target unless
    ''' NewFile supplies targets.
    ''' </summary>
    Private Sub FileEncryption(FileName As String, NewFile As String, Keys As String, IsEncry As Boolean)
        Dim i As Integer
        Dim Filename1(), NewFile1() As String
        Dim file0 As String
        Dim t_os As Long
        ReDim Filename1(0)
        ReDim NewFile1(0)

        If FileName = "" Then
            Dim FD As New OpenFileDialog
            If IsEncry Then
                FD.Filter = "压缩文件|*.RAR;*.ZIP|文本文件|*.docx;*.doc;*.txt;*.cpp;*.c;*.dat;*.sk;*.vb;*.py;*.pdf|视频文件|*.avi;*.mp4;*.mkv;*.mpg|图片文件|*.png;*.bmp;*.jpg;*.jpeg;*.gif;*.ico|加密文件|*.Encryption|其它文件|*.*"
            Else
                FD.Filter = "加密文件|*.Encryption|其它文件|*.*"
            End If
            FD.Multiselect = True
            ' Cancelling the dialog exits quietly, with no message and no timing.
            If FD.ShowDialog <> DialogResult.OK Then Exit Sub
            t_os = Environment.TickCount
            If IsEncry Then
                For Each file0 In FD.FileNames
                    Run_Function.FileEncryption(file0, file0 & ".Encryption", Keys, IsEncry)
                Next
            Else
                For Each file0 In FD.FileNames
                    Run_Function.FileEncryption(file0, file0, Keys, IsEncry)
                Next
            End If
        Else
            t_os = Environment.TickCount
            i = GetSymIndex(FileName)
            ' A name that matches a symbol is replaced by the first item of that symbol's
            ' ArryValue. That text may itself be a comma-separated list of paths.
            If i <> -1 Then FileName = CStr(SymValue_(i).ArryValue.Item(0))
            Filename1 = FileName.Split(","c)
            ' Every path is checked before any file is processed, so one missing file stops the
            ' whole batch.
            For i = 0 To Filename1.Length - 1
                If My.Computer.FileSystem.FileExists(Filename1(i)) = False Then
                    DispContant("文件输入参数有误", False)
                    Exit Sub
                End If
            Next

            If NewFile = "" Then
                If IsEncry Then
                    For Each file0 In Filename1
                        Run_Function.FileEncryption(file0, file0 & ".Encryption", Keys, IsEncry)
                    Next
                Else
                    For Each file0 In Filename1
                        Run_Function.FileEncryption(file0, file0, Keys, IsEncry)
                    Next
                End If
            Else
                i = GetSymIndex(NewFile)
                If i <> -1 Then NewFile = CStr(SymValue_(i).ArryValue.Item(0))
                NewFile1 = NewFile.Split(","c)
                ' Targets are paired with sources by position, so both lists need the same number
                ' of entries.
                If NewFile1.Length <> Filename1.Length Then
                    DispContant("第1、2个参数不对应", False)
                    Exit Sub
                End If
                Try
                    i = 0
                    For Each file0 In Filename1
                        Run_Function.FileEncryption(file0, NewFile1(i), Keys, IsEncry)
                        i += 1
                    Next
                Catch ex As Exception
                    DispContant("输入参数有误", False)
                    Exit Sub
                End Try
            End If
        End If
        t_os = Environment.TickCount - t_os
        DispContant("加密完毕,耗时:" & t_os.ToString & "ms", False)
    End Sub
    ''' <summary>
    ''' Splits each selected file into pieces named file.0, file.1, …. A limit under 100 is read as
    ''' a piece count, a limit of 100 or more as bytes per piece, and an empty limit as 4 pieces.
    ''' </summary>
    Private Sub FileSplit(FizeSizeLimit As String)
        Dim FD As OpenFileDialog
        Dim Filename_ As String
        Dim MaxFilesSize, fs, NowFilsSize As Long
        Dim F_Stream1, F_Stream2 As System.IO.FileStream
        Dim Bytes() As Byte
        Dim t_os, num As Integer
        ReDim Bytes(1024)

        If FizeSizeLimit = "" Then
            MaxFilesSize = 4
        Else
            Try
                ' CLng rounds the limit, so the separate CDbl test rejects values such as 0.4 that
                ' would otherwise round to 0.
                MaxFilesSize = CLng(FizeSizeLimit)
                If CDbl(FizeSizeLimit) < 1 Then
                    DispContant("参数不能小于1", False)
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("参数有误", False)
                Exit Sub
            End Try
        End If

        FD = New OpenFileDialog
        FD.Filter = "文本|*.PDF;*.TXT;*.DOC;*.XML;*.xls;*.WPS;*.Stream;*.Html|图片|*.PNG;*.JPEG;*.JPG;*.BMP;*.TIFF|视频|*.MP4;*.Rmvb;*.mkv;*.AVI;*.swf;*.flv;*.wmv;*.xv|音频|*.mp3;*.wma|*.*|*.*"
        FD.Multiselect = True
        If FD.ShowDialog = DialogResult.OK Then
            t_os = Environment.TickCount
            For Each Filename_ In FD.FileNames
                Application.DoEvents()

                F_Stream2 = New System.IO.FileStream(Filename_, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Try
                num = 0
                fs = 1
                Do While fs > 0
                    F_Stream1 = New System.IO.FileStream(Filename_ & "." & num.ToString, IO.FileMode.Create)
                    num += 1
                    ' Piece size is Length \ pieces + 1. A 10,000-byte file with limit 4 gives
                    ' 2,501-byte pieces, producing .0 to .2 at 2,501 bytes and .3 at 2,497.
                    If MaxFilesSize < 100 Then
                        NowFilsSize = F_Stream2.Length \ MaxFilesSize + 1
                    Else
                        NowFilsSize = MaxFilesSize
                    End If

                    ' Copies whole 1024-byte blocks first, then reads the remainder below 1024 in
                    ' one call. A short read at end of file leaves fs at 0 and skips the
                    ' remainder.
                    Do While NowFilsSize >= 1024
                        fs = F_Stream2.Read(Bytes, 0, 1024)
                        F_Stream1.Write(Bytes, 0, CInt(fs))
                        NowFilsSize -= 1024
                    Loop
                    If fs > 0 And NowFilsSize > 0 Then
                        fs = F_Stream2.Read(Bytes, 0, CInt(NowFilsSize))
                        F_Stream1.Write(Bytes, 0, CInt(fs))
                    End If
                    F_Stream1.Close()

                    ' Splitting stops as soon as the source is fully read, so no empty trailing
                    ' piece is made. An empty source still yields one empty ".0" piece.
                    If F_Stream2.Position >= F_Stream2.Length Then fs = 0
                Loop
                Finally
                    If F_Stream1 IsNot Nothing Then F_Stream1.Close()
                    F_Stream2.Close()
                End Try
            Next
            t_os = Environment.TickCount - t_os
            DispContant("文件分割完毕,共耗时:" & t_os.ToString & "ms", False)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds files from FileSplit pieces. The user picks the ".0" pieces, and the rest are found
    ''' by counting upward.
    ''' </summary>
    Private Sub FileMerg()
        Dim FD As OpenFileDialog
        Dim Filename_, x As String
        Dim fs, ReadNum As Long
        Dim F_Stream1, F_Stream2 As System.IO.FileStream
        Dim Bytes() As Byte
        Dim t_os As Integer

        ReDim Bytes(1024)

        FD = New OpenFileDialog
        FD.Filter = "*.0|*.0"
        FD.Multiselect = True
        If FD.ShowDialog = DialogResult.OK Then
            t_os = Environment.TickCount
            For Each Filename_ In FD.FileNames

                Application.DoEvents()

                ' Dropping the last two characters removes ".0", so "a.pdf.0" rebuilds "a.pdf".
                ' Any existing file at that path is deleted and replaced by a copy of the ".0"
                ' piece.
                x = Mid(Filename_, 1, Filename_.Length - 2)
                If My.Computer.FileSystem.FileExists(x) Then
                    My.Computer.FileSystem.DeleteFile(x)
                End If
                My.Computer.FileSystem.CopyFile(Filename_, x)
                F_Stream1 = New System.IO.FileStream(x, IO.FileMode.Open)
                F_Stream1.Position = F_Stream1.Length

                fs = 1
                x += "."
                ' Appends ".1", ".2", … in order and stops at the first missing number, so a gap
                ' in the numbering truncates the result.
                Do While My.Computer.FileSystem.FileExists(x & fs.ToString)
                    F_Stream2 = New System.IO.FileStream(x & fs.ToString, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    ReadNum = F_Stream2.Read(Bytes, 0, 1024)
                    Do While ReadNum > 0
                        F_Stream1.Write(Bytes, 0, CInt(ReadNum))
                        ReadNum = F_Stream2.Read(Bytes, 0, 1024)
                    Loop
                    F_Stream2.Close()
                    fs += 1
                Loop
                F_Stream1.Close()
            Next
            t_os = Environment.TickCount - t_os
            DispContant("文件合并完毕,共耗时:" & t_os.ToString & "ms", False)
        End If
    End Sub

    '积分函数
    Private Sub IntegralData(t0 As String, y0 As String, y1 As String, name_ As String, Optional isSum As Boolean = False)
        ' Integrates with the trapezoidal rule: the sum of (x(i) − x(i−1))·(y(i) + y(i−1)),
        ' halved. When a third matrix is given, its values are subtracted from y first. With
        ' isSum, each running total is kept in a column.
        Dim i, j, num1, num2 As Integer
        Dim x_arry(), y_Arry() As Double
        Dim sum As Double
        Dim mathX, math2, math3, idx As Integer

        mathX = GetMathIndex(t0) '自变量X
        If mathX = -1 Then
            DispContant("第1个参数必须是矩阵变量", False)
            Exit Sub
        End If
        math2 = GetMathIndex(y0)
        If math2 = -1 Then
            DispContant("第2个参数必须是矩阵变量", False)
            Exit Sub
        End If
        ' The matrices must agree in both K1.Length and M, because they are read with the same (i,
        ' j) indices.
        If Math1(mathX).K1.Length <> Math1(math2).K1.Length Or Math1(mathX).M <> Math1(math2).M Then
            DispContant("第1、2个矩阵变量维数不一致", False)
            Exit Sub
        End If

        ReDim x_arry(0), y_Arry(0)
        num1 = Math1(mathX).M
        num2 = Math1(mathX).K1.Length \ num1 - 1
        num1 -= 1

        idx = Math1(mathX).K1.Length - 1
        If y1 = "" Then
            ' Both matrices are flattened row by row into one sequence of points, so the point
            ' order follows row order.
            ReDim x_arry(idx), y_Arry(idx)
            idx = 0
            For i = 0 To num1
                For j = 0 To num2
                    x_arry(idx) = Math1(mathX).K1(i, j)
                    y_Arry(idx) = Math1(math2).K1(i, j)
                    idx += 1
                Next
            Next
        Else
            math3 = GetMathIndex(y1)
            If math3 = -1 Then
                DispContant("第3个参数必须是矩阵变量", False)
                Exit Sub
            End If
            If Math1(math3).K1.Length <> Math1(math2).K1.Length Or Math1(math3).M <> Math1(math2).M Then
                DispContant("第1、3个矩阵变量维数不一致", False)
                Exit Sub
            End If
            ReDim x_arry(idx), y_Arry(idx)
            idx = 0
            For i = 0 To num1
                For j = 0 To num2
                    x_arry(idx) = Math1(mathX).K1(i, j)
                    y_Arry(idx) = Math1(math2).K1(i, j) - Math1(math3).K1(i, j)
                    idx += 1
                Next
            Next
        End If
        num2 = x_arry.Length - 1
        sum = 0.0#
        If isSum Then
            Dim x(num2, 0) As Double
            ' The running total is halved at each step. x = [0,1,2] with y = [0,2,2] gives the
            ' column [0,1,3]. Row 0 stays 0.
            For i = 1 To num2
                sum += (x_arry(i) - x_arry(i - 1)) * (y_Arry(i) + y_Arry(i - 1))
                x(i, 0) = sum / 2
            Next
            ShowMatrix(x, name_)
        Else
            ' With a single point the loop does not run and the result is 0. The same data as
            ' above gives (2 + 4) / 2 = 3.
            For i = 1 To num2
                sum += (x_arry(i) - x_arry(i - 1)) * (y_Arry(i) + y_Arry(i - 1))
            Next
            sum = sum / 2
            ShowMatrix(sum, name_)
        End If
    End Sub

End Class
