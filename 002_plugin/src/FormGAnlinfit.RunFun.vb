' Binds a user objective either from a native DLL (LoadDll) or from VB source compiled with cost
' functions appended (CreatDll), then runs nonlinear fitting or equation solving with the chosen
' solver. RunFun is the hub: it refuses re-entry through IsRun, calls an initialisation routine,
' remaps SolveType into the code that Run or a specific solver expects, and afterwards drops the
' delegates and reflection handles. Shared form fields such as Dll_h, DllFun, Asm_Paramter,
' SolveType, A0 and IsRun carry state between these steps. When IsCall is set, the solution A0 and
' the minimum error are written back into FormNumber matrices.
Partial Public Class FormGAnlinfit
    Inherits System.Windows.Forms.Form



#Region "动态编译"

#End Region


#Region "DLL属性"


    '自定义函数句柄


#End Region

#Region "初始化："

    ''' <summary>
    ''' Each export is tried with a capitalised name, then lower case. Problem index 0 prefers Fun1,
    ''' with two argument slots, and falls back to Fun2, with three slots and Dll_IsFun2 True. Index
    ''' 1 needs Fun. Any other index needs Limit, kept in DllFun, and Fun, kept in DLLFun2. If an
    ''' export is missing, the library is freed and False is returned, so Dll_h stays loaded only on
    ''' success.
    ''' </summary>
    Private Function LoadDll(ByRef DllPath As String) As Boolean
        '如果装载了库文件
        Dll_h = LoadLibrary(DllPath)
        If Dll_h = 0 Then
            Return False
        End If
        If ComboBox_SolveProblem.SelectedIndex = 0 Then
            '非线性最小二乘问题
            Dll_Modle = GetProcAddress(Dll_h, "Fun1")
            If Dll_Modle = 0 Then
                Dll_Modle = GetProcAddress(Dll_h, "fun1")
            End If
            If Not (Dll_Modle = 0) Then
                DllFun = System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(Dll_Modle, GetType(Fun1))
                ReDim Asm_Paramter(1)
                Dll_IsFun2 = False
            Else
                Dll_Modle = GetProcAddress(Dll_h, "Fun2")
                If Dll_Modle = 0 Then
                    Dll_Modle = GetProcAddress(Dll_h, "fun2")
                End If
                If Dll_Modle = 0 Then
                    FreeLibrary(Dll_h)
                    Return False
                End If
                DllFun = System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(Dll_Modle, GetType(Fun2))
                ReDim Asm_Paramter(2)
                Dll_IsFun2 = True
            End If
        ElseIf ComboBox_SolveProblem.SelectedIndex = 1 Then
            '方程求解
            Dll_Modle = GetProcAddress(Dll_h, "Fun")
            If Dll_Modle = 0 Then
                Dll_Modle = GetProcAddress(Dll_h, "fun")
            End If

            If Not (Dll_Modle = 0) Then
                DllFun = System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(Dll_Modle, GetType(FunEquation))
                ReDim Asm_Paramter(1)
                Dll_IsFun2 = False
            Else
                FreeLibrary(Dll_h)
                Return False
            End If
        Else
            Dll_Modle = GetProcAddress(Dll_h, "Limit")
            If Dll_Modle = 0 Then
                Dll_Modle = GetProcAddress(Dll_h, "limit")
            End If
            If Not (Dll_Modle = 0) Then
                DllFun = System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(Dll_Modle, GetType(FunEquation))
                ' Dll_Modle is reused, so after this lookup it holds the address of Fun, not
                ' Limit.
                Dll_Modle = GetProcAddress(Dll_h, "Fun")
                If Dll_Modle = 0 Then
                    Dll_Modle = GetProcAddress(Dll_h, "fun")
                End If
                If Dll_Modle = 0 Then
                    FreeLibrary(Dll_h)
                    Return False
                End If
                DLLFun2 = System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(Dll_Modle, GetType(FunMinValue))
                ReDim Asm_Paramter(1)
                ReDim Asm_DiffParamters(0)
                Dll_IsFun2 = True
            Else
                FreeLibrary(Dll_h)
                Return False
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Appends cost functions to s, which is also changed in place because it is ByRef. CostFun.vb
    ''' in the application folder is used only if its text contains costfun in any case. Text from
    ''' an apostrophe to the end of the line is removed, and each whole-word Private becomes Public,
    ''' so GetMethod's default public lookup in CreatDll finds the methods. Otherwise a default pair
    ''' is added: CostFun returns x*x and CostDFun returns x+x; for example, x=3 gives 9 and 6.
    ''' </summary>
    Private Function Code_Add_CostFun(ByRef s As String) As String
        Dim path As String = FormNumber.ApplicationDirectoryName & "CostFun.vb"
        If My.Computer.FileSystem.FileExists(path) Then
            path = My.Computer.FileSystem.ReadAllText(path, System.Text.Encoding.UTF8)
            If path.ToLower.IndexOf("costfun") <> -1 Then
                Dim p As New System.Text.RegularExpressions.Regex("'.*")
                path = p.Replace(path, "")
                p = New System.Text.RegularExpressions.Regex("\bPrivate\b")
                path = p.Replace(path, "Public")
                s &= vbCrLf & path
                Return s
            End If
        End If
        s &= vbCrLf & "Public Function CostFun(ByRef x As Double, ByRef index As Integer, ByRef Type_ As Byte) As Double"
        s &= vbCrLf & "Return x * x "
        s &= vbCrLf & "End Function"
        s &= vbCrLf & "Public Function CostDFun(ByRef x As Double, ByRef index As Integer, ByRef Type_ As Byte) As Double"
        s &= vbCrLf & "Return x + x"
        s &= vbCrLf & "End Function"
        Return s
    End Function

    ''' <summary>
    ''' Any non-empty string from RunVBCode counts as a compile failure. The methods are then taken
    ''' from type RunC.Test, and the cost combo index becomes the third CostFun argument, Type_.
    ''' GetMethod returns Nothing instead of throwing for an absent name, so the Catch chiefly
    ''' covers a missing type or an index that does not fit in a Byte.
    ''' </summary>
    Private Function CreatDll(ByRef code As String) As Boolean
        code = Code_Add_CostFun(code)
        If Not (ModuleFun.RunVBCode(code, Asm, "").Length = 0) Then
            Return False
        End If
        Try
            ClassType = Asm.GetType("RunC.Test")
            Asm_Diff = ClassType.GetMethod("Diff")
            Asm_Fun = ClassType.GetMethod("Fun")
            Asm_CostFun = ClassType.GetMethod("CostFun")
            Asm_Cost_DFun = ClassType.GetMethod("CostDFun")
            Dim itype As Byte = ComboBox_CostFun.SelectedIndex
            Asm_CostParamters(2) = itype
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Every FormNumber matrix name is listed as a source for x, the bounds and the start values.
    ''' ComboBox_x is defaulted only after it is filled, because SelectedIndex 0 needs an item.
    ''' LoadCostFun runs last so the cost list is complete.
    ''' </summary>
    Private Sub FormGAnlinfit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If ComboBox_a_Max.Text = "" Then ComboBox_a_Max.SelectedIndex = 0
        If ComboBox_aMin.Text = "" Then ComboBox_aMin.SelectedIndex = 0
        If ComboBox_a0.Text = "" Then ComboBox_a0.SelectedIndex = 0
        If ComboBox_a_Name.Text = "" Then ComboBox_a_Name.SelectedIndex = 0
        If ComboBox_Error.Text = "" Then ComboBox_Error.SelectedIndex = 0
        If ComboBox_x_Name.Text = "" Then ComboBox_x_Name.SelectedIndex = 0
        ComboBox_SolveType.SelectedIndex = 11
        For i As Int32 = 0 To FormNumber.Math1.Length - 1
            ComboBox_x.Items.Add(FormNumber.Math1(i).Name)
            ComboBox_aMin.Items.Add(FormNumber.Math1(i).Name)
            ComboBox_a_Max.Items.Add(FormNumber.Math1(i).Name)
            ComboBox_a0.Items.Add(FormNumber.Math1(i).Name)
        Next
        ComboBox_SolveE.SelectedIndex = 2
        If ComboBox_x.Text = "" Then ComboBox_x.SelectedIndex = 0

        TopMost = FormNumber.TopMost
        TopLevel = True
        ComboBox_SolveProblem.SelectedIndex = 0
        ComboBox_Penalt.SelectedIndex = 0
        LoadCostFun()
    End Sub


    ''' <summary>
    ''' The cost list comes from the Case labels of CostFun in CostFun.vb. The text after Function
    ''' CostFun( is cut before the first End Function, and each case-digit line contributes the text
    ''' after its apostrophe, or *** if that text is absent or empty. The list position, not the
    ''' number after Case, is what CreatDll passes as Type_. The custom entry is always added last.
    ''' </summary>
    Private Sub LoadCostFun()
        Dim s As String = FormNumber.ApplicationDirectoryName & "CostFun.vb"
        If My.Computer.FileSystem.FileExists(s) Then
            s = My.Computer.FileSystem.ReadAllText(s, System.Text.Encoding.UTF8)
            Dim p As New System.Text.RegularExpressions.Regex("(?i)(?<=Function +CostFun *\()(.|\n)+")
            s = p.Match(s).Value
            p = New System.Text.RegularExpressions.Regex("(?i)(.|\n)(?=End +function)")
            If p.IsMatch(s) Then
                ' Mid is 1-based, so Mid(s,1,index) keeps the first index characters and drops the
                ' single character matched just before End Function.
                Dim index As Integer = p.Matches(s)(0).Index
                s = Mid(s, 1, index)
                p = New System.Text.RegularExpressions.Regex("(?i)\bcase +\d.+")
                For Each obj As System.Text.RegularExpressions.Match In p.Matches(s)
                    Dim ss As String = obj.Value
                    index = ss.IndexOf("'")
                    If Not (index = -1) Then
                        ' For Case 1 'abs the apostrophe is at 0-based 7, so Mid(ss, 9, 3) gives
                        ' abs.
                        ss = Mid(ss, index + 2, ss.Length - index - 1)
                        If ss = "" Then ss = "***"
                    Else
                        ss = "***"
                    End If
                    ComboBox_CostFun.Items.Add(ss)
                Next
            End If
        End If
        ComboBox_CostFun.Items.Add("自定义...")
        ComboBox_CostFun.SelectedIndex = 0
    End Sub

#End Region

#Region "求解问题："
    ''' <summary>
    ''' RunFun returns at once while IsRun is nonzero, so clearing it also allows a new run to
    ''' start.
    ''' </summary>
    Private Sub Button_Stop_Click(sender As Object, e As EventArgs) Handles Button_Stop.Click
        IsRun = 0
    End Sub

    ''' <summary>
    ''' Returns 0 without running when a run is already flagged or initialisation fails, and 1
    ''' otherwise. Problem index 0 means fitting; every other index means equation solving.
    ''' CheckBox_C selects the native-DLL routines. Exceptions from the LM and ASG branches are
    ''' swallowed, so cleanup and the result copy still happen.
    ''' </summary>
    Public Function RunFun(ByVal Name1 As String, ByVal Name2 As String) As Integer


        If IsRun Then Return 0
        IsData = 0
        Dll_h = 0

        If ComboBox_SolveProblem.SelectedIndex = 0 Then

            '函数逼近
            If Initialization() Then
                IsData = 1
                IsRun = 1

                If CheckBox_C.Checked Then
                    Asm_Paramter(0) = PMath.K1
                    penalty = 1
                    Select Case SolveType
                        Case 1, 2
                            FunG_DLL()
                        Case 3
                            Try
                                LM_Fun2_DLL()
                            Catch ex As Exception

                            End Try
                        Case 4
                            Try
                                LM_Fun2_DLL()
                            Catch ex As Exception

                            End Try
                        Case 5, 6
                            ASG_Dll()
                        Case Else
                            ' Other solvers are forced to an even code and shifted by 40 for Run,
                            ' so 7 becomes 8 and then 48.
                            If SolveType Mod 2 = 1 Then SolveType += 1
                            SolveType += 40
                            Run()
                    End Select
                    FreeLibrary(Dll_Modle)
                    FreeLibrary(Dll_h)
                Else
                    Asm_DiffParamters(0) = PMath.K1
                    Asm_Paramter(0) = PMath.K1
                    Select Case SolveType
                        Case 1, 2
                            FunG()
                        Case 3
                            Try
                                LM_Fun()
                            Catch ex As Exception

                            End Try
                        Case 4
                            Try
                                LM_Fun2()
                            Catch ex As Exception

                            End Try
                        Case 5
                            ASG(0)
                        Case 6
                            ASG(1)
                        Case Else
                            Run()
                    End Select
                End If

                IsRun = 0
                Asm_Diff = Nothing
                Asm_Fun = Nothing
                Asm = Nothing

                If Not IsCall Then MessageBox.Show("拟合结束", "提示")
            Else
                Return 0
            End If
        Else
            ' 方程求解

            If Initialization2() Then
                IsData = 1
                IsRun = 1
                ' For equations the code is shifted by 20, and odd results from 21 to 31 are
                ' rounded up. So 1 and 2 both reach 22, and 3 and 4 both reach 24; codes from 32
                ' upward pass unchanged.
                SolveType += 20
                If SolveType = 21 Then SolveType = 22
                If SolveType = 23 Then SolveType = 24
                If SolveType = 25 Then SolveType = 26
                If SolveType = 27 Then SolveType = 28
                If SolveType = 29 Then SolveType = 30
                If SolveType = 31 Then SolveType = 32
                If CheckBox_C.Checked Then
                    Select Case SolveType
                        Case 22
                            FunG_DLL()
                        Case 24
                            Try
                                LM_Fun_Equation_DLL()
                            Catch ex As Exception

                            End Try
                        Case 26
                            Try
                                ASG_Equation_Dll()
                            Catch ex As Exception

                            End Try
                        Case Else
                            ' Remaining solvers get another 100 for Run, so 8 becomes 28 and then
                            ' 128.
                            SolveType += 100
                            Run()
                    End Select

                    ' The delegates wrap function pointers inside the library, so they are
                    ' released before FreeLibrary.
                    If (Dll_IsFun2) Then DLLFun2 = Nothing
                    DllFun = Nothing
                    FreeLibrary(Dll_h)
                Else
                    Select Case SolveType
                        Case 22
                            FunG()
                        Case 24
                            Try
                                LM_Fun_Equation()
                            Catch ex As Exception

                            End Try

                        Case 26
                            Try
                                ASG_Equation()
                            Catch ex As Exception

                            End Try
                        Case Else
                            Run()
                    End Select
                    '当列数比较多的时候
                    If VarNumber < A0.Length Then
                        ReDim Preserve A0(VarNumber - 1)
                    End If
                End If


                IsRun = 0
                Asm_Diff = Nothing
                Asm_Fun = Nothing
                Asm = Nothing
                If Not IsCall Then MessageBox.Show("求解结束", "提示")
            Else
                Return 0
            End If
        End If
        ' A0 becomes a 1-by-n row of matrix Name1. If Name2 is given, its element (0,0) gets the
        ' minimum error parsed from Label_MinEr. Name2's K1 is not resized, so it must already
        ' hold that element, and CDbl throws on a non-numeric label.
        If IsCall Then
            Dim index As Integer
            index = FormNumber.MathIndex(Name1)
            ReDim FormNumber.Math1(index).K1(0, A0.Length - 1)
            FormNumber.Math1(index).m = 1
            Dim i As Int32
            For i = 0 To A0.Length - 1
                FormNumber.Math1(index).K1(0, i) = A0(i)
            Next
            FormNumber.显示矩阵(FormNumber.Math1(index).K1, 1, index)
            If Not (Name2 = "") Then
                index = FormNumber.MathIndex(Name2)
                FormNumber.Math1(index).m = 1
                FormNumber.Math1(index).K1(0, 0) = CDbl(Label_MinEr.Text)
                FormNumber.显示矩阵(FormNumber.Math1(index).K1, 1, index)
            End If
        End If
        Return 1
    End Function

    Private Sub Button_Run_Click(sender As Object, e As EventArgs) Handles Button_Run.Click
        RunFun("", "")
    End Sub

    ''' <summary>
    ''' Work arrays are sized from the parameter count A_Max.Length and from the row count: JackM+1
    ''' for equation codes above 20, PMath.m otherwise. Codes 1 and 2 go to the DLL fitter; any
    ''' other code, such as 22, goes to the DLL equation solver. penalty and Constant are new
    ''' locals, 0 and False, that hide the form's penalty field. A Random seeded from the tick count
    ''' varies each run.
    ''' </summary>
    Private Sub FunG_DLL()

        Dim Xmax(0) As Double
        Dim X0(0) As Double
        Dim E(0) As Double
        Dim A(0) As Double

        Dim ColumnN As Int32 = A_Max.Length - 1
        Dim RowN As Int32
        If SolveType > 20 Then
            RowN = JackM
        Else
            RowN = PMath.m - 1
        End If
        ReDim Xmax(ColumnN)
        ReDim X0(ColumnN)
        ReDim E(RowN)

        Try
            Dim penalty As Double
            Dim Constant As Boolean
            If SolveType = 1 Or SolveType = 2 Then
                ReDim A(PMath.m - 1)
                Gradient_nlinFit2_DLL(A, X0, A0, Xmax, E, LoopSum, penalty, Constant, New Random(Environment.TickCount))
            Else
                ReDim A(JackM)
                Gradient_Equal_Dll(A, X0, A0, Xmax, E, LoopSum, penalty, Constant, New Random(Environment.TickCount))
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Sizing matches FunG_DLL. Codes 1 and 2 pick separate non-DLL fitters, which take X0 before
    ''' A, and other codes pick the non-DLL equation solver; exceptions end the routine silently.
    ''' </summary>
    Private Sub FunG()

        Dim Xmax(0) As Double
        Dim X0(0) As Double
        Dim E(0) As Double
        Dim A(0) As Double

        Dim ColumnN As Int32 = A_Max.Length - 1
        Dim RowN As Int32
        If SolveType > 20 Then
            RowN = JackM
        Else
            RowN = PMath.m - 1
        End If
        ReDim Xmax(ColumnN)
        ReDim X0(ColumnN)
        ReDim E(RowN)

        Try
            Dim penalty As Double
            Dim Constant As Boolean
            If SolveType = 1 Then
                ReDim A(PMath.m - 1)
                Gradient_nlinFit(X0, A, A0, Xmax, E, LoopSum, penalty, Constant, New Random(Environment.TickCount))
            ElseIf SolveType = 2 Then
                ReDim A(PMath.m - 1)
                Gradient_nlinFit2(X0, A, A0, Xmax, E, LoopSum, penalty, Constant, New Random(Environment.TickCount))
            Else
                ReDim A(JackM)
                Gradient_Equal(A, X0, A0, Xmax, E, LoopSum, penalty, Constant, New Random(Environment.TickCount))
            End If
        Catch ex As Exception

        End Try


    End Sub

#End Region

End Class
