' Wraps a native optimizer handle that minimizes a target function written by the user as VB
' source. Init validates the settings, compiles vCode with RunVBCode, finds TargetFun and the
' optional TargetDiff, NormVar, RunStart, RunEnd and ProgMaxExpress by reflection, then creates
' the handle and registers targetFun, targetDiff, normVar and FunDone as callbacks. Run or
' ResetAndRun starts solving, DispResult polls progress on a separate thread into vResultBox, and
' FunDone reports the best solution when the native side finishes. vStop_ and vRun_ coordinate
' these threads, and Save and Load keep the settings and code in one binary file.
Imports System.Reflection
Imports System.Runtime.InteropServices
Public Class ClassRandSolver
    Public vSolverType As RandSolverType_E = RandSolverType_E.SC_E  '求解器类型
    Public vPopulationNum As Int64 '种群数
    Public vIterCount As Int64 '迭代次数
    Public vStopError As Double '误差对多少时停止
    Public vVarDim As Int64 '变量个数
    Public vRunNum As Int64 '运行次数

    Public vVarMax(0) As Double '变量的最大值集合
    Public vVarMin(0) As Double '变量的最小值集合

    Public vDoneFunPtr As OneFunPtr = Nothing '结束时执行的函数
    Public vFun As FunPtr = Nothing '目标函数
    Public vDiff As TargetDiffPtr = Nothing '微分函数
    Public vSaveErrorName As String = "" '保存误差矩阵名
    Public vSaveVarName As String = "" '保存最佳解的矩阵名

    ''' <summary>
    ''' Init clamps this into 0..vVarDim; only when it is above zero does InitFun look for a
    ''' TargetDiff with a real body.
    ''' </summary>
    Public vDiffNum As Int64 = 0 ' 使用差分的变量个数
    Public vLocalIter As Integer = 888 '局部搜索个数
    ''' <summary>
    ''' Passed with vLocalIter to os_setOptimizer in Init.
    ''' </summary>
    Public vLocalAnchorIter As Integer = 3688

    Public vMainSolver As ClassRandSolver = Nothing '并行时的主求解器
    ''' <summary>
    ''' When non-empty, Run also starts the DispResult progress thread; ResetAndRun starts it
    ''' regardless.
    ''' </summary>
    Public vecListSolver As New List(Of ClassRandSolver) '用于并行型求解器

    ''' <summary>
    ''' True while DispResult's polling loop runs; WaitExit and FunDone wait for it to drop back to
    ''' False.
    ''' </summary>
    Private vRun_ As Boolean = False
    ''' <summary>
    ''' When True the DispResult loop ends; FunDone sets it so the last progress line appears before
    ''' the result text.
    ''' </summary>
    Private vStop_ As Boolean = False
    Private vStartTime_ As Int32 = 0
    ''' <summary>
    ''' Native solver handle; zero means no solver exists, and Run, ResetAndRun and SetInitValue
    ''' then do nothing.
    ''' </summary>
    Private vHandle_ As IntPtr = IntPtr.Zero

    Private vAsm_ As Assembly = Nothing
    Private vTargetFun_ As MethodInfo = Nothing
    Private vRunStartFun_ As MethodInfo = Nothing
    Private vRunEndFun_ As MethodInfo = Nothing
    Private vTargetDiff_ As MethodInfo = Nothing
    Private vNormVar_ As MethodInfo = Nothing
    Private vMaxExpressFun_ As MethodInfo = Nothing
    ''' <summary>
    ''' Argument arrays for the reflection calls, filled in Init: slot 0 holds vVar_ itself, slot 1
    ''' vVarObj_, and vDiffObj_ slot 2 holds vDvar_, so the callbacks only copy values into these
    ''' shared arrays.
    ''' </summary>
    Private vObj_(1) As Object
    Private vDiffObj_(2) As Object
    Private vNormObj_(1) As Object
    ''' <summary>
    ''' Buffer the user methods read; it must stay the same array object after Init, because the
    ''' argument arrays hold this reference.
    ''' </summary>
    Private vVar_(0) As Double
    Private vDvar_(0) As Double
    Private vType_ As Type
    Private vRunFirst_ As Boolean = True
    Private vInit_ As Boolean = False
    '-------------
    Private vFunDone_ As DoneFunPtr = Nothing
    ''' <summary>
    ''' Kept in a field, like vFun, vDiff and vFunDone_, so each delegate handed to native code
    ''' stays reachable while this object lives.
    ''' </summary>
    Private vNormFunPtr_ As FunPtr = Nothing
    ''' <summary>
    ''' Passed to RunStart, TargetFun, TargetDiff, NormVar and RunEnd as their shared extra
    ''' argument.
    ''' </summary>
    Private vVarObj_ As New List(Of Object)

    Private vLock_ As New Object
    Private vFunDoneNum_ As Integer = 0
    Private tobj As New Object

    ''' <summary>
    ''' Progress loop for a background thread: every 666 ms it asks the native solver for current
    ''' figures and sends a line to the result window only when the try or iteration count changed,
    ''' so repeated polls of the same step print nothing.
    ''' </summary>
    Private Sub DispResult()
        vRun_ = True
        Dim tm(4) As Double
        Dim stb As New Text.StringBuilder
        Dim tryNum As Integer
        Dim iterNum As Integer
        Dim lastTry As Integer
        Dim lastIter As Integer
        Dim tmp As String

        lastTry = 0
        lastIter = 0
        '-------------------------
        Do While IsRun() And vStop_ = False
            Threading.Thread.Sleep(666)
            ' Filled from tm(0) onward; the code then reads tm(0) as the try count, tm(1) as the
            ' iteration count, tm(2) and tm(3) as minimum and current error.
            Call os_getCurrentInfo(vHandle_, tm(0))
            '================
            tryNum = CInt(tm(0))
            iterNum = CInt(CLng(tm(1)))

            If lastTry <> tryNum Or lastIter <> iterNum Then
                lastTry = tryNum
                lastIter = iterNum
                stb.Append("TryNum: " + lastTry.ToString + ", ")
                stb.Append("IterNum: " + lastIter.ToString + ", ")
                stb.Append("MinError: " + tm(2).ToString + ", ")
                stb.Append("CurrentError: " + tm(3).ToString + vbCrLf)

                tmp = stb.ToString
                ShowText(tmp)

                stb.Clear()
            End If
            '--------------------------------
        Loop

        ' Tells WaitExit and FunDone that the loop has ended.
        vRun_ = False
        vStop_ = True

    End Sub

    ''' <summary>
    ''' Reads the layout Save writes: four fixed header bytes, population, iteration, variable and
    ''' run counts as integers, the stop error, the max and min arrays, a flag byte followed by
    ''' initial values when non-zero, the solver type byte and the code string. Files under 10 bytes
    ''' or with a different header return False before any field changes.
    ''' </summary>
    Public Function Load(ByRef f As String) As Boolean
        Dim fb As New IO.FileStream(f, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        Try

        If fb.Length < 10 Then
            fb.Close()
            Return False
        End If

        If fb.ReadByte <> 20 Then
            fb.Close()
            Return False
        End If

        If fb.ReadByte <> 21 Then
            fb.Close()
            Return False
        End If

        If fb.ReadByte <> 12 Then
            fb.Close()
            Return False
        End If

        If fb.ReadByte <> 29 Then
            fb.Close()
            Return False
        End If

        vPopulationNum = ReadInteger(fb)
        vIterCount = ReadInteger(fb)
        vVarDim = ReadInteger(fb)
        vRunNum = ReadInteger(fb)
        vStopError = ReadDouble(fb)

        ReadDouble1D(vVarMax, fb)
        ReadDouble1D(vVarMin, fb)
        '-----------------
        vInitValue.Clear()
        ' A zero flag byte means no initial values follow, so the list stays empty.
        If fb.ReadByte <> 0 Then
            Dim tm(0) As Double
            ReadDouble1D(tm, fb)
            vInitValue.Clear()
            vInitValue.AddRange(tm)
        End If
        '------------------------------------------------
        Me.vSolverType = CType(CByte(fb.ReadByte), RandSolverType_E)
        vCode = ReadString(fb)
        fb.Close()

        Return True
        Finally
            fb.Close()
        End Try
    End Function

    ''' <summary>
    ''' Writes the settings in the order Load expects; CInt throws OverflowException if a count lies
    ''' beyond the Int32 range.
    ''' </summary>
    Public Sub Save(ByRef f As String)
        Dim fb As New IO.FileStream(f, IO.FileMode.Create)

        fb.WriteByte(20)
        fb.WriteByte(21)
        fb.WriteByte(12)
        fb.WriteByte(29)

        WriteInteger(CInt(vPopulationNum), fb)
        WriteInteger(CInt(vIterCount), fb)
        WriteInteger(CInt(vVarDim), fb)
        WriteInteger(CInt(vRunNum), fb)
        WriteDouble(vStopError, fb)
        WriteDouble1D(vVarMax, fb)
        WriteDouble1D(vVarMin, fb)

        ' The flag byte tells Load whether an initial-value array follows.
        If vInitValue.Count = 0 Then
            fb.WriteByte(0)
        Else
            fb.WriteByte(1)

            Dim tmp() As Double = vInitValue.ToArray

            WriteDouble1D(tmp, fb)
        End If

        fb.WriteByte(CByte(vSolverType))
        WriteString(vCode, fb)

        fb.Close()
    End Sub

    ''' <summary>
    ''' Text checks on vCode before solving: after lowercasing and turning each end function or end
    ''' sub into &amp;, it cuts TargetFun's text up to its end, takes the name of the first
    ''' parameter declared as "() as double," and rejects any literal index on that name not below
    ''' vVarDim. With parameter x and vVarDim = 3, x(3) fails while x(2) passes; indices written as
    ''' expressions are not checked.
    ''' </summary>
    Private Function CheckTargetFun() As Boolean
        Dim tstr As String = vCode.ToLower
        Dim reg As New Text.RegularExpressions.Regex("\bend +function\b|\bend +sub\b")

        tstr = reg.Replace(tstr, "&")

        ' The lookbehind requires the form "function targetfun(byref ..."; without byref the
        ' format warning is shown.
        reg = New Text.RegularExpressions.Regex("(?<=\bfunction +targetfun *\( *byref +)[^&]+&")

        If reg.IsMatch(tstr) = False Then
            MessageBox.Show("TargetFun函数代码格式有误", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Else
            tstr = reg.Match(tstr).Value
        End If

        ' The first line of the match holds the parameter list.
        Dim tmp() As String = tstr.Split(Chr(13))
        reg = New Text.RegularExpressions.Regex("[a-z][a-z_\d]*(?= *\( *\) *as +double *,)")

        If reg.IsMatch(tmp(0)) = False Then
            MessageBox.Show("TargetFun函数中的传参变量没有正确申明", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Else
            tmp(0) = reg.Match(tmp(0)).Value
        End If

        reg = New Text.RegularExpressions.Regex("(?<=\b" + tmp(0) + " *\( *)\d+(?= *\))")

        Dim tmatch As Text.RegularExpressions.Match

        For Each tmatch In reg.Matches(tstr)
            Dim index As Integer = CType(tmatch.Value, Int32)

            If index >= vVarDim Then
                MessageBox.Show("TargetFun函数中的传参变量" + tmp(0) + "的索引" + index.ToString + "超出了设置的【变量个数】" + vVarDim.ToString, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Native objective callback: copies vVarDim doubles starting at x into vVar_, which vObj_(0)
    ''' refers to, then returns TargetFun's result.
    ''' </summary>
    Private Function targetFun(ByRef x As Double) As Double
        '------------

        api_copy(x, vVar_(0), CInt(vVarDim))
        '-------------------------------------
        targetFun = CDbl(vTargetFun_.Invoke(vType_, vObj_))
        '-------------------------------------------
    End Function

    ''' <summary>
    ''' Native gradient callback: loads x into vVar_, lets TargetDiff fill vDvar_ through
    ''' vDiffObj_(2), then copies vVarDim values from vDvar_ to dx.
    ''' </summary>
    Private Sub targetDiff(ByRef x As Double, ByRef dx As Double)
        api_copy(x, vVar_(0), CInt(vVarDim))
        '-------------------------------------
        vTargetDiff_.Invoke(vType_, vDiffObj_)
        api_copy(vDvar_(0), dx, CInt(vVarDim))
        '-------------------------------------------
    End Sub

    ''' <summary>
    ''' Native callback letting NormVar adjust the variables in place: values go into vVar_, NormVar
    ''' may change them, and they are copied back over x. Returns 0 whether or not NormVar exists.
    ''' </summary>
    Private Function normVar(ByRef x As Double) As Double
        If vNormVar_ Is Nothing Then
            Return 0
        Else
            api_copy(x, vVar_(0), CInt(vVarDim))
            vNormVar_.Invoke(vType_, vNormObj_)
            api_copy(vVar_(0), x, CInt(vVarDim))
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Blocks until both the native solve and the progress thread have finished, doing nothing if
    ''' the solver is not running. It raises vStop_ so DispResult ends, polls every 16 ms, and
    ''' restores the earlier vStop_ value afterwards.
    ''' </summary>
    Public Sub WaitExit()
        Dim tm As Boolean

        If IsRun() Then
            tm = vStop_
            vStop_ = True
            Do While IsRun()
                Threading.Thread.Sleep(16)
            Loop
            Do While vRun_ = True
                ' The progress thread may be showing a line through this (the window's) thread.
                Application.DoEvents()
                Threading.Thread.Sleep(16)
            Loop
            vStop_ = tm
        End If
    End Sub

    Public Sub SetStopFlag(ByVal flag As Boolean)
        vStop_ = flag
    End Sub

    ''' <summary>
    ''' Starts solving from the current native state, returning False when already running or before
    ''' a successful Init. RunStart is invoked only on the first run after each Init, because Init
    ''' resets vRunFirst_.
    ''' </summary>
    Public Function Run() As Boolean
        If IsRun() Or (vHandle_ = IntPtr.Zero) Then Return False

        WaitExit()

        If vRunFirst_ Then
            vRunFirst_ = False
            If vRunStartFun_ IsNot Nothing Then
                vRunStartFun_.Invoke(vType_, New Object() {vVarObj_})
            End If
        End If

        vStartTime_ = Environment.TickCount

        os_solve(vHandle_)

        If vecListSolver.Count <> 0 Then
            Dim th As New Threading.Thread(AddressOf DispResult)
            th.Start()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Like Run, but clears the stop flag and calls os_randValue before os_solve, and always starts
    ''' the progress thread; on its first run it also rebinds slot 1 of the argument arrays to
    ''' vVarObj_ after RunStart.
    ''' </summary>
    Public Function ResetAndRun() As Boolean
        If vHandle_ = IntPtr.Zero Or IsRun() Then Return False

        WaitExit()

        If vRunFirst_ Then
            vRunFirst_ = False
            If vRunStartFun_ IsNot Nothing Then
                vRunStartFun_.Invoke(vType_, New Object() {vVarObj_})
                vObj_(1) = vVarObj_
                vDiffObj_(1) = vVarObj_
            End If
        End If

        vStartTime_ = Environment.TickCount

        Call SetStopFlag(False)
        Call os_randValue(vHandle_)

        Call os_solve(vHandle_)

        Dim th As New Threading.Thread(AddressOf DispResult)
        th.Start()

        Return True
    End Function

    Public Function IsInit() As Boolean
        Return vInit_
    End Function

    ''' <summary>
    ''' Hands the stored initial values to the native solver; with an empty list or no handle
    ''' nothing is sent.
    ''' </summary>
    Public Sub SetInitValue()
        If vInitValue.Count = 0 Then Exit Sub

        Dim tmp() As Double = vInitValue.ToArray

        If vHandle_ = IntPtr.Zero Then Exit Sub

        Call os_setInitValue(vHandle_, tmp(0), tmp.Length)
    End Sub

    ''' <summary>
    ''' Validates settings, compiles the code and builds a fresh native solver. Accepted ranges are
    ''' 1 to 1,000,000 variables, bound arrays of exactly vVarDim elements, at least one iteration,
    ''' 2 to 102,400 individuals and at least one run; these checks return False before the old
    ''' handle is touched, whereas a compile or TargetFun failure comes after it was freed and
    ''' leaves no handle.
    ''' </summary>
    Public Function Init() As Boolean
        If IsRun() Then Return False
        If vVarDim <= 0 Then Return False
        If vVarDim > 1000000 Then Return False

        If vVarMax.Length <> vVarDim Then
            Return False
        End If

        If vVarMin.Length <> vVarDim Then
            Return False
        End If

        If vIterCount <= 0 Then Return False
        If vPopulationNum <= 1 Then Return False
        If vPopulationNum > 102400 Then Return False
        If vRunNum <= 0 Then Return False

        If vHandle_ <> IntPtr.Zero Then
            WaitExit()

            Call api_FreeHandle(vHandle_)
            vHandle_ = IntPtr.Zero
        End If

        Dim td As String = InitFun()

        If td <> "" Then
            vInit_ = False
            MessageBox.Show(td, "出错")
            Return False
        End If

        If CheckTargetFun() = False Then
            vInit_ = False
            Return False
        End If
        '----------------------------------------
        ReDim vVar_(CInt(vVarDim - 1))
        ' vVar_ is allocated first, then all three argument arrays take this same reference.
        vObj_(0) = vVar_
        vObj_(1) = vVarObj_
        '------------------
        If vTargetDiff_ IsNot Nothing Then
            ReDim vDvar_(CInt(vVarDim - 1))
            vDiffObj_(0) = vVar_
            vDiffObj_(1) = vVarObj_
            vDiffObj_(2) = vDvar_
        End If
        '----------------
        If vNormVar_ IsNot Nothing Then
            vNormObj_(0) = vVar_
            vNormObj_(1) = vVarObj_
        End If
        '-------------------
        If vDiffNum < 0 Then
            ' Example: vDiffNum = 12 with vVarDim = 5 becomes 5, and -1 becomes 0.
            vDiffNum = 0
        ElseIf vDiffNum > vVarDim Then
            vDiffNum = vVarDim
        End If
        '----------------------------------------

        vRunFirst_ = True
        vFun = AddressOf targetFun
        vDiff = AddressOf targetDiff
        vFunDone_ = AddressOf FunDone
        vNormFunPtr_ = AddressOf normVar

        ' Flag sent to os_setFun: 1 when no TargetDiff was found, 0 when one was.
        Dim tmp As Byte = &H1

        If Me.vTargetDiff_ IsNot Nothing Then
            tmp = 0
        End If

        ' Setup order: create the handle with the run count, then register callbacks, bounds,
        ' optimizer settings and the done callback; vInit_ is set only after all of them.
        vHandle_ = os_createOptSolver(CInt(vRunNum))
        Call os_setFun(vHandle_, vFun, vDiff, vNormFunPtr_, tmp, CInt(vVarDim))
        Call os_setMaxVar(vHandle_, vVarMax(0), vVarMax.Length)
        Call os_setMinVar(vHandle_, vVarMin(0), vVarMin.Length)
        Call os_setOptimizer(vHandle_, CByte(Me.vSolverType), CInt(vDiffNum), CInt(vPopulationNum), vLocalIter, vLocalAnchorIter, vIterCount, vStopError)
        Call os_setDoneFun(vHandle_, vFunDone_)
        vInit_ = True

        Return True
    End Function

    ''' <summary>
    ''' True only when a handle exists and os_getState reports 4.
    ''' </summary>
    Public Function IsRun() As Boolean
        If (vHandle_ <> IntPtr.Zero AndAlso os_getState(vHandle_) = 4) Then Return True
        Return False
    End Function

    Public Sub StopRun()
        If vHandle_ <> IntPtr.Zero Then
            Call os_stop(vHandle_)
        End If
    End Sub

    ''' <summary>
    ''' Stops a running solve and waits for it before freeing the handle; a second call returns
    ''' early because the handle is reset to zero.
    ''' </summary>
    Public Sub Dispose()
        If IsRun() AndAlso IsRun() Then
            StopRun()
            WaitExit()
        End If

        If vHandle_ = IntPtr.Zero Then Exit Sub

        Call api_FreeHandle(vHandle_)
        vHandle_ = IntPtr.Zero
    End Sub

    ''' <summary>
    ''' Native completion callback: measures elapsed milliseconds from vStartTime_, reads the best
    ''' variables into tm and the minimum into d, reports them, hands them to RunEnd and the matrix
    ''' saves, then calls vDoneFunPtr. The report names each variable when vResultBox has exactly
    ''' vVarDim names, lists bare values under 50 variables, and otherwise prints only a note.
    ''' </summary>
    Public Sub FunDone(ByVal n As Int32)
        Dim CostTime As Double = Environment.TickCount - vStartTime_

        Dim maxsol As Int32 = CInt(vVarDim - 1)
        Dim tm(0) As Double

        ReDim tm(maxsol)
        Dim d As Double = os_getOptVar(vHandle_, tm(0))
        '-----------------------
        If vResultBox IsNot Nothing Then
            Dim stb As New Text.StringBuilder

            stb.AppendLine("耗时: " + (CostTime / 1000).ToString + "s")

            stb.AppendLine("最小值: " + d.ToString)

            If vResultBox.varName.Count = vVarDim Then
                ' ProgMaxExpress is invoked as a shared method with the best solution array.
                If vMaxExpressFun_ IsNot Nothing Then
                    Dim tarr(0) As Object
                    tarr(0) = tm

                    stb.AppendLine("目标值:" + vMaxExpressFun_.Invoke(Nothing, tarr).ToString)
                End If

                stb.AppendLine("最佳解:")

                For i As Int32 = 0 To maxsol
                    stb.AppendLine(vResultBox.varName(i) + " = " + tm(i).ToString)
                Next
            ElseIf vVarDim < 50 Then
                stb.AppendLine("最佳解:")

                For i As Int32 = 0 To maxsol
                    stb.AppendLine(tm(i).ToString)
                Next
            Else
                stb.AppendLine("最佳解:变量超过50个,这里不再显示...")
            End If
            '-------------------------------------------------------
            vStop_ = True

            ' After stopping the progress loop, this waits until DispResult exits so its final
            ' line appears before this report.
            Do While vRun_ = True
                Threading.Thread.Sleep(32)
            Loop

            Dim tmp As String = stb.ToString
            Call ShowText(tmp)
        End If
        '-----------------------
        If vRunEndFun_ IsNot Nothing Then
            Dim tarr(2) As Object
            tarr(0) = d
            tarr(1) = tm
            tarr(2) = vVarObj_

            vRunEndFun_.Invoke(vType_, tarr)
        End If
        '----------------------
        If vSaveErrorName <> "" And vForm IsNot Nothing Then
            vForm.AddMatrix(d, vSaveErrorName)
        End If

        If vSaveVarName <> "" And vForm IsNot Nothing Then
            vForm.AddMatrix(tm, vSaveVarName)
        End If

        GC.Collect()
        '--------------------------------------
        ' This runs on the solver's thread; the done function works on windows, so it runs on the
        ' result window's thread.
        If vDoneFunPtr IsNot Nothing Then
            If vResultBox IsNot Nothing Then vResultBox.Invoke(vDoneFunPtr) Else vDoneFunPtr.Invoke()
        End If

        vFunDoneNum_ = 0

    End Sub

    Private Sub ShowText(ByRef s As String)
        vResultBox.ShowText(s)
    End Sub

    ''' <summary>
    ''' Optional starting values; Save and Load keep them, and SetInitValue sends them to the
    ''' solver.
    ''' </summary>
    Public vInitValue As New List(Of Double)

    ''' <summary>
    ''' Decides whether TargetDiff has a real body: comments are stripped, end markers become &amp;,
    ''' declaration keywords become @, spaces are removed, and TargetDiff's text up to its end is
    ''' taken. Segments between the first and last line count as body, and the result is True when
    ''' one contains (, +, -, *, / or =; a body such as dx(0)=2*x(0) gives True, a body of blank
    ''' lines False.
    ''' </summary>
    Public Function IsDefineTargetDiff() As Boolean
        Dim tc As String = vCode.ToLower
        Dim reg As New Text.RegularExpressions.Regex("'.*")

        tc = reg.Replace(tc, "")
        reg = New Text.RegularExpressions.Regex("\bend +sub\b|\bend +function\b")
        tc = reg.Replace(tc, "&")
        '-------------------------------------------
        reg = New Text.RegularExpressions.Regex("\bpublic +function\b|\bpublic +sub\b|\bprivate +function\b|\bprivate +sub\b")
        tc = reg.Replace(tc, "@").Replace(" ", "")
        '-------------------------------------------------------
        reg = New Text.RegularExpressions.Regex("@targetdiff\([^&]+&")
        tc = reg.Match(tc).Value

        If tc.Length < 2 Then Return False
        '-------------------------
        Dim vecstr() As String = tc.Split(CChar(vbLf))

        reg = New Text.RegularExpressions.Regex("[\(\+\-\*\/\=]")

        For i As Integer = 1 To vecstr.Length - 2
            If reg.IsMatch(vecstr(i)) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Compiles vCode into vAsm_ and binds the methods of type RunC.Test by case-insensitive name,
    ''' returning an empty string on success or an error text. TargetFun is required; TargetDiff is
    ''' looked up only when vDiffNum &gt; 0 and IsDefineTargetDiff finds a body; NormVar, RunStart,
    ''' RunEnd and ProgMaxExpress are optional and set to Nothing when absent.
    ''' </summary>
    Private Function InitFun() As String
        Dim [cstr] As String = vCode
        Dim tm As String = RunVBCode([cstr], vAsm_, "")

        If tm.CompareTo("") <> 0 Then Return tm

        Dim bHasTargetDiff As Boolean = False

        vTargetDiff_ = Nothing

        If vDiffNum > 0 Then
            bHasTargetDiff = IsDefineTargetDiff()
        End If
        '------------------------
        Try
            Dim atype As Type = vAsm_.GetType("RunC.Test")

            vType_ = atype
            '----------------------------
            Dim dic As New Dictionary(Of String, Boolean)
            Dim vec As MethodInfo() = atype.GetMethods

            For Each mi As MethodInfo In vec
                Dim s As String = mi.Name.ToLower

                If dic.ContainsKey(s) = False Then dic.Add(s, True)
            Next
            '-----------------------------------
            If dic.ContainsKey("targetfun") = False Then Return "缺少TargetFun函数定义"

            vTargetFun_ = atype.GetMethod("TargetFun", BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            '-----------------------
            If bHasTargetDiff And dic.ContainsKey("targetdiff") Then
                vTargetDiff_ = atype.GetMethod("TargetDiff", BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            End If
            '-----------------------
            If dic.ContainsKey("normvar") Then
                vNormVar_ = atype.GetMethod("NormVar", BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            Else
                vNormVar_ = Nothing
            End If
            '-----------------------
            If dic.ContainsKey("runstart") Then
                vRunStartFun_ = atype.GetMethod("RunStart", BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            Else
                vRunStartFun_ = Nothing
            End If
            '---------------
            If dic.ContainsKey("runend") Then
                vRunEndFun_ = atype.GetMethod("RunEnd", BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            Else
                vRunEndFun_ = Nothing
            End If
            '---------------
            If dic.ContainsKey("progmaxexpress") Then
                vMaxExpressFun_ = atype.GetMethod("ProgMaxExpress", BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            Else
                vMaxExpressFun_ = Nothing
            End If
        Catch ex As Exception
            ' Any reflection failure, including a missing RunC.Test type, comes back as error text
            ' rather than being thrown.
            Return "Error:" + ex.Message
        End Try
        '------------------------------
        Return ""
    End Function

    ''' <summary>
    ''' User VB source compiled by InitFun and scanned by CheckTargetFun and IsDefineTargetDiff.
    ''' </summary>
    Public vCode As String
    Public vForm As FormNumber = Nothing
    ''' <summary>
    ''' Progress lines from DispResult reach this form through ShowText, so it must be set before a
    ''' run that starts the progress thread.
    ''' </summary>
    Public vResultBox As FormRCSolver = Nothing

End Class
