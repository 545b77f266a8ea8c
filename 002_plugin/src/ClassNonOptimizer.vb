' Drives a multi-start nonlinear optimisation whose settings come from one of two paths. The
' script path parses a Parameter block with regular expressions, then compiles a Code block and
' finds ErrorFun and optional helper methods by reflection. The delegate path is the long Init
' overload. Both paths end in Init_call(), which splits seedCount_ seeds into about threadNum_
' ClassNonOptimizer_Nbird workers, each wrapping a new solver of the kind set by solveType_. Solve
' then runs rounds: SolveCall starts every worker as a task and waits for all of them, and
' UpdateBest keeps the lowest error with its variables and other object. Init must be called
' before Solve, and SetForm before Solve if the result is to be saved into a named matrix.
Imports System.Reflection
Imports System.Text.RegularExpressions

Partial Public Class ClassNonOptimizer
    ''' <summary>
    ''' Stays 0 during a normal run; StopFun sets it to -1, which ends the round loop in Solve after
    ''' the current round, and Solve resets it to 0.
    ''' </summary>
    Private isStop_ As Integer = 0

    ''' <summary>
    ''' Data handed to every solver and to RunStart; when the data key is absent, Get2DDouble leaves
    ''' it unchanged.
    ''' </summary>
    Private data_(,) As Double = New Double(0, 0) {}

    Private varCount_ As Integer
    ''' <summary>
    ''' Per-variable type codes; code 2 gets the 0/1 bounds and rounding in Norm01MaxMin.
    ''' </summary>
    Private varType_(0) As Byte
    Private varMax_(0) As Double
    Private varMin_(0) As Double
    Private varInit_(0) As Double
    ''' <summary>
    ''' Best variables found so far, seeded from varInit_ at the start of each Solve.
    ''' </summary>
    Private bestVar_(0) As Double
    Private bestError_ As Double
    ''' <summary>
    ''' Name of the matrix that SaveVar writes the result into.
    ''' </summary>
    Private varSaveName_ As String
    Private errorCount_ As Integer

    ''' <summary>
    ''' With autoDiff_ False the compiled code must define ErrorJacobi, and with autoUpdate_ False
    ''' it must define Update; cloneOther_ makes CloneOther return copies.
    ''' </summary>
    Private autoDiff_, autoUpdate_, cloneOther_ As Boolean
    ''' <summary>
    ''' User object filled by RunStart, handed to each solver, and replaced by the winning worker's
    ''' object in UpdateBest.
    ''' </summary>
    Private bestOther_ As Object = Nothing

    ''' <summary>
    ''' These starting values only matter before any Init; the script path applies its own defaults
    ''' in Init_call(code).
    ''' </summary>
    Private randSeed_ As Integer = 2
    Private seedCount_ As Integer = 128
    Private sumLoop_ As Integer = 1000
    Private iterLoop_ As Integer = 1024
    Private stopError_ As Double = 1.0E-16
    Private threadNum_ As Integer = 0
    Private efficError_ As Double = 0.000001
    Private repeatLoop_ As Integer = 16
    Private solveType_ As ClassNonlinearOptimizer.SolveType_E

    Private errcode_ As String = ""

    ''' <summary>
    ''' Read only for the Adam-family solve types and passed on to ClassNonOptimizer_Adma solvers.
    ''' </summary>
    Private alpha_ As Double = 0.9
    Private beta1_ As Double = 0.9
    Private beta2_ As Double = 0.99

    ''' <summary>
    ''' Methods of the compiled class; the wrappers invoke them with a Nothing target, so they must
    ''' be Shared.
    ''' </summary>
    Private errorFun_ As MethodInfo = Nothing
    Private errorJacobiFun_ As MethodInfo = Nothing
    Private updateVarFun_ As MethodInfo = Nothing
    Private normVarFun_ As MethodInfo = Nothing
    Private targetFun_ As MethodInfo = Nothing
    Private runStartFun_ As MethodInfo = Nothing
    Private runEndFun_ As MethodInfo = Nothing
    ''' <summary>
    ''' Keys are lowercase names registered by AddFun; values stay Nothing until InitFun resolves
    ''' them.
    ''' </summary>
    Private mapFun_ As Dictionary(Of String, MethodInfo) = New Dictionary(Of String, MethodInfo)

    ''' <summary>
    ''' Delegates from the delegate Init overload; InitMethod prefers them to the compiled methods.
    ''' </summary>
    Private ptr_errorFun_ As Type_Optimizer_Fun = Nothing
    Private ptr_errorJacobiFun_ As Type_Optimizer_Diff = Nothing
    Private ptr_updateVarFun_ As Type_Optimizer_UpdateDx = Nothing
    Private ptr_normVarFun_ As Type_Optimizer_NormVar = Nothing
    Private ptr_targetFun_ As Type_Optimizer_Target = Nothing

    ''' <summary>
    ''' One ClassNonOptimizer_Nbird per seed batch, rebuilt by Init_call().
    ''' </summary>
    Private work_ As New ArrayList
    Private thread_ As List(Of Task) = New List(Of Task)

    Private iter_ As Integer
    Private isRun_ As Boolean = False
    ''' <summary>
    ''' Holds the start tick while Solve runs and the elapsed milliseconds afterwards.
    ''' </summary>
    Private costTime_ As Long = Environment.TickCount
    Private objForm_ As FormNumber = Nothing

    Public Function GetErrorCode() As String
        Return errcode_
    End Function

    Private Function GetInt(ByRef s As String, ByRef key As String, initn As Integer, ByRef n As Integer) As Boolean
        Dim v As Double
        If GetDouble(s, key, initn, v) Then
            ' CInt rounds half to even, so "2.5" gives 2 and "3.5" gives 4.
            n = CInt(v)
            Return True
        End If
        Return False
    End Function

    Private Function GetString(ByRef s As String, ByRef key As String, ByRef rs As String) As Boolean
        Dim r As Regex
        ' The lookbehind takes everything after "key =" up to the end of the line, ignoring case;
        ' the function returns True even when the key is absent, leaving rs empty.
        r = New Regex("(?<=" & key & " *= *).+", RegexOptions.IgnoreCase)
        rs = Trim(r.Match(s).Value)
        TrimEndVbCr(rs)
        Return True
    End Function

    Private Function GetBoolean(ByRef s As String, ByRef key As String, ByVal v As Integer, ByRef n As Boolean) As Boolean
        Dim Ret As Integer
        If GetInt(s, key, v, Ret) = False Then Return False
        ' Any nonzero value gives True, so "autoDiff = 0" is the only way to turn a flag off.
        n = CBool(Ret)
        Return True
    End Function

    Private Function GetDouble(ByRef s As String, ByRef key As String, ByVal initn As Double, ByRef n As Double) As Boolean
        Dim r As Regex
        Dim st As String
        Dim Id As Integer
        Dim refval As Matrix

        r = New Regex("(?<=" & key & " *= *).+", RegexOptions.IgnoreCase)
        st = r.Match(s).Value

        TrimEndVbCr(st)

        ' A missing key takes the default, which counts as success.
        If st.Length = 0 Then
            n = initn
            Return True
        End If

        Try
            ' A numeric literal is tried first; if it fails, control falls through to the
            ' matrix-name lookup.
            n = CDbl(st)
            Return True
        Catch ex As Exception
        End Try

        ' The text is taken as the name of a matrix held by FormNumber, and only a single-element
        ' matrix is accepted; for example, "stopError = tol", where tol is 1×1 and holds 1e-10,
        ' gives 1e-10.
        Id = FormNumber.GetMathIndex(st)
        If Id = -1 Then Return False
        refval = FormNumber.Math1(Id)
        If refval.K1.Length <> 1 Then Return False
        n = refval.K1(0, 0)

        Return True
    End Function

    '返回 0没有定义，1:定义但对象不存在 ,2 有定义并返回了有效的引用对象
    Private Function Get2DDouble(ByRef s As String, ByRef key As String, ByRef x(,) As Double) As Byte
        Dim r As Regex
        Dim st As String
        Dim Id As Integer

        r = New Regex("(?<=" & key & " *=).+", RegexOptions.IgnoreCase)
        ' All spaces are removed, and the name is lowercased before lookup.
        st = r.Match(s).Value.Replace(" ", "")

        TrimEndVbCr(st)

        If st = "" Then
            ' 0 means the key is absent, 1 means it names no matrix, and 2 means x was filled from
            ' the matrix.
            Return 0
        End If

        Id = FormNumber.GetMathIndex(st.ToLower)

        If Id = -1 Then
            Return 1
        End If

        FormNumber.Math1(Id).GetK(x)
        Return 2
    End Function


    Private Function GetVector(ByRef s As String, ByRef key As String, ByRef initx As Double, ByRef x() As Double)
        Dim r As Regex
        Dim st As String
        Dim d As Double
        Dim id As Integer
        Dim tmp As Matrix

        r = New Regex("(?<=" & key & " *=).+", RegexOptions.IgnoreCase)
        ' For an x of length 3: "1,2,3" sets each element, "5" sets all three to 5, "1,2" fails, a
        ' 1×1 matrix name broadcasts its value, and a 3-element matrix is copied.
        st = r.Match(s).Value.Replace(" ", "")

        TrimEndVbCr(st)

        If st = "" Then
            For i As Integer = 0 To x.Length - 1
                x(i) = initx
            Next
            Return True
        End If

        If st.IndexOf(",") <> -1 Then

            Dim sa() As String = st.Split(","c)

            ' A comma list must have exactly one entry per variable.
            If sa.Length <> x.Length Then
                Return False
            End If
            For i As Integer = 0 To x.Length - 1
                If Double.TryParse(sa(i), d) = False Then
                    Return False
                End If
                x(i) = d
            Next
            Return True
        End If


        If Double.TryParse(st, d) = True Then
            For i As Integer = 0 To x.Length - 1
                x(i) = d
            Next
            Return True
        End If

        id = FormNumber.GetMathIndex(st.ToLower)

        If id = -1 Then
            Return False
        End If

        tmp = FormNumber.Math1(id)
        If tmp.K1.Length = 1 Then
            d = tmp.K1(0, 0)
            For i As Integer = 0 To x.Length - 1
                x(i) = d
            Next
            Return True
        End If
        If tmp.K1.Length = x.Length Then
            ' x is ByRef, so the caller's array, for example varMax_, now refers to the new array
            ' of equal length.
            x = CopyArry2DTo1D(tmp.K1)
            Return True
        End If

        Return False
    End Function

    '返回字符串,"" 编译成功，否则返回错误信息
    Private Function InitFun(ByRef code As String) As String
        Dim obj As Assembly = Nothing
        Dim ms As String
        Dim info As Type
        Dim mList As Dictionary(Of String, Boolean)

        ' A non-empty message from RunVBCode is a compile error and is returned as it is.
        ms = RunVBCode(code, obj, "")
        If ms.CompareTo("") <> 0 Then Return ms

        Try
            ' Assembly.GetType returns Nothing for a missing type; the next line then throws, and
            ' the Catch reports it.
            info = obj.GetType("RunC.Test")

            mList = New Dictionary(Of String, Boolean)

            ' Lowercase set of the method names; overloads collapse into one entry, so the checks
            ' below are case-insensitive.
            For Each m In info.GetMethods
                Dim ms1 As String = m.Name.ToLower
                If mList.ContainsKey(ms1) = False Then
                    mList.Add(ms1, True)
                End If
            Next

            If mList.ContainsKey("errorfun") = False Then
                Return "缺少ErrorFun函数定义"
            End If

            ' With IgnoreCase, any spelling of ErrorFun is found; an ambiguous overload throws and
            ' is reported by the Catch.
            errorFun_ = info.GetMethod("ErrorFun", BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase)

            If autoDiff_ = False Then
                If mList.ContainsKey("errorjacobi") = False Then
                    Return "非自动求导时缺少ErrorJacobi函数定义"
                End If
                errorJacobiFun_ = info.GetMethod("ErrorJacobi", BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            Else
                errorJacobiFun_ = Nothing
            End If

            If autoUpdate_ = False Then
                If mList.ContainsKey("update") = False Then
                    Return "非自动更新时缺少Update函数定义"
                End If
                updateVarFun_ = info.GetMethod("Update", BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            Else
                updateVarFun_ = Nothing
            End If

            ' Optional methods are left Nothing when absent; InitMethod then leaves the solver's
            ' own default in place.
            If mList.ContainsKey("normvar") = True Then
                normVarFun_ = info.GetMethod("NormVar", BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            Else
                normVarFun_ = Nothing
            End If
            If mList.ContainsKey("targetfun") = True Then
                targetFun_ = info.GetMethod("TargetFun", BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            Else
                targetFun_ = Nothing
            End If

            If mList.ContainsKey("runstart") = True Then
                runStartFun_ = info.GetMethod("RunStart", BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            Else
                runStartFun_ = Nothing
            End If

            If mList.ContainsKey("runend") = True Then
                runEndFun_ = info.GetMethod("RunEnd", BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            Else
                runEndFun_ = Nothing
            End If


            ' Every name registered through AddFun must exist. The keys are copied first because
            ' the dictionary cannot be changed while it is enumerated, then it is cleared and
            ' refilled with the resolved MethodInfo.
            If mapFun_.Count <> 0 Then
                Dim mapKey As List(Of String) = New List(Of String)
                For Each m In mapFun_
                    mapKey.Add(m.Key)
                    If mList.ContainsKey(m.Key) = False Then
                        Return "缺少" & m.Key & "函数定义"
                    End If
                Next
                mapFun_.Clear()
                For Each s In mapKey
                    mapFun_.Add(s, info.GetMethod(s, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase))
                Next
            End If
        Catch ex As Exception
            Return "Error:" & ex.Message
        End Try

        Return ""
    End Function

    Private Function GetSolveType(ByVal key As String) As Boolean
        ' An empty value or a lone carriage return selects dogleg; other names match regardless of
        ' case.
        If key = "" Or key = vbCr Then key = "dogleg"
        Select Case key.ToLower()
            Case "dogleg"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.DogLeg
            Case "lm"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.LM
            Case "grad"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.Grad
            Case "adam"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.Adam
            Case "radam"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.RAdam
            Case "nadam2"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.Nadam2
            Case "nadam"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.NAdam
            Case "amsgrad"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.AMSGrad
            Case "adadelta"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.Adadelta
            Case "gradnoequ"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.GradNoEqu
            Case "fun"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.Fun
            Case "adamw"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.AdamW
            Case "lion"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.Lion
            Case "ademamix"
                solveType_ = ClassNonlinearOptimizer.SolveType_E.AdEMAMix_E
            Case Else
                ' An unknown name leaves solveType_ unchanged and reports failure.
                Return False

        End Select
        Return True
    End Function

    '运行初始代码使一些全局变量的数值刷新
    Private Function Init_call(ByRef code As String) As String
        Dim r As Regex
        Dim st As String
        Dim Spos As Integer
        Dim solveName As String
        Dim fun_lookerror As Func(Of String, String)

        ' Takes the text between "Parameter = {" (newlines allowed) and the first "}", so the
        ' block cannot hold braces; // comments to the end of a line are then removed.
        r = New Regex("(?<=Parameter *=[ \n]*{)[^\}]+", RegexOptions.IgnoreCase)
        st = r.Match(code).Value

        r = New Regex("//.*")
        st = r.Replace(st, "")

        If FormNumber.IsUseCov Then
            ' Narrow conversion turns full-width characters, such as a full-width equals sign or
            ' digits, into half-width ones so the key patterns match.
            st = StrConv(st, VbStrConv.Narrow)
        End If

        If st = "" Then Return "没有有效的Parameter定义"

        fun_lookerror = Function(ByVal key As String) ("关键字[" & key & "]没有有效定义")

        ' Each key is optional and falls back to the default shown; a key that is present but
        ' cannot be read returns an error naming it.
        If GetInt(st, "sumLoop", 64, sumLoop_) = False Then Return fun_lookerror("sumLoop")
        If GetInt(st, "iterLoop", 1024, iterLoop_) = False Then Return fun_lookerror("iterLoop")

        solveName = ""
        If GetString(st, "solveType", solveName) = False Then Return fun_lookerror("solveType")
        If GetSolveType(solveName) = False Then Return fun_lookerror("solveType")

        If GetDouble(st, "efficError", 0.0000000000000001, efficError_) = False Then Return fun_lookerror("efficError")
        If GetInt(st, "repeatLoop", 16, repeatLoop_) = False Then Return fun_lookerror("repeatLoop")
        If GetBoolean(st, "autoDiff", 1, autoDiff_) = False Then Return fun_lookerror("autoDiff")
        If GetBoolean(st, "autoUpdate", 1, autoUpdate_) = False Then Return fun_lookerror("autoUpdate")
        If GetBoolean(st, "cloneOther", 0, cloneOther_) = False Then Return fun_lookerror("cloneOther")
        If GetDouble(st, "stopError", 0.000000000001, stopError_) = False Then Return fun_lookerror("stopError")
        GetString(st, "varName", varSaveName_)


        ' threadNum must lie in 1..64 and seedCount in 1..100000, otherwise the script is
        ' rejected.
        If GetInt(st, "threadNum", 6, threadNum_) = False Or threadNum_ < 1 Or threadNum_ > 64 Then Return fun_lookerror("threadNum")

        If GetInt(st, "seedCount", 90, seedCount_) = False Or seedCount_ < 1 Or seedCount_ > 100000 Then Return fun_lookerror("seedCount")
        ' A missing or unreadable seed, or one below 1, is replaced by the tick count, so such
        ' runs differ each time.
        If GetInt(st, "randSeed", 20200118, randSeed_) = False Or randSeed_ < 1 Then randSeed_ = Environment.TickCount


        If GetInt(st, "errorCount", 1, errorCount_) = False Or errorCount_ < 1 Or errorCount_ > 100000 Then Return fun_lookerror("error_Count")
        If GetInt(st, "varCount", 4, varCount_) = False Or varCount_ < 1 Or varCount_ > 100000 Then Return fun_lookerror("varCount")

        ' Arrays are sized before GetVector, which needs exactly varCount_ entries.
        ReDim varInit_(varCount_ - 1) : ReDim varMax_(varCount_ - 1) : ReDim varMin_(varCount_ - 1) : ReDim varType_(varCount_ - 1) : ReDim bestVar_(varCount_ - 1)

        ' varInit_ is used to parse varType and converted to bytes; varInital then overwrites it.
        If GetVector(st, "varType", 0, varInit_) = False Then Return fun_lookerror("varType")
        For i As Integer = 0 To varCount_ - 1
            varType_(i) = CByte(varInit_(i))
        Next

        ' The defaults are start 1, upper bound 10000 and lower bound -10000 for every variable.
        If GetVector(st, "varInital", 1, varInit_) = False Then Return fun_lookerror("varInital")
        If GetVector(st, "varMax", 10000, varMax_) = False Then Return fun_lookerror("varMax")
        If GetVector(st, "varMin", -10000, varMin_) = False Then Return fun_lookerror("varMin")

        ' Only a data key that names a missing matrix is an error; an absent key is allowed.
        If Get2DDouble(st, "data", data_) = 1 Then Return "Data关键字定义的矩阵变量不存在,如果不是进行非线性拟合,请删除data关键字定义"


        For i As Integer = 0 To varCount_ - 1
            ' Reversed bounds are swapped, so varMin = 5 and varMax = -3 become the range -3..5.
            If (varMin_(i) > varMax_(i)) Then
                Dim t As Double = varMin_(i)
                varMin_(i) = varMax_(i)
                varMax_(i) = t
            End If
        Next

        ' For the Adam family, betas are clamped: Beta1 = 1.5 becomes 0.9999 and Beta2 = -0.2
        ' becomes 0, while exactly 1 is kept. Alpha defaults to 6.9 when absent, and 0 is turned
        ' into 0.9.
        If solveType_ = ClassNonlinearOptimizer.SolveType_E.Adam Or solveType_ = ClassNonlinearOptimizer.SolveType_E.Adadelta Or solveType_ = ClassNonlinearOptimizer.SolveType_E.Nadam2 Or solveType_ = ClassNonlinearOptimizer.SolveType_E.NAdam Or solveType_ = ClassNonlinearOptimizer.SolveType_E.AMSGrad Then
            GetDouble(st, "Alpha", 6.9, alpha_)
            GetDouble(st, "Beta1", 0.9, beta1_)
            GetDouble(st, "Beta2", 0.99, beta2_)
            If (beta2_ < 0.0) Then
                beta2_ = 0.0
            ElseIf (beta2_ > 1.0) Then
                beta2_ = 0.9999
            End If
            If (beta1_ < 0.0) Then
                beta1_ = 0.0
            ElseIf (beta1_ > 1.0) Then
                beta1_ = 0.9999
            End If
            If alpha_ = 0 Then alpha_ = 0.9
        End If


        ' The balancing groups match from "Code = {" to its matching closing brace, so nested
        ' braces inside the code are allowed.
        r = New Regex("Code *=[ \n]*\{(?>[^\{\}]+|\{(?<Open>)|\}(?<-Open>))*(?(Open)(?!))\}", RegexOptions.IgnoreCase)
        st = r.Match(code).Value
        If st.Length < 20 Then Return "Code 关键字有误"
        ' For "Code={ab}", "{" is at index 5, so Spos is 7, and Mid(st, 7, 9 - 7) gives "ab", the
        ' body without its braces.
        Spos = st.IndexOf("{") + 2
        st = Mid(st, Spos, st.Length - Spos)

        ReplaceCode(st)

        ' The compile result decides the outcome; an empty string means success.
        Return InitFun(st)
    End Function

    Public Sub SetForm(ByRef f As FormNumber)
        objForm_ = f
    End Sub

    Public Sub GetVar(ByRef x(,) As Double)
        ' The result is returned as a 1×varCount_ row.
        ReDim x(0, varCount_ - 1)
        For i As Integer = 0 To varCount_ - 1
            x(0, i) = bestVar_(i)
        Next
    End Sub

    ''' <summary>
    ''' The caller must supply an array at least varCount_ long.
    ''' </summary>
    Public Sub GetVar(ByRef x() As Double)
        For i As Integer = 0 To varCount_ - 1
            x(i) = bestVar_(i)
        Next
    End Sub

    Public Function GetBestError() As Double
        Return bestError_
    End Function

    Public Function GetLoopSum() As Integer
        ' Number of rounds run by the latest Solve.
        Return iter_
    End Function

    Public Function GetIterSum() As Double
        ' Returns the largest iteration count reported by any worker.
        Dim maxLoop = 0
        For Each m As ClassNonOptimizer_Nbird In work_
            If m.GetIterSum() > maxLoop Then maxLoop = m.GetIterSum()
        Next
        Return maxLoop
    End Function

    Public Sub SetStatus(v As Boolean)
        isRun_ = v
    End Sub


    Public Function GetCostTime() As Long
        Return costTime_
    End Function

    Public Function GetIterError() As Double
        ' Reads the first worker, so workers must already be built by Init.
        Return CType(work_.Item(0), ClassNonOptimizer_Nbird).GetBestError()
    End Function

    Private Sub Fun_t(ByRef var() As Double, ByRef data() As Double, ByRef other As Object, ByRef f() As Double)
        ' Arguments are boxed into an object array. Arrays are references, so an ErrorFun that
        ' fills f in place is seen by the solver.
        Dim para(3) As Object
        para(0) = var : para(1) = data : para(2) = other : para(3) = f
        errorFun_.Invoke(Nothing, para)
    End Sub


    Private Sub Diff_t(ByRef var() As Double, ByRef data() As Double, ByRef other As Object, ByRef jacob(,) As Double)
        Dim para(3) As Object
        para(0) = var : para(1) = data : para(2) = other : para(3) = jacob
        errorJacobiFun_.Invoke(Nothing, para)
    End Sub

    Private Sub UpdateDx_t(ByRef x() As Double, ByRef dx() As Double, ByRef max() As Double, ByRef min() As Double, ByRef varType() As Byte, ByRef rand As Random, ByRef x1() As Double)
        Dim para(6) As Object
        para(0) = x : para(1) = dx : para(2) = max : para(3) = min : para(4) = varType : para(5) = rand : para(6) = x1
        updateVarFun_.Invoke(Nothing, para)
    End Sub

    Private Sub NormVar_t(ByRef x() As Double, ByRef data(,) As Double, ByRef other As Object)
        Dim para(2) As Object
        para(0) = x : para(1) = data : para(2) = other
        normVarFun_.Invoke(Nothing, para)
    End Sub

    Private Sub Target_t(ByRef a As Double, ByRef r As Double, ByRef da As Double)
        ' The Doubles are boxed; reflection writes ByRef results back into para, so r and da are
        ' copied out of it, while a is input only.
        Dim para(2) As Object
        para(0) = a : para(1) = r : para(2) = da
        targetFun_.Invoke(Nothing, para)
        r = CDbl(para(1))
        da = CDbl(para(2))
    End Sub

    Public Function RunStart() As String
        ' RunStart runs in Init_call() before the workers are built; its second ByRef parameter
        ' may create or replace the other object, read back from para(1).
        If runStartFun_ Is Nothing Then Return ""
        Dim para(1) As Object
        para(0) = data_
        para(1) = bestOther_
        Try
            runStartFun_.Invoke(Nothing, para)
        Catch ex As Exception
            Return "RunStart函数有误"
        End Try
        bestOther_ = para(1)
        Return ""
    End Function

    Public Function CloneOther() As Object
        If cloneOther_ Then
            ' The Clone call is late-bound; with cloneOther_, each caller gets its own copy, so
            ' parallel workers do not share one mutable object.
            Return bestOther_.Clone()
        End If
        Return bestOther_
    End Function

    Public Sub StopFun()
        ' Workers are told to stop right away, and the flag ends Solve's loop after the current
        ' round.
        For Each m As ClassNonOptimizer_Nbird In work_
            m.StopRun(True)
        Next
        isStop_ = -1
    End Sub

    Private Sub UpdateGlobelError()
        ' Passed to every worker as a callback: the lowest GetGlobalError over all workers is
        ' pushed back to each of them, so each sees the best error found anywhere.
        Dim globError As Double
        globError = Double.MaxValue
        For Each m As ClassNonOptimizer_Nbird In work_
            If m.GetGlobalError() < globError Then
                globError = m.GetGlobalError()
            End If
        Next
        For Each m As ClassNonOptimizer_Nbird In work_
            m.SetGlobalError(globError)
        Next
    End Sub

    Public Function Init(ByRef code As String) As String
        ' The first stage parses and compiles; the second builds the workers only if it succeeded.
        Dim c As String = Init_call(code)
        If c <> "" Then
            Return c
        End If
        Return Init_call()
    End Function


    Private Sub ReplaceCode(ByRef code As String)
        ' Matches each Sub or Function from its header up to the next End Sub or End Function;
        ' ReplaceCode_Call rewrites each block.
        Dim r As Regex = New Regex("\b(Sub|Function) +[a-z]((?!\bEnd +(Sub|Function)\b).|\n)+", RegexOptions.IgnoreCase)
        code = r.Replace(code, AddressOf ReplaceCode_Call)
    End Sub

    Private Function ReplaceCode_Call(ByVal tmp As Match) As String
        Dim s1 As String = tmp.Value
        ' Finds loop variables written as "For name =".
        Dim r1 As Regex = New Regex("(?<=\bFor +)[a-z][a-z_\d]*(?= *=)", RegexOptions.IgnoreCase)
        Dim m1 As MatchCollection = r1.Matches(s1)
        Dim d1 = New Dictionary(Of Integer, Match)

        For Each m As Match In m1
            d1.Add(m.Index, m)
        Next

        ' Walks the matches from last to first, so inserted text does not shift the positions of
        ' matches still to be handled.
        Dim i = d1.Count
        Do While i > 0
            i -= 1
            Dim m As Match = d1.ElementAt(i).Value

            ' A variable declared by a Dim with an As clause anywhere in the block is left alone.
            Dim r2 As Regex = New Regex("\bDim.*( " & m.Value & "|," & m.Value & ")\b.* As ", RegexOptions.IgnoreCase)

            If r2.IsMatch(s1) = False Then
                ' For "For k = 1", where k is at index 4 with length 1, Mid(s1, 1, 5) gives "For
                ' k", then " As Integer", then the rest " = 1", giving "For k As Integer = 1".
                s1 = Mid(s1, 1, m.Index + m.Length) & " As Integer" & Mid(s1, m.Index + m.Length + 1, s1.Length - m.Index - m.Length)
            End If

        Loop
        Return s1
    End Function

    Private Sub SetData(ByRef src As Object, ByRef dst As Object, ByRef v As Object)
        ' Late-bound: Nothing fills dst with v, an array copies its first dst.Length elements (so
        ' it must be at least that long), and any other value is broadcast to all elements.
        Dim n As Integer = dst.Length - 1

        If src Is Nothing Then
            For i As Integer = 0 To n
                dst(i) = v
            Next
        ElseIf src.GetType.IsArray Then
            For i As Integer = 0 To n
                dst(i) = src(i)
            Next
        Else
            For i As Integer = 0 To n
                dst(i) = src
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets up from arguments instead of a script; varMax, varMin, varType and initVar may each be
    ''' Nothing, a scalar or an array.
    ''' </summary>
    Public Sub Init(ByVal solvetype As ClassNonlinearOptimizer.SolveType_E, ByVal data(,) As Double, ByVal varCount As Integer, ByVal errorCount As Integer, ByVal sumLoop As Integer, ByVal iterLoop As Integer, ByVal repeatLoop As Integer, ByVal seedCount As Integer, ByVal threadNum As Integer, ByVal randSeed As Integer, ByVal efficError As Double, ByVal stopError As Double, ByRef varMax As Object, ByRef varMin As Object, ByRef varType As Object, ByVal autoDiff As Boolean, ByVal autoUpdate As Boolean, ByVal cloneOther As Boolean, ByVal beta1 As Double, ByVal beta2 As Double, ByVal alpha As Double, ByRef initVar As Object, ByRef other As Object, ByRef errorFun As Type_Optimizer_Fun, ByRef errorJacobiFun As Type_Optimizer_Diff, ByRef updateVarFun As Type_Optimizer_UpdateDx, ByRef normVarFun As Type_Optimizer_NormVar, ByRef targetFun As Type_Optimizer_Target)
        solveType_ = solvetype
        data_ = data

        varCount_ = varCount
        errorCount_ = errorCount

        sumLoop_ = sumLoop
        iterLoop_ = iterLoop
        repeatLoop_ = repeatLoop

        seedCount_ = seedCount

        threadNum_ = threadNum
        randSeed_ = randSeed
        efficError_ = efficError
        stopError_ = stopError
        autoDiff_ = autoDiff
        cloneOther_ = cloneOther
        autoUpdate_ = autoUpdate
        bestOther_ = other

        beta1_ = beta1
        beta2_ = beta2
        alpha_ = alpha

        ReDim varInit_(varCount_ - 1)
        ReDim varMax_(varCount_ - 1)
        ReDim varMin_(varCount_ - 1)
        ReDim varType_(varCount_ - 1)
        ReDim bestVar_(varCount_ - 1)

        SetData(varType, varType_, 0)
        SetData(varMax, varMax_, 10000.0)
        SetData(varMin, varMin_, -10000.0)
        ' Start value used for every variable when initVar is Nothing.
        SetData(initVar, varInit_, 0.12396857412658)

        ptr_errorFun_ = errorFun
        ptr_errorJacobiFun_ = errorJacobiFun
        ptr_updateVarFun_ = updateVarFun
        ptr_normVarFun_ = normVarFun
        ptr_targetFun_ = targetFun

        ' Builds the workers from the settings just stored.
        Init_call()

    End Sub

    Private Sub Norm01MaxMin()
        ' Type-2 variables get the bounds -1..2, and their start is rounded at 0.5, so 0.3 becomes
        ' 0 and 0.5 becomes 1.
        For i As Integer = 0 To varMax_.Length - 1
            If varType_(i) <> 2 Then Continue For
            varMin_(i) = -1
            varMax_(i) = 2
            If varInit_(i) < 0.5 Then varInit_(i) = 0 Else varInit_(i) = 1
        Next
    End Sub

    Private Function Init_call() As String
        Norm01MaxMin()

        Dim i As Integer
        ' Batch size per worker; seedCount_ = 100 with threadNum_ = 6 gives CInt(16.67) = 17.
        Dim seedCount As Integer = CInt(seedCount_ / threadNum_)
        If seedCount = 0 Then seedCount = 1

        Dim ms As String
        ms = RunStart()
        If ms <> "" Then
            Return ms
        End If

        work_.Clear()
        thread_.Clear()
        i = 0
        ' With batches of 17 and 100 seeds, workers start at 0, 17, 34, 51, 68 and 85; the last
        ' takes 100 - 85 = 15, and i = 102 ends the loop. With 90 seeds in batches of 15, i = 90
        ' gives n = 0 and exits.
        Do While i <= seedCount_
            Dim temp As New ClassNonOptimizer_Nbird
            Dim n As Integer
            Dim t As Object

            n = seedCount
            If i + seedCount > seedCount_ Then
                n = seedCount_ - i
                If n < 1 Then Exit Do
            End If

            Select Case solveType_
                Case ClassNonlinearOptimizer.SolveType_E.DogLeg
                    t = New ClassNonOptimizer_DogLeg
                    InitMethod(t, temp, n, i)
                Case ClassNonlinearOptimizer.SolveType_E.Grad
                    t = New ClassNonOptimizer_Grad
                    InitMethod(t, temp, n, i)
                Case ClassNonlinearOptimizer.SolveType_E.LM
                    t = New ClassNonOptimizer_LM
                    InitMethod(t, temp, n, i)
                Case ClassNonlinearOptimizer.SolveType_E.Adam
                    t = New ClassNonOptimizer_Adma
                    InitMethod(t, temp, n, i)
                Case ClassNonlinearOptimizer.SolveType_E.RAdam
                    t = New ClassNonOptimizer_RAdma
                    InitMethod(t, temp, n, i)
                Case ClassNonlinearOptimizer.SolveType_E.NAdam
                    t = New ClassNonOptimizer_Nadam
                    InitMethod(t, temp, n, i)
                Case ClassNonlinearOptimizer.SolveType_E.AMSGrad
                    t = New ClassNonOptimizer_AMSGrad
                    InitMethod(t, temp, n, i)
                Case ClassNonlinearOptimizer.SolveType_E.Adadelta
                    t = New ClassNonOptimizer_Adadelta
                    InitMethod(t, temp, n, i)
                Case ClassNonlinearOptimizer.SolveType_E.GradNoEqu
                    t = New ClassNonOptimizer_Dx_ZoomGD
                    InitMethod(t, temp, n, i)
                Case ClassNonlinearOptimizer.SolveType_E.Fun
                    t = New ClassNonOptimizer_Fun
                    InitMethod(t, temp, n, i)
            End Select

            ' Only the first worker gets varInit_ as an explicit start.
            If i = 0 Then temp.SetInitVar(varInit_)
            work_.Add(temp)
            i += seedCount

        Loop

        Return ""
    End Function

    ''' <summary>
    ''' Hands the settings to solver t and makes worker temp of n seeds over it, seeded by the batch
    ''' start i. The delegates given to Init come first, else the functions of the compiled code;
    ''' where neither is set the solver keeps its own default.
    ''' </summary>
    Private Sub InitMethod(ByRef t As Object, ByRef temp As ClassNonOptimizer_Nbird, ByVal n As Integer, ByVal i As Integer)
        ' Every solver is configured through the ClassNonlinearOptimizer base.
        Dim s As ClassNonlinearOptimizer = t
        s.InitVarSize(varCount_)
        s.SetErrorCount(errorCount_)
        s.SetData(data_)
        s.SetVarMax(varMax_)
        s.SetVarMin(varMin_)
        s.SetVarType(varType_)
        s.SetIterCount(iterLoop_)
        s.SetStopError(stopError_)
        s.SetEfficError(efficError_)
        s.SetCloneOther(cloneOther_)
        ' Two separate CloneOther calls, so with cloneOther_ the solver gets two separate copies.
        s.SetOther(CloneOther(), CloneOther())
        s.SetAutoDiff(autoDiff_)
        ' TypeOf ... Is also matches classes derived from ClassNonOptimizer_Adma.
        If TypeOf t Is ClassNonOptimizer_Adma Then CType(t, ClassNonOptimizer_Adma).SetParameter(alpha_, beta1_, beta2_)

        ' An error function is always set: the delegate if given, otherwise the compiled ErrorFun
        ' through Fun_t.
        If ptr_errorFun_ IsNot Nothing Then s.SetFun(ptr_errorFun_) Else s.SetFun(AddressOf Fun_t)
        If ptr_errorJacobiFun_ IsNot Nothing Then
            s.SetDiff(ptr_errorJacobiFun_)
        ElseIf errorJacobiFun_ IsNot Nothing Then
            s.SetDiff(AddressOf Diff_t)
        End If
        If ptr_updateVarFun_ IsNot Nothing Then
            s.SetUpdateDxFun(ptr_updateVarFun_)
        ElseIf updateVarFun_ IsNot Nothing Then
            s.SetUpdateDxFun(AddressOf UpdateDx_t)
        End If
        If ptr_normVarFun_ IsNot Nothing Then
            s.SetNormVarFun(ptr_normVarFun_)
        ElseIf normVarFun_ IsNot Nothing Then
            s.SetNormVarFun(AddressOf NormVar_t)
        End If
        If ptr_targetFun_ IsNot Nothing Then
            s.SetTarget(ptr_targetFun_)
        ElseIf targetFun_ IsNot Nothing Then
            s.SetTarget(AddressOf Target_t)
        End If
        ' The solver is initialised after all its setters. Each worker's seed is randSeed_ + i, so
        ' batches differ: 20200118 with i = 15 gives 20200133.
        t.Init()

        temp.Init(t, varCount_, n, randSeed_ + i, stopError_, AddressOf UpdateGlobelError, cloneOther_, Me)
    End Sub

    ''' <summary>
    ''' Runs up to sumLoop_ rounds of all workers. It stops early when the best error reaches
    ''' stopError_, after repeatLoop_ rounds in a row without a gain, on StopFun, or when a worker
    ''' reports an error (then GetErrorCode holds it). RunEnd, when defined, and the varName save
    ''' follow a run without error.
    ''' </summary>
    Public Sub Solve()
        ' All run state is reset, so Solve can be called again after Init.
        isRun_ = True
        isStop_ = 0
        errcode_ = ""
        costTime_ = Environment.TickCount
        bestError_ = Double.MaxValue
        For k As Integer = 0 To varCount_ - 1
            bestVar_(k) = varInit_(k)
        Next
        Dim noGain As Integer = 0
        iter_ = 0
        Do While iter_ < sumLoop_ And isStop_ <> -1
            iter_ += 1
            ' The error before this round, used to detect progress.
            Dim lastError As Double = bestError_
            SolveCall()
            ' A worker error records its message and leaves the loop at once, skipping UpdateBest.
            For Each m As ClassNonOptimizer_Nbird In work_
                If m.RunIsError() Then errcode_ = m.GetErrorCode() : Exit Do
            Next
            UpdateBest()
            If bestError_ <= stopError_ Then Exit Do
            ' Only a strict improvement resets the count; with repeatLoop_ = 16, sixteen rounds in
            ' a row without a gain end the run.
            If bestError_ < lastError Then noGain = 0 Else noGain += 1
            If noGain >= repeatLoop_ Then Exit Do
        Loop
        ' Elapsed milliseconds.
        costTime_ = Environment.TickCount - costTime_
        If errcode_ = "" Then
            If runEndFun_ IsNot Nothing AndAlso work_.Count > 0 Then
                Try
                    ' RunEnd is invoked through the first worker's solver, with the final results.
                    CType(work_(0), ClassNonOptimizer_Nbird).GetMethod().RunEnd(runEndFun_, bestVar_, bestError_, iter_, costTime_, bestOther_)
                Catch ex As Exception
                    errcode_ = "RunEnd函数有误"
                End Try
            End If
            SaveVar()
        End If
        isRun_ = False
    End Sub

    Private Sub SolveCall()
        Dim t As ClassNonOptimizer_Nbird

        thread_.Clear()

        For Each m As ClassNonOptimizer_Nbird In work_
            t = m
            t.SetLoopSum(iter_)
            t.SetBestVar(bestVar_)
            t.SetGlobalError(bestError_)
            Dim task As Task
            task = Task.Factory.StartNew(AddressOf t.Solve)
            thread_.Add(task)
        Next

        Task.WaitAll(thread_.ToArray)
    End Sub

    Private Sub UpdateBest()
        Dim visitWork As ClassNonOptimizer_Nbird = Nothing
        For Each m As ClassNonOptimizer_Nbird In work_
            ' Only a strictly smaller error wins, so among equal errors the earlier worker is
            ' kept.
            If m.GetBestError() < bestError_ Then
                bestError_ = m.GetBestError()
                visitWork = m
            End If
        Next
        If visitWork IsNot Nothing Then
            ' Only the winning worker's variables and other object are copied.
            visitWork.GetBestVar(bestVar_)
            visitWork.GetBestOther(bestOther_)
        End If
    End Sub

    Private Sub SaveVar()
        ' Writing needs SetForm and a varName that names an existing matrix; the result is stored
        ' as a 1×varCount_ row.
        If objForm_ Is Nothing Then Return
        If Not objForm_.NameIsApply(varSaveName_) Then Return
        Dim vid As Integer = objForm_.MathIndex(varSaveName_)
        Dim temp As Matrix = objForm_.Math1(vid)
        ReDim temp.K1(0, varCount_ - 1)
        For i As Integer = 0 To varCount_ - 1
            temp.K1(0, i) = bestVar_(i)
        Next
        temp.m = 1
    End Sub

    Public Function IsRun() As Boolean
        Return isRun_
    End Function

    Public Function GetFun(ByVal name As String) As System.Reflection.MethodInfo
        ' The lookup is exact and the keys are lowercase, so pass a lowercase name; the value is
        ' Nothing until InitFun has resolved it.
        If mapFun_.ContainsKey(name) Then
            Return mapFun_.Item(name)
        End If
        Return Nothing
    End Function

    Public Sub AddFun(ByVal name As String)
        ' Names must be registered before Init(code), so InitFun requires and resolves them.
        If mapFun_.ContainsKey(name.ToLower()) = False Then
            mapFun_.Add(name.ToLower(), Nothing)
        End If
    End Sub

    Public Function GetBestOther() As Object
        Return bestOther_
    End Function

End Class
