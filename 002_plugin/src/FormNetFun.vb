''' <summary>
''' Shows a function's LaTeX expression and node number with one labelled text box per variable,
''' then on closing writes the trimmed entries back into the same ClassNetFun object.
''' </summary>
Public Class FormNetFun
    Private values As New List(Of TextBox)

    Public fun As ClassNetFun

    Private Sub FormNetFun_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    Public Sub ShowFun(ByRef obj As ClassNetFun)
        fun = obj

        ' Clamps the node number to 1..NumericUpDown_.Maximum and stores the clamped value back
        ' into obj.
        If obj.nodeNum < 1 Then obj.nodeNum = 1
        If obj.nodeNum > NumericUpDown_.Maximum Then
            obj.nodeNum = NumericUpDown_.Maximum
        End If
        NumericUpDown_.Value = obj.nodeNum

        Dim s As String
        s = "<div style=""MARGIN:0cm 0cm 0pt;" & "FONT-FAMILY:" & Font.FontFamily.Name & ";FONT-SIZE:14.2pt;"">" _
            & "<meta http-equiv=""content-type"" content=""text/html;charset=gbk""/>" _
            & "<P>$$" & obj.latexExpress & "$$</div>"
        WebBrowser_.DocumentText = ConstLatexLink & s
        WebBrowser_.Refresh()

        Dim l As Label, t As TextBox
        ' With no variables only the expression and node number appear, and FormClosing has
        ' nothing to copy.
        If obj.varValue.Count = 0 Then
            TextBox_.Hide()
            ShowDialog()
            Exit Sub
        End If

        l = New Label
        l.Font = Label_NodeNum.Font
        l.Left = Label_NodeNum.Left
        l.Top = TextBox_.Top
        l.Text = obj.varName(0)
        Controls.Add(l)

        TextBox_.Text = obj.varValue(0)
        values.Add(TextBox_)

        If obj.varName.Count = 1 Then
            ShowDialog()
            Exit Sub
        End If

        ' Rows repeat the gap between the node label and the first row: tops 20 and 50 give step
        ' 30, so later rows sit at 80, 110.
        Dim step_ As Integer = l.Top - Label_NodeNum.Top
        Dim top_ As Integer = l.Top

        ' Reads varName(i) beside varValue(i), so both lists need equal length, as CloneObject
        ' ensures.
        For i As Integer = 1 To obj.varValue.Count - 1
            top_ += step_

            l = New Label
            l.Font = Label_NodeNum.Font
            l.Left = Label_NodeNum.Left
            l.Top = top_
            l.Text = obj.varName(i)
            Controls.Add(l)

            t = New TextBox
            t.Font = TextBox_.Font
            t.Width = TextBox_.Width
            t.Left = TextBox_.Left
            t.Top = top_
            t.Text = obj.varValue(i)
            Controls.Add(t)

            values.Add(t)
        Next

        ShowDialog()
    End Sub


    Private Sub FormNetFun_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If fun.varValue.Count = 0 Then
            Exit Sub
        End If

        ' values(i) is the text box for variable i, with the designer TextBox_ at index 0.
        For i As Integer = 0 To fun.varValue.Count - 1
            fun.varValue(i) = values(i).Text.Trim()
        Next

    End Sub
End Class
