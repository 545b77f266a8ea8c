Partial Public Class FormNumber
#Region "鼠标与音乐"
    ''' <summary>
    ''' Operation codes of MusicFunction after Load (0): each one becomes an MCI command string.
    ''' </summary>
    Public Enum MusicType_E
        Play = 1
        Seek
        Loop_m
        Pause
        [Resume]
        Stop_M
        Close_m
        Position
        Length_m
        Status_m
        Volume
        Step_M
    End Enum
    Private musicCount_ As Integer = 0

    ''' <summary>
    ''' Mouse commands. x and y are screen pixels (or a wait/ wheel amount for the one-argument
    ''' forms). Type_: 0 move to (x, y), 16 move by (x, y), 15 current position, 1/5/9 click of the
    ''' left/right/middle button, 2/6/10 the same with x milliseconds between down and up, 3/4,
    ''' 7/8, 11/12 button down/up, 13 wheel by x notches.
    ''' </summary>
    Private Sub MouseEvent(ByVal x As String, ByVal y As String, ByVal Type_ As Integer)
        Dim p As Point = Cursor.Position
        Dim vx, vy As Double
        If x <> "" AndAlso GetDoubleFromVar(x, vx) = False Then
            DispContant("第1个参数有误", False)
            Exit Sub
        End If
        If y <> "" AndAlso GetDoubleFromVar(y, vy) = False Then
            DispContant("第2个参数有误", False)
            Exit Sub
        End If
        ' mouse_event flags: left 2/4, right 8/16, middle 32/64, wheel 2048 (120 per notch).
        Select Case Type_
            Case 0
                Cursor.Position = New Point(CInt(vx), If(y = "", p.Y, CInt(vy)))
            Case 16
                Cursor.Position = New Point(p.X + CInt(vx), p.Y + CInt(vy))
            Case 15
                ShowMatrix(New Double(,) {{p.X, p.Y}}, 0)
                Exit Sub
            Case 1, 2, 5, 6, 9, 10
                Dim down As Integer = If(Type_ < 5, 2, If(Type_ < 9, 8, 32))
                mouse_event(down, 0, 0, 0, 0)
                If Type_ Mod 2 = 0 AndAlso vx > 0 Then Threading.Thread.Sleep(CInt(vx))
                mouse_event(down * 2, 0, 0, 0, 0)
            Case 3, 4, 7, 8, 11, 12
                Dim flags() As Integer = {0, 0, 0, 2, 4, 0, 0, 8, 16, 0, 0, 32, 64}
                mouse_event(flags(Type_), 0, 0, 0, 0)
            Case 13
                mouse_event(2048, 0, 0, CInt(vx * 120), 0)
        End Select
        p = Cursor.Position
        ShowMatrix(New Double(,) {{p.X, p.Y}}, 0)
    End Sub

    ''' <summary>
    ''' MouseSelectPos([wait], [count]): takes count cursor positions (default 1), each after wait
    ''' milliseconds (default 3000) in which the user points at the place, as a count×2 matrix.
    ''' </summary>
    Private Sub MouseSelectPos(ByVal wait As String, ByVal count As String)
        Dim w As Integer = 3000, c As Integer = 1
        If wait <> "" AndAlso GetIntFromVar(wait, w, 1, 0, Integer.MaxValue) = False Then Exit Sub
        If count <> "" AndAlso GetIntFromVar(count, c, 2, 1, 10000) = False Then Exit Sub
        Dim k(c - 1, 1) As Double
        For i As Integer = 0 To c - 1
            Dim t As Integer = Environment.TickCount
            While Environment.TickCount - t < w
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            k(i, 0) = Cursor.Position.X
            k(i, 1) = Cursor.Position.Y
        Next
        ShowMatrix(k, 0)
    End Sub

    ''' <summary>
    ''' Music commands through MCI. Load (Type_ 0) opens the file f under a new alias, shown as the
    ''' answer; the others act on the alias a with the value f (milliseconds, volume 0-1000 or
    ''' frames).
    ''' </summary>
    Private Sub MusicFunction(ByVal a As String, ByVal f As String, ByVal Type_ As Integer)
        Dim cmd As String
        Dim v As Double
        If Type_ = 0 Then
            f = getSymMatrix(f)
            If My.Computer.FileSystem.FileExists(f) = False Then
                DispContant("文件不存在:" & f, False)
                Exit Sub
            End If
            musicCount_ += 1
            a = "music" & musicCount_.ToString
            cmd = "open """ & f & """ alias " & a
        Else
            a = getSymMatrix(a)
            If Type_ = MusicType_E.Seek OrElse Type_ = MusicType_E.Volume OrElse Type_ = MusicType_E.Step_M Then
                If GetDoubleFromVar(f, v) = False Then
                    DispContant("第2个参数有误", False)
                    Exit Sub
                End If
            End If
            Select Case Type_
                Case MusicType_E.Play : cmd = "play " & a
                Case MusicType_E.Seek : cmd = "seek " & a & " to " & CLng(v).ToString
                Case MusicType_E.Loop_m : cmd = "play " & a & " repeat"
                Case MusicType_E.Pause : cmd = "pause " & a
                Case MusicType_E.Resume : cmd = "resume " & a
                Case MusicType_E.Stop_M : cmd = "stop " & a
                Case MusicType_E.Close_m : cmd = "close " & a
                Case MusicType_E.Position : cmd = "status " & a & " position"
                Case MusicType_E.Length_m : cmd = "status " & a & " length"
                Case MusicType_E.Status_m : cmd = "status " & a & " mode"
                Case MusicType_E.Volume : cmd = "setaudio " & a & " volume to " & CLng(v).ToString
                Case Else : cmd = "step " & a & " by " & CLng(v).ToString
            End Select
        End If
        Dim ret As New System.Text.StringBuilder(256)
        Dim err As Integer = mciSendStringA(cmd, ret, 256, 0)
        If err <> 0 Then
            DispContant("音乐命令执行失败:" & cmd & " (" & err.ToString & ")", False)
        ElseIf Type_ = 0 OrElse Type_ = MusicType_E.Status_m Then
            ShowSym(If(Type_ = 0, a, ret.ToString), 0)
        ElseIf Type_ = MusicType_E.Position OrElse Type_ = MusicType_E.Length_m Then
            ShowMatrix(Val(ret.ToString), 0)
        Else
            ShowMatrix(1, 0)
        End If
    End Sub

    ''' <summary>
    ''' MusicWav(f): plays the WAV file f (a path or a symbol holding one) once.
    ''' </summary>
    Private Sub MusicWav(ByVal f As String)
        f = getSymMatrix(f)
        If My.Computer.FileSystem.FileExists(f) = False Then
            DispContant("文件不存在:" & f, False)
            Exit Sub
        End If
        ' played through the program's MCI player (winmm), as the other music commands are
        Dim ret As New System.Text.StringBuilder(256)
        Dim err As Integer = mciSendStringA("open """ & f & """ alias musicwav", ret, 256, 0)
        If err = 0 Then err = mciSendStringA("play musicwav", ret, 256, 0)
        If err = 0 Then
            ShowMatrix(1, 0)
        Else
            DispContant("WAV文件播放失败:" & err.ToString, False)
        End If
    End Sub

    ''' <summary>
    ''' MusicWavCreate(x, [f], [rate], [bits]): writes the matrix x (values -1..1, one column per
    ''' channel) as a PCM WAV file f (default: a time-named file in the program folder) at rate
    ''' samples per second (default 44100) and 8 or 16 bits (default 16); the path is the answer.
    ''' </summary>
    Private Sub MusicWavCreate(ByVal x As String, ByVal f As String, ByVal rate As String, ByVal bits As String)
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(x, 1, p) = False Then Exit Sub
        Dim r As Integer = 44100, b As Integer = 16
        If rate <> "" AndAlso GetIntFromVar(rate, r, 3, 1, 1000000) = False Then Exit Sub
        If bits <> "" AndAlso GetIntFromVar(bits, b, 4, 8, 16) = False Then Exit Sub
        If b <> 8 AndAlso b <> 16 Then
            DispContant("第4个参数只能是8或16", False)
            Exit Sub
        End If
        If f = "" Then
            f = ApplicationDirectoryName & GetTimeString() & ".wav"
        Else
            f = getSymMatrix(f)
        End If
        Dim rows As Integer = p.K1.GetLength(0), ch As Integer = p.K1.Length \ rows
        Dim bytes As Integer = b \ 8, dataLen As Integer = rows * ch * bytes
        Try
            Using w As New IO.BinaryWriter(IO.File.Create(f))
                w.Write(System.Text.Encoding.ASCII.GetBytes("RIFF"))
                w.Write(36 + dataLen)
                w.Write(System.Text.Encoding.ASCII.GetBytes("WAVEfmt "))
                w.Write(16)
                w.Write(CShort(1))
                w.Write(CShort(ch))
                w.Write(r)
                w.Write(r * ch * bytes)
                w.Write(CShort(ch * bytes))
                w.Write(CShort(b))
                w.Write(System.Text.Encoding.ASCII.GetBytes("data"))
                w.Write(dataLen)
                For i As Integer = 0 To rows - 1
                    For j As Integer = 0 To ch - 1
                        Dim v As Double = Math.Max(-1.0, Math.Min(1.0, p.K1(i, j)))
                        If b = 16 Then
                            w.Write(CShort(Math.Round(v * 32767)))
                        Else
                            w.Write(CByte(Math.Round(v * 127) + 128))
                        End If
                    Next
                Next
            End Using
        Catch ex As Exception
            DispContant("WAV文件写入失败:" & ex.Message, False)
            Exit Sub
        End Try
        ShowSym(f, 0)
    End Sub
#End Region
End Class
