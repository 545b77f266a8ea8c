''' <summary>
''' Fits a kernel density estimate to a data matrix taken from the owning FormNumber, then plots the
''' sample's PDF and CDF against the estimate's. Load fills the data list from vMain.Math1. The OK
''' click reads the window, loads the chosen matrix into the PDF manager and rebuilds the kernel
''' object through the data-selection handler. It then sets the width, scores the fit, plots it and
''' shows the kernel's formula as LaTeX in the web browser. vMain has to be assigned before the form
''' loads, or the form disposes itself.
''' </summary>
Public Class FormKDE

    ''' <summary>
    ''' Must be set by the caller before showing; it supplies the icon, the matrix list Math1 and
    ''' the name lookup GetMathIndex.
    ''' </summary>
    Public vMain As FormNumber = Nothing

    ''' <summary>
    ''' The kernel object is recreated on each data selection and each OK click, and the OK click
    ''' disposes the old one first.
    ''' </summary>
    Private vObj_ As ClassKDE = Nothing
    Private vPDF_ As New ClassPDFManger()


    Private Sub FormKDE_Load(sender As Object, e As EventArgs) Handles Me.Load
        If vMain Is Nothing Then
            Me.Dispose()
            Exit Sub
        End If
        Me.Icon = vMain.Icon
        ComboBox_fun.SelectedIndex = 0

        ' Called directly so the two text boxes start in the right enabled state without a user
        ' click.
        CheckBox_same_CheckedChanged(Nothing, Nothing)
        '初始化数据
        For Each item As Matrix In vMain.Math1
            ComboBox_Data.Items.Add(item.Name)
        Next

        If ComboBox_Data.Items.Count <> 0 Then
            ' Selecting the last matrix raises SelectedIndexChanged, which creates the first
            ' kernel object.
            ComboBox_Data.SelectedIndex = ComboBox_Data.Items.Count - 1
        End If

    End Sub

    Private Sub CheckBox_same_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_same.CheckedChanged
        ' When checked, an absolute width is read from TextBox_w; otherwise a ratio of the data
        ' range is read from TextBox_r.
        TextBox_w.Enabled = CheckBox_same.Checked
        TextBox_r.Enabled = Not CheckBox_same.Checked
    End Sub

    ''' <summary>
    ''' Returns -1 after showing a message for unparsable text or values below 1E-12, so "0" gives
    ''' -1 and "0.5" gives 0.5.
    ''' </summary>
    Private Function GetData(tip As String, s As String) As Double
        Dim t As Double
        If Double.TryParse(s, t) = True Then
            If t < 1E-12 Then
                MessageBox.Show("[" & tip & "]参数必须大于0")
                Return -1
            End If
            Return t
        Else
            MessageBox.Show("[" & tip & "]参数有误")
            Return -1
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

        ' A negative value means GetData has already reported the problem.
        If w < 0 Then
            Exit Sub
        End If

        ' The name is trimmed and lowercased before lookup, and -1 means no matrix matched.
        Dim vKey As String = ComboBox_Data.Text.Trim.ToLower()
        Dim vIndex As Integer = vMain.GetMathIndex(vKey)
        If vIndex = -1 Then
            MessageBox.Show("[数据]参数设置有误")
            Exit Sub
        End If

        Dim vData As Matrix = vMain.Math1(vIndex)
        ' The sample, sorted, with its empirical CDF and density; the kernels sit on its points.
        If vPDF_.SetData(vData) = False Then
            MessageBox.Show("[数据]第2列有小于0的数据")
            Exit Sub
        End If
        Dim n As Integer = vPDF_.GetDataSize()
        ' VB bounds are inclusive, so each array holds exactly n values for the manager to fill.
        Dim x(n - 1), cdf(n - 1), pdf(n - 1) As Double
        vPDF_.GetSrcData(x)
        vPDF_.GetCDFData(cdf)
        vPDF_.GetPDFData(pdf)
        ' The kernel chosen now, with the width or the ratio of the data range as its window.
        If vObj_ IsNot Nothing Then vObj_.Dispose()
        ' Builds a fresh ClassKDE of the kind selected in ComboBox_fun, so the current kernel
        ' choice is applied.
        ComboBox_Data_SelectedIndexChanged(Nothing, Nothing)
        If CheckBox_same.Checked Then
            vObj_.SetWidthBySame(w)
        Else
            vObj_.SetWidthByZoom(w)
        End If
        ' The fit error against the sample CDF appears in the plot title.
        Dim er As Double = vObj_.CalcCDFSumError(x, cdf)
        PlotKDE(x, cdf, pdf, er)
        ' The page starts with the LaTeX script link, and the $$ delimiters render the expression
        ' as display math in the form's font.
        WebBrowser_.DocumentText = ModuleFun.ConstLatexLink & "<div style=""FONT-FAMILY:" & Font.Name & ";FONT-SIZE:14.5pt;""><P>$$" & vObj_.GetExpress() & "$$</div>"
    End Sub

    ''' <summary>
    ''' Lines: 0 sample PDF and 1 estimated PDF on the left axis, 2 sample CDF and 3 estimated CDF
    ''' on the right; the estimate is drawn at 201 points over the data range widened by a tenth
    ''' on each side.
    ''' </summary>
    Private Sub PlotKDE(x() As Double, cdf() As Double, pdf() As Double, er As Double)
        Dim n As Integer = x.Length - 1
        ' Margin of a tenth of the range; with all samples equal it falls back to 1. For x from 2
        ' to 12, d is 1 and gx runs from 1 to 13 in steps of 0.06.
        Dim d As Double = (x(n) - x(0)) / 10
        If d <= 0 Then d = 1
        Dim gx(200) As Double
        For i As Integer = 0 To 200
            gx(i) = x(0) - d + i * (x(n) - x(0) + 2 * d) / 200
        Next
        Dim names() As String = {"原始PDF", "估计PDF", "原始CDF", "估计CDF"}
        Dim pens() As Pen = {New Pen(Brushes.Black, 2), New Pen(Brushes.Red, 2), New Pen(Brushes.Green, 2), New Pen(Brushes.Blue, 2)}
        ReDim DrawCurve_.Lines(0 To 3)
        For k As Integer = 0 To 3
            Dim line__ As New ClassLine
            line__.X_Is_Incremental = True
            line__.YAxisIsLeft = k < 2
            line__.Name = names(k)
            line__.Pen = pens(k)
            line__.IsShowLine = True
            Select Case k
                Case 0 : line__.x = x : line__.y = pdf
                Case 1 : line__.x = gx : line__.y = vObj_.CaclPDF(gx)
                Case 2 : line__.x = x : line__.y = cdf
                Case 3 : line__.x = gx : line__.y = vObj_.CaclCDF(gx)
            End Select
            DrawCurve_.Lines(k) = line__
        Next
        DrawCurve_.Title = ComboBox_fun.Text & ", 误差:" & er.ToString()
        DrawCurve_.Axis_X_Text = "样本"
        DrawCurve_.Axis_Y_Left_Text = "PDF值"
        DrawCurve_.Axis_Y_Right_Text = "CDF值"
        ' The right axis is fixed at 0 to 1 in steps of 0.2, the range of any CDF.
        DrawCurve_.Axis_Y_Right_Start = 0
        DrawCurve_.Axis_Y_Right_Step = 0.2
        DrawCurve_.MaxYRight = 1.0
        DrawCurve_.IsShowLabel = True
        DrawCurve_.X_IsSame = False
        DrawCurve_.IsDoubleYAxis = True
        DrawCurve_.IsShowRightYAxis = True
        ' Runs only after every line and axis property is set.
        DrawCurve_.Initialization()
        DrawCurve_.GetBitSize()
        DrawCurve_.DrawAxis()
        DrawCurve_.DrawLine()
        DrawCurve_.DrawLabel()
        DrawCurve_.UpData()
        DrawCurve_.StartOK = True
    End Sub

    Private Sub ComboBox_Data_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Data.SelectedIndexChanged
        ' Indices 0 to 3 map to Gauss, Cosine, Epanechnikov and Triangle; any other index creates
        ' nothing.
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
