''' <summary>
''' Runs a stored piece of code repeatedly on a Windows Forms timer through the form's RunCode.
''' SetTime sets the interval, RunTime starts the ticks and StopTime ends them. isStop, set by
''' StopTime, is checked on every tick. In variable mode the timer is paused while the code runs, so
''' the next tick waits a full interval after each run. In fixed mode the timer keeps running
''' regardless of how long a run takes.
''' </summary>
Public Class ClassTime
    Public objFun As FormNumber
    Public code As String
    Public timeInterval As Integer
    Public isFixedTime As Boolean = False
    Private timeObj As New System.Windows.Forms.Timer
    Private isStop As Boolean = False
    Private isHandlerAdded As Boolean = False
    Public Sub SetTime(t As Integer)
        timeInterval = t
        ' Values of 0 or less fall back to 1 ms, because the Timer does not accept intervals below
        ' 1.
        If timeInterval > 0 Then
            timeObj.Interval = timeInterval
        Else
            timeObj.Interval = 1
        End If
    End Sub
    Public Sub RunTime()
        isStop = False
        ' The handler is added on the first call only.
        If Not isHandlerAdded Then
            AddHandler timeObj.Tick, AddressOf TimeTick
            isHandlerAdded = True
        End If
        timeObj.Enabled = True
    End Sub
    Public Sub StopTime()
        timeObj.Enabled = False
        isStop = True
    End Sub
    Public Sub TimeTick(ByVal sender As System.Windows.Forms.Timer, ByVal e As System.EventArgs)
        If isStop Then
            timeObj.Enabled = False
            Exit Sub
        End If
        If isFixedTime = False Then
            timeObj.Enabled = False
            RunTickCode()
            If isStop = False Then
                timeObj.Enabled = True
            End If
        Else
            RunTickCode()
        End If
    End Sub

    ''' <summary>Runs the code once and ends the line of what it wrote into the command box.</summary>
    Private Sub RunTickCode()
        Dim box As System.Windows.Forms.RichTextBox = objFun.RichTextBox_math1
        Dim before As Integer = box.TextLength
        objFun.RunCode(code, False)
        If box.TextLength > before AndAlso Not box.Text.EndsWith(vbLf) Then
            box.AppendText(vbCrLf)
        End If
    End Sub
End Class
