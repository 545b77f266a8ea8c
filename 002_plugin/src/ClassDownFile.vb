' Downloads one HTTP resource to saveFile on a worker thread and shows its progress in a row of
' controls added to mainPanel. Load builds the row and a context menu; run opens the request and
' target file, then hands over to DownFile, which copies the body chunk by chunk. The menu
' handlers on the UI thread and the worker share stopType: DownFile's loop runs only while it is
' 0, and pauseClick reads it together with fw to decide whether to resume on the open streams or
' restart. The worker writes label2Text and barValue and posts UpdateInfo through mainForm to
' display them.
Imports System.Threading.Thread
Imports System.Net
Imports System.IO
Public Class ClassDownFile
    Public mainPanel As Panel
    Public mainForm As Form
    ''' <summary>
    ''' Top-left position of the row inside mainPanel; must be set before Load.
    ''' </summary>
    Public x As Integer , y As Integer
    Public downLink As String
    Public bar As New ProgressBar
    Public label As New Label
    Public label2 As New Label
    Public pauseButton As New Button
    ''' <summary>
    ''' Optional proxy given as host:port; run ignores values that are too short or malformed.
    ''' </summary>
    Public proxy As String = ""
    Public saveFile As String
    Public IsLoadFile As Boolean = True
    '停止类型 0继续,1暂停,2退出
    Public stopType As Byte = 0
    Public contex As New ContextMenuStrip
    ''' <summary>
    ''' The request, response and both streams are kept as fields so that DownFile can continue from
    ''' them after a pause.
    ''' </summary>
    Private requ As HttpWebRequest = Nothing
    Private res As HttpWebResponse = Nothing
    Private resStream As Stream = Nothing
    Private fw As Stream = Nothing
    ''' <summary>
    ''' Length reported by the server, or -1 when it sent none.
    ''' </summary>
    Private dataSize As Long = 0
    Private currentSize As Long = 0
    Private isPause As Boolean = False
    Private worker As System.Threading.Thread = Nothing
    '更新 
    Private label2Text As String
    Private barValue As Integer
    ''' <summary>
    ''' Lays out the label, bar, percentage label and button left to right with 4-pixel gaps. The
    ''' bar stretches with the panel while the controls to its right stay anchored right.
    ''' </summary>
    Public Sub Load()
        label.Left = x : label.Top = y
        label.Width = 100
        mainPanel.Controls.Add(label)

        bar.Width = 360
        bar.Minimum = 0
        bar.Maximum = 100
        bar.Top = y - 4
        bar.Left = label.Left + label.Width + 4
        bar.Anchor = AnchorStyles.Left Or _
        AnchorStyles.Top Or _
        AnchorStyles.Right
        mainPanel.Controls.Add(bar)

        label2.ForeColor = Color.Red
        label2.Top = y
        label2.Width = 50
        label2.Left = bar.Left + bar.Width + 4
        label2.Text = "  0%"
        label2.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        mainPanel.Controls.Add(label2)
        pauseButton.Text = "右键操作"
        pauseButton.Left = label2.Left + label2.Width + 4
        pauseButton.Top = y - 4
        pauseButton.Width = 96
        pauseButton.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        mainPanel.Controls.Add(pauseButton)

        ' All actions sit in the button's right-click menu; the button itself has no click
        ' handler.
        pauseButton.ContextMenuStrip = contex

        Dim item As New ToolStripMenuItem
        item.Text = "暂停"
        AddHandler item.Click, AddressOf pauseClick
        contex.Items.Add(item)

        item = New ToolStripMenuItem
        item.Text = "终止"
        AddHandler item.Click, AddressOf StopClick
        contex.Items.Add(item)


        item = New ToolStripMenuItem
        item.Text = "打开"
        AddHandler item.Click, AddressOf openClick
        contex.Items.Add(item)


        item = New ToolStripMenuItem
        item.Text = "目录"
        AddHandler item.Click, AddressOf directoryClick
        contex.Items.Add(item)

    End Sub
    Private Sub directoryClick()
        Dim path As String = ""
        Dim i As Integer

        ' The folder is the part of saveFile up to and including the last backslash; a path with
        ' no backslash does nothing.
        i = InStrRev(saveFile, "\")
        If i > 0 Then
            path = Mid(saveFile, 1, i)
            If My.Computer.FileSystem.DirectoryExists(path) Then
                If My.Computer.FileSystem.FileExists(saveFile) Then
                    FormNumber.Run_Function.GotoFileAndSelectFile(saveFile)
                Else
                    Process.Start(path)
                End If
            End If
        End If
    End Sub
    Private Sub openClick()
        ' Opens the file only when its size on disk equals the reported length exactly.
        If My.Computer.FileSystem.FileExists(saveFile) AndAlso My.Computer.FileSystem.GetFileInfo(saveFile).Length = dataSize Then
            Process.Start(Me.saveFile)
        Else
            MessageBox.Show("打开失败")
        End If
    End Sub
    Private Sub pauseClick()

        ' isPause mirrors the button, so each call flips between pausing and resuming.
        isPause = Not isPause
        If isPause Then
            ' The worker sees stopType 1 after its current chunk and leaves the streams open.
            stopType = 1
            pauseButton.Text = "继续"
        Else
            pauseButton.Text = "暂停"
            ' Waits for the previous worker to leave its loop before another thread touches the
            ' streams; skipped when called on the worker itself.
            If worker IsNot Nothing AndAlso worker IsNot System.Threading.Thread.CurrentThread Then worker.Join()
            ' fw is Nothing when the download finished or was closed during the pause, so there is
            ' nothing to resume.
            If stopType = 1 AndAlso fw Is Nothing Then
                stopType = 0
            ElseIf stopType = 1 Then
                stopType = 0
                ' Resumes on the still-open streams, appending to the same file.
                Dim objThread As New System.Threading.Thread(AddressOf Me.DownFile)
                worker = objThread
                objThread.Start()
            Else
                ' After StopClick the streams are closed, so run starts over and FileMode.Create
                ' truncates the file.
                stopType = 0
                label2.Text = "  0%"
                bar.Value = 0
                Dim objThread As New System.Threading.Thread(AddressOf Me.run)
                worker = objThread
                objThread.Start()
            End If
        End If

        Application.DoEvents()
    End Sub
    Public Sub StopClick()
        ' Setting isPause sends the next pauseClick to its resume branch, which after a stop
        ' restarts the download.
        stopType = 2
        pauseButton.Text = "继续"
        isPause = True
        Application.DoEvents()
    End Sub

    Public Sub run()

        Try


            worker = System.Threading.Thread.CurrentThread
            label2Text = "  0%"
            barValue = 0
            requ = CType(HttpWebRequest.Create(downLink), Net.HttpWebRequest)

            ' Parses host:port, where IndexOf is 0-based and Mid is 1-based. With proxyhost:8080
            ' the colon is at 9, giving host Mid(1, 9) and port Mid(11, 4) = 8080. A colon at or
            ' before index 6, or in the last two characters, leaves no proxy set.
            If proxy.Length > 6 Then
                Dim i As Integer = proxy.IndexOf(":")
                Dim s As String

                If i > 6 And i < proxy.Length - 2 Then
                    s = Mid(proxy, 1, i)
                    ' i is reused to receive the port.
                    If Integer.TryParse(Mid(proxy, i + 2, proxy.Length - i - 1), i) Then
                        requ.Proxy = New WebProxy(s, i)
                    End If
                End If
            End If


            res = CType(requ.GetResponse, HttpWebResponse)
            dataSize = res.ContentLength
            currentSize = 0
            resStream = res.GetResponseStream
            ' FileMode.Create replaces any earlier file at saveFile.
            fw = New Filestream(Me.saveFile, FileMode.Create)

            ' Any exception closes the streams and, while mainForm is open, shows 失败 in place of the
            ' percentage.
            DownFile()
        Catch ex As Exception
            If resStream IsNot Nothing Then resStream.Close()
            If res IsNot Nothing Then res.Close()
            resStream = Nothing
            If fw IsNot Nothing Then fw.Close()
            fw = Nothing
            label2Text = "失败"
            If Not mainForm.IsDisposed Then mainForm.BeginInvoke(New VoidDelegate(AddressOf UpdateInfo))
        End Try
    End Sub

    Public Sub DownFile()

        ' Fixed 1 KB buffer; count stays -1 if the loop never reads.
        Dim stTemp As Byte() = New Byte(1023) {}

        Dim count As Integer = -1, perc As Long, tmpDouble As Long
        Dim objInvokder As New VoidDelegate(AddressOf UpdateInfo)
        ' Reads in 1 KB chunks until paused, stopped, the stream ends, or the reported length is reached.
        While stopType = 0
            count = resStream.Read(stTemp, 0, 1024)
            If count = 0 Then Exit While
            fw.Write(stTemp, 0, count)

            currentSize += count
            ' Progress is shown only when the length is known, and reaching that length ends the
            ' loop without waiting for an empty read.
            If dataSize < 0 OrElse currentSize < dataSize Then
                If dataSize > 0 Then
                    ' perc holds hundredths of a percent. Example: 1234 of 5000 bytes gives 2468,
                    ' which splits into 24 and 68 and shows as 24.68%.
                    perc = CLng(CDbl(currentSize * 10000) / CDbl(dataSize))
                    tmpDouble = perc Mod 100
                    perc = CLng((perc - tmpDouble) / 100)
                    If tmpDouble <> 0 Then
                        label2Text = perc.ToString & "." & tmpDouble.ToString("00") & "%"
                    Else
                        label2Text = perc.ToString & "%"
                    End If
                    If perc > 100 Then perc = 100
                    ' The UI is invoked only when the whole-number percentage grows, not on every
                    ' chunk.
                    If barValue < perc Then
                        barValue = CInt(perc)
                        mainForm.BeginInvoke(objInvokder)
                    Else
                        barValue = CInt(perc)
                    End If
                    Application.DoEvents()
                End If
            Else
                Exit While
            End If
        End While
        ' On completion the streams are closed. On pause (1) they stay open for resume; on stop
        ' (2) or an early end of the stream they are closed.
        If currentSize >= dataSize AndAlso (count = 0 OrElse dataSize >= 0) Then
            ' With an unknown length (-1) reaching here needs an empty read, because currentSize
            ' is always above -1; with a known length, reaching it is enough.
            barValue = 100
            label2Text = "100%"

            Application.DoEvents()
            fw.Close()
            resStream.Close()
            fw = Nothing
            resStream = Nothing
            mainForm.BeginInvoke(objInvokder)
        Else
            If stopType = 2 OrElse count = 0 Then
                fw.Close()
                resStream.Close()
                fw = Nothing
                resStream = Nothing
            End If


        End If
    End Sub

    ''' <summary>
    ''' Must run on the UI thread; DownFile calls it through mainForm.BeginInvoke.
    ''' </summary>
    Private Sub UpdateInfo()
        label2.Text = label2Text
        ' barValue never exceeds 100, the bar's Maximum, because DownFile caps perc first.
        bar.Value = barValue

    End Sub


  
End Class
