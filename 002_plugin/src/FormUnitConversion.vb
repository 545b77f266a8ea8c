''' <summary>
''' Builds a unit conversion window whose rows of paired text boxes and labels are filled by one of
''' several modes: built-in temperature and steam conversions, a binary/decimal/hexadecimal
''' converter, or unit groups parsed from Unit.ini in the application directory. On load, ReadText
''' parses the ini into Obj and appends each group name to ComboBox1, and Loads lays out the box
''' grid. Choosing a combo item relabels the grid and shows only the rows that mode needs. Typing in
''' any row box runs TextChangedText, which works out the row from the box position and rewrites the
''' other rows. Every handler shares the IsChange flag, so text a handler writes itself does not
''' start another conversion.
''' </summary>
Public Class FormUnitConversion

    ''' <summary>
    ''' Per-row factors for custom groups, copied from the selected ClassUnit. A row's number
    ''' divided by its own factor gives a common base, which every other row multiplies back up by
    ''' its own factor.
    ''' </summary>
    Private ZoomValue() As Double '换算系数
    ''' <summary>
    ''' Slots run down the left column first (0 to num-1), then down the right column (num to
    ''' 2*num-1); Loads resizes these arrays.
    ''' </summary>
    Private TextBox_obj(0) As TextBox
    Private Label_obj(0) As Label

    ''' <summary>
    ''' Set True while a handler writes boxes itself, so the TextChanged events those writes raise
    ''' return at once.
    ''' </summary>
    Private IsChange As Boolean = False

    ''' <summary>
    ''' Unit groups in file order; combo item k, for k of 3 or more, is read as Obj(k - 3).
    ''' </summary>
    Private Obj(0) As ClassUnit

    ''' <summary>
    ''' Picks the first number-like run from typed text: a decimal with an exponent (e or E,
    ''' optional minus), a signed decimal that may end in a dot such as "12.", or a lone minus so
    ''' that a sign can be typed first.
    ''' </summary>
    Private reg As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("((-|\b)(\d+\.\d+|\d+\.|\d+)(e|E)(-|)\d*|(-|)(\d+\.\d+|\d+\.|\d+))|-")

    Private Sub FormUnitConversion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' ReadText has already shown a message and disposed the form on failure, so nothing more
        ' may run.
        If Not ReadText() Then Exit Sub
        Me.TopMost = FormNumber.TopMost

        Loads()
        ' Starts in temperature mode. The custom item is appended afterwards, so it is always the
        ' last entry, which SelectedIndexChanged tests for.
        ComboBox1.SelectedIndex = 0
        ComboBox1.Items.Add("自定义...")

    End Sub

    Private Sub Loads()
        ' Rows per column come from the form height, with 80 pixels reserved and 35 per row. For
        ' example, Height 430 gives (430-80)\35 = 10 rows and 20 slots.
        Dim num As Integer = (Me.Height - 80) \ 35
        ReDim TextBox_obj(num + num - 1)
        ReDim Label_obj(num + num - 1)
        ReDim ZoomValue(num + num - 1)

        ' Slot 0 reuses the designer's TextBox1 and Label2, so the left loop starts at 1, and
        ' TextBox1 reaches TextChangedText through its Handles clause.
        TextBox_obj(0) = TextBox1
        Label_obj(0) = Label2
        Label2.BackColor = Color.Transparent

        Dim box As TextBox
        Dim Y As Integer = TextBox1.Top + 35
        For i As Integer = 1 To num - 1
            box = New TextBox
            box.Font = TextBox1.Font
            box.Width = TextBox1.Width
            box.Left = 20
            box.Top = Y
            ' Every created box shares TextChangedText, which recovers its slot from Top and Left,
            ' so boxes must stay on this 35-pixel grid.
            AddHandler box.TextChanged, AddressOf TextChangedText
            TextBox_obj(i) = box
            Label_obj(i) = New Label
            Label_obj(i).Left = 222
            Label_obj(i).Top = Y + 4
            Label_obj(i).Font = Label2.Font
            Label_obj(i).AutoSize = True
            Label_obj(i).BackColor = Color.Transparent
            Me.Controls.Add(box)
            Me.Controls.Add(Label_obj(i))
            Y += 35
        Next
        ' The right column restarts at the top row and fills slots num to 2*num-1.
        Y = TextBox1.Top
        For i As Integer = 0 To num - 1
            box = New TextBox
            box.Font = TextBox1.Font
            box.Width = TextBox1.Width
            box.Left = 405
            box.Top = Y
            AddHandler box.TextChanged, AddressOf TextChangedText
            TextBox_obj(i + num) = box
            Label_obj(i + num) = New Label
            Label_obj(i + num).Left = 622
            Label_obj(i + num).Top = Y + 4
            Label_obj(i + num).Font = Label2.Font
            Label_obj(i + num).AutoSize = True
            Label_obj(i + num).BackColor = Color.Transparent
            Me.Controls.Add(box)
            Me.Controls.Add(Label_obj(i + num))
            Y += 35
        Next
    End Sub

    ''' <summary>
    ''' Parses Unit.ini into Obj and adds each group name to ComboBox1. Returns False, after a
    ''' message and disposing the form, when the file is missing, unreadable, has no entries, or any
    ''' item fails to parse.
    ''' </summary>
    Private Function ReadText() As Boolean
        Dim file_path As String = FormNumber.ApplicationDirectoryName & "Unit.ini"

        If Not My.Computer.FileSystem.FileExists(file_path) Then
            MessageBox.Show("文件读取失败: " & file_path)
            Me.Dispose()
            Return False
        End If
        Dim fileText As String
        Dim entry As Text.RegularExpressions.Match

        ' An entry is a name made of CJK characters, lowercase letters, digits, backslash, slash,
        ' hyphen or underscore, then "=", then "[" and everything up to, but not including, the
        ' next "]".
        Dim regs As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("[\u4E00-\u9FA5a-z0-9\\\/\-_]+ *\= *\[[^]]+") '匹配全部条目

        Dim input As String
        Dim items(0) As String
        Dim _name As String
        Dim index As Integer
        Dim cnt As Integer
        Dim i As Integer
        Dim pos As Integer
        Dim isRead As Boolean

        Dim regs_line As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("\n+") '将'[]'的真实换行符替换为分号';'的正则表达式
        ' Removes spaces before "=" or a newline and spaces at the start of a line, so names and
        ' items carry no padding.
        Dim regs_char = New Text.RegularExpressions.Regex(" +(?=(\=|\n))|(?<=\n) +")
        Dim regs_char2 = New Text.RegularExpressions.Regex(" +(?=;)|(?<=;) +")
        Dim Ojb As ClassUnit

        Try
            fileText = My.Computer.FileSystem.ReadAllText(file_path, System.Text.Encoding.Default)
            isRead = True
        Catch ex As Exception
            fileText = ""
            isRead = False
        End Try
        If Not isRead Then
            MessageBox.Show("文件读取失败: " & file_path)
            Me.Dispose()
            Return False
        End If

        ' Repeats until nothing is left to remove.
        While regs_char.IsMatch(fileText)
            fileText = regs_char.Replace(fileText, "")
        End While

        ' No entries gives -1, which fails the load.
        cnt = regs.Matches(fileText).Count - 1
        If cnt < 0 Then
            MessageBox.Show("文件读取失败: " & file_path)
            Me.Dispose()
            Return False
        End If
        ReDim Obj(cnt)

        index = 0
        Try
            For Each entry In regs.Matches(fileText)
                input = entry.Value
                ' For the text "len=[m=1\ncm=100]", the match is "len=[m=1\ncm=100", without the
                ' closing bracket; the name is the text before the first "=", here "len".
                i = input.IndexOf("=")
                _name = Mid(input, 1, i)

                Ojb = New ClassUnit
                Ojb.Name = _name
                i = input.IndexOf("[")
                ' Keeps what follows "[" and drops carriage returns, so CRLF files split like LF
                ' files; the example leaves "m=1\ncm=100".
                input = Mid(input, i + 2, input.Length - i - 1).Replace(vbCr, "")

                ' Each run of newlines becomes a single ";", so blank lines add no empty items.
                input = regs_line.Replace(input, ";")

                input = regs_char2.Replace(input, "")

                ' A newline right after "[" or right before "]" leaves a leading or trailing ";",
                ' which would otherwise make an empty item.
                If input.StartsWith(";") Then
                    input = Mid(input, 2, input.Length - 1)
                End If
                If input.EndsWith(";") Then
                    input = Mid(input, 1, input.Length - 1)
                End If

                ' The example splits into "m=1" and "cm=100".
                items = input.Split(";"c)
                cnt = items.Length - 1
                ReDim Ojb.Value(cnt)
                ReDim Ojb.Label(cnt)
                For i = 0 To cnt
                    input = items(i)
                    ' The label is the text before the first "=" and the value is the rest. An
                    ' item with no "=" gives -1 here, Mid then throws, and the Catch turns that
                    ' into a failed load.
                    pos = input.IndexOf("=")
                    Ojb.Label(i) = Mid(input, 1, pos)
                    Ojb.Value(i) = Mid(input, pos + 2, input.Length - pos - 1)
                Next

                Obj(index) = Ojb
                index += 1
            Next
        Catch ex As Exception
            isRead = False
        End Try
        If Not isRead Then
            MessageBox.Show("文件读取失败: " & file_path)
            Me.Dispose()
            Return False
        End If

        cnt = Obj.Length - 1

        ' Group names are added after the existing items, and SelectedIndexChanged reads item k as
        ' Obj(k - 3).
        For i = 0 To cnt
            ComboBox1.Items.Add(Obj(i).Name)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Converts whatever is typed in a grid box into the other visible rows for the current mode.
    ''' </summary>
    Private Sub TextChangedText(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        If IsChange Then Exit Sub
        Dim ComIndex As Integer
        ' Finds the slot from position: rows are 35 pixels apart starting at TextBox1, and boxes
        ' right of x=100 belong to the second column, offset by half the array. With 10 rows, a
        ' right box two rows down is slot 12.
        ComIndex = (sender.Top - TextBox1.Top) \ 35
        If sender.Left > 100 Then
            ComIndex += Label_obj.Length \ 2
        End If
        IsChange = True

        Dim TextValue As String = sender.Text
        ' Keeps only the first numeric match; empty text gives an empty match.
        TextValue = reg.Match(TextValue).Value
        ' Stripped text is written back with the caret restored, and no conversion is made. The
        ' write re-enters this handler, but IsChange is still True, so it returns at once.
        If TextValue <> sender.Text Then
            Dim select_index As Integer = sender.SelectionStart
            sender.Text = TextValue
            sender.SelectionStart = select_index
            IsChange = False
            Exit Sub
        End If
        ' A trailing dot waits for more digits.
        If TextValue.EndsWith(".") Then
            IsChange = False
            Exit Sub
        End If

        Dim select_index_b As Integer = sender.SelectionStart
        Dim Values As Double
        ' Implicit String-to-Double conversion. Text such as "" or "-" throws, and clearing
        ' IsChange sends the flow into the reset branch below.
        Try
            Values = sender.Text
        Catch ex As Exception
            IsChange = False
        End Try

        Dim i As Integer

        ' Parsing failed, so every row is blanked and the typed text is put back in the edited
        ' slot. IsChange is raised first so these writes do not convert.
        If Not IsChange Then
            IsChange = True
            For i = 0 To TextBox_obj.Length - 1
                TextBox_obj(i).Text = ""
            Next
            TextBox_obj(ComIndex).Text = TextValue
        Else
            Select Case ComboBox1.SelectedIndex
                Case 0 '温度
                    Select Case ComIndex
                        Case 0 '摄氏度
                            ' Each scale is clamped at its absolute zero. For example, 100 in row
                            ' 0 gives 212, 80, 671.67 and 373.15 in rows 1 to 4.
                            If Values < -273.15 Then Values = -273.15
                            TextBox_obj(0).Text = Values.ToString
                            TextBox_obj(1).Text = (Values * 1.8 + 32).ToString
                            TextBox_obj(2).Text = (Values * 0.8).ToString
                            TextBox_obj(3).Text = (Values * 1.8 + 32 + 459.670).ToString
                            TextBox_obj(4).Text = (Values + 273.15).ToString
                        Case 1 '华氏度
                            If Values < -459.670 Then Values = -459.67
                            TextBox_obj(0).Text = ((Values - 32) / 1.8).ToString
                            TextBox_obj(1).Text = (Values).ToString
                            TextBox_obj(2).Text = ((Values - 32) / 2.25).ToString
                            TextBox_obj(3).Text = (Values + 459.670).ToString
                            TextBox_obj(4).Text = ((Values + 459.670) / 1.8).ToString
                        Case 2 '列氏度
                            If Values < -218.520 Then Values = -218.52
                            TextBox_obj(0).Text = (Values * 1.25).ToString
                            TextBox_obj(1).Text = (Values * 2.25 + 32).ToString
                            TextBox_obj(2).Text = (Values).ToString
                            TextBox_obj(3).Text = (Values * 2.25 + 32 + 459.670).ToString
                            TextBox_obj(4).Text = (Values * 1.25 + 273.15).ToString
                        Case 3 '兰氏度
                            If Values < 0 Then Values = 0
                            TextBox_obj(0).Text = ((Values - 32 - 459.670) / 1.8).ToString
                            TextBox_obj(1).Text = (Values - 459.670).ToString
                            TextBox_obj(2).Text = ((Values - 459.670 - 32) / 2.25).ToString
                            TextBox_obj(3).Text = (Values).ToString
                            TextBox_obj(4).Text = (Values / 1.8).ToString
                        Case Else '绝对温度
                            If Values < 0 Then Values = 0
                            TextBox_obj(0).Text = (Values - 273.15).ToString
                            TextBox_obj(1).Text = (Values * 1.8 - 459.670).ToString
                            TextBox_obj(2).Text = ((Values - 273.15) * 0.8).ToString
                            TextBox_obj(3).Text = (Values * 1.8).ToString
                            TextBox_obj(4).Text = (Values).ToString
                    End Select
                Case 1 '蒸汽
                    Select Case ComIndex
                        Case 0 '温度
                            ' Temperature is clamped to 0..373, divided by 100 and passed through
                            ' the expression below; its exponential is shown in the pressure row.
                            If Values < 0 Then
                                Values = 0
                            ElseIf Values > 373 Then
                                Values = 373
                            End If
                            TextBox_obj(0).Text = Values.ToString

                            Values /= 100
                            Values = -11.4230494069894 + 13.9252632945688 * Math.Log(Values + 1) - 2.67357877480268 * Values + 0.14259457298856 * Values ^ 2 + 4.02518202771162 / (Values + 1)
                            Values = Math.Exp(Values)
                            TextBox_obj(1).Text = Values.ToString
                        Case Else '压力
                            ' Pressure is clamped to 0.01..21.8; the polynomial in its natural log
                            ' gives temperature divided by 100, which is then scaled back by 100.
                            If Values < 0.01 Then
                                Values = 0.01
                            ElseIf Values > 21.8 Then
                                Values = 21.8
                            End If
                            TextBox_obj(1).Text = Values.ToString
                            Values = Math.Log(Values)
                            Values = 1.79811190592281 + 0.4360346683277 * Values + 0.04709472111334 * Values ^ 2 + 0.00429768357154 * Values ^ 3 + 0.00019901793663 * Values ^ 4
                            Values *= 100
                            TextBox_obj(0).Text = Values.ToString
                    End Select

                Case Else '自定义
                    ' Converts to the group's base using this row's factor, then fills visible
                    ' rows in order up to the first hidden one. With factors 1 and 100, typing 3
                    ' in row 1 gives 0.03 in row 0.
                    Values /= ZoomValue(ComIndex)
                    For i = 0 To TextBox_obj.Length - 1
                        If TextBox_obj(i).Visible = False Then
                            Exit For
                        End If
                        TextBox_obj(i).Text = (Values * ZoomValue(i)).ToString
                    Next
            End Select
            ' Puts back exactly what was typed in the edited box, replacing any clamped or
            ' reformatted value a case wrote there, then restores the caret.
            sender.Text = TextValue
        End If
        sender.SelectionStart = select_index_b
        IsChange = False
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The last item is always the custom entry appended on load.
        If ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1 Then
            Define()
            Exit Sub
        End If

        Dim i As Integer
        Dim iLen As Integer

        ' The row order here must match the cases in TextChangedText: 0 °C, 1 °F, 2 °R, 3 °Ra, 4
        ' K.
        If ComboBox1.SelectedIndex = 0 Then
            Label_obj(0).Visible = True
            TextBox_obj(0).Visible = True
            Label_obj(0).Text = "°C(摄氏度)"

            Label_obj(1).Visible = True
            TextBox_obj(1).Visible = True
            Label_obj(1).Text = "°F(华氏度)"

            Label_obj(2).Visible = True
            TextBox_obj(2).Visible = True
            Label_obj(2).Text = "°R(列氏度)"

            Label_obj(3).Visible = True
            TextBox_obj(3).Visible = True
            Label_obj(3).Text = "°Ra(兰氏度)"

            Label_obj(4).Visible = True
            TextBox_obj(4).Visible = True
            Label_obj(4).Text = "K(绝对温度)"

            For i = 5 To Label_obj.Length - 1
                Label_obj(i).Visible = False
                TextBox_obj(i).Visible = False
            Next

            For i = 0 To 4
                TextBox_obj(i).Text = ""
            Next

        ElseIf ComboBox1.SelectedIndex = 1 Then
            Label_obj(0).Visible = True
            TextBox_obj(0).Visible = True
            Label_obj(0).Text = "°C(摄氏度)"

            Label_obj(1).Visible = True
            TextBox_obj(1).Visible = True
            Label_obj(1).Text = "MPa(压力)"

            For i = 2 To Label_obj.Length - 1
                Label_obj(i).Visible = False
                TextBox_obj(i).Visible = False
            Next

            For i = 0 To 1
                TextBox_obj(i).Text = ""
            Next

        ElseIf ComboBox1.SelectedIndex = 2 Then
            For i = 0 To Label_obj.Length - 1
                Label_obj(i).Visible = False
                TextBox_obj(i).Visible = False
            Next

            ' Moves the base-conversion controls together by the gap between Label2 and Label_16,
            ' which aligns Label_16 with the first row. Once moved, the gap is zero and reads as
            ' False, so the shift is not applied again.
            Dim Top As Integer = Label2.Top - Label_16.Top
            If Top Then
                Label_2.Top += Top
                Label_10.Top += Top
                Label_16.Top += Top

                TextBox_10.Top += Top
                TextBox_16.Top += Top
                TextBox_2.Top += Top
            End If

            Label_2.Visible = True
            Label_10.Visible = True
            Label_16.Visible = True
            TextBox_10.Visible = True
            TextBox_16.Visible = True
            TextBox_2.Visible = True
            ' Returns early so the hiding at the end does not undo this mode.
            Exit Sub
        Else
            ' Item k maps to Obj(k - 3); rows beyond the available boxes are dropped.
            Dim Node As ClassUnit = Obj(ComboBox1.SelectedIndex - 3)
            iLen = Node.Value.Length
            If iLen > TextBox_obj.Length Then iLen = TextBox_obj.Length
            iLen -= 1
            ' Raised so that clearing the boxes does not trigger conversions while the factors are
            ' being replaced.
            IsChange = True
            For i = 0 To iLen
                Label_obj(i).Text = Node.Label(i)
                Label_obj(i).Visible = True
                TextBox_obj(i).Visible = True
                ZoomValue(i) = Node.Value(i)
                TextBox_obj(i).Text = ""
            Next

            For i = iLen + 1 To Label_obj.Length - 1
                Label_obj(i).Visible = False
                TextBox_obj(i).Visible = False
            Next
            IsChange = False
        End If
        ' Every mode except base conversion hides those controls.
        Label_2.Visible = False
        Label_10.Visible = False
        Label_16.Visible = False
        TextBox_10.Visible = False
        TextBox_16.Visible = False
        TextBox_2.Visible = False
    End Sub

    ''' <summary>
    ''' Hides every row, creates an empty Unit.ini if none exists, and passes its path to
    ''' GotoFileAndSelectFile.
    ''' </summary>
    Private Sub Define()
        Dim i As Integer
        For i = 0 To Label_obj.Length - 1
            Label_obj(i).Visible = False
            TextBox_obj(i).Visible = False

        Next
        Dim file_path As String = FormNumber.ApplicationDirectoryName & "Unit.ini"
        If Not My.Computer.FileSystem.FileExists(file_path) Then
            My.Computer.FileSystem.WriteAllText(file_path, "", False)
        End If
        GotoFileAndSelectFile(file_path)
    End Sub

    ''' <summary>
    ''' Hex input: spaces and commas are stripped and a trailing dot is dropped, then Cov_2_10_16 is
    ''' called twice. An empty first result clears the other two boxes; otherwise the results fill
    ''' the binary and decimal boxes.
    ''' </summary>
    Private Sub TextBox_16_TextChanged(sender As Object, e As EventArgs) Handles TextBox_16.TextChanged
        If IsChange Then Exit Sub
        IsChange = True
        Dim Value As String = TextBox_16.Text.Replace(" ", "").Replace(",", "")
        If Value.EndsWith(".") Then
            Value = Mid(Value, 1, Value.Length - 1)
        End If

        Dim Val2 As String = FormNumber.Run_Function.Cov_2_10_16(Value, 100, 5)

        If Val2 = "" Then
            TextBox_10.Text = ""
            TextBox_2.Text = ""
            IsChange = False
            Exit Sub
        End If
        Dim Val10 As String = FormNumber.Run_Function.Cov_2_10_16(Value, 100, 6)

        TextBox_10.Text = Val10
        TextBox_2.Text = Val2
        IsChange = False
    End Sub

    ''' <summary>
    ''' Decimal input follows the same steps: the first result fills the binary box and decides
    ''' validity, and the second fills the hex box.
    ''' </summary>
    Private Sub TextBox_10_TextChanged(sender As Object, e As EventArgs) Handles TextBox_10.TextChanged
        If IsChange Then Exit Sub
        IsChange = True
        Dim Value As String = TextBox_10.Text.Replace(" ", "").Replace(",", "")
        If Value.EndsWith(".") Then
            Value = Mid(Value, 1, Value.Length - 1)
        End If

        Dim Val2 As String = FormNumber.Run_Function.Cov_2_10_16(Value, 100, 3)

        If Val2 = "" Then
            TextBox_16.Text = ""
            TextBox_2.Text = ""
            IsChange = False
            Exit Sub
        End If
        Dim Val16 As String = FormNumber.Run_Function.Cov_2_10_16(Value, 100, 4)

        TextBox_16.Text = Val16
        TextBox_2.Text = Val2
        IsChange = False
    End Sub

    ''' <summary>
    ''' Binary input: the first result fills the decimal box and decides validity, and the second
    ''' fills the hex box.
    ''' </summary>
    Private Sub TextBox_2_TextChanged(sender As Object, e As EventArgs) Handles TextBox_2.TextChanged
        If IsChange Then Exit Sub
        IsChange = True
        Dim Value As String = TextBox_2.Text.Replace(" ", "").Replace(",", "")
        If Value.EndsWith(".") Then
            Value = Mid(Value, 1, Value.Length - 1)
        End If

        Dim Val10 As String = FormNumber.Run_Function.Cov_2_10_16(Value, 100, 1)

        If Val10 = "" Then
            TextBox_10.Text = ""
            TextBox_16.Text = ""
            IsChange = False
            Exit Sub
        End If
        Dim Val16 As String = FormNumber.Run_Function.Cov_2_10_16(Value, 100, 2)

        TextBox_10.Text = Val10
        TextBox_16.Text = Val16
        IsChange = False
    End Sub
End Class
