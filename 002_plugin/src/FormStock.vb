''' <summary>
''' Searches stocks, refreshes all stock data on a background thread, and exports the rich-text
''' contents as a JPEG image. Numeric search text is looked up as a stock code and any other text as
''' a name, through native stock_ functions; the results fill listStock_ and the list view. The
''' update button starts one worker thread, coordinated with the UI through run and stop flags
''' behind vLock_. The stop button and form closing only raise the stop flag, and the worker clears
''' both flags when it finishes. The progress bar helpers marshal their changes onto the UI thread
''' with Invoke.
''' </summary>
Public Class FormStock
    Dim searchTxt_ As String
    ''' <summary>
    ''' listStock_ always keeps at least one slot, and an empty result is stored as a single Nothing
    ''' element rather than an empty array.
    ''' </summary>
    Dim listStock_(0) As ClassStock
    ''' <summary>
    ''' One lock guards both flags, because the worker thread and the UI thread each read and write
    ''' them.
    ''' </summary>
    Private vLock_ = New [Object]
    Private vIsRun_ As Boolean = False
    Private vIsStop_ As Boolean = False
    Private Sub SetRun(flag As Boolean)
        SyncLock vLock_
            vIsRun_ = flag
        End SyncLock
    End Sub
    Private Sub SetStop(flag As Boolean)
        SyncLock vLock_
            vIsStop_ = flag
        End SyncLock
    End Sub
    Public Function IsRun() As Boolean
        Dim flag As Boolean
        SyncLock vLock_
            flag = vIsRun_
        End SyncLock
        Return flag
    End Function
    Private Function IsStop() As Boolean
        Dim flag As Boolean
        SyncLock vLock_
            flag = vIsStop_
        End SyncLock
        Return flag
    End Function

    Private Sub SetProBarValue(v As Integer)
        Dim SetBarValue As Action(Of Integer) = Sub(v_ As Integer)
                                                    ProgressBar_UpdateAppStock.Value = v
                                                End Sub
        ' Invoke blocks the caller until the UI thread has run the lambda, which uses the captured
        ' v.
        If InvokeRequired Then
            Invoke(SetBarValue, v)
        Else
            SetBarValue(v)
        End If
    End Sub
    Private Sub SetProBarMaxValue(v As Integer)
        Dim SetBarMaxValue As Action(Of Integer) = Sub(v_ As Integer)
                                                       ProgressBar_UpdateAppStock.Maximum = v
                                                   End Sub
        If InvokeRequired Then
            Invoke(SetBarMaxValue, v)
        Else
            SetBarMaxValue(v)
        End If
    End Sub
    Private Sub SetProBarHide()
        Dim SetBarHide As Action(Of Integer) = Sub(n As Integer)
                                                   ProgressBar_UpdateAppStock.Visible = False
                                               End Sub
        If InvokeRequired Then
            Invoke(SetBarHide, 0)
        Else
            SetBarHide(0)
        End If
    End Sub
    ''' <summary>
    ''' Runs on its own thread. Every path ends by hiding the bar and clearing the stop and run
    ''' flags, so the update button can start a new worker afterwards.
    ''' </summary>
    Private Sub ThreadForUpdateAllStock()
        Dim st As New ClassStock
        Dim updateDay As Integer = NumericUpDown_updateDayNum.Value
        Dim dtToday As DateTime = Now()
        ' Data sources are tried in order; the next one is used only if the previous one returns
        ' False and stop has not been asked for.
        If st.GetAllStockRealTimeData(GetStockDataType_E.XinLang1_E) = False AndAlso IsStop() = False Then
            If st.GetAllStockRealTimeData(GetStockDataType_E.XinLang2_E) = False AndAlso IsStop() = False Then
                If st.GetDataBySouHu(dtToday, dtToday) = False Then
                    SetProBarHide()
                    SetStop(False)
                    SetRun(False)
                    Return
                End If
            End If
        End If
        SetProBarHide()
        SetStop(False)
        SetRun(False)
    End Sub
    Private Sub TextBox_Search_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Search.TextChanged
        Dim newSearch As String = Trim(TextBox_Search.Text)
        ' Repeating the same trimmed text does nothing. Empty text is recorded but returns early,
        ' so the previous results stay on screen.
        If newSearch = searchTxt_ Then
            Return
        End If
        searchTxt_ = newSearch
        If searchTxt_ = "" Then
            Return
        End If
        Dim tmp As Integer
        Dim value(0) As ULong
        ' Text such as "600000" parses as a number and goes to the code search. Only a return of
        ' exactly 1 counts as a match, with the handle written into value(0).
        If Integer.TryParse(searchTxt_, tmp) = True Then
            ReDim listStock_(0)
            If stock_searchStockByCode(tmp, value(0)) <> 1 Then
                listStock_(0) = Nothing
                ListView_Stock.Items.Clear()
                Return
            End If
            listStock_(0) = New ClassStock(value(0))
        Else
            ' value is sized to the total stock count, the most a name search could match, before
            ' value(0) is handed to the native call.
            tmp = stock_getAllStockSize()
            If tmp = 0 Then
                ReDim listStock_(0)
                listStock_(0) = Nothing
                ListView_Stock.Items.Clear()
                Return
            End If
            ReDim value(tmp - 1)

            ' The name is copied to unmanaged ANSI memory and freed right after the call.
            Dim ptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(searchTxt_)
            tmp = stock_searchStockByName(ptr, value(0))
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
            If tmp = 0 Then
                ReDim listStock_(0)
                listStock_(0) = Nothing
                ListView_Stock.Items.Clear()
                Return
            End If
            ' tmp arrives as the match count. For example, 3 matches gives indices 0 to 2.
            tmp -= 1
            ReDim listStock_(tmp)
            For i = 0 To tmp
                listStock_(i) = New ClassStock(value(i))
            Next
        End If
        ' Rows are numbered from 1, with the stock name and code as subitems.
        tmp = listStock_.Count - 1
        Dim it(0) As ListViewItem
        ReDim it(tmp)
        For i = 0 To tmp
            it(i) = New ListViewItem((i + 1).ToString)
            it(i).SubItems.Add(listStock_(i).StockName())
            it(i).SubItems.Add(listStock_(i).StockCodeToString())
        Next
        ListView_Stock.Items.Clear()
        ListView_Stock.Items.AddRange(it)
    End Sub
    Private Sub FormStock_Load(sender As Object, e As EventArgs) Handles Me.Load
        listStock_(0) = Nothing
        ProgressBar_UpdateAppStock.Visible = False
    End Sub
    Private Sub Button_updateStart_Click(sender As Object, e As EventArgs) Handles Button_updateStart.Click
        ' Only one worker may run at a time.
        If IsRun() = True Then
            MessageBox.Show("当前有线程开启", "出错")
            Return
        End If
        SetStop(False)
        SetRun(True)
        ProgressBar_UpdateAppStock.Value = 0
        ProgressBar_UpdateAppStock.Visible = True
        Dim thr = New Threading.Thread(AddressOf ThreadForUpdateAllStock)
        thr.Start()
    End Sub

    Private Sub Button_updateStop_Click(sender As Object, e As EventArgs) Handles Button_updateStop.Click
        SetStop(True)
    End Sub

    ''' <summary>
    ''' The form waits for the worker to finish. DoEvents keeps the UI thread pumping, so the
    ''' worker's Invoke calls can complete instead of blocking forever.
    ''' </summary>
    Private Sub FormStock_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If IsRun() = True Then
            SetStop(True)
            While IsRun() = True
                SetStop(True)
                Threading.Thread.Sleep(64)
                Application.DoEvents()
            End While
        End If
    End Sub

    Private Sub Button_export_Click(sender As Object, e As EventArgs) Handles Button_export.Click
        Dim ft As New Font(Font.FontFamily, 16.8, Font.Style)
        Dim vstr() = RichTextBox_stock.Text.Split(ControlChars.Lf)

        Dim last = vstr.Length - 1
        Dim bmp As New Bitmap(1, 1)
        Dim g = Graphics.FromImage(bmp)
        Dim hMax = 0
        Dim wMax = 0
        Dim vMax = 0
        ' Lines are trimmed in place, with CR removed. Despite their names, hMax collects the
        ' widest line width, wMax the tallest line height, and vMax the count of non-blank lines.
        For i = 0 To last
            vstr(i) = Trim(vstr(i).Replace(ControlChars.Cr, ""))
            If vstr(i).Length <= 0 Then
                Continue For
            End If
            Dim size = g.MeasureString(vstr(i), ft)
            If hMax < size.Width Then
                hMax = size.Width
            End If
            If wMax < size.Height Then
                wMax = size.Height
            End If
            vMax += 1
        Next
        If vMax = 0 Then
            MessageBox.Show("没有任何有效数据")
            g.Dispose()
            bmp.Dispose()
            ft.Dispose()
            Return
        End If
        ' The column count is hMax / 120 + 1, rounded to an Integer. For example, a widest line of
        ' 250 gives 250 / 120 ≈ 2.08, which rounds to 2, plus 1 makes 3 columns. The cell width
        ' then becomes 286, so the image is 858 wide.
        Dim vColum As Integer = hMax / 120 + 1
        g.Dispose()
        bmp.Dispose()
        hMax += 36
        wMax += 16
        Dim w As Integer = hMax * vColum
        ' For example, 7 lines in 3 columns gives 7 / 3 + 1 ≈ 3.33, which rounds to 3 rows of cell
        ' height.
        Dim h As Integer = wMax * (vMax / vColum + 1)
        Dim wP = 6
        Dim hP = 10
        bmp = New Bitmap(w, h)
        g = Graphics.FromImage(bmp)
        g.Clear(Color.White)
        ' Drawing starts at x = 10, y = 6. x moves by one cell per line and wraps to a new row
        ' once it reaches the bitmap width.
        For i = 0 To last
            If vstr(i).Length <= 0 Then
                Continue For
            End If
            g.DrawString(vstr(i), ft, Brushes.Black, New PointF(hP, wP))
            hP += hMax
            If hP >= bmp.Width Then
                hP = 10
                wP += wMax
            End If
        Next
        g.Save()
        g.Dispose()
        ft.Dispose()

        ' Cancelling the dialog also shows the failure message.
        Dim dialog = New SaveFileDialog()
        dialog.Filter = "*.jpeg|*.jpeg"
        If dialog.ShowDialog() = DialogResult.OK Then
            bmp.Save(dialog.FileName, Imaging.ImageFormat.Jpeg)
            MessageBox.Show("保存成功", "成功")
            dialog.Dispose()
            bmp.Dispose()
            Return
        End If
        MessageBox.Show("保存失败")
        dialog.Dispose()
        bmp.Dispose()

    End Sub
End Class
