''' <summary>
''' Drives the main window as a user does: the command goes into RichTextBox_math1 and runs as
''' Enter runs it; the text the window adds is the answer.
''' </summary>
Friend Module Cmd
    ''' <summary>
    ''' What a handler threw while messages were handled (a window's Load included). Unhandled, Mono
    ''' prints it and closes every window (Application.Exit): a window just opened is gone, and a later
    ''' check fails without the cause. Pump, after handling messages, fails with it.
    ''' </summary>
    Private ReadOnly thrown_ As New List(Of Exception)

    Sub New()
        AddHandler Application.ThreadException, Sub(s, e) thrown_.Add(e.Exception)
    End Sub

    Private Sub Pump()
        Application.DoEvents()
        If thrown_.Count = 0 Then Return
        Dim e = thrown_(0)
        thrown_.Clear()
        Throw New InvalidOperationException("a handler threw: " & e.Message, e)
    End Sub

    Friend Function Main() As Global.plugin.FormNumber
        Dim f = Global.plugin.My.MyProject.Forms.FormNumber
        If Not f.Visible Then
            f.Show()
            Pump()
            ' The window takes its start arguments as a first line; under the test host they are
            ' the host's own, so the box starts empty here.
            f.RichTextBox_math1.Clear()
        End If
        Return f
    End Function

    Friend Function Run(line As String) As String
        Dim f = Main()
        Dim box = f.RichTextBox_math1
        Dim before As Integer = box.TextLength
        box.AppendText(line)
        box.SelectionStart = box.TextLength
        f.RunCaretLine()
        Pump()
        Return box.Text.Substring(Math.Min(before, box.TextLength))
    End Function

    ''' <summary>The values of the matrix variable name, as the main window holds them.</summary>
    Friend Function Matrix(name As String) As Double(,)
        Dim f = Main()
        Dim i As Integer = f.GetMathIndex(name)
        Assert.True(i >= 0, "no matrix " & name)
        Return f.Math1(i).K1
    End Function

    ''' <summary>
    ''' Clicks a toolbar button or menu item of the main window and returns the window it opened. Show
    ''' lists the window at once, so it is counted before messages are handled; if a handler then throws,
    ''' the window is closed again.
    ''' </summary>
    Friend Function Open(Of T As Form)(item As ToolStripItem) As T
        Dim before = Application.OpenForms.OfType(Of T).Count
        item.PerformClick()
        Dim opened = Application.OpenForms.OfType(Of T).ToList
        Assert.Equal(before + 1, opened.Count)
        Try
            Pump()
        Catch
            opened.Last.Close()
            Throw
        End Try
        Return opened.Last
    End Function
End Module

''' <summary>
''' Answers the modal windows (message boxes, dialogs) that a job opens, as a user closes them:
''' while alive, each one that shows is recorded in Texts (title, then message) and handed to answer,
''' which acts on it and returns True when it closed it itself; else it is closed. Dispose it after
''' the job, so that no test waits on a window nobody answers.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Private ReadOnly timer_ As New Timer With {.Interval = 100}
    Private ReadOnly answer_ As Func(Of Form, Boolean)
    Public ReadOnly Texts As New List(Of String)

    Public Sub New(Optional answer As Func(Of Form, Boolean) = Nothing)
        answer_ = answer
        AddHandler timer_.Tick, AddressOf Tick
        timer_.Start()
    End Sub

    Private ReadOnly seen_ As New HashSet(Of Form)

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form).ToList
            If Not f.Modal OrElse Not f.Visible OrElse Not seen_.Add(f) Then Continue For
            Dim message = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Texts.Add(f.Text & ": " & If(message Is Nothing, "", CStr(message.GetValue(f))))
            ' Answered from the window's own message loop, not inside this tick: a window that the
            ' answer opens in turn is then seen by the next tick (a timer does not tick inside its
            ' own handler).
            f.BeginInvoke(New Action(Sub() If answer_ Is Nothing OrElse Not answer_(f) Then f.Close()))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer_.Dispose()
    End Sub
End Class
