''' <summary>
''' A Windows form with two calculators: a loan repayment schedule and a reverse interest-rate
''' solver. For equal-installment and equal-principal loans, Button_run_Click validates inputs
''' through getValue and builds a month-by-row Double(,) table, and newTable turns it into
''' nine-column ListView1 rows. The interest-first and lump-sum types go to fun instead, which
''' writes ListView1 rows directly. On the rate side, NumericUpDown_SumNum rebuilds the
''' ListView_calcRate rows, which are filled by double-click editing or clipboard paste, and
''' Button1_Click passes their columns to money_calcLendingRate. The two save buttons export the
''' current inputs and list contents to HTML or to an xls file through ClassExcel.
''' </summary>
Public Class FormMoney
#Region "常规贷款"
    ''' <summary>
    ''' Gives every combo a selection, because later handlers read SelectedIndex and
    ''' SelectedItem.ToString, and SelectedItem is Nothing when no item is selected.
    ''' </summary>
    Private Sub FormMoney_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = FormNumber.Icon
        ComboBox_Type.SelectedIndex = 0
        ComboBox_daiMoney.SelectedIndex = 0
        ComboBox_ratio.SelectedIndex = 0
        ComboBox_year.SelectedIndex = 0
        ComboBox_time.SelectedIndex = 0
        ComboBox_timeType.SelectedIndex = 1
        ComboBox_ServceCharge.SelectedIndex = 6
        ComboBox_sumMoney.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Display formatting only. Math.Round uses round-half-to-even by default, so 2.125 becomes
    ''' 2.12, not 2.13.
    ''' </summary>
    Private Function getValue(ByVal v As Double) As String
        Return System.Math.Round(v, 2).ToString
    End Function
    ''' <summary>
    ''' Strips commas and spaces before parsing, so "1,000 000" reads as 1000000. Zero and negative
    ''' values are rejected like parse failures. On failure the label's text plus "有误" is shown and
    ''' False is returned so the caller can exit; only tip.Text is used.
    ''' </summary>
    Private Function getValue(ByRef obj As ComboBox, ByRef v As Double, ByRef tip As Label) As Boolean
        If Double.TryParse(obj.Text.Replace(",", "").Replace(" ", ""), v) Then
            If v > 0 Then
                Return True
            End If
        End If
        MessageBox.Show(tip.Text & "有误")
        Return False
    End Function
    ''' <summary>
    ''' Expects one row per month with columns 0 period number, 1 and 2 type-dependent, 3 cumulative
    ''' paid, 4 cumulative interest, 5 remaining balance, 6 principal repaid so far. Dates start at
    ''' the month after the DateTimePicker value.
    ''' </summary>
    Private Sub newTable(ByRef k As Double(,))
        ListView1.Items.Clear()
        Dim year As Integer = Me.DateTimePicker1.Value.Year
        Dim month As Integer = Me.DateTimePicker1.Value.Month
        Dim Max_Node As Integer = k.GetLength(0) - 1
        Dim Result As ListViewItem() = New ListViewItem(0) {}
        ' Equal principal (index 1) stores the full monthly payment in column 1. The annuity
        ' branch stores only the principal part there, so the two cases must be unpacked
        ' differently below.
        Dim jiexi As Boolean = ComboBox_Type.SelectedIndex = 1
        Dim str As String = ""
        ReDim Result(Max_Node)
        'ID, 时间，当月还款金额，当月还款利息，当月还款本金，目前总还款金额，目前总还款利息，剩余还款金额，实际总还款本金
        For i = 0 To Max_Node
            Result(i) = New ListViewItem((i + 1).ToString)
            ' Incrementing before formatting makes the first row the month after the start. A
            ' December start therefore yields January of the next year.
            month = month + 1
            If month = 13 Then
                month = 1 : year = year + 1
            End If
            ' Zero-pads the month so dates read as e.g. 2024/03.
            If month < 10 Then
                str = "0" & month.ToString
            Else
                str = month.ToString
            End If
            Result(i).SubItems.Add(year.ToString & "/" & str)
            ' Equal principal already holds the total payment in column 1. For the annuity case
            ' the total is principal (column 1) plus interest (column 2).
            If jiexi Then '等额本金情况比较特殊
                str = getValue(k(i, 1))
            Else
                str = getValue(k(i, 1) + k(i, 2))
            End If
            Result(i).SubItems.Add(str) '当月还款金额
            Result(i).SubItems.Add(getValue(k(i, 2))) '当月还款利息
            If jiexi Then '等额本金情况比较特殊
                ' Principal for equal principal is recovered as total minus interest. For the
                ' annuity case column 1 is already principal.
                str = getValue(k(i, 1) - k(i, 2)) '当月还款本金
            Else
                str = getValue(k(i, 1))
            End If
            Result(i).SubItems.Add(str) '当月还款本金
            ' Columns 3 to 6 are copied unchanged, giving nine subitems per row; the export loops
            ' over indexes 0 to 8 depend on that count.
            For j = 3 To 6
                Result(i).SubItems.Add(getValue(k(i, j)))
            Next
        Next
        ListView1.Items.AddRange(Result)
        ' The grand totals are the cumulative columns of the last row, so k must have at least one
        ' row.
        Me.TextBox_HunaLixi.Text = getValue(k(Max_Node, 4))
        Me.TextBox_huanMoney.Text = getValue(k(Max_Node, 3))
    End Sub

    ''' <summary>
    ''' ComboBox_year holds the term number and ComboBox_time its unit (index 0 means years). A
    ''' throwaway Label carries the unit text so getValue's error message names it.
    ''' </summary>
    Private Sub Button_run_Click(sender As Object, e As EventArgs) Handles Button_run.Click
        Dim daiMoney As Double, time As Double, ratio As Double
        If Not getValue(Me.ComboBox_daiMoney, daiMoney, Me.Label_LendMoney) Then Exit Sub
        Dim Tip As New Label()
        Tip.Text = ComboBox_time.SelectedItem.ToString
        If Not getValue(Me.ComboBox_year, time, Tip) Then Exit Sub
        If Not getValue(Me.ComboBox_ratio, ratio, Me.Label_LendYRate) Then Exit Sub
        Dim t As Integer = CInt(time)
        ' CInt rounds to the nearest integer, so the 0.01 tolerance rejects 2.5 (t=2, gap 0.5) but
        ' accepts 3.004 as 3.
        If Math.Abs(t - time) > 0.01 Then
            MessageBox.Show("贷款时间必须为整数")
            Exit Sub
        End If
        ' Indexes 0 and 1 are computed here as tables. Every other type goes to fun.
        If ComboBox_Type.SelectedIndex <= 1 Then '等额本息和等额本金 
            Dim HuanLiXi As Double = 0 '总还息
            Dim Huan_Sum As Double = 0
            Dim Result As Double(,) = New Double(0, 0) {}
            Dim time1 As Integer = CInt(time)
            ' A term in years is converted to months, e.g. 2 years becomes 24 rows.
            If ComboBox_time.SelectedIndex = 0 Then '如果输入的时间是按年算
                time1 = time1 * 12
            End If
            Dim TEMP1 As Double = daiMoney
            ' The rate is an annual percentage, so dividing by 1200 gives the monthly fraction: 6
            ' becomes 0.005.
            Dim TEMP2 As Double = ratio / 1200 '月利率
            If ComboBox_Type.SelectedIndex = 1 Then '等额本金
                ' Closed form for total interest. Monthly interest falls linearly from P*r to
                ' P*r/n, so the sum is P*r*(n+1)/2: 12000, 0.005 and 12 months give 390, matching
                ' the last row's column 4.
                HuanLiXi = TEMP1 * TEMP2 * (time1 + 1) / 2
                ReDim Result(time1 - 1, 6)
                ' Principal per month is constant, e.g. 12000/12 = 1000.
                Dim huanBenJin As Double = TEMP1 / time1
                Dim Huanxixixi As Double = 0
                Dim sum1 As Double = 0 '利息统计
                For i = 0 To time1 - 1
                    Result(i, 0) = i + 1
                    ' Interest is charged on the balance before this month's principal is
                    ' deducted. That is why TEMP1 is reduced only after this step.
                    Result(i, 2) = TEMP1 * TEMP2
                    Result(i, 1) = huanBenJin + Result(i, 2)
                    sum1 = sum1 + Result(i, 2)
                    Huanxixixi = Huanxixixi + Result(i, 1)
                    Result(i, 3) = Huanxixixi
                    Result(i, 4) = sum1
                    TEMP1 = TEMP1 - huanBenJin
                    Result(i, 5) = TEMP1
                    Result(i, 6) = daiMoney - TEMP1
                Next
                ' Forces the last balance to exactly 0 so floating-point residue from repeated
                ' subtraction does not show.
                Result(time1 - 1, 5) = 0
            Else '等额本息
                Dim TEMP3 As Double = 1 + TEMP2
                ' Annuity payment P*r*q^n/(q^n-1), written as ((1-q)/(1-q^n)+r)*P. For 12000 at
                ' 0.005 over 12 months it gives about 1032.80. getValue's positivity check keeps r
                ' above 0, so the denominator 1-q^n is never 0.
                Huan_Sum = ((1 - TEMP3) / (1 - Math.Pow(TEMP3, time1)) + TEMP2) * TEMP1 '每月还款金额
                HuanLiXi = Huan_Sum * time1 - TEMP1

                ReDim Result(time1 - 1, 6)
                Dim huanbenxi As Double = TEMP1 '还剩本金，从贷款总额开始计算
                Dim Huanxixixi As Double = 0
                Dim sum1 As Double = 0 '利息统计
                For i = 0 To time1 - 1
                    Result(i, 0) = i + 1
                    ' Interest is taken from the balance still owed, and the rest of the fixed
                    ' payment goes to principal, so the interest share shrinks each month.
                    Result(i, 2) = huanbenxi * TEMP2 '当月还款利息
                    Result(i, 1) = Huan_Sum - Result(i, 2) '还银行本金
                    Huanxixixi = Huanxixixi + Huan_Sum '需要还款的总金额
                    Result(i, 3) = Huanxixixi
                    sum1 = sum1 + Result(i, 2)
                    Result(i, 4) = sum1
                    huanbenxi = huanbenxi - Result(i, 1)
                    Result(i, 5) = huanbenxi
                    Result(i, 6) = TEMP1 - Result(i, 5)
                Next
                ' Same clean-up of the last balance as in the equal-principal branch.
                Result(time1 - 1, 5) = 0
            End If
            newTable(Result)
        Else '先息后本和一次还本付息
            ' fun always receives the term in months.
            If ComboBox_time.SelectedIndex = 0 Then
                t = t * 12
            End If
            fun(daiMoney, t, ratio)
        End If
    End Sub

    ''' <summary>
    ''' Picks a default term unit per repayment type: index 0 (years) for types 0 and 1, index 1 for
    ''' types 2 and 3. sender is read late-bound as the combo.
    ''' </summary>
    Private Sub ComboBox_Type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Type.SelectedIndexChanged
        If sender.SelectedIndex = 0 Or sender.SelectedIndex = 1 Then
            Me.ComboBox_time.SelectedIndex = 0
        ElseIf sender.SelectedIndex = 2 Or sender.SelectedIndex = 3 Then
            Me.ComboBox_time.SelectedIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Compounds the principal once per full 12-month block at ratio percent. Any leftover months
    ''' get simple interest at ratio/1200 each. For 10000 over 18 months at 6%: 10000*1.06 = 10600,
    ''' then 10600*(1+6*6/1200) = 10918, so total interest is 918.
    ''' </summary>
    Private Sub fun(ByRef money As Double, ByRef time As Integer, ByRef ratio As Double)
        '1次还本付息 先息后本
        Dim year As Integer = Me.DateTimePicker1.Value.Year
        Dim Month As Integer = Me.DateTimePicker1.Value.Month
        Me.ListView1.Items.Clear()
        Dim names As ListViewItem()
        Dim huan_Sum As Double
        Dim HuanLiXi As Double
        Dim index As Integer = time
        huan_Sum = money
        If ComboBox_Type.SelectedIndex = 3 Or ComboBox_Type.SelectedIndex = 2 Then
            ' Each full year also moves the maturity year forward.
            While (index > 11) '先把包含的年算出来
                huan_Sum *= (1 + ratio / 100)
                year = year + 1
                index = index - 12
            End While
            If index > 0 Then
                huan_Sum *= (1 + ratio * index / 1200)
                ' The leftover index is below 12, so the month can wrap past December at most
                ' once.
                Month = Month + index
                If Month > 12 Then
                    Month = Month - 12
                    year = year + 1
                End If
            End If
            HuanLiXi = huan_Sum - money
            ' Lump sum: a single row dated at maturity with ID "0", repaying principal plus all
            ' interest at once. The month is not zero-padded here.
            If ComboBox_Type.SelectedIndex = 3 Then
                'ID, 时间，当月还款金额，当月还款利息，当月还款本金，目前总还款金额，目前总还款利息，剩余还款金额，实际总还款本金
                Dim colInfo As New ListViewItem("0")
                colInfo.SubItems.Add(year.ToString & "/" & Month.ToString)
                colInfo.SubItems.Add(getValue(huan_Sum))
                colInfo.SubItems.Add(getValue(HuanLiXi))
                colInfo.SubItems.Add(getValue(money)) '当月还款本金
                colInfo.SubItems.Add(getValue(huan_Sum))
                colInfo.SubItems.Add(getValue(HuanLiXi))
                colInfo.SubItems.Add("0")
                colInfo.SubItems.Add(getValue(money))
                ListView1.Items.Add(colInfo)
            ElseIf ComboBox_Type.SelectedIndex = 2 Then
                '先息后本
                year = Me.DateTimePicker1.Value.Year
                Month = Me.DateTimePicker1.Value.Month
                Dim Max_Node As Integer = time - 1
                names = New ListViewItem(Max_Node) {}
                Dim yueLax As Double = 0 '累计利息
                ' The total interest is spread evenly over the months, e.g. 918/18 = 51 per month.
                Dim yueHuan As Double = HuanLiXi / time '月还利息
                Dim yueHunaStr = getValue(yueHuan)
                For i = 0 To Max_Node
                    ' Rows here are numbered from 0, whereas newTable numbers from 1.
                    names(i) = New ListViewItem(i.ToString)
                    Month = Month + 1
                    If Month = 13 Then
                        Month = 1
                        year = year + 1
                    End If
                    yueLax = yueLax + yueHuan
                    names(i).SubItems.Add(year.ToString & "/" & Month.ToString) '时间
                    names(i).SubItems.Add(yueHunaStr) '当月还款金额
                    names(i).SubItems.Add(yueHunaStr) '当月还款利息
                    names(i).SubItems.Add("0") '当月还款本金
                    names(i).SubItems.Add(getValue(yueLax)) '目前总还款金额
                    names(i).SubItems.Add(getValue(yueLax)) '目前总还款利息
                    ' Remaining is the total due minus interest paid so far. The last row is
                    ' overwritten below because principal is repaid there.
                    names(i).SubItems.Add(getValue(huan_Sum - yueLax)) '剩余还款金额
                    names(i).SubItems.Add("0") '实际总还款本金
                Next
                ' The final month also repays the whole principal, so that row's payment,
                ' principal, cumulative and remaining columns are patched after the loop.
                names(Max_Node).SubItems(8).Text = getValue(money) '实际总还款本金
                names(Max_Node).SubItems(7).Text = "0" '剩余还款金额
                names(Max_Node).SubItems(2).Text = getValue(money + yueHuan) '当月还款金额
                names(Max_Node).SubItems(4).Text = getValue(money) '当月还款本金
                names(Max_Node).SubItems(5).Text = getValue(huan_Sum) '目前总还款金额
                Me.ListView1.Items.AddRange(names)
            End If
        End If
        ' Both types share these totals: the grown amount and its excess over the principal.
        TextBox_huanMoney.Text = getValue(huan_Sum)
        TextBox_HunaLixi.Text = getValue(HuanLiXi)
    End Sub

    ''' <summary>
    ''' An existing file is deleted first because ExportHtml opens with FileMode.CreateNew, which
    ''' fails if the file exists.
    ''' </summary>
    Private Sub Button_Save_Click(sender As Object, e As EventArgs) Handles Button_Save.Click
        Dim Dig As New SaveFileDialog() : Dig.Filter = "*.html|*.html|*.xls|*.xls"
        Dig.FileName = ModuleFun.GetTimeString
        If Dig.ShowDialog = DialogResult.OK Then '保存
            If My.Computer.FileSystem.FileExists(Dig.FileName) Then
                My.Computer.FileSystem.DeleteFile(Dig.FileName)
            End If
            ' Only names ending in "xls" go to the spreadsheet writer. Any other name is written
            ' as HTML.
            If Dig.FileName.ToString.EndsWith("xls") Then
                ExportXLS(Dig.FileName)
            Else
                ExportHtml(Dig.FileName)
            End If
            ModuleFun.GotoFileAndSelectFile(Dig.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Layout: the input label/value pairs in rows 0 to 4, columns 0 and 1; the result totals in
    ''' rows 0 and 1, columns 3 and 4; the list header in row 6; data from row 7.
    ''' </summary>
    Private Sub ExportXLS(ByRef f As String) '导出到xls文件
        Dim xls As New ClassExcel(f)
        xls.WriteString(0, 0, Label_lendType.Text)
        xls.WriteString(0, 1, CStr(ComboBox_Type.SelectedItem))
        xls.WriteString(1, 0, Label_LendMoney.Text)
        xls.WriteString(1, 1, ComboBox_daiMoney.Text)
        xls.WriteString(2, 0, ComboBox_time.SelectedItem.ToString)
        xls.WriteString(2, 1, ComboBox_year.Text)
        xls.WriteString(3, 0, Label_LendYRate.Text)
        xls.WriteString(3, 1, ComboBox_ratio.Text)
        xls.WriteString(4, 0, Label_LendStartTime.Text)
        xls.WriteString(4, 1, DateTimePicker1.Value.Year.ToString & "/" & DateTimePicker1.Value.Month.ToString & "/" & DateTimePicker1.Value.Day.ToString)

        xls.WriteString(0, 3, Label_LendRMoney.Text)
        xls.WriteString(0, 4, TextBox_huanMoney.Text)
        xls.WriteString(1, 3, Label_LendRRate.Text)
        xls.WriteString(1, 4, TextBox_HunaLixi.Text)

        ' tipCount is the last row index. An empty list writes just the header row.
        Dim tipCount As Short = ListView1.Items.Count - 1
        Dim i, j As Short
        For j = 0 To 8 '写表头
            xls.WriteString(6, j, ListView1.Columns(j).Text)
        Next
        Dim dr As Short
        For i = 0 To tipCount
            Dim col As ListViewItem = ListView1.Items(i)
            dr = 7 + i
            For j = 0 To 8
                xls.WriteString(dr, j, col.SubItems(j).Text)
            Next
        Next
        xls.Close()
    End Sub
    ''' <summary>
    ''' Rate-solver export: parameters in rows 0 to 5, the header in row 7, list rows from row 8.
    ''' </summary>
    Private Sub ExportXLSRate(ByRef f As String) '导出到xls文件
        Dim xls As New ClassExcel(f)
        xls.WriteString(0, 0, Label_rSumMoney.Text)
        xls.WriteString(0, 1, ComboBox_sumMoney.Text)
        xls.WriteString(0, 3, Label_RHuanSumMoney.Text)
        xls.WriteString(0, 4, TextBox_RHuanSumMoney.Text)
        xls.WriteString(1, 0, Label_rSumCharge.Text)
        xls.WriteString(1, 1, ComboBox_ServceCharge.Text)
        xls.WriteString(1, 3, Label_RHuanRMoney.Text)
        xls.WriteString(1, 4, TextBox_RHuanRMoney.Text)
        xls.WriteString(2, 0, Label_rSumNum.Text)
        xls.WriteString(2, 1, NumericUpDown_SumNum.Value.ToString)
        xls.WriteString(3, 0, Label_rSumTime.Text)
        xls.WriteString(3, 1, CStr(ComboBox_timeType.SelectedItem))
        xls.WriteString(4, 0, "利息形式")
        If RadioButton_SimpleRate.Checked Then
            xls.WriteString(4, 1, "单利")
        Else
            xls.WriteString(4, 1, "复利")
        End If
        xls.WriteString(5, 0, Label_rSumRate.Text)
        xls.WriteString(5, 1, TextBox_rRate.Text)

        ' Only columns 0 to 3 (period, charge, amount, computed rate) are exported. The status
        ' column 4 is left out.
        For i As Integer = 0 To 3
            xls.WriteString(7, i, ListView_calcRate.Columns(i).Text)
        Next '写表头
        For i = 0 To ListView_calcRate.Items.Count - 1
            Dim tmp As ListViewItem = ListView_calcRate.Items(i)
            For j As Integer = 0 To 3
                xls.WriteString(8 + i, j, tmp.SubItems(j).Text)
            Next
        Next
        xls.Close()
    End Sub

    ''' <summary>
    ''' Writes UTF-8 bytes followed by CR LF. The HTML head declares charset utf-8 to match.
    ''' </summary>
    Private Sub WriteString(ByRef fw As IO.FileStream, ByVal s As String)
        Dim bys As Byte() = System.Text.Encoding.UTF8.GetBytes(s)
        fw.Write(bys, 0, bys.Count)
        fw.WriteByte(13)
        fw.WriteByte(10)
    End Sub

    ''' <summary>
    ''' Writes a small key/value table of inputs and totals, then a bordered table mirroring
    ''' ListView1's nine columns.
    ''' </summary>
    Private Sub ExportHtml(ByRef f As String)
        Dim fw As New IO.FileStream(f, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
        WriteString(fw, "<head>" & vbCrLf & " <meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" & vbCrLf & " <title>贷款详情</title>" & vbCrLf & "</head>")
        WriteString(fw, "<table>")
        WriteString(fw, " <tr>")
        WriteString(fw, "  <td>" & Label_lendType.Text & "</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + ComboBox_Type.SelectedItem + "</font>" + "</td>")
        ' A run of non-breaking spaces used as a horizontal gap between the two label/value pairs.
        WriteString(fw, "  <td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp</td>") '占用空间
        WriteString(fw, "  <td>" & Label_LendRMoney.Text & "：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + TextBox_huanMoney.Text + "</font>" + "</td>")
        WriteString(fw, " </tr>")

        WriteString(fw, " <tr>")
        WriteString(fw, "  <td>" & Label_LendMoney.Text & "</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + ComboBox_daiMoney.Text + "</font>" + "</td>")
        WriteString(fw, "  <td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp</td>") '占用空间
        WriteString(fw, "  <td>" & Label_LendRRate.Text & "：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + TextBox_HunaLixi.Text + "</font>" + "</td>")
        WriteString(fw, "  <td></td>")
        WriteString(fw, " </tr>")

        WriteString(fw, " <tr>")
        WriteString(fw, "  <td>" + ComboBox_time.SelectedItem.ToString + "</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + ComboBox_year.Text + "</font>" + "</td>")
        WriteString(fw, " </tr>")

        WriteString(fw, " <tr>")
        WriteString(fw, "  <td>" & Label_LendYRate.Text & "</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + ComboBox_ratio.Text + "</font>" + "</td>")
        WriteString(fw, " </tr>")

        WriteString(fw, " <tr>")
        WriteString(fw, "  <td>" & Label_LendStartTime.Text & "</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + DateTimePicker1.Value.Year.ToString & "/" & DateTimePicker1.Value.Month.ToString & "/" & DateTimePicker1.Value.Day.ToString + "</font>" + "</td>")
        WriteString(fw, " </tr>")

        WriteString(fw, "</table>")

        Dim MaxNum As Integer = ListView1.Items.Count - 1
        Dim i, j As Integer
        WriteString(fw, "<table border=""1"" cellspacing=""0"">")
        WriteString(fw, " <tr>")
        For j = 0 To 8
            WriteString(fw, "  <th>" + ListView1.Columns(j).Text + "</th>")
        Next
        WriteString(fw, " </tr>")

        Dim tmp As ListViewItem
        ' One HTML row per list item, with subitems 0 to 8 in column order.
        For i = 0 To MaxNum
            WriteString(fw, " <tr>")
            tmp = ListView1.Items(i)
            For j = 0 To 8
                WriteString(fw, "  <td>" + tmp.SubItems(j).Text + "</td>")
            Next
            WriteString(fw, " </tr>")
        Next

        WriteString(fw, "</table>")
        fw.Flush()
        fw.Close()
    End Sub
    ''' <summary>
    ''' Same structure as ExportHtml for the rate solver: a parameter table, then the four exported
    ''' columns of ListView_calcRate.
    ''' </summary>
    Private Sub ExportHtml2(ByRef f As String)
        Dim fw As New IO.FileStream(f, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite)
        WriteString(fw, "<head>" & vbCrLf & " <meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" & vbCrLf & " <title>利率反算</title>" & vbCrLf & "</head>")
        WriteString(fw, "<table>")
        WriteString(fw, " <tr>")
        WriteString(fw, "  <td>" & Label_rSumMoney.Text & "：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + ComboBox_sumMoney.Text + "</font>" + "</td>")
        WriteString(fw, "  <td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp</td>")
        WriteString(fw, "  <td>" & Label_rSumCharge.Text & "：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + ComboBox_ServceCharge.Text + "</font>" + "</td>")
        WriteString(fw, " </tr>")

        WriteString(fw, " <tr>")
        WriteString(fw, "  <td>" & Label_rSumNum.Text & "：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + NumericUpDown_SumNum.Value.ToString + "</font>" + "</td>")
        WriteString(fw, "  <td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp</td>")
        WriteString(fw, "  <td>" & Label_rSumTime.Text & "：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + ComboBox_timeType.SelectedItem + "</font>" + "</td>")
        WriteString(fw, "  <td></td>")
        WriteString(fw, " </tr>")

        WriteString(fw, " <tr>")
        WriteString(fw, "  <td>" & Label_RHuanSumMoney.Text & "：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + TextBox_RHuanSumMoney.Text + "</font>" + "</td>")
        WriteString(fw, "  <td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp</td>") '占用空间
        WriteString(fw, "  <td>" & Label_RHuanRMoney.Text & "：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + TextBox_RHuanRMoney.Text + "</font>" + "</td>")
        WriteString(fw, "  <td></td>")
        WriteString(fw, " </tr>")
        Dim str As String
        ' The radio button chooses between simple and compound interest; the label written mirrors
        ' that choice.
        If RadioButton_SimpleRate.Checked Then
            str = "单利"
        Else
            str = "复利"
        End If
        WriteString(fw, " <tr>")
        WriteString(fw, "  <td>利息形式：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + str + "</font>" + "</td>")
        WriteString(fw, "  <td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp</td>") '占用空间
        WriteString(fw, "  <td>" & Label_rSumRate.Text & "：</td>")
        WriteString(fw, "  " & "<td>" + "<font color=""red"">" + TextBox_rRate.Text + "</font>" + "</td>")
        WriteString(fw, "  <td></td>")
        WriteString(fw, " </tr>")
        WriteString(fw, "</table>")

        Dim MaxNum As Integer = ListView_calcRate.Items.Count - 1
        Dim i, j As Integer
        WriteString(fw, "<table border=""1"" cellspacing=""0"">")
        WriteString(fw, " <tr>")
        For j = 0 To 3
            WriteString(fw, "  <th>" + ListView_calcRate.Columns(j).Text + "</th>")
        Next
        WriteString(fw, " </tr>")

        Dim tmp As ListViewItem
        For i = 0 To MaxNum
            WriteString(fw, " <tr>")
            tmp = ListView_calcRate.Items(i)
            For j = 0 To 3
                WriteString(fw, "  <td>" + tmp.SubItems(j).Text + "</td>")
            Next
            WriteString(fw, " </tr>")
        Next

        WriteString(fw, "</table>")

        fw.Flush()
        fw.Close()
    End Sub
#End Region

#Region "利率反算"
    ''' <summary>
    ''' Rebuilds every row from scratch, so earlier edits are discarded. Each row starts as period
    ''' i, charge "0", amount "0", rate "..." and the status text "待双击设置".
    ''' </summary>
    Private Sub NumericUpDown_SumNum_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_SumNum.ValueChanged
        ListView_calcRate.Items.Clear()
        Dim maxNum As Integer = System.Convert.ToInt32(NumericUpDown_SumNum.Value)
        For i = 1 To maxNum
            Dim tmp As New ListViewItem(i.ToString)
            tmp.SubItems.Add("0")
            tmp.SubItems.Add("0")
            tmp.SubItems.Add("...")
            tmp.SubItems.Add("待双击设置")
            ListView_calcRate.Items.Add(tmp)
        Next
    End Sub

    ''' <summary>
    ''' Edits period, charge and amount of the selected row in one comma-separated prompt.
    ''' Cancelling returns an empty string, which splits into one part and exits at the length
    ''' check.
    ''' </summary>
    Private Sub ListView_calcRate_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListView_calcRate.MouseDoubleClick
        If ListView_calcRate.Items.Count = 0 Then Exit Sub
        If ListView_calcRate.SelectedItems.Count = 0 Then Exit Sub
        Dim item As ListViewItem = ListView_calcRate.SelectedItems(0)
        Dim str As String = item.SubItems(0).Text & ", " & item.SubItems(1).Text & ", " & item.SubItems(2).Text
        str = InputBox("设置第几期,手续费,还款金额", "设置", str)
        Dim strs As String() = str.Split(",")
        If strs.Length <> 3 Then Exit Sub
        Dim v As Double = 0
        For Each s As String In strs
            ' All three parts must parse and be non-negative before any cell is touched, so a bad
            ' entry leaves the row unchanged.
            If Not Double.TryParse(s, v) Then
                MessageBox.Show("参数设置有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If v < 0 Then
                MessageBox.Show("设置的参数不能小于0", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next
        ' Re-formatting through CDbl normalises the text, e.g. " 5.50" becomes "5.5", so the later
        ' CDbl reads in Button1_Click get clean numbers.
        item.SubItems(0).Text = CDbl(strs(0)).ToString
        item.SubItems(1).Text = CDbl(strs(1)).ToString
        item.SubItems(2).Text = CDbl(strs(2)).ToString
        item.SubItems(4).Text = "已设置"
    End Sub

    ''' <summary>
    ''' Requires a loan amount above zero and a non-negative upfront charge, then collects each
    ''' row's period, charge and amount into parallel arrays for the solver.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click '计算
        Dim sum_money As Double, sum_charge As Double
        If Not Double.TryParse(ComboBox_sumMoney.Text.Replace(",", ""), sum_money) Then
            MessageBox.Show("贷款总金额有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If sum_money < 1.0E-16 Then
            MessageBox.Show("贷款总金额必须大于0", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If Not Double.TryParse(ComboBox_ServceCharge.Text.Replace(",", ""), sum_charge) Then
            MessageBox.Show("贷款手续费有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If sum_charge < -1.0E-16 Then
            MessageBox.Show("贷款手续费不能为负", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim sum_RmoneyAll As Double = 0 '还款总额，包括利息，和手续费
        ' The charge total starts with the upfront charge and then adds each row's per-period
        ' charge.
        Dim sum_RMount As Double = sum_charge '手续费总额
        Dim maxID As Integer = ListView_calcRate.Items.Count - 1
        Dim sum_Money_Array(maxID) As Double
        Dim sum_charge_Array(maxID) As Double
        Dim sum_id(maxID) As Double
        Dim sum_rateList(maxID) As Double
        For i = 0 To maxID
            Dim tmp As ListViewItem = ListView_calcRate.Items(i)
            sum_Money_Array(i) = CDbl(tmp.SubItems(2).Text)
            sum_charge_Array(i) = CDbl(tmp.SubItems(1).Text)
            sum_id(i) = CDbl(tmp.SubItems(0).Text)
            sum_RmoneyAll = sum_RmoneyAll + sum_Money_Array(i)
            sum_RMount = sum_RMount + sum_charge_Array(i)
        Next
        ' The displayed repayment total includes all charges. A loan of 10000 with upfront charge
        ' 100 and 12 rows of 900 gives 10800 + 100 = 10900.
        sum_RmoneyAll += sum_RMount
        Dim typeId As Byte = 0
        ' Converts the time-unit selection into the solver's code: index 0→3, 1→2, 3→0, anything
        ' else→1.
        If ComboBox_timeType.SelectedIndex = 0 Then
            typeId = 3
        ElseIf ComboBox_timeType.SelectedIndex = 1 Then
            typeId = 2
        ElseIf ComboBox_timeType.SelectedIndex = 3 Then
            typeId = 0
        Else
            typeId = 1
        End If
        Dim RateCalcID As Byte = 0
        If RadioButton_SimpleRate.Checked Then
            RateCalcID = 0
        Else
            RateCalcID = 1
        End If
        ' The arrays are passed through their first elements, with sum_rateList.Length as the
        ' count. sum_rateList is read back afterwards to fill column 3.
        Dim rate As Double = money_calcLendingRate(sum_id(0), sum_Money_Array(0), sum_charge_Array(0), sum_rateList(0), sum_rateList.Length, sum_money, sum_charge, RateCalcID, typeId)
        ' Results at or above about zero count as solved and are shown as a percentage. Negative
        ' results are error codes.
        If rate > -1.0E-5 Then '能求解
            TextBox_rRate.Text = (rate * 100).ToString & "%"
            For i = 0 To sum_rateList.Length - 1
                ListView_calcRate.Items(i).SubItems(3).Text = sum_rateList(i).ToString
            Next
        Else
            ' CInt rounds, so any result near -3 selects the message about repayments plus charges
            ' being below the loan amount.
            If CInt(rate) = -3 Then
                MessageBox.Show("还款与手续费总额不能低于贷款金额", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            MessageBox.Show("参数有误,请仔细检查", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Totals are shown only after a successful solve, since both error paths exit first.
        TextBox_RHuanSumMoney.Text = sum_RmoneyAll.ToString
        TextBox_RHuanRMoney.Text = sum_RMount.ToString
    End Sub

    ''' <summary>
    ''' Same save flow as Button_Save_Click. The delete is needed because ExportHtml2 also uses
    ''' FileMode.CreateNew.
    ''' </summary>
    Private Sub Button_Save2_Click(sender As Object, e As EventArgs) Handles Button_Save2.Click
        Dim Dig As New SaveFileDialog() : Dig.Filter = "*.html|*.html|*.xls|*.xls"
        Dig.FileName = ModuleFun.GetTimeString
        If Dig.ShowDialog = DialogResult.OK Then '保存
            If My.Computer.FileSystem.FileExists(Dig.FileName) Then
                My.Computer.FileSystem.DeleteFile(Dig.FileName)
            End If
            If Dig.FileName.ToString.EndsWith("xls") Then
                ExportXLSRate(Dig.FileName)
            Else
                ExportHtml2(Dig.FileName)
            End If
            ModuleFun.GotoFileAndSelectFile(Dig.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Accepts one, two or three comma-separated columns per line: amount; charge,amount; or
    ''' period,charge,amount. Any unparsable or mis-shaped line jumps to the shared error at end1.
    ''' </summary>
    Private Sub Button_Paste_Click(sender As Object, e As EventArgs) Handles Button_Paste.Click
        If Not Clipboard.ContainsText Then
            MessageBox.Show("1.可将还款金额为1列数据放入剪贴板." & vbCrLf & "2. 可将手续费、还款金额作为2列数据放入剪贴板.", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            Dim str As String = Clipboard.GetText()
            ' CRLF is replaced before bare LF so each Windows line break becomes one separator,
            ' not two. For example "100\r\n200\r\n" becomes "100;200;".
            str = str.Replace(vbCrLf, ";").Replace(vbLf, ";").Replace(" ", "")
            Do While str.EndsWith(";")
                ' Trailing and leading separators are trimmed (Mid is 1-based) so empty lines at
                ' the ends don't produce empty fields.
                str = Mid(str, 1, str.Length - 1)
            Loop
            Do While str.StartsWith(";")
                str = Mid(str, 2, str.Length - 1)
            Loop
            Dim strs As String() = str.Split(";")
            ' The first line's field count decides the format for every line. Text that is empty
            ' after trimming gives one empty field, which fails TryParse and reaches end1.
            Dim colID As Integer = strs(0).Split(",").Length
            Dim v As Double = 0
            Select Case colID
                Case 1
                    Dim data As New List(Of Double)
                    For Each str In strs
                        If Not Double.TryParse(str, v) Then GoTo end1
                        If v < 0 Then
                            MessageBox.Show("还款金额不能小于0", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                        data.Add(v)
                    Next
                    ' Setting the count rebuilds the rows through
                    ' NumericUpDown_SumNum_ValueChanged. If the count is unchanged no rebuild
                    ' happens, and columns not pasted keep their previous text.
                    NumericUpDown_SumNum.Value = data.Count
                    For i = 0 To data.Count - 1
                        With ListView_calcRate.Items(i)
                            .SubItems(2).Text = data(i).ToString
                            .SubItems(4).Text = "已设置"
                        End With
                    Next
                Case 2
                    ' In VB each name in "Dim a, b As New" gets its own list instance.
                    Dim data1, data2 As New List(Of Double)
                    For Each str In strs
                        Dim fields As String() = str.Split(",")
                        If fields.Length <> 2 Then GoTo end1
                        If Not Double.TryParse(fields(0), v) Then GoTo end1
                        If v < 0 Then
                            MessageBox.Show("手续费不能小于0", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                        data1.Add(v)
                        If Not Double.TryParse(fields(1), v) Then GoTo end1
                        If v < 0 Then
                            MessageBox.Show("还款金额不能小于0", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                        data2.Add(v)
                    Next
                    NumericUpDown_SumNum.Value = data2.Count
                    For i = 0 To data2.Count - 1
                        With ListView_calcRate.Items(i)
                            .SubItems(1).Text = data1(i).ToString
                            .SubItems(2).Text = data2(i).ToString
                            .SubItems(4).Text = "已设置"
                        End With
                    Next
                Case 3
                    Dim data1, data2, data3 As New List(Of Double)
                    For Each str In strs
                        Dim fields As String() = str.Split(",")
                        If fields.Length <> 3 Then GoTo end1
                        If Not Double.TryParse(fields(0), v) Then GoTo end1
                        If v < 0 Then
                            MessageBox.Show("第几期不能小于0", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                        ' In this case data2 holds period numbers, data1 charges and data3
                        ' amounts; they are written to columns 0, 1 and 2 below.
                        data2.Add(v)
                        If Not Double.TryParse(fields(1), v) Then GoTo end1
                        If v < 0 Then
                            MessageBox.Show("手续费不能小于0", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                        data1.Add(v)
                        If Not Double.TryParse(fields(2), v) Then GoTo end1
                        If v < 0 Then
                            MessageBox.Show("还款金额不能小于0", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                        data3.Add(v)
                    Next
                    NumericUpDown_SumNum.Value = data3.Count
                    For i = 0 To data3.Count - 1
                        With ListView_calcRate.Items(i)
                            .SubItems(0).Text = data2(i).ToString
                            .SubItems(1).Text = data1(i).ToString
                            .SubItems(2).Text = data3(i).ToString
                            .SubItems(4).Text = "已设置"
                        End With
                    Next
                Case Else
                    GoTo end1
            End Select
            ' A successful paste returns here, so it never falls through to end1.
            Exit Sub
        End If
' Shared target for every malformed-data path above.
end1:
        MessageBox.Show("数据有误", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
#End Region
End Class
