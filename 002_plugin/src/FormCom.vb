' A serial-port terminal form that lists the machine's ports and maps combo box choices onto one
' shared SerialPort field. It opens and closes that port, sends bytes typed as hex, and logs sent
' and received bytes as timestamped hex lines in the receive box. Received data reaches
' comm_DataReceived either from the port's DataReceived event or from the poll timer, and the log
' text is handed to the UI thread with BeginInvoke. Before changing the port name or opening,
' CopyCom snapshots the settings into a new SerialPort so the field can be swapped for that copy
' if the step throws. GetBytes parses hex input for both the send button and the Modbus CRC16 menu
' item.
Imports System.Text

Public Class FormCom

    ''' <summary>
    ''' Every handler reads and writes this one port, and it may be replaced by a copy from CopyCom,
    ''' so code must always go through the field rather than keep its own reference.
    ''' </summary>
    Dim vCom_ As New IO.Ports.SerialPort
    ' Mono never raises DataReceived, so waiting bytes are also fetched on this timer's tick.
    Dim WithEvents vPoll_ As New Timer With {.Interval = 50, .Enabled = True}

    Private Sub vPoll__Tick(sender As Object, e As EventArgs) Handles vPoll_.Tick
        ' Calls the receive handler directly with Nothing as its args; the handler ignores both
        ' arguments and always reads vCom_.
        If vCom_.IsOpen AndAlso vCom_.BytesToRead > 0 Then comm_DataReceived(vCom_, Nothing)
    End Sub

    Private Sub FormCom_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops polling so that Tick no longer touches the port after the form has closed.
        vPoll_.Stop()
    End Sub

    Private Sub FormCom_Load(sender As Object, e As EventArgs) Handles Me.Load
        For Each com_name In IO.Ports.SerialPort.GetPortNames()
            ComboBox_com.Items.Add(com_name)
        Next

        ' The count is used as a Boolean, so zero ports leaves the combo unselected and vCom_
        ' keeps its default PortName.
        If ComboBox_com.Items.Count Then
            ComboBox_com.SelectedIndex = 0
        End If

        ' Setting SelectedIndex raises each SelectedIndexChanged handler, which pushes these
        ' defaults into vCom_.
        ComboBox_BaudRate.SelectedIndex = ComboBox_BaudRate.Items.Count - 1
        ComboBox_DataBits.SelectedIndex = ComboBox_DataBits.Items.Count - 2
        ComboBox_Parity.SelectedIndex = 0
        ComboBox_StopBits.SelectedIndex = 0
        ComboBox_Time.SelectedIndex = 3

        ' Only the first port is hooked here; copies made by CopyCom attach the handler
        ' themselves.
        AddHandler vCom_.DataReceived, AddressOf comm_DataReceived
    End Sub

    Private Sub comm_DataReceived(sender As Object, e As IO.Ports.SerialDataReceivedEventArgs)
        ' The count is read once and exactly that many bytes are read, so the logged count matches
        ' the bytes shown.
        Dim lReadNumber_ As Integer = vCom_.BytesToRead
        Dim sb As New StringBuilder

        sb.Append(
            "当前时间:" &
            Now.Year.ToString & "/" &
            Now.Month.ToString & "/" &
            Now.Day.ToString & " "
        )

        sb.Append(
            Now.Hour.ToString & ":" &
            Now.Minute.ToString & ":" &
            Now.Second.ToString & vbCrLf
        )

        sb.Append("接收到字节数:" & lReadNumber_.ToString)

        If lReadNumber_ Then
            ' A VB array bound is the upper index, so 3 waiting bytes give btarr(2), which holds
            ' three elements.
            Dim btarr(lReadNumber_ - 1) As Byte

            vCom_.Read(btarr, 0, lReadNumber_)

            sb.Append(vbCrLf)
            sb.Append("接收字节内容:")

            For Each bt As Byte In btarr
                sb.Append(ToByteStr(bt))
                sb.Append(" ")
            Next
        End If

        sb.Append(vbCrLf)
        sb.Append(vbCrLf)

        ' The text is built on the calling thread, and only the RichTextBox update is run on the
        ' UI thread, through BeginInvoke, which does not wait for it.
        Dim sText As String = sb.ToString
        Me.BeginInvoke(New MethodInvoker(
            Sub()
                RichTextBox_get.AppendText(sText)
                RichTextBox_get.SelectionStart = RichTextBox_get.TextLength
                RichTextBox_get.ScrollToCaret()
            End Sub))

    End Sub

    Private Sub Button_close_Click(sender As Object, e As EventArgs) Handles Button_close.Click
        If vCom_.IsOpen Then
            vCom_.Close()
            ' Pumps messages and waits 128 ms before checking IsOpen again to pick the message.
            Application.DoEvents()
            Threading.Thread.Sleep(128)

            If vCom_.IsOpen Then
                MessageBox.Show("关闭串口失败", "失败", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                MessageBox.Show("关闭串口成功", "成功", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

        Else
            If ComboBox_com.Items.Count = 0 Then
                MessageBox.Show("当前电脑没有任何串口可进行关闭", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("当前串口处于关闭状态", "成功", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

        End If

    End Sub

    Private Sub ComboBox_DataBits_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_DataBits.SelectedIndexChanged
        ' SelectedItem is converted implicitly to the Integer that DataBits needs.
        vCom_.DataBits = ComboBox_DataBits.SelectedItem
    End Sub

    Private Sub ComboBox_StopBits_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_StopBits.SelectedIndexChanged
        ' Indexes 0, 1 and 2 map to One, OnePointFive and Two; any other index leaves StopBits
        ' unchanged.
        If ComboBox_StopBits.SelectedIndex = 0 Then
            vCom_.StopBits = IO.Ports.StopBits.One
        ElseIf ComboBox_StopBits.SelectedIndex = 1 Then
            vCom_.StopBits = IO.Ports.StopBits.OnePointFive
        ElseIf ComboBox_StopBits.SelectedIndex = 2 Then
            vCom_.StopBits = IO.Ports.StopBits.Two
        End If
    End Sub

    Private Sub ComboBox_Parity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Parity.SelectedIndexChanged
        ' Case Else covers index 4 and also -1, so no selection maps to Even.
        Select Case ComboBox_Parity.SelectedIndex
            Case 0
                vCom_.Parity = IO.Ports.Parity.None
            Case 1
                vCom_.Parity = IO.Ports.Parity.Space
            Case 2
                vCom_.Parity = IO.Ports.Parity.Mark
            Case 3
                vCom_.Parity = IO.Ports.Parity.Odd
            Case Else
                vCom_.Parity = IO.Ports.Parity.Even
        End Select
    End Sub

    Private Sub ComboBox_Time_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Time.SelectedIndexChanged
        ' Drops the last two characters of the item text and converts the rest to milliseconds; an
        ' item "1000ms" would give 1000.
        vCom_.ReadTimeout = Mid(ComboBox_Time.SelectedItem, 1, ComboBox_Time.SelectedItem.Length - 2)
        vCom_.WriteTimeout = vCom_.ReadTimeout
    End Sub

    Private Sub ComboBox_com_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_com.SelectedIndexChanged
        ' PortName is set only while the port is closed, so the port is closed first.
        If vCom_.IsOpen Then
            vCom_.Close()
        End If
        ' If the PortName assignment throws, vCom_ is set to Nothing and replaced by this
        ' snapshot, which keeps the old name and settings; if it succeeds, the snapshot is
        ' disposed.
        Dim vComTmp = CopyCom()
        Try
            vCom_.PortName = ComboBox_com.SelectedItem
        Catch ex As Exception
            vCom_ = Nothing
        End Try

        If vCom_ Is Nothing Then
            vCom_ = vComTmp
        Else
            vComTmp.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returns a new, unopened port with the same name, timeouts, baud rate, stop bits, parity and
    ''' data bits, already wired to comm_DataReceived.
    ''' </summary>
    Function CopyCom() As IO.Ports.SerialPort
        Dim vComCopy_ As New IO.Ports.SerialPort()

        ' 拷贝串口对象
        With vComCopy_
            .PortName = vCom_.PortName
            .ReadTimeout = vCom_.ReadTimeout
            .WriteTimeout = vCom_.WriteTimeout
            .BaudRate = vCom_.BaudRate
            .StopBits = vCom_.StopBits
            .Parity = vCom_.Parity
            .DataBits = vCom_.DataBits
        End With
        AddHandler vComCopy_.DataReceived, AddressOf comm_DataReceived

        Return vComCopy_
    End Function

    Private Sub ComboBox_BaudRate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_BaudRate.SelectedIndexChanged
        vCom_.BaudRate = ComboBox_BaudRate.SelectedItem
    End Sub

    Private Sub Button_open_Click(sender As Object, e As EventArgs) Handles Button_open.Click
        If vCom_.IsOpen Then
            MessageBox.Show("当前串口已经开启", "成功", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        If ComboBox_com.Items.Count = 0 Then
            MessageBox.Show("当前电脑没有检测到任何串口", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Reads the combo's free text rather than SelectedItem, so a typed rate can be used; text
        ' that is not numeric or is below 1 keeps the current rate.
        Dim iBautRate_ As Integer = 0

        Try
            iBautRate_ = CInt(ComboBox_BaudRate.Text)
            If iBautRate_ < 1 Then
                iBautRate_ = 0
            End If
        Catch ex As Exception
            iBautRate_ = 0
        End Try

        If iBautRate_ > 0 Then
            If vCom_.BaudRate <> iBautRate_ Then
                vCom_.BaudRate = iBautRate_
            End If
        End If

        ' The snapshot is taken before Open. If Open throws, vCom_ is replaced by a closed copy,
        ' the failure is shown and the sub exits.
        Dim vComTmp As IO.Ports.SerialPort = CopyCom()
        Try
            vCom_.Open()
        Catch ex As Exception
            vCom_.Dispose()
            vCom_ = Nothing
            MessageBox.Show("开启串口失败" & vbCrLf & ex.Message, "失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        If vCom_ Is Nothing Then
            vCom_ = vComTmp
            Exit Sub
        Else
            vComTmp.Dispose()
        End If

        ' Reached only after Open returned without throwing; IsOpen decides which message is
        ' shown.
        If vCom_.IsOpen Then
            MessageBox.Show("开启串口成功", "成功", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            MessageBox.Show("开启串口失败", "失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ' 提取16进制 字节数组
    Private Function GetBytes(ByRef s As String, ByRef outBt As Byte()) As Boolean
        ' Turns CR, LF and commas into spaces, then collapses runs of spaces and trims, so "01,0A"
        ' CR LF "ff" becomes "01 0A ff".
        Dim str_ As String = s.Replace(vbCr, " ").Replace(vbLf, " ").Replace(",", " ")
        Dim reg_ As New Text.RegularExpressions.Regex(" {2,}")

        str_ = Trim(reg_.Replace(str_, " "))

        reg_ = New Text.RegularExpressions.Regex("[\da-fA-F ]+")
        ' The first match equals the whole string's length only when every character is a hex
        ' digit or a space; empty input is also rejected.
        If str_ = "" Or reg_.Match(str_).Length <> str_.Length Then
            MessageBox.Show("数据有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Dim arr_ As String() = str_.Split(" ")

        For Each a As String In arr_
            ' Tokens longer than two digits are rejected so each fits in a byte; "1" is accepted
            ' as 0x01. Tokens are never empty because spaces were collapsed and trimmed.
            If a.Length > 2 Then
                MessageBox.Show("数据有误[" + a + "]", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        Next

        Dim genels As New List(Of Byte)
        For Each a As String In arr_
            genels.Add(Convert.ToByte(a, 16))
        Next

        ' Replaces the caller's array, so the one-element array callers pass in is only a
        ' placeholder.
        outBt = genels.ToArray

        Return True
    End Function

    Private Function ToByteStr(b As Byte) As String
        ' Pads single hex digits to two characters: 10 gives "0A" and 255 gives "FF".
        If b < 16 Then
            Return "0" + Convert.ToString(b, 16).ToUpper()
        Else
            Return Convert.ToString(b, 16).ToUpper()
        End If
    End Function

    Private Sub Button_send_Click(sender As Object, e As EventArgs) Handles Button_send.Click
        If vCom_.IsOpen = False Then
            MessageBox.Show("发送数据前, 请先开启串口", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Placeholder array; GetBytes assigns the parsed bytes through ByRef.
        Dim btarr(0) As Byte
        If Not GetBytes(RichTextBox_Send.Text, btarr) Then
            Exit Sub
        End If

        Dim sb As New StringBuilder

        sb.Append(
            "当前时间:" &
            Now.Year.ToString & "/" &
            Now.Month.ToString & "/" &
            Now.Day.ToString & " "
        )

        sb.Append(
            Now.Hour.ToString & ":" &
            Now.Minute.ToString & ":" &
            Now.Second.ToString & vbCrLf
        )

        sb.Append("发送字节:")
        For Each bt As Byte In btarr
            sb.Append(ToByteStr(bt))
            sb.Append(" ")
        Next

        sb.Append(vbCrLf)
        sb.Append(vbCrLf)

        ' Runs on the UI thread, so it appends directly; the log is written before Write, so it
        ' appears even if the write then throws.
        RichTextBox_get.AppendText(sb.ToString)
        RichTextBox_get.SelectionStart = RichTextBox_get.TextLength
        RichTextBox_get.ScrollToCaret()

        ' Drops any unsent bytes still queued before writing the new frame.
        vCom_.DiscardOutBuffer()
        vCom_.Write(btarr, 0, btarr.Length)
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
        ' The copy, paste, cut and clear menu items all act on the send box, not on the receive
        ' log.
        RichTextBox_Send.Copy()
    End Sub

    Private Sub 粘贴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem.Click
        RichTextBox_Send.Paste()
    End Sub

    Private Sub 剪切ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem.Click
        RichTextBox_Send.Cut()
    End Sub

    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        RichTextBox_Send.Clear()
    End Sub

    Private Sub ModubusCRC16校验ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModubusCRC16校验ToolStripMenuItem.Click
        ' Selected text takes priority; with no selection the whole send box is checked.
        Dim str = RichTextBox_Send.SelectedText
        If str = "" Then
            str = RichTextBox_Send.Text
        End If
        ' bout must have two elements, because the CRC writes indexes 0 and 1.
        Dim bten(0) As Byte, bout(1) As Byte

        If GetBytes(str, bten) Then
            CalcModbusCRC16(bten, bout)
            Dim sb As New StringBuilder
            sb.Append("输入字节:")
            For Each b In bten
                sb.Append(" ")
                sb.Append(ToByteStr(b))
            Next
            sb.Append(vbCrLf)

            sb.Append("校验字节: ")
            sb.Append(ToByteStr(bout(0)))
            sb.Append(" ")
            sb.Append(ToByteStr(bout(1)))
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)

            RichTextBox_get.AppendText(sb.ToString)
            RichTextBox_get.SelectionStart = RichTextBox_get.TextLength
            RichTextBox_get.ScrollToCaret()
        End If
    End Sub

    Private Sub CalcModbusCRC16(ByRef inByte As Byte(), ByRef outByte As Byte())
        ' Modbus CRC-16 starts at FFFF and applies the reflected polynomial A001 bit by bit, low
        ' bit first; input 01 03 00 00 00 01 yields 84 0A.
        Dim wData As UInt16 = &HFFFF

        For Each bData As Byte In inByte
            wData = bData Xor wData
            For i = 0 To 7
                ' The low bit, used as a Boolean, decides whether the shifted value is XORed with
                ' A001; this runs eight times per byte.
                If wData And 1 Then
                    wData = (wData >> 1)
                    wData = wData Xor &HA001
                Else
                    wData = (wData >> 1)
                End If
            Next
        Next

        ' The low byte goes first, the order in which Modbus appends the CRC, so 0x0A84 is shown
        ' as 84 0A.
        outByte(0) = (wData And &HFF)
        outByte(1) = (wData >> 8)
    End Sub
End Class
