' Searches for fitted formulas on several worker threads and shows, plots and exports the results
' in a form. Run resets the state, copies the sample data into x_ and y_, then starts threadNum
' ClassFindExpress workers through AddNewThread. Each worker gets one combination of function
' type, method and term count, taken from a shared cursor that AddNewThread then moves forward,
' while a background ShowNum thread refreshes the label showing how many formulas have been
' evaluated. Results come in through AddNewExpress, FindBestExpress and DispExpress. Once the
' cursor passes maxNum_ or a stop is requested, the end branch of AddNewThread sorts and shows the
' final list, and the GetFun_ and GetXYY_ routines rebuild a chosen result's fitted series from
' its stored parameters for plotting or saving.
Imports System.Text.RegularExpressions
Imports MathSword
Imports MathSwordStructure
Imports TalteVio
Imports System.Windows.Forms.DataVisualization.Charting
Imports MathSwordFunction

''' <summary>
''' The search cursor is the triple currentFunType_, currentFunMethod_ and currentNum_, and it only
''' moves forward; currentFun and currentMethod are masks whose true entries mark the function types
''' and methods to try. When isShow_ is set, ListView rows are appended in the same order as
''' vecAllExpress, and the selection, plot, copy and export handlers rely on this when they use
''' SelectedItems(0).Index as a vecAllExpress index. isDone_ makes the end branch of AddNewThread
''' run once per Run.
''' </summary>
Public Class FormExpress
    ''' <summary>
    ''' 判断公式是否正在计算
    ''' </summary>
    ''' <remarks></remarks>
    Private isRun_ As Boolean
    ''' <summary>
    ''' 判断是否正在添加结果
    ''' </summary>
    ''' <remarks></remarks>
    Private isAdd_ As Boolean = False
    ''' <summary>
    ''' 记录所有满足条件的解
    ''' </summary>
    ''' <remarks></remarks>
    Private vecAllExpress As New ArrayList
    ''' <summary>
    ''' 用于保存测试与计算时,所用的y序列
    ''' </summary>
    ''' <remarks></remarks>
    Private y_(0) As Double
    ''' <summary>
    ''' 用于保存测试与计算时,所用的x序列
    ''' </summary>
    ''' <remarks></remarks>
    Private x_(0, 0) As Double
    ''' <summary>
    ''' 是否停止计算
    ''' </summary>
    ''' <remarks></remarks>
    Private isStop_ As Boolean = False
    ''' <summary>
    ''' 是否弹出结果消息
    ''' </summary>
    ''' <remarks></remarks>
    Private isShow_ As Boolean = False
    ''' <summary>
    ''' 误差最大为maxerror的时候,才能作为结果保存起来
    ''' </summary>
    ''' <remarks></remarks>
    Private maxError_ As Double
    ''' <summary>
    ''' 方差解的要求,方差小于minVE_的时候,才能作为结果保存起来
    ''' </summary>
    ''' <remarks></remarks>
    Private minVE_ As Double
    ''' <summary>
    ''' 更新界面的时间(单位256毫秒)
    ''' </summary>
    ''' <remarks></remarks>
    Private updateNum_ As Integer
    ''' <summary>
    ''' 求解方法，0-自动选择，1-高斯约当，2-归一化高斯约当，3-主元高斯约当
    ''' </summary>
    ''' <remarks></remarks>
    Private solveType_ As Integer
    ''' <summary>
    ''' 当前的函数
    ''' </summary>
    ''' <remarks></remarks>
    Private currentFunType_ As Byte
    ''' <summary>
    ''' 当前的方法
    ''' </summary>
    ''' <remarks></remarks>
    Private currentFunMethod_ As Integer
    ''' <summary>
    ''' 函数类型的最大值
    ''' </summary>
    ''' <remarks></remarks>
    Private currentFunMax_ As Byte = 11
    ''' <summary>
    ''' 方法的最大值
    ''' </summary>
    ''' <remarks></remarks>
    Private currentMethodMax_ As Integer = 6
    ''' <summary>
    ''' 获取当前的方法集合,true则表示该方法已经被寻找过,false则表示该方法尚未被找到
    ''' </summary>
    ''' <remarks></remarks>
    Public currentMethod(0) As Boolean
    ''' <summary>
    ''' 表示当前的函数已经被寻找过
    ''' </summary>
    ''' <remarks></remarks>
    Public currentFun(0) As Boolean
    ''' <summary>
    ''' 总的项数
    ''' </summary>
    ''' <remarks></remarks>
    Private optNum_ As Integer
    ''' <summary>
    ''' 最多允许计算的最大值
    ''' </summary>
    ''' <remarks></remarks>
    Private maxNum_ As Integer
    ''' <summary>
    ''' 当前正在寻找变量数目为多少的解
    ''' </summary>
    ''' <remarks></remarks>
    Private currentNum_ As Integer
    ''' <summary>
    ''' 结束标志，如果是true，那么不再进入相应的函数-Run
    ''' </summary>
    ''' <remarks></remarks>
    Private isDone_ As Boolean = False
    ''' <summary>
    ''' 记录所有的寻找线程
    ''' </summary>
    ''' <remarks></remarks>
    Private vecAllThread As New ArrayList
    ''' <summary>
    ''' 获取更新数据的时间
    ''' </summary>
    ''' <remarks></remarks>
    Private currentTime_ As Integer
    ''' <summary>
    ''' 获取目前最好的解
    ''' </summary>
    ''' <remarks></remarks>
    Private bestExpress_ As ClassFindExpressResult
    ''' <summary>
    ''' 真正的线程数目
    ''' </summary>
    ''' <remarks></remarks>
    Private fx_ As New ArrayList
    ''' <summary>
    ''' 更新当前的数目
    ''' </summary>
    ''' <remarks></remarks>
    Private Function UpdateNum() As UInt64
        ' Sums expressNum_ over every worker created in this run, including any that were marked
        ' done without being started after a stop, using a 64-bit unsigned accumulator.
        Dim n As UInt64 = 0
        For index = 0 To vecAllThread.Count - 1
            Dim obj As ClassFindExpress = vecAllThread(index)
            n += obj.expressNum_
        Next
        Return n
    End Function
    ''' <summary>
    ''' 获取非指定变量数目的解
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetResult() As ArrayList
        ' Returns the live list itself, not a copy, so the caller sees later additions and
        ' sorting, and any change the caller makes affects this form too.
        Return vecAllExpress
    End Function
    ''' <summary>
    ''' 获取指定变量个数的解
    ''' </summary>
    ''' <param name="n"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetResult(ByVal n As Integer) As ArrayList
        ' Keeps insertion order; a value of n with no matching results gives an empty list, never
        ' Nothing.
        Dim maxnum As Integer = vecAllExpress.Count - 1
        Dim vec As New ArrayList
        For index = 0 To maxnum
            Dim obj As ClassFindExpressResult = vecAllExpress(index)
            If obj.varNum = n Then
                vec.Add(obj)
            End If
        Next
        Return vec
    End Function
    ''' <summary>
    ''' 获取指定变量个数中误差最小的解
    ''' </summary>
    ''' <param name="n"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetResultMin(ByVal n As Integer) As ClassFindExpressResult
        ' 1.0E+300 stands for "nothing found yet"; any real SquaredError below it replaces it.
        Dim minerror As Double = 1.0E+300
        Dim obj As ClassFindExpressResult = Nothing

        Dim maxnum As Integer = vecAllExpress.Count - 1
        Dim vec As New ArrayList

        For index = 0 To maxnum
            Dim obj2 As ClassFindExpressResult = vecAllExpress(index)
            If obj2.varNum = n Then
                ' Because the test is <=, the later of two equal errors wins; if no entry has
                ' varNum = n, obj stays Nothing and Nothing is returned.
                If obj2.SquaredError <= minerror Then
                    minerror = obj2.SquaredError
                    obj = obj2
                End If
            End If
        Next

        Return obj
    End Function
    ''' <summary>
    ''' 获取误差最小的结果
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetResultMin() As ClassFindExpressResult
        ' An empty list gives Nothing; otherwise a linear scan starts from the first entry.
        If vecAllExpress.Count = 0 Then Return Nothing

        Dim obj As ClassFindExpressResult

        obj = vecAllExpress(0)
        For index = 1 To vecAllExpress.Count - 1
            Dim obj2 As ClassFindExpressResult = vecAllExpress(index)
            ' A lower error wins, and on an exact tie the result with fewer variables wins; if
            ' both match, the earlier entry is kept. Example: errors 0.5 (3 vars), 0.5 (2 vars),
            ' 0.5 (2 vars) return the second entry.
            If obj2.SquaredError < obj.SquaredError Then
                obj = obj2
            ElseIf obj2.SquaredError = obj.SquaredError Then
                If obj2.varNum < obj.varNum Then
                    obj = obj2
                End If
            End If
        Next

        Return obj
    End Function
    ''' <summary>
    ''' 用于按照误差排序
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SortByError()
        ' Sorts in place in the order defined by ClassFindExpressCompare; IDs and ListView rows
        ' are not touched here, so the callers rewrite them afterwards.
        vecAllExpress.Sort(New ClassFindExpressCompare)
    End Sub
    ''' <summary>
    ''' 终止运行
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StopRun()
        ' Reuses the Stop button handler; passing Nothing works because that handler never reads
        ' sender or e.
        Button_stop_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' 是否正在运行
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsRun() As Boolean
        Return isRun_
    End Function
    ''' <summary>
    ''' 初始化函数表达式
    ''' </summary>
    ''' <param name="fx"></param>
    ''' <remarks></remarks>
    Private Sub InitFx(ByRef fx As ArrayList)
        ' Cleared first, so an empty fx leaves fx_ empty, and the detail view then shows allInfo
        ' without any substitution.
        Me.fx_.Clear()
        If fx.Count = 0 Then Return

        ' A .NET balancing-group pattern that matches one outermost pair of balanced parentheses
        ' together with every nested pair inside it, such as "(a*(b+c))".
        Dim rg As New Regex("\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)")
        Dim tmpExpress As String
        Dim tmpStr As String
        For index = 0 To fx.Count - 1
            tmpExpress = fx(index)
            ' Removing every bracketed group leaves only the top-level text, so a sign inside
            ' brackets is ignored. Example: "a+b" keeps its '+' and becomes "(a+b)"; "(a+b)*c"
            ' leaves "*c" and is kept as is; "sin(x-1)" leaves "sin" and is kept as is.
            tmpStr = rg.Replace(tmpExpress, "")
            If tmpStr.IndexOf("-") <> -1 Then
                tmpExpress = "(" & tmpExpress & ")"
            ElseIf tmpStr.IndexOf("+") <> -1 Then
                tmpExpress = "(" & tmpExpress & ")"
            End If

            ' Wrapping keeps precedence when the detail view substitutes this text for #k; for
            ' example 2*#1 with "a+b" becomes 2*(a+b).
            Me.fx_.Add(tmpExpress)
        Next
    End Sub
    ''' <summary>
    ''' 开始运行公式查找
    ''' </summary>
    ''' <param name="x">输入的变量X，大小为m*n，m表示通道数目，n表示数据数目</param>
    ''' <param name="y">输入的变量Y，大小为m*1，m表示通道数目，1表示数据数目</param>
    ''' <param name="fx">指定的函数表达式</param>
    ''' <param name="isShow">是否弹出窗口提示</param>
    ''' <param name="maxError">指定的误差上限，仅保存计算的误差小于maxError的结果</param>
    ''' <param name="minR2">指定的方差系数最低限，仅保存计算的方差大于minR2的结果</param>
    ''' <param name="minNum">指定的函数项数最低限，计算不小于minNum的函数结果</param>
    ''' <param name="maxNum">指定的函数项数上限，计算小于maxNum的函数结果</param>
    ''' <param name="threadNum">限定的最大线程数目</param>
    ''' <param name="updateNum">指定更新的时间，最小单位为256毫秒</param>
    ''' <param name="runType">指定求解的方法，0-自动求解，1-高斯约当，2-归一化高斯约当，3-主元高斯约当</param>
    ''' <remarks>开始公式的运行,所有的线程均不等待执行完运行结束</remarks>
    Public Sub Run(ByRef x As Matrix, ByRef y As Matrix, ByRef fx As ArrayList, ByVal isShow As Boolean, ByVal maxError As Double, ByVal minR2 As Double, ByVal minNum As Integer, ByVal maxNum As Integer, ByVal threadNum As Integer, ByVal updateNum As Integer, ByVal runType As Integer, ByVal optNum As Integer)
        ' If x.m is below 3, the method returns before touching any state, so isRun_ and the
        ' earlier results stay as they were.
        If (x.m < 3) Then Return

        ' Results, workers and displays are cleared before the mask checks below, so a Run that
        ' returns early there still wipes the previous results.
        Me.vecAllExpress.Clear()
        Me.vecAllThread.Clear()

        Me.ListView_Express.Items.Clear()
        Me.RichTextBox_express.Clear()

        Me.InitFx(fx)

        ' 1.0E+200 marks "no best yet"; the end branch of AddNewThread treats bestExpress_ as real
        ' only when its error has dropped below 1.0E+100.
        Me.bestExpress_ = New ClassFindExpressResult
        Me.bestExpress_.SquaredError = 1.0E+200

        '计算出方法
        currentMethodMax_ = currentMethod.Length
        ' Finds the first enabled method. If the mask has no true entry, the run stops here
        ' without setting isRun_, which also means the cursor loops in AddNewThread can always
        ' reach an enabled entry.
        currentFunMethod_ = 0
        Do While Not currentMethod(currentFunMethod_)
            currentFunMethod_ += 1
            If currentFunMethod_ = currentMethodMax_ Then
                Return
            End If
        Loop

        '计算函数
        currentFunMax_ = CByte(currentFun.Length)
        ' Does the same for function types; CByte makes a mask longer than 255 entries throw an
        ' overflow error.
        currentFunType_ = 0
        Do While Not currentFun(currentFunType_)
            currentFunType_ += 1
            If currentFunType_ = currentFunMax_ Then
                Return
            End If
        Loop

        ' x_ refers to the caller's K1 array itself, and every worker receives that same
        ' reference, so the matrix must stay unchanged while a search runs.
        Me.x_ = x.K1
        ' Only column 0 of y.K1 is taken, one value per row, so y_ has y.m entries.
        ReDim Me.y_(y.m - 1)
        For index = 0 To y.m - 1
            Me.y_(index) = y.K1(index, 0)
        Next
        Me.Label_n.Text = "0"

        Me.optNum_ = optNum

        Me.solveType_ = runType

        Me.isShow_ = isShow
        Me.maxError_ = maxError
        Me.minVE_ = minR2
        Me.currentNum_ = minNum
        Me.maxNum_ = maxNum
        Me.updateNum_ = updateNum
        ' isRun_ is set before any worker starts, because the end branch of AddNewThread sets it
        ' back to False and ShowNum loops only while it is True; if minNum > maxNum, the first
        ' AddNewThread call already ends the run.
        Me.isRun_ = True
        Me.isStop_ = False
        Me.isDone_ = False

        If isShow Then
            Me.SetTopLevel(True)
            Me.Show()
            Me.Focus()
            Application.DoEvents()
        End If

        ' Starting tick for the 256 ms throttle in DispExpress.
        Me.currentTime_ = Environment.TickCount

        ' Each call hands out the next cursor combination; a threadNum below 1 starts no worker.
        For index = 1 To threadNum
            Me.AddNewThread()
        Next

        ' ShowNum runs on its own thread and sends its label updates through Invoke.
        Dim th As New Threading.Thread(AddressOf Me.ShowNum)
        th.Start()
    End Sub
    ''' <summary>
    ''' 添加新的线程
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddNewThread()
        ' This end branch is entered once the cursor has passed maxNum_ or a stop was requested.
        ' Thanks to isDone_, only the first such call does the wrap-up and later calls simply
        ' return.
        If isStop_ Or currentNum_ > maxNum_ Then
            If isDone_ = False Then
                isDone_ = True
                My.Application.DoEvents()

                ' With fewer than 1024 results, the list is sorted and each existing ListView row
                ' i is rewritten from vecAllExpress(i); at 1024 or more, results stay in the order
                ' they were found.
                If (vecAllExpress.Count < 1024) Then
                    SortByError()
                    For i As Integer = 0 To Me.ListView_Express.Items.Count - 1
                        Dim res As ClassFindExpressResult = Me.vecAllExpress(i)
                        Dim row As ListViewItem = Me.ListView_Express.Items(i)
                        row.SubItems(0).Text = res.ID.ToString
                        row.SubItems(1).Text = res.varNum.ToString
                        row.SubItems(2).Text = res.SquaredError.ToString
                        row.SubItems(3).Text = res.VE.ToString
                        row.SubItems(4).Text = res.express
                    Next
                End If

                ' Setting isRun_ to False here ends the ShowNum loop and lets the save and sort
                ' handlers proceed.
                Me.isRun_ = False
                Me.Label_num.Text = UpdateNum().ToString
                ' If no result met the thresholds but some candidate beat the 1.0E+200 start
                ' value, that best candidate is kept as the only result and shown with "..." in
                ' its ID column.
                If vecAllExpress.Count = 0 And bestExpress_.SquaredError < 1.0E+100 Then
                    vecAllExpress.Add(bestExpress_)
                    Dim lvItem As New ListViewItem("...")
                    lvItem.SubItems.Add(bestExpress_.varNum.ToString)
                    lvItem.SubItems.Add(bestExpress_.SquaredError.ToString)
                    lvItem.SubItems.Add(bestExpress_.VE.ToString)
                    lvItem.SubItems.Add(bestExpress_.express)
                    Me.ListView_Express.Items.Add(lvItem)
                End If

                ' The completion message is skipped after a stop, since the Stop handler shows its
                ' own message.
                If isShow_ And Not isStop_ Then
                    MessageBox.Show("计算完毕")
                End If
            End If
            Return
        End If

        ' The worker's id is its 0-based position in vecAllThread.
        Dim thid = Me.vecAllThread.Count
        Dim obj As New ClassFindExpress
        obj.id = thid
        ' Every worker shares the same x_ array, while y_ is handed over through SetY.
        obj.x_ = x_
        obj.SetY(y_)
        obj.calFunType_ = currentFunType_
        obj.calFunMethod_ = currentFunMethod_
        obj.isShow_ = Me.isShow_
        obj.maxError_ = Me.maxError_
        obj.minVE_ = Me.minVE_

        obj.optNum_ = optNum_
        obj.solveType = Me.solveType_
        ' minNum_ and maxNum_ are both the current term count, so each worker covers exactly one
        ' combination of function type, method and term count.
        obj.minNum_ = Me.currentNum_
        obj.maxNum_ = Me.currentNum_

        obj.updateNum_ = Me.updateNum_
        obj.isStop_ = False
        obj.obj_ = Me
        ' Each worker starts from its own copy of the current best result.
        obj.bestExpress_ = Me.bestExpress_.copy

        ' The worker is added before it starts, so UpdateNum and the Stop handler reach it even if
        ' it never runs.
        Me.vecAllThread.Add(obj)

        ' Advances the cursor like an odometer: method is the fastest digit, then function type,
        ' then term count, and false mask entries are skipped. Example with currentMethod {T,F,T}
        ' and currentFun {T,T}, starting at (fun 0, method 0, n): the cursor moves to (0,2,n),
        ' then (1,0,n), then (1,2,n), then (0,0,n+1).
        Do
            currentFunMethod_ += 1
            If currentFunMethod_ = currentMethodMax_ Then
                currentFunMethod_ = 0
                Do
                    currentFunType_ += 1
                    If currentFunType_ = currentFunMax_ Then
                        currentFunType_ = 0
                        currentNum_ += 1
                    End If
                Loop While Not currentFun(currentFunType_)
            End If
        Loop While Not currentMethod(currentFunMethod_)

        ' If a stop arrived while this worker was being set up, the worker is marked done instead
        ' of being started.
        Dim thread As New Threading.Thread(AddressOf obj.Run)
        If (isStop_) Then
            obj.isDone_ = True
        Else
            thread.Start()
        End If
    End Sub
    ''' <summary>
    ''' 寻找最佳表达式
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Public Sub FindBestExpress(ByRef obj As ClassFindExpressResult)
        ' Only a strictly lower SquaredError replaces the best, so on a tie the earlier result
        ' stays; the three best-result labels are then refreshed.
        If obj.SquaredError < Me.bestExpress_.SquaredError Then
            Me.bestExpress_ = obj
            obj.copyTo(Me.bestExpress_)

            Me.Label_bestError.Text = Me.bestExpress_.SquaredError.ToString
            Me.Label_bestR2.Text = Me.bestExpress_.VE.ToString
            Me.Label_bestVarN.Text = Me.bestExpress_.varNum.ToString
            Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' 在控件上显示解的信息
    ''' </summary>
    ''' <param name="VE"></param>
    ''' <param name="Error2"></param>
    ''' <param name="n"></param>
    ''' <remarks></remarks>
    Public Sub DispExpress(ByVal VE As Double, ByVal Error2 As Double, ByVal n As Integer)
        ' Limits updates to one every 256 ms. With currentTime_ = 1000, a call at tick 1200
        ' returns at once, while a call at 1300 updates the labels and moves currentTime_ to 1300;
        ' calls in between are dropped, not queued.
        If Environment.TickCount < Me.currentTime_ + 256 Then Return

        Me.currentTime_ = Environment.TickCount

        ' When called from a worker thread, the label writes are sent to the UI thread through
        ' Invoke.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(Sub()
                                            Me.Label_error.Text = Error2.ToString
                                            Me.Label_r2.Text = VE.ToString
                                            Me.Label_varN.Text = n.ToString
                                            Application.DoEvents()
                                        End Sub))
        Else
            Me.Label_error.Text = Error2.ToString
            Me.Label_r2.Text = VE.ToString
            Me.Label_varN.Text = n.ToString
            Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' 显示新的表达式
    ''' </summary>
    ''' <param name="vecObj">需要显示的ArrayList,每个成员应当为ClassFindExpressResult</param>
    ''' <remarks></remarks>
    Public Sub AddNewExpress(ByRef vecObj As ArrayList)
        ' Builds the ListView rows for the whole batch and adds them with a single AddRange; it
        ' always runs on the UI thread.
        Dim al As Action(Of ArrayList) = Sub(ByVal obj As ArrayList)
                                             Dim vec(0) As ListViewItem
                                             ReDim vec(obj.Count - 1)
                                             For index = 0 To obj.Count - 1
                                                 Dim obj2 As ClassFindExpressResult = obj(index)
                                                 Dim lvItem As New ListViewItem(obj2.ID.ToString)
                                                 lvItem.SubItems.Add(obj2.varNum.ToString)
                                                 lvItem.SubItems.Add(obj2.SquaredError.ToString)
                                                 lvItem.SubItems.Add(obj2.VE.ToString)
                                                 lvItem.SubItems.Add(obj2.express)
                                                 vec(index) = lvItem
                                             Next
                                             Me.Label_n.Text = vecAllExpress.Count.ToString
                                             Me.ListView_Express.Items.AddRange(vec)
                                         End Sub

        ' A lock on vecAllExpress serialises callers, so result IDs keep counting from the current
        ' total. For example, with 10 results, 3 new ones get IDs 11, 12 and 13.
        SyncLock Me.vecAllExpress
        ' On top of the lock, isAdd_ is polled every 6 ms until no other add is in progress.
        Do While Me.isAdd_
            Threading.Thread.Sleep(6)
        Loop

        Me.isAdd_ = True
        Dim n As Integer = Me.vecAllExpress.Count
        Dim maxnum As Integer = vecObj.Count - 1
        ' Results are appended in vecObj order, so the rows that al adds line up with their
        ' entries in vecAllExpress.
        For index = 0 To vecObj.Count - 1
            n = n + 1
            Dim obj As ClassFindExpressResult = vecObj(index)
            obj.ID = n
            vecAllExpress.Add(obj)
        Next
        ' Rows are added only when isShow_ is set; otherwise results are stored without any
        ' ListView rows.
        If Me.isShow_ Then
            If Me.InvokeRequired Then
                ' Invoke waits for the UI thread to finish, so the lock and isAdd_ stay held until
                ' the rows are in the list.
                Me.Invoke(al, New Object() {vecObj})
            Else
                al.Invoke(vecObj)
            End If
        End If
        Me.isAdd_ = False
        End SyncLock
    End Sub
    ''' <summary>
    ''' 用于保存数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_save.Click
        ' While a search is running, saving is refused with a message; otherwise the handler does
        ' nothing further.
        If isRun_ Then
            MessageBox.Show("程序还在计算,无法保存")
            Return
        End If
    End Sub
    ''' <summary>
    ''' 终止计算
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_stop.Click
        ' Does nothing when no run is active. Otherwise it sets isStop_ and tells each created
        ' worker to stop; the next AddNewThread call then takes the end branch, where the
        ' completion message is suppressed.
        If isRun_ Then
            Me.isStop_ = True
            Me.isRun_ = False

            For index = 0 To vecAllThread.Count - 1
                Dim obj As ClassFindExpress = vecAllThread(index)
                obj.isStop_ = True
            Next

            If isShow_ Then
                MessageBox.Show("计算已经终止")
            End If

        End If
    End Sub
    ''' <summary>
    ''' 传入函数进来更新计算解的总数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowNum()
        ' maxi starts at 4, so the first tick already triggers a full Refresh. After that it
        ' counts 1 to 5 and repaints on every fifth tick, roughly every 5 s with the 1024 ms
        ' sleep; al captures maxi, so the reset made on the UI thread is seen by the loop.
        Dim maxi As Byte = 4
        Dim al As Action(Of Integer) = Sub(ByVal s As Integer)
                                           Me.Label_num.Text = Me.UpdateNum.ToString
                                           If maxi > 4 Then
                                               Me.Refresh()
                                               Application.DoEvents()
                                               maxi = 0
                                           End If
                                       End Sub

        ' Loops until the run ends or is stopped, refreshing the count label once every 1024 ms.
        Do While Me.isRun_ And Not Me.isStop_
            maxi += 1
            If Me.InvokeRequired Then
                Me.Invoke(al, New Object() {0})
            Else
                al.Invoke(0)
            End If
            Threading.Thread.Sleep(1024)
        Loop
    End Sub
    ''' <summary>
    ''' 用于页面更新
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListView_Express_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView_Express.SelectedIndexChanged
        ' SelectedItems(0) throws when nothing is selected; the Try below swallows that and any
        ' other error, leaving the text box unchanged.
        If Me.ListView_Express.SelectedItems Is Nothing Then Return

        Try
            Dim index As Integer = Me.ListView_Express.SelectedItems(0).Index
            Dim obj As ClassFindExpressResult = Me.vecAllExpress(index)

            ' Without fx_ entries, the stored text is shown as is.
            If Me.fx_.Count() = 0 Then
                Me.RichTextBox_express.Text = obj.allInfo
            Else
                Dim express As String = obj.allInfo
                ' Turns each whole-word x followed by digits into #digits; for example "x12"
                ' becomes "#12" while "ax1" is left alone.
                Dim rg As New Regex("\bx(?=\d+\b)")
                express = rg.Replace(express, "#")

                Dim replaceRegex As Regex
                Dim maxnum As Integer = Me.fx_.Count
                ' #k is replaced with fx_(k-1), and the trailing \b stops "#1" from matching
                ' inside "#12". Example with fx_ {"(a+b)", "c"}: "2*x1+x2" becomes "2*#1+#2" and
                ' then "2*(a+b)+c". Numbers above fx_.Count stay as #k.
                For index = 1 To maxnum
                    replaceRegex = New Regex("#" & index.ToString & "\b")
                    express = replaceRegex.Replace(express, Me.fx_(index - 1))
                Next

                Me.RichTextBox_express.Text = express
            End If
        Catch e1 As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 获取delay精度说反演公式
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Private Sub GetFun_7(ByRef index() As Integer, ByRef x(,) As Double, ByRef y() As Double)
        ' x holds the parameters as one column. Since n is the row count minus 3, rows 0..n are
        ' centres, row n+1 is the divisor and the last row is not read here; the number of output
        ' rows comes from y.
        Dim j As Integer
        Dim k As Integer = y.Length - 1
        Dim tmp As Double
        Dim n As Integer = x.Length - 3
        ' Each fitted value is the sum of squared distances from the chosen variables to the
        ' centres, divided by x(n+1,0). Example: x = {1,2,4,_} gives n = 1 and y(i) = ((v0-1)^2 +
        ' (v1-2)^2)/4. Only index(0..n) is used, and a zero divisor makes c infinite.
        Dim c = 1 / x(n + 1, 0)
        For i = 0 To k
            tmp = 0
            For j = 0 To n
                tmp += Math.Pow(x_(i, index(j)) - x(j, 0), 2)
            Next
            y(i) = tmp * c
        Next
    End Sub
    ''' <summary>
    ''' 获取绝对值公式
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="isAbs"></param>
    ''' <param name="upNum"></param>
    ''' <param name="varNum"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Private Sub GetFun_6(ByRef index() As Integer, ByRef isAbs() As Boolean, ByVal upNum As Integer, ByVal varNum As Integer, ByRef x(,) As Double, ByRef y() As Double)
        ' After the constant x(0,0), parameters come in pairs: a coefficient x(c) and an exponent
        ' x(c+1) applied to |variable|. c starts at 1 and steps by 2, running through the
        ' numerator terms and then on into the denominator terms.
        Dim up As Double, down As Double
        Dim i As Integer, j As Integer, c As Integer
        Dim n As Integer = Me.x_.GetLength(0) - 1
        Dim np As Integer = upNum - 1
        Dim nq As Integer = varNum - 1

        ' Example with upNum = 1 and varNum = 2: y = (p0 + p1*|v0|^p2) / (1 + p3*|v1|^p4), where
        ' v0 = x_(row, index(0)) and v1 = x_(row, index(1)). Math.Abs means a negative reading
        ' raised to a fractional exponent still gives a real number.
        For index1 = 0 To n
            up = x(0, 0)
            down = 1
            c = 1
            For index2 = 0 To np
                up += x(c, 0) * Math.Pow(Math.Abs(x_(index1, index(index2))), x(c + 1, 0))
                c = c + 2
            Next
            For index2 = upNum To nq
                down += x(c, 0) * Math.Pow(Math.Abs(x_(index1, index(index2))), x(c + 1, 0))
                c = c + 2
            Next
            y(index1) = up / down
        Next
    End Sub
    ''' <summary>
    ''' 获取不同确定公式
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="dimen"></param>
    ''' <param name="varIndex"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Private Sub GetFun_5(ByVal index As Integer, ByVal dimen As Integer, ByVal varIndex As Integer, ByVal x(,) As Double, ByRef y() As Double)
        ' A rational polynomial in the single column varIndex of x_. tmpx2(i, j) holds v^j for j =
        ' 1..max(index, dimen), built by repeated multiplication; column 0 is never filled or
        ' read.
        Dim tmpx2(0, 0) As Double
        Dim n As Integer = x_.GetLength(0) - 1
        Dim maxnum As Integer = index
        If dimen > index Then
            maxnum = dimen
        End If
        Dim up As Double
        Dim down As Double

        ' When index and dimen are both 0, no powers are built and every y(i) is just x(0,0).
        If maxnum > 0 Then
            ReDim tmpx2(n, maxnum)
            For i = 0 To n
                tmpx2(i, 1) = Me.x_(i, varIndex)
            Next

            For i = 2 To maxnum
                Dim jmax As Integer = i - 1
                For j = 0 To n
                    tmpx2(j, i) = tmpx2(j, 1) * tmpx2(j, jmax)
                Next
            Next
        End If

        ' Example with index = 2 and dimen = 1: y = (p0 + p1*v + p2*v^2) / (1 + p3*v); the
        ' denominator coefficients follow the numerator ones in x.
        For i = 0 To n
            up = x(0, 0)
            For j = 1 To index
                up = up + x(j, 0) * tmpx2(i, j)
            Next

            down = 1
            For j = 1 To dimen
                down = down + x(j + index, 0) * tmpx2(i, j)
            Next
            y(i) = up / down
        Next
    End Sub
    ''' <summary>
    ''' 求解分式公式
    ''' </summary>
    ''' <param name="bindex">用于指定分子上的变量</param>
    ''' <param name="aIndex">用于指定分母上的变量</param>
    ''' <param name="x">用于指定公式中的参数</param>
    ''' <param name="y">用于返回函数转换之后的数组</param>
    ''' <remarks></remarks>
    Private Sub GetFun_11(ByRef bIndex() As Integer, ByRef aIndex() As Integer, ByRef x(,) As Double, ByRef y() As Double)
        ' The denominator is the squared distance of the bIndex variables from the centres
        ' x(0..np). The numerator is c1, the second-to-last row of x, plus the aIndex variables
        ' weighted by the rows that follow the centres.
        Dim index1, index2, c As Integer
        Dim down, up As Double
        Dim n As Integer = y_.Length - 1
        Dim c1 As Double = x(x.Length - 2, 0)
        Dim c2 As Integer = bIndex.Length
        Dim np As Integer = bIndex.Length - 1
        Dim nq As Integer = aIndex.Length - 1

        ' aIndex(0) = -1 marks "no numerator variables", leaving up = c1. The row count comes from
        ' y_, not from y.
        If (aIndex(0) = -1) Then nq = -1

        For i = 0 To n
            down = 0
            For j = 0 To np
                down += Math.Pow(x_(i, bIndex(j)) - x(j, 0), 2)
            Next
            up = c1
            For j = 0 To nq
                up += x_(i, aIndex(j)) * x(j + c2, 0)
            Next
            ' A row that sits exactly on every centre has down = 0, so y(i) becomes infinite or
            ' NaN.
            y(i) = up / down
        Next
    End Sub
    ''' <summary>
    ''' 获得线性公式
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Private Sub GetFun_3(ByRef index() As Integer, ByRef x(,) As Double, ByRef y() As Double)
        ' A plain weighted sum of the chosen columns with weights x(j); the number of parameter
        ' rows decides how many index entries are read, so index needs at least that many.
        Dim j As Integer, tmp As Double
        Dim n As Integer = y.Length - 1
        Dim m As Integer = x.Length - 1
        For i = 0 To n
            tmp = 0
            For j = 0 To m
                tmp += x_(i, index(j)) * x(j, 0)
            Next
            y(i) = tmp
        Next
    End Sub
    ''' <summary>
    ''' 获取重力场法公式
    ''' </summary>
    ''' <param name="indexUp"></param>
    ''' <param name="indexDown"></param>
    ''' <param name="upIndex"></param>
    ''' <param name="downIndex"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Private Sub GetFun_2(ByRef indexUp() As Integer, ByRef indexDown() As Integer, ByVal upIndex As Integer, ByVal downIndex As Integer, ByRef x(,) As Double, ByRef y() As Double)
        ' The ratio of two linear sums: the numerator uses upIndex columns from indexUp with
        ' weights x(0..upIndex-1), and the denominator is 1 plus downIndex columns from indexDown
        ' weighted by the rows after those. Example with upIndex = 2 and downIndex = 1: y = (p0*a
        ' + p1*b) / (1 + p2*c).
        Dim up As Double, down As Double
        Dim i As Integer, j As Integer
        Dim npup As Integer = upIndex - 1
        Dim npdo As Integer = downIndex - 1

        For k = 0 To y.Length - 1
            up = 0
            For i = 0 To npup
                up += x_(k, indexUp(i)) * x(i, 0)
            Next

            down = 1
            For j = 0 To npdo
                down += x_(k, indexDown(j)) * x(j + upIndex, 0)
            Next
            y(k) = up / down
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型2,指数模型
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Exp(ByRef y() As Double, ByVal add As Double, ByVal mul As Double)
        ' Applies add + mul*ln|y| to each value; a zero value gives negative infinity.
        For index = 0 To y.Length - 1
            y(index) = add + mul * Math.Log(Math.Abs(y(index)))
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型1,直接求解模型
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Y(ByRef y() As Double, ByVal add As Double, ByVal mul As Double)
        ' A linear rescale: add + mul*y.
        For index = 0 To y.Length - 1
            y(index) = add + mul * y(index)
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型3,反正弦
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Asin(ByRef y() As Double, ByVal add As Double, ByVal mul As Double)
        ' Applies add + mul*sin(y).
        For index = 0 To y.Length - 1
            y(index) = add + mul * Math.Sin(y(index))
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型4,余弦类型
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Acos(ByRef y() As Double, ByVal add As Double, ByVal mul As Double)
        ' Applies add + mul*cos(y).
        For index = 0 To y.Length - 1
            y(index) = add + mul * Math.Cos(y(index))
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型5,开方变换
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Sqrt(ByRef y() As Double, ByVal add As Double, ByVal mul As Double)
        ' Applies add + mul*y^2.
        For index = 0 To y.Length - 1
            y(index) = add + mul * y(index) ^ 2
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型6,Sigmoid变换
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Sigmoid(ByRef y() As Double, ByVal add As Double, ByVal mul As Double)
        ' Applies add + mul/(1+e^-y); y = 0 gives add + mul/2.
        For index = 0 To y.Length - 1
            y(index) = add + mul / (1.0# + Math.Exp(-y(index)))
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型7,tanh变换
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Tanh(ByRef y() As Double, ByVal add As Double, ByVal mul As Double)
        ' Applies add + mul*tanh(y).
        For index = 0 To y.Length - 1
            y(index) = add + mul * Math.Tanh(y(index))
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型8,高斯变换
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Gauss(ByRef y() As Double, ByVal add As Double, ByVal mul As Double)
        ' Applies add + mul*e^(-y^2); y = 0 gives add + mul.
        For index = 0 To y.Length - 1
            y(index) = add + mul * Math.Exp(-y(index) * y(index))
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型9,自定义变换
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Peak(ByRef y() As Double, ByVal add As Double, ByVal mul As Double, ByRef var() As Double)
        ' a is var(0). When GetXYY loaded no extra array, var is its default single zero, so every
        ' value becomes add + mul.
        Dim a As Double = var(0)

        For index = 0 To y.Length - 1
            y(index) = add + mul / (1 + (a * y(index)) ^ 2)
        Next
    End Sub
    ''' <summary>
    ''' 用于方法类型10,log类型
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="add"></param>
    ''' <param name="mul"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY_Log(ByRef y() As Double, ByVal add As Double, ByVal mul As Double)
        ' Applies add + mul*e^y.
        For index = 0 To y.Length - 1
            y(index) = add + mul * Math.Exp(y(index))
        Next
    End Sub
    ''' <summary>
    ''' 根据方法类型求解拟合函数
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Private Sub GetXYY(ByRef p As ClassFindExpressResult, ByRef x() As Double, ByRef y() As Double)
        ' x becomes the sample index 0..n and y the fitted series; both are sized from y_, so they
        ' line up with the original data when plotted.
        Dim n As Integer = y_.Length - 1
        Dim c1 As Double
        Dim c2 As Double
        Dim var() As Double
        ReDim x(n)
        ReDim y(n)
        For index = 0 To n
            x(index) = index
        Next

        ' var defaults to a single zero element, which GetXYY_Peak uses when no extra array is
        ' stored.
        ReDim var(0)
        ' funType mod 100 picks the base formula and the layout of p.data. Codes above 100 also
        ' carry c1 and c2 right after the formula's own entries, and codes above 1000 carry an
        ' extra Double array after those; a base code outside 1..6 leaves y all zero.
        Select Case p.funType Mod 100
            Case 1
                Me.GetFun_2(p.data(0), p.data(2), p.data(1), p.data(3), p.data(4), y)
                If p.funType > 100 Then
                    c1 = CDbl(p.data(5))
                    c2 = CDbl(p.data(6))
                    If p.funType > 1000 Then
                        var = CType(p.data(7), Double())
                    End If
                End If
                Exit Select
            Case 2
                Me.GetFun_3(p.data(0), p.data(1), y)
                If p.funType > 100 Then
                    c1 = CDbl(p.data(2))
                    c2 = CDbl(p.data(3))
                    If p.funType > 1000 Then
                        var = CType(p.data(4), Double())
                    End If
                End If
                Exit Select
            Case 3
                Me.GetFun_7(p.data(0), p.data(1), y)
                If p.funType > 100 Then
                    c1 = CDbl(p.data(2))
                    c2 = CDbl(p.data(3))
                    If p.funType > 1000 Then
                        var = CType(p.data(4), Double())
                    End If
                End If
                Exit Select
            Case 4
                Me.GetFun_11(p.data(0), p.data(1), p.data(2), y)
                If p.funType > 100 Then
                    c1 = CDbl(p.data(3))
                    c2 = CDbl(p.data(4))
                    If p.funType > 1000 Then
                        var = CType(p.data(5), Double())
                    End If
                End If
                Exit Select
            Case 5
                Me.GetFun_5(CInt(p.data(0)), CInt(p.data(1)), CInt(p.data(2)), CType(p.data(3), Double(,)), y)
                If p.funType > 100 Then
                    c1 = CDbl(p.data(4))
                    c2 = CDbl(p.data(5))
                    If p.funType > 1000 Then
                        var = CType(p.data(6), Double())
                    End If
                End If
                Exit Select
            Case 6
                Me.GetFun_6(p.data(0), p.data(1), CInt(p.data(2)), CInt(p.data(3)), p.data(4), y)
                If p.funType > 100 Then
                    c1 = CDbl(p.data(5))
                    c2 = CDbl(p.data(6))
                    If p.funType > 1000 Then
                        var = CType(p.data(7), Double())
                    End If
                End If
                Exit Select
        End Select

        ' funType \ 100 picks the outer transform applied to the base values. Example: 302 runs
        ' GetFun_3, reads c1 = data(2) and c2 = data(3), then applies GetXYY_Asin to give c1 +
        ' c2*sin(sum). Likewise 1005 runs GetFun_5, reads var from data(6), and 1005 \ 100 = 10
        ' selects GetXYY_Peak. Codes up to 100 keep the base values unchanged.
        If p.funType > 100 Then
            Select Case p.funType \ 100
                Case 1
                    Me.GetXYY_Y(y, c1, c2)
                    Exit Select
                Case 2
                    Me.GetXYY_Exp(y, c1, c2)
                    Exit Select
                Case 3
                    Me.GetXYY_Asin(y, c1, c2)
                    Exit Select
                Case 4
                    Me.GetXYY_Log(y, c1, c2)
                    Exit Select
                Case 5
                    Me.GetXYY_Acos(y, c1, c2)
                    Exit Select
                Case 6
                    Me.GetXYY_Sqrt(y, c1, c2)
                    Exit Select
                Case 7
                    Me.GetXYY_Sigmoid(y, c1, c2)
                    Exit Select
                Case 8
                    Me.GetXYY_Tanh(y, c1, c2)
                    Exit Select
                Case 9
                    Me.GetXYY_Gauss(y, c1, c2)
                    Exit Select
                Case 10
                    Me.GetXYY_Peak(y, c1, c2, var)
                    Exit Select
            End Select
        End If
    End Sub
    ''' <summary>
    ''' 保存函数
    ''' </summary>
    ''' <param name="Tip"></param>
    ''' <param name="Title"></param>
    ''' <param name="ret"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FunCall(ByVal Tip As String, ByVal Title As String, ByVal ret As String) As Object
        ' Handed to the plot control as its FunCall callback; the prompt is shown through
        ' FormNumber's InputBoxStr using this form's font.
        Return My.Forms.FormNumber.Run_Function.InputBoxStr(Tip, Title, ret, Me.Font)
    End Function
    ''' <summary>
    ''' 用于查看拟合数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 绘图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘图ToolStripMenuItem.Click
        ' With nothing selected, SelectedItems(0) throws, and the Try below turns that into a
        ' silent return.
        If Me.ListView_Express.SelectedItems Is Nothing Then Return

        Dim ind As Integer
        Try
            ind = Me.ListView_Express.SelectedItems(0).Index
        Catch e1 As Exception
            Return
        End Try

        ' The row index is used directly as a vecAllExpress index, which relies on rows and
        ' results staying aligned.
        Dim obj As ClassFindExpressResult = Me.vecAllExpress(ind)
        Dim x(0) As Double, y(0) As Double
        Call Me.GetXYY(obj, x, y)

        Dim frm As New 二维绘图
        Dim cv As ClassLine
        ' Two lines are drawn: a blue "原始" line with the original y_ and a red "拟合" line with the
        ' fit, both against the sample index.
        frm.DrawCurve1.Lines = New ClassLine(1) {}
        frm.Icon = My.Forms.FormNumber.Icon

        cv = New ClassLine
        cv.Name = "原始"
        cv.YAxisIsLeft = True
        cv.IsShowLine = True
        cv.IsShowDataPoint = False
        cv.x = x
        cv.y = y_
        cv.X_Is_Incremental = True

        cv.Pen = New Pen(Brushes.Blue, 2)
        frm.DrawCurve1.Lines(0) = cv

        frm.Icon = My.Forms.FormNumber.Icon
        cv = New ClassLine
        cv.Name = "拟合"
        cv.YAxisIsLeft = True
        cv.IsShowLine = True
        cv.IsShowDataPoint = False
        cv.x = x
        cv.y = y
        cv.X_Is_Incremental = True
        cv.Pen = New Pen(Brushes.Red, 2)
        frm.DrawCurve1.Lines(1) = cv

        ' The window is shown before the drawing calls below, and it takes its TopMost setting
        ' from FormNumber.
        frm.TopLevel = True
        frm.TopMost = My.Forms.FormNumber.TopMost
        frm.Show()

        frm.DrawCurve1.Title = "Error = " & obj.SquaredError.ToString & ", R2 = " & obj.VE.ToString
        frm.DrawCurve1.IsShowLabel = True
        frm.DrawCurve1.FunCall = AddressOf FunCall

        frm.DrawCurve1.X_IsSame = False
        frm.DrawCurve1.IsDoubleYAxis = False
        frm.DrawCurve1.Initialization()

        frm.DrawCurve1.Axis_X_Text = "Num"
        frm.DrawCurve1.Axis_Y_Left_Text = "Value"

        frm.DrawCurve1.GetBitSize()

        frm.DrawCurve1.DrawAxis()
        frm.DrawCurve1.DrawLine()


        ' The first two sub-entries of the first context-menu item are renamed to the two line
        ' names.
        Dim menu As ToolStripMenuItem = CType(frm.DrawCurve1.ContextMenuStrip.Items(0), ToolStripMenuItem)
        menu.DropDownItems(0).Text = frm.DrawCurve1.Lines(0).Name
        menu.DropDownItems(1).Text = frm.DrawCurve1.Lines(1).Name

        frm.DrawCurve1.DrawLabel()

        frm.DrawCurve1.UpData()
        frm.DrawCurve1.StartOK = True

        frm.Focus()
    End Sub
    ''' <summary>
    ''' 全选表达式
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 全选ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全选ToolStripMenuItem.Click
        Me.RichTextBox_express.SelectAll()
    End Sub
    ''' <summary>
    ''' 复制
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Me.RichTextBox_express.Copy()
    End Sub
    ''' <summary>
    ''' 保存表达式
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 复制ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem.Click
        ' Copies the raw allInfo text, without the fx_ substitution done in the detail view.
        If Me.ListView_Express.SelectedItems Is Nothing Then Return

        Dim ind As Integer
        Try
            ind = Me.ListView_Express.SelectedItems(0).Index
        Catch e1 As Exception
            Return
        End Try

        Dim obj As ClassFindExpressResult = Me.vecAllExpress(ind)
        Clipboard.SetText(obj.allInfo)
    End Sub
    ''' <summary>
    ''' 保存数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 数据ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 数据ToolStripMenuItem.Click
        If Me.ListView_Express.SelectedItems Is Nothing Then Return

        Dim ind As Integer
        Try
            ind = Me.ListView_Express.SelectedItems(0).Index
        Catch e1 As Exception
            Return
        End Try

        Dim obj As ClassFindExpressResult = Me.vecAllExpress(ind)
        Dim x(0) As Double, y(0) As Double
        ' The fitted series is what gets stored, not the original data.
        Call Me.GetXYY(obj, x, y)

        Dim NewName As String = My.Forms.FormNumber.Run_Function.InputBoxStr("输入保存数据名称", "数据", "y1", Me.Font)
        ' The name is lowercased before FormNumber checks it with NameIsApply.
        NewName = NewName.ToLower()

        If My.Forms.FormNumber.NameIsApply(NewName) Then
            ind = My.Forms.FormNumber.MathIndex(NewName)
            ' The target variable becomes a column vector: m is the sample count and K1 holds one
            ' value per row.
            With My.Forms.FormNumber.Math1(ind)
                .m = y.Length
                ReDim .K1(y.Length - 1, 0)
                For index = 0 To y.Length - 1
                    .K1(index, 0) = y(index)
                Next
            End With
            MessageBox.Show("转换完毕")
        Else
            MessageBox.Show("名称无效")
        End If
    End Sub
    ''' <summary>
    ''' 按照拟合的误差从小到大排序
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 排序ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 排序ToolStripMenuItem.Click
        ' Sorting is refused while a run is active, since results may still be arriving.
        If Me.isRun_ Then
            MessageBox.Show("请先终止程序")
            Return
        End If

        ' The menu item is disabled once it has been used.
        Me.排序ToolStripMenuItem.Enabled = False
        Me.SortByError()

        ' After sorting, IDs are renumbered from 1 in the new order and row i is rewritten from
        ' vecAllExpress(i); this relies on the ListView having a row for every result.
        For index = 0 To Me.vecAllExpress.Count - 1
            Dim obj As ClassFindExpressResult = Me.vecAllExpress(index)
            obj.ID = index + 1
            Dim item As ListViewItem = Me.ListView_Express.Items(index)
            item.SubItems(0).Text = obj.ID.ToString
            item.SubItems(1).Text = obj.varNum.ToString
            item.SubItems(2).Text = obj.SquaredError.ToString
            item.SubItems(3).Text = obj.VE.ToString
            item.SubItems(4).Text = obj.express
        Next
    End Sub
End Class
