' Downloads a list of URLs into a folder using up to 16 worker threads. ClassDownLoad.Run turns
' each URL into a target file path, creates the workers, and gives each one a first batch through
' AddThread. When a worker finishes a batch, it locks the coordinator, waits until vIsAdd is
' False, puts itself in vDownLoader and calls AddThread for the next batch, or is marked idle once
' the queue is empty. StopRun and ContinueRun toggle the vStop flags that workers check between
' files, and DispResult polls the totals into a form's text box.
Imports System.Threading

Public Class ClassDownLoadFile
    ''' <summary>
    ''' This list and vFiles are parallel: the URL at each index is saved to the path at the same
    ''' index.
    ''' </summary>
    Public vUrls As New List(Of String)
    Public vFiles As New List(Of String)
    Public vIsDownLoad As Boolean = False
    Public vStop As Boolean = False
    ''' <summary>
    ''' Accumulates across every batch this worker runs and is never reset here.
    ''' </summary>
    Public vSucceedNum As Integer = 0
    Public vMain As ClassDownLoad
    ''' <summary>
    ''' Holds the URLs that failed, not the local paths.
    ''' </summary>
    Public vFailedFiles As New List(Of String)
    Public Sub Run()
        For i As Integer = 0 To vFiles.Count - 1
            If vStop Then
                ' Keeps only the files not yet tried, so ContinueRun can resume them.
                vUrls.RemoveRange(0, i)
                vFiles.RemoveRange(0, i)
                vIsDownLoad = False
                Return
            End If
            ' DownLoadFile returns whether the transfer succeeded; failures are recorded, and the
            ' loop moves on to the next file.
            If DownLoadFile(vUrls(i), vFiles(i)) Then
                vSucceedNum += 1
            Else
                vFailedFiles.Add(vUrls(i))
            End If
        Next
        vUrls.Clear()
        vFiles.Clear()
        ' Hands this worker back to the coordinator; AddThread either starts a new thread with the
        ' next batch or marks the worker idle, and this thread then ends.
        SyncLock vMain
            Do While vMain.vIsAdd
                System.Threading.Thread.Sleep(16)
            Loop
            vMain.vDownLoader = Me
            vMain.AddThread()
        End SyncLock
    End Sub
End Class
Public Class ClassDownLoad
    Private vUrls_ As New List(Of String)
    Private vFiles_ As New List(Of String)
    ''' <summary>
    ''' Keeps a single Nothing slot until Run is called, which is why other members test vWork_(0)
    ''' before looping.
    ''' </summary>
    Private vWork_(0) As ClassDownLoadFile
    ''' <summary>
    ''' Index of the next queued URL that has not yet been handed to a worker.
    ''' </summary>
    Private vCurrentIndex_ As Integer = 0
    ''' <summary>
    ''' Number of URLs given to a worker in each batch.
    ''' </summary>
    Private vNum_ As Integer = 0

    Public vIsAdd As Boolean = False
    Public vDownLoader As ClassDownLoadFile
    Public vObj As FormNumber
    ''' <summary>
    ''' Workers check the flag only between files, so a download already in progress finishes first.
    ''' </summary>
    Public Sub StopRun()
        If vWork_(0) IsNot Nothing Then
            For Each x As ClassDownLoadFile In vWork_
                x.vStop = True
            Next
        End If
    End Sub
    ''' <summary>
    ''' Clears the stop flag, restarts idle workers on the files left from a stopped batch, and
    ''' gives other idle workers a batch while queued URLs remain, starting where the queue stopped.
    ''' </summary>
    Public Sub ContinueRun()
        For Each x As ClassDownLoadFile In vWork_
            x.vStop = False
            If x.vIsDownLoad = False And x.vUrls.Count > 0 Then
                x.vIsDownLoad = True
                Dim thd As New Thread(AddressOf x.Run)
                thd.Start()
            ElseIf x.vIsDownLoad = False And vCurrentIndex_ < vUrls_.Count Then
                SyncLock Me
                    Do While vIsAdd
                        Thread.Sleep(16)
                    Loop
                    vDownLoader = x
                    AddThread()
                End SyncLock
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True while any worker has a batch in progress, and False before the first Run.
    ''' </summary>
    Public Function IsDownLoad() As Boolean
        If vWork_(0) Is Nothing Then Return False
        For Each x In vWork_
            If x.vIsDownLoad Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns False if a download is already running, the folder cannot be created, parsing fails
    ''' or no URL is queued.
    ''' </summary>
    Public Function Run(ByRef urls As ArrayList, ByRef dir As String, ByVal threadNum As Integer, ByRef obj As FormNumber) As Boolean
        If IsDownLoad() Then Return False
        If My.Computer.FileSystem.DirectoryExists(dir) = False Then
            Try
                My.Computer.FileSystem.CreateDirectory(dir)
            Catch ex As Exception
                Return False
            End Try
        End If

        '格式化目录
        Dim d As String = dir
        If d.EndsWith("\") = False Then d &= "\"
        '建立文件
        vUrls_.Clear()
        vFiles_.Clear()
        Dim rg As New Text.RegularExpressions.Regex("[\?\<\>\|\:]")
        Try
            For Each x As String In urls
                Dim ts As Integer = InStrRev(x, "/")
                If ts <> -1 Then
                    If ts <> x.Length Then
                        vUrls_.Add(x)
                        vFiles_.Add(d & rg.Replace(Mid(x, ts + 1, x.Length - ts), "_"))
                    End If
                Else
                    vUrls_.Add(x)
                    vUrls_.Add(d & x)
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        If vUrls_.Count = 0 Then Return False
        '建立线程
        threadNum = Math.Min(16, Math.Max(1, threadNum)) - 1
        ReDim vWork_(threadNum)
        For i As Integer = 0 To threadNum
            vWork_(i) = New ClassDownLoadFile
            vWork_(i).vMain = Me
        Next
        vCurrentIndex_ = 0
        ' The batch size is URLs per worker, clamped to between 1 and 8 and rounded to even on
        ' assignment: 100 URLs over 16 workers gives 6.25, which becomes 6, and 10 over 4 gives
        ' 2.5, which becomes 2.
        vNum_ = Math.Min(8, Math.Max(1, vUrls_.Count / vWork_.Length))
        ' Sets the protocols for the whole process, not just these downloads.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
        ' If there are fewer batches than workers, the extra workers go through AddThread's idle
        ' branch and never start.
        For Each x In vWork_
            SyncLock Me
                vDownLoader = x
                AddThread()
            End SyncLock
        Next
        '输出结果
        If obj IsNot Nothing Then
            vObj = obj
            Dim thd As New System.Threading.Thread(AddressOf DispResult)
            thd.Start()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Callers set vDownLoader and hold the lock on this object first; for example, with
    ''' vCurrentIndex_ = 12, vNum_ = 6 and 15 URLs, the worker gets indices 12 to 14.
    ''' </summary>
    Public Sub AddThread()
        vIsAdd = True
        If vCurrentIndex_ < vUrls_.Count Then
            vDownLoader.vIsDownLoad = True
            vDownLoader.vUrls.Clear()
            vDownLoader.vFiles.Clear()
            Dim n As Integer = Math.Min(vCurrentIndex_ + vNum_, vUrls_.Count)
            Do While vCurrentIndex_ < n
                vDownLoader.vUrls.Add(vUrls_(vCurrentIndex_))
                vDownLoader.vFiles.Add(vFiles_(vCurrentIndex_))
                vCurrentIndex_ += 1
            Loop
            Dim thd As New System.Threading.Thread(AddressOf vDownLoader.Run)
            thd.Start()
        Else
            vDownLoader.vIsDownLoad = False
        End If
        vIsAdd = False
    End Sub
    ''' <summary>
    ''' Appends to the caller's list without clearing it first.
    ''' </summary>
    Public Sub GetFailedUrl(ByRef ar As ArrayList)
        If vWork_(0) IsNot Nothing Then
            For Each x As ClassDownLoadFile In vWork_
                For Each y In x.vFailedFiles
                    ar.Add(y)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' sum is the whole queue, n1 the successes and n2 the failures, each summed over all workers.
    ''' </summary>
    Public Sub GetInfo(ByRef n1 As Integer, ByRef n2 As Integer, ByRef sum As Integer)
        sum = vUrls_.Count
        n1 = 0
        n2 = 0
        If vWork_(0) IsNot Nothing Then
            For Each x In vWork_
                n1 += x.vSucceedNum
                n2 += x.vFailedFiles.Count
            Next
        End If
    End Sub
    Public Sub DispResult()

        Dim ss1 As Integer
        Dim ff1 As Integer
        Dim sum1 As Integer
        Dim d As Byte = 0
        ' Appends a line only when a total has changed, and refreshes the form after every fourth
        ' appended line.
        Dim disp As New Action(Of Boolean)(Sub(s As Boolean)
                                               Dim ss As Integer, ff As Integer, sum As Integer
                                               GetInfo(ss, ff, sum)
                                               If ss = ss1 And ff = ff1 And sum = sum1 Then Return
                                               ss1 = ss
                                               ff1 = ff
                                               sum1 = sum
                                               vObj.RichTextBox_math1.AppendText("队列:" & sum.ToString & ", 成功:" & ss.ToString & ", 失败:" & ff.ToString)
                                               vObj.RichTextBox_math1.AppendText(vbCrLf)
                                               d += 1
                                               If d = 4 Then
                                                   d = 0
                                                   vObj.Refresh()
                                               End If
                                           End Sub)
        Dim disp1 As New Action(Of Boolean)(Sub(s As Boolean)
                                                vObj.RichTextBox_math1.AppendText("下载结束")
                                                vObj.RichTextBox_math1.AppendText(vbCrLf)
                                                vObj.Refresh()
                                            End Sub)
        ' Invoke runs the updates on the form's thread; any exception, such as one from a closed
        ' form, ends the polling silently.
        Try
            vObj.Invoke(disp, True)
        Catch ex As Exception
            Return
        End Try
        Try
            Do While IsDownLoad()
                Thread.Sleep(256)
                vObj.Invoke(disp, True)
            Loop
            ' One last update after all workers go idle catches the final totals before the end
            ' message.
            vObj.Invoke(disp, True)
            vObj.Invoke(disp1, True)
        Catch ex As Exception
            Return
        End Try
    End Sub
End Class
