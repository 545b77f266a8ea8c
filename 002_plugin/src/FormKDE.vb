Public Class FormKDE

    Public vMain As FormNumber = Nothing

    Private vObj_ As ClassKDE = Nothing
    Private vPDF_ As New ClassPDFManger()


    Private Sub FormKDE_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Without a main form there is no data list to read, so the dialog disposes itself instead
        ' of showing.
        If vMain Is Nothing Then
            Me.Dispose()
            Exit Sub
        End If
        Me.Icon = vMain.Icon
        ComboBox_fun.SelectedIndex = 0

        ' Called directly so the two text boxes start in the right enabled state, because
        ' CheckedChanged does not fire for the initial unchecked value.
        CheckBox_same_CheckedChanged(Nothing, Nothing)
        '初始化数据
        For Each item As Matrix In vMain.Math1
            ComboBox_Data.Items.Add(item.Name)
        Next

        If ComboBox_Data.Items.Count <> 0 Then
            ' Selecting the last loaded data set also raises SelectedIndexChanged, which builds
            ' the kernel object.
            ComboBox_Data.SelectedIndex = ComboBox_Data.Items.Count - 1
        End If

    End Sub

    Private Sub CheckBox_same_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_same.CheckedChanged
        TextBox_w.Enabled = CheckBox_same.Checked
        TextBox_r.Enabled = Not CheckBox_same.Checked
    End Sub

    Private Function GetData(tip As String, s As String) As Double
        Dim t As Double
        If Double.TryParse(s, t) = True Then
            ' Values below 1E-12 count as not positive, and -1 tells the caller to stop.
            If t < 1E-12 Then
                MessageBox.Show("[" & tip & "]参数必须大于0")
                Return -1
            End If
            Return t
        Else
            MessageBox.Show("[" & tip & "]参数有误")
        End If

        Return 0
    End Function

    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Dim w As Double
        If CheckBox_same.Checked Then
            w = GetData(Label_w.Text, TextBox_w.Text)
        Else
            w = GetData(Label_r.Text, TextBox_r.Text)
        End If

        If w < 0 Then
            Exit Sub
        End If

        ' The name is trimmed and lowered before lookup, and -1 means no match.
        Dim vKey As String = ComboBox_Data.Text.Trim.ToLower()
        Dim vIndex As Integer = vMain.GetMathIndex(vKey)
        If vIndex = -1 Then
            MessageBox.Show("[数据]参数设置有误")
            Exit Sub
        End If

        Dim vData As Matrix = vMain.Math1(vIndex)

    End Sub

    Private Sub ComboBox_Data_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Data.SelectedIndexChanged
        ' These indexes must follow the item order in the designer: Gaussian, cosine, parabolic
        ' (Epanechnikov), triangular.
        If ComboBox_fun.SelectedIndex = 0 Then
            vObj_ = New ClassKDE()
            vObj_.Init(ModuleFun4.KDEType_E.Gauss_E)
        ElseIf ComboBox_fun.SelectedIndex = 1 Then
            vObj_ = New ClassKDE()
            vObj_.Init(ModuleFun4.KDEType_E.Cosine_E)
        ElseIf ComboBox_fun.SelectedIndex = 2 Then
            vObj_ = New ClassKDE()
            vObj_.Init(ModuleFun4.KDEType_E.Epanechnikov_E)
        ElseIf ComboBox_fun.SelectedIndex = 3 Then
            vObj_ = New ClassKDE()
            vObj_.Init(ModuleFun4.KDEType_E.Triangle_E)
        End If

    End Sub

End Class
