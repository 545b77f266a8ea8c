Imports System.Text

Public Class FormWeb
    Private vHex_ As Boolean = False
    Private vAppend_ As Boolean = False
    Private vTime_ As Integer
    Private vNum_ As Integer
    Private vLinks_ As String
    Private vMethod_ As Method_E
    Private vdata(1) As Byte
    Private Sub FormWeb_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = FormNumber.Icon
        ComboBox_Method.SelectedIndex = 1
        ' Index 6 is "3000ms".
        ComboBox_time.SelectedIndex = 6
        ComboBox_tryNum.SelectedIndex = 0
        ComboBox_links.SelectedIndex = 0
    End Sub
    Private Sub Button_run_Click(sender As Object, e As EventArgs) Handles Button_run.Click
        ' The last method item ("Web") opens a separate window and never starts the timer, so it
        ' must stay last.
        If ComboBox_Method.SelectedIndex + 1 = ComboBox_Method.Items.Count Then
            Dim form = NewWebForm(GetLinks())
            form.Show()
            Exit Sub
        End If

        Timer1.Enabled = False
        vTime_ = GetTime()
        vNum_ = ComboBox_tryNum.SelectedItem
        vLinks_ = GetLinks()
        ' The combo index is stored as the enum, so item order must match Method_E.
        vMethod_ = ComboBox_Method.SelectedIndex
        If vLinks_ = "" Then
            MessageBox.Show("链接不能为空", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If Not GetData() Then
            MessageBox.Show("投递参数有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Timer1.Interval = 1
        Timer1.Enabled = True
        Label_disp.Text = "正在执行"
    End Sub
    Private Function GetLinks() As String
        Dim links As String = Trim(ComboBox_links.Text)
        If links.Length = 0 Then Return links

        Dim lowerLinks = links.ToLower
        For i = 0 To ComboBox_links.Items.Count - 1
            Select Case lowerLinks.CompareTo(ComboBox_links.Items(i).ToLower)
                Case Is < 0
                    ComboBox_links.Items.Insert(i, links)
                    ComboBox_links.SelectedIndex = i
                    Return links
                Case Is = 0
                    ComboBox_links.SelectedIndex = i
                    Return links
            End Select
        Next
        ComboBox_links.Items.Add(links)
        ComboBox_links.SelectedIndex = ComboBox_links.Items.Count - 1
        Return links
    End Function
    ''' <summary>
    ''' Drops the trailing "ms", so "3000ms" gives 3000.
    ''' </summary>
    Private Function GetTime() As Integer
        Dim tempT As String = ComboBox_time.SelectedItem
        Return Mid(tempT, 1, tempT.Length - 2)
    End Function
    ''' <summary>
    ''' Fills vdata from the input box. Empty input leaves vdata Nothing and still counts as valid.
    ''' Spaces and commas both separate bytes, so "0a, 1F" becomes "0A 1F", which gives bytes 10 and
    ''' 31.
    ''' </summary>
    Private Function GetData() As Boolean
        Dim temp = Trim(RichTextBox_input.Text)
        If temp = "" Then
            vdata = Nothing
            Return True
        End If
        If RadioButton0.Checked Then
            vdata = Encoding.UTF8.GetBytes(temp)
            Return True
        End If
        Dim reg = New System.Text.RegularExpressions.Regex("[ ,]+")
        temp = Trim(reg.Replace(temp, " ")).ToUpper
        If temp = "" Then
            MessageBox.Show("输入数据有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Dim temps() = temp.Split(New Char() {" "c})
        Dim pos As Integer = temps.Length - 1
        ReDim vdata(pos)
        If RadioButton10.Checked Then
            For i = 0 To pos
                If temps(i) = "" Then
                    MessageBox.Show("输入数据有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                ' TryParse rejects values above 255 or below 0, so each token must fit one byte.
                If Not Byte.TryParse(temps(i), vdata(i)) Then
                    MessageBox.Show("输入数据有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Next
            Return True
        End If
        ' The first match must be as long as the whole token, so each token is one or two hex
        ' digits. "1FF" and "G1" are rejected.
        reg = New System.Text.RegularExpressions.Regex("[A-F\d]{1,2}")
        For i = 0 To pos
            temp = reg.Match(temps(i)).Value
            If temp = "" Or temp.Length <> temps(i).Length Then
                MessageBox.Show("输入数据有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            vdata(i) = Byte.Parse(temps(i), System.Globalization.NumberStyles.HexNumber)
        Next
        Return True
    End Function


    Private Sub Button_Stop_Click(sender As Object, e As EventArgs) Handles Button_Stop.Click
        Timer1.Enabled = False
        vTime_ = 0
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim msg = New StringBuilder
        msg.AppendLine("开始访问:[" & Now.ToLongTimeString & "]")
        Dim isok = New KeyValuePair(Of String, Byte())
        If vMethod_ = Method_E.HTTP_GET_E Then
            isok = SendDataToWeb(vLinks_, "GET", vTime_, vdata)
        ElseIf vMethod_ = Method_E.HTTP_POST_E Then
            isok = SendDataToWeb(vLinks_, "POST", vTime_, vdata)
        ElseIf vMethod_ = Method_E.TCP_E Then
            isok = SendDataByTCP(vLinks_, vTime_, vdata)
        Else
            isok = New KeyValuePair(Of String, Byte())("", Nothing)
        End If
        ' A count of 1 stops after this tick, and higher counts count down. The "0" item matches
        ' neither branch, so it repeats until Stop is pressed.
        If vNum_ = 1 Then
            Timer1.Enabled = False
            Label_disp.Text = "结束执行"
        ElseIf vNum_ > 1 Then
            vNum_ -= 1
        End If
        msg.Append("结束访问:[" & Now.ToLongTimeString & "], ")
        ' A Nothing value is checked before the error key, so it reports plain completion.
        If isok.Value Is Nothing Then
            msg.Append(" 完成。")
        ElseIf isok.Key <> "" Then
            msg.AppendLine("失败, " & isok.Key)
        ElseIf vHex_ Then
            msg.AppendLine("成功, 并获得如下数据")
            ' Bytes are written without zero padding, so 10 shows as "a", not "0a".
            If isok.Value.Length > 0 Then msg.Append(Convert.ToString(isok.Value(0), 16))
            For i = 1 To isok.Value.Length - 1
                msg.Append(" ")
                msg.Append(Convert.ToString(isok.Value(i), 16))
            Next
            msg.AppendLine()
        Else
            msg.AppendLine("成功, 并获得如下数据")
            msg.AppendLine(Encoding.UTF8.GetString(isok.Value))
        End If

        If vAppend_ Then
            msg.AppendLine()
            RichTextBox_res.AppendText(msg.ToString)
        Else
            RichTextBox_res.Text = msg.ToString
        End If
    End Sub
    Private Sub CheckBox_res16_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_res16.CheckedChanged
        vHex_ = CheckBox_res16.Checked
    End Sub


    Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
        RichTextBox_input.Copy()
    End Sub
    Private Sub 粘贴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem.Click
        RichTextBox_input.Paste()
    End Sub
    Private Sub 剪切ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem.Click
        RichTextBox_input.Cut()
    End Sub
    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        RichTextBox_input.Clear()
    End Sub
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        RichTextBox_res.Copy()
    End Sub
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        RichTextBox_res.Paste()
    End Sub
    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        RichTextBox_res.Cut()
    End Sub
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        RichTextBox_res.Clear()
    End Sub

    Private Sub CheckBox_append_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_append.CheckedChanged
        vAppend_ = CheckBox_append.Checked
    End Sub
End Class
