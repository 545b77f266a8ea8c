' Drives a whole optimization run over native handles. OptNetSetAction_c groups child actions
' under one native set action and forwards Free and interval collection to them. OptNetSet_c holds
' the root action and the sample data, initializes the native side, runs the optimization on a
' worker thread and polls progress on a second thread to print into a RichTextBox. The expected
' order is SetRoot, the data setters, then RunOptimize, which calls Init if needed. NetSolver_c,
' NetDenseSolver_c and NetOptimizer_c wrap the native solver and optimizer handles used by the
' actions.
Imports MathSword.Data2d
Imports MathSword.MathSword
Imports System.Threading

Class OptNetSetAction_c
    Private ptr_ As IntPtr
    Private type_ As ActionType_E
    ''' <summary>
    ''' Children are kept as Object, and their GetPtr, Free and UpdateInterTime are called through
    ''' late binding, so any child must expose all three.
    ''' </summary>
    Private vecOptNet_ As New List(Of Object)
    Sub New(ByVal tp As ActionType_E)
        ' A type below 300 is shifted by 300: for example, 5 becomes 305, while 300 or more is
        ' kept as is.
        If tp < 300 Then
            type_ = tp + 300
        Else
            type_ = tp
        End If
        ptr_ = action_Create(type_)
    End Sub

    Public Function GetPtr() As IntPtr
        Return ptr_
    End Function

    Public Function Type() As ActionType_E
        Return type_
    End Function

    ''' <summary>
    ''' The managed reference is kept so that Free and UpdateInterTime can reach the child, and the
    ''' native set action receives its handle.
    ''' </summary>
    Public Sub AddOptNet(ByVal obj As Object)
        vecOptNet_.Add(obj)
        action_OptNetSetAction_AddOptNet(ptr_, CType(obj.GetPtr(), System.IntPtr))
    End Sub

    ''' <summary>
    ''' Children are freed before the set's own handle, and the list is cleared so a later call
    ''' frees nothing twice.
    ''' </summary>
    Public Sub Free()
        If ptr_ <> IntPtr.Zero Then
            For Each it In vecOptNet_
                it.Free()
            Next
            vecOptNet_.Clear()
            api_FreeHandle(ptr_)
            ptr_ = IntPtr.Zero
        End If
    End Sub

    ''' <summary>
    ''' Recurses through nested sets into one shared map; a handle reached twice makes
    ''' Dictionary.Add throw.
    ''' </summary>
    Public Sub UpdateInterTime(ByRef mapTime As Dictionary(Of IntPtr, Integer))
        For i = 0 To vecOptNet_.Count - 1
            vecOptNet_(i).UpdateInterTime(mapTime)
        Next
    End Sub
End Class

Class OptNetSet_c
    ''' <summary>
    ''' Set by RunOptimize before the worker starts and cleared by Solve when the native
    ''' optimization returns; the printer thread loops while it is True.
    ''' </summary>
    Private isRun_ As Boolean = False
    Private init_ As Boolean = False
    Private ptr_ As IntPtr
    Private type_ As ActionType_E
    Private root_ As Object = Nothing
    Public dispBox As System.Windows.Forms.RichTextBox = Nothing
    Public interTime As Integer = 0
    ''' <summary>
    ''' Caches data blocks by matrix name; they are owned here and freed in Free.
    ''' </summary>
    Public mapData2D As New Dictionary(Of String, ClassData2d)
    ''' <summary>
    ''' 优化器与相应时间间隔
    ''' </summary>
    Public mapInterTime As New Dictionary(Of IntPtr, Integer)

    Sub New()
        type_ = ActionType_E.OptNetSet_E
        ptr_ = action_Create(type_)
    End Sub

    ''' <summary>
    ''' Frees every cached data block and then the set handle; root_ is not freed here.
    ''' </summary>
    Public Sub Free()
        If ptr_ <> IntPtr.Zero Then
            For Each it In mapData2D
                api_FreeHandle(it.Value.ptr)
            Next
            mapData2D.Clear()
            api_FreeHandle(ptr_)
            ptr_ = IntPtr.Zero
        End If
    End Sub

    Public Function GetPtr() As IntPtr
        Return ptr_
    End Function

    Public Function Type() As ActionType_E
        Return type_
    End Function

    ''' <summary>
    ''' 设置样本数据
    ''' </summary>
    ''' <param name="data">数据块的指针</param>
    ''' <param name="tp">数据的类型 0:X_, 1:Y_, 2:TX_, 3:TY_</param>
    Public Sub SetDataByClassData2d(ByVal data As ClassData2d, ByVal tp As Byte)
        action_OptNetSet_SetDataByData2D(ptr_, data.ptr, tp)
    End Sub

    ''' <summary>
    ''' 设置样本数据
    ''' </summary>
    ''' <param name="p">矩阵</param>
    ''' <param name="tp">数据的类型 0:X_, 1:Y_, 2:TX_, 3:TY_</param>
    Public Sub SetDataByMatrix(ByVal p As Matrix, ByVal tp As Byte)
        ' A name seen before reuses its block: a matrix "A" passed first as type 0 and then as
        ' type 2 shares one block, and new contents under the same name are not copied.
        If mapData2D.ContainsKey(p.Name) Then
            SetDataByClassData2d(mapData2D(p.Name), tp)
            Return
        End If
        ' Columns are K1.Length \ m: 12 values with m = 3 give a 3 x 4 block. A remainder is
        ' dropped, and m = 0 throws DivideByZeroException.
        Dim dt As New ClassData2d(p.m, p.K1.Length \ p.m)
        mapData2D.Add(p.Name, dt)
        dt.SetData(p.K1)
        SetDataByClassData2d(dt, tp)
    End Sub

    ''' <summary>
    ''' 设置样本数据
    ''' </summary>
    ''' <param name="data">数据</param>
    ''' <param name="tp">数据的类型 0:X_, 1:Y_, 2:TX_, 3:TY_</param>
    Public Sub SetDataByArray(ByRef data As Double(,), ByVal tp As Byte)
        Dim m = data.GetLength(0)
        ' A 4 x 5 array has Length 20, so n = 20 \ 4 = 5; an empty first dimension makes m zero
        ' and the division throws.
        Dim n = data.Length \ m
        action_OptNetSet_SetDataByArray(ptr_, data(0, 0), m, n, tp)
    End Sub

    ''' <summary>
    ''' 设置样本数据
    ''' </summary>
    ''' <param name="data">数据</param>
    ''' <param name="rowIndex">行索引</param>
    ''' <param name="tp">数据的类型 0:X_, 1:Y_, 2:TX_, 3:TY_</param>
    Public Sub SetDataByRow(ByRef data As Double(), ByVal rowIndex As Integer, ByVal tp As Byte)
        ' Passes the first element, so an empty array throws IndexOutOfRangeException before the
        ' native call.
        action_OptNetSet_SetDataByRow(ptr_, data(0), rowIndex, tp)
    End Sub

    ''' <summary>
    ''' 设置样本数据的维度
    ''' </summary>
    ''' <param name="m">行数</param>
    ''' <param name="n">列数</param>
    ''' <param name="tp">数据的类型 0:X_, 1:Y_, 2:TX_, 3:TY_</param>
    Public Sub SetDataDim(ByVal m As Integer, ByVal n As Integer, ByVal tp As Byte)
        action_OptNetSet_SetDataDim(ptr_, m, n, tp)
    End Sub

    Public Sub SetRoot(ByVal root As Object)
        ' A new root invalidates the previous initialization, so the next RunOptimize calls Init
        ' again.
        init_ = False
        root_ = root
        action_OptNetSet_SetRoot(ptr_, CType(root_.GetPtr(), System.IntPtr)) ' 根节点
    End Sub

    Public Sub RunStop()
        action_OptNetSet_Stop(ptr_)
    End Sub

    Public Sub RunOptimize()
        ' Initialization is lazy; on failure Init has already shown the error and nothing starts.
        If Not init_ Then
            Init()
            If Not init_ Then
                Return
            End If
        End If

        Dim thread_ As New Thread(AddressOf Solve)
        ' isRun_ is set before either thread starts so the printer loop does not see False and
        ' exit before Solve begins.
        isRun_ = True
        thread_.Start()

        ' 构建一个线程专门用于打印输出
        If dispBox IsNot Nothing Then
            Dim thrprint_ As New Thread(AddressOf PrintOptRes)
            thrprint_.Start()
        End If
    End Sub

    Public Sub SetPreDotValue(ByVal flag As Boolean)
        action_OptNetSet_SetPreDotValue(ptr_, flag)
    End Sub

    ''' <summary>
    ''' Returns 1 on success and 0 on failure, showing the native error code. On success it rebuilds
    ''' mapInterTime from the root tree, so SetRoot must have been called.
    ''' </summary>
    Public Function Init() As Integer
        Dim res As Integer = action_OptNetSet_Init(ptr_)
        If res <> 1 Then
            init_ = False
            MessageBox.Show("优化器初始化出错, 错误码:" + res.ToString())
            Return 0
        End If

        init_ = True
        If init_ Then ' 更新各优化器的时间间隔
            mapInterTime.Clear()
            root_.UpdateInterTime(mapInterTime)
        End If

        Return res
    End Function

    Public Function IsInit() As Boolean
        Return init_
    End Function

    Public Function IsRun() As Boolean
        Return isRun_
    End Function

    ''' <summary>
    ''' Runs on the worker thread and blocks until the native optimization returns.
    ''' </summary>
    Private Sub Solve()
        isRun_ = True
        action_OptNetSet_Optimize(ptr_)
        isRun_ = False
    End Sub

    ''' <summary>
    ''' Polls the native result buffer into nine doubles. In it, [0] is the record kind. For kind 1,
    ''' [1] is a change counter, [2] selects error or score, [3] to [6] are TryNum, Iter, DxIter and
    ''' Alpha, and [7] and [8] are best and current. For other kinds, [1] flags score, [2] is
    ''' LoopSum, [3] IterSum, [4] best and [5] current train error.
    ''' </summary>
    Private Sub PrintOptRes()
        Dim ResValue(8) As Double
        Dim tryNum As Integer = 0
        Dim iter As Integer = 0
        ' 创建一个StringBuilder对象来构建输出字符串
        Dim sb As New System.Text.StringBuilder()

        ' 创建一个委托实例，用于处理跨线程调用
        Dim appendTextAction As New Action(Of String)(Sub(s) dispBox.AppendText(s))
        Dim PrintRes As Action(Of Boolean) = Sub(v As Boolean)
                           Dim opt As IntPtr = action_OptNetSet_CurrentOptimizer(ptr_)
                           ' Handles not in the map, such as an optimizer that was never
                           ' registered, are skipped. Otherwise the poll interval switches to the
                           ' current optimizer's interTime.
                           If Not mapInterTime.ContainsKey(opt) Then
                               Return
                           End If
                           interTime = mapInterTime(opt)

                           api_GetOptRes(opt, ResValue(0))
                           Dim tp_ = CInt(ResValue(0))
                           If tp_ = 1 Then
                               tryNum = CInt(ResValue(1))
                               ' 获取数据
                               If tryNum <> iter Then ' tryNum发生变化，记录上一次的ResValue
                                   sb.Clear()
                                   sb.Append("TryNum:")
                                   sb.Append(ResValue(3).ToString())
                                   sb.Append(", Iter:")
                                   sb.Append(ResValue(4).ToString())
                                   sb.Append(", DxIter:")
                                   sb.Append(ResValue(5).ToString())
                                   sb.Append(", Alpha:")
                                   sb.Append(ResValue(6).ToString())

                                   iter = tryNum
                                   tryNum = CInt(ResValue(2))
                                   If tryNum = 0 Then
                                       sb.Append(", Min Error:")
                                       sb.Append(ResValue(7).ToString())
                                       sb.Append(", Current Error:")
                                       sb.Append(ResValue(8).ToString())
                                   Else
                                       sb.Append(", Best Score:")
                                       ' 求Best Score精确小数4位的值
                                       sb.Append((CInt(ResValue(7) * 10000) / 100).ToString())
                                       sb.Append("%, Current Score:")
                                       sb.Append((CInt(ResValue(8) * 10000) / 100).ToString())
                                       sb.Append("%")
                                   End If
                               Else
                                   Return
                               End If
                           Else
                               sb.Clear()
                               sb.Append("LoopSum:")
                               sb.Append(ResValue(2).ToString())
                               sb.Append(", IterSum:")
                               sb.Append(ResValue(3).ToString())
                               sb.Append(", ")
                               If CInt(ResValue(1)) = 1 Then
                                   sb.Append("Best Score:")
                                   ' 求Best Score精确小数4位的值
                                   sb.Append((CInt(ResValue(4) * 10000) / 100).ToString())
                               Else
                                   sb.Append("Best Error:")
                                   sb.Append(ResValue(4).ToString())
                               End If
                               sb.Append(", Current Train Error:")
                               sb.Append(ResValue(5).ToString())
                           End If
                           sb.Append(vbCrLf)
                           ' The text box must be updated on its UI thread, so from this worker
                           ' thread the append goes through Invoke.
                           If dispBox.InvokeRequired Then
                               dispBox.Invoke(appendTextAction, sb.ToString())
                           Else
                               appendTextAction.Invoke(sb.ToString())
                           End If
                       End Sub

        ' Starts at 64 ms until the first registered optimizer supplies its own interval; an
        ' interval of 0 makes Sleep only yield.
        interTime = 64
        While isRun_
            Thread.Sleep(interTime)
            PrintRes(True)
        End While
        ' One poll after the loop ends prints the final state reached by the optimization.
        PrintRes(True)

        ' 使用Invoke方法确保在UI线程上追加文本
        If dispBox.InvokeRequired Then
            dispBox.Invoke(appendTextAction, "优化结束" + vbCrLf)
        Else
            appendTextAction.Invoke("优化结束" + vbCrLf)
        End If
    End Sub

End Class


''' <summary>
''' Managed mirror of the native solver parameters; changing a field does not update the native
''' side, which InitNetOpt sets through api_SetSolverVar.
''' </summary>
Public Class NetSolver_c
    Public name As String = ""
    Public type As SolverType_E = SolverType_E.Nothing_E
    Public initAlpha As Double = 1.0
    Public finalAlpha As Double = 1.0
    Public maxIter As Double = 0
    Public beta1 As Double = 0.8
    Public beta2 As Double = 0.6
    Public beta3 As Double = 0.0001
    Public ptr As IntPtr = IntPtr.Zero
    Public isRun As Boolean = False

    Sub New(ByVal tp As SolverType_E)
        type = tp
        ptr = api_CreateSolver(type)
    End Sub
End Class

''' <summary>
''' Holds a native dense solver handle; Free releases it once and drops the network reference.
''' </summary>
Class NetDenseSolver_c
    Public net As NetWork_c = Nothing
    Public ptr As IntPtr = IntPtr.Zero
    Sub New(ByVal tp As SolverType_E)
        ptr = api_CreateNetDenseSolver(tp)
    End Sub

    Public Sub Free()
        If ptr <> IntPtr.Zero Then
            api_FreeHandle(ptr)
            ptr = IntPtr.Zero
            net = Nothing
        End If
    End Sub
End Class

''' <summary>
''' Most fields are managed copies of settings; ptr is the native optimizer handle, and solver is
''' released together with it in Free.
''' </summary>
Public Class NetOptimizer_c
    Public solver As NetSolver_c = Nothing
    Public net As NetWork_c = Nothing
    Public evalType As Byte = 0
    Public preProcessType As Byte = 2
    Public stopError As Double = 0.000000000001
    Public stopRatio As Double = 0.99
    Public iterNum As Double = 10240
    Public calNum As Double = 32
    Public batchNum As Double = 16
    Public isRun As Boolean = False
    Public inputSize As Integer = 0
    Public outSize As Integer = 0

    Public ptr As IntPtr = IntPtr.Zero

    Public obj As System.Windows.Forms.RichTextBox = Nothing
    Public interTime As Integer = 0

    Sub New()
        ptr = api_CreateOptimizer()
    End Sub

    ''' <summary>
    ''' isRun stays True for the whole blocking native call; PrintOptRes on another thread loops on
    ''' it.
    ''' </summary>
    Public Sub Solve()
        If ptr <> IntPtr.Zero Then
            isRun = True
            api_Solve(ptr)
            isRun = False
        End If
    End Sub

    ''' <summary>
    ''' Same polling scheme with seven values: [0] change counter, [1] error or score mode, [2] to
    ''' [4] iter, dxIter and alpha, and [5] and [6] best and current. obj must be set, and if isRun
    ''' is not yet True only the final poll runs.
    ''' </summary>
    Public Sub PrintOptRes()
        Dim ResValue(6) As Double
        Dim tryNum As Integer = 0
        Dim iter As Integer = 0
        ' 创建一个StringBuilder对象来构建输出字符串
        Dim sb As New System.Text.StringBuilder()


        ' 创建一个委托实例，用于处理跨线程调用
        Dim appendTextAction As New Action(Of String)(Sub(s) obj.AppendText(s))
        Dim PrintRes As Action(Of Boolean) = Sub(v As Boolean)
                           api_GetOptRes(ptr, ResValue(0))
                           tryNum = CInt(ResValue(0))
                           ' 获取数据
                           If tryNum <> iter Then ' tryNum发生变化，记录上一次的ResValue
                               sb.Clear()
                               sb.Append("iter:")
                               sb.Append(ResValue(2).ToString())
                               sb.Append(", dxIter:")
                               sb.Append(ResValue(3).ToString())
                               sb.Append(", alpha:")
                               sb.Append(ResValue(4).ToString())

                               iter = tryNum
                               tryNum = CInt(ResValue(1))
                               If tryNum = 0 Then
                                   sb.Append(", min Error:")
                                   sb.Append(ResValue(5).ToString())
                                   sb.Append(", current Error:")
                                   sb.Append(ResValue(6).ToString())
                               Else
                                   sb.Append(", best Score:")
                                   '求Best Score精确小数4位的值
                                   sb.Append((CInt(ResValue(5) * 10000) / 100).ToString())
                                   sb.Append("%, current Score:")
                                   sb.Append((CInt(ResValue(6) * 10000) / 100).ToString())
                                   sb.Append("%")
                               End If
                               sb.Append(vbCrLf)
                               If obj.InvokeRequired Then
                                   obj.Invoke(appendTextAction, sb.ToString())
                               Else
                                   appendTextAction.Invoke(sb.ToString())
                               End If
                           End If
                       End Sub

        While isRun
            Thread.Sleep(interTime)
            PrintRes(True)
        End While
        PrintRes(True)
        ' 使用Invoke方法确保在UI线程上追加文本
        If obj.InvokeRequired Then
            obj.Invoke(appendTextAction, "优化结束" + vbCrLf)
        Else
            appendTextAction.Invoke("优化结束" + vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Releases the attached solver's handle, if one is set, before the optimizer's own handle; the
    ''' ptr guard makes repeated calls do nothing.
    ''' </summary>
    Public Sub Free()
        If ptr <> IntPtr.Zero Then
            If solver IsNot Nothing Then
                api_FreeHandle(solver.ptr)
                solver = Nothing
            End If
            api_FreeHandle(ptr)
            ptr = IntPtr.Zero
        End If
    End Sub

End Class
