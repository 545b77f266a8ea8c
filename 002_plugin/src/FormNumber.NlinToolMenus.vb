' Implements the calculator's solver and random-data commands plus the handlers behind its toolbar
' and menu items. Command arguments arrive as text. Each one may name a stored symbol or matrix
' variable: GetSymIndex/SymValue_ or getSymMatrix turn it into a value before it is checked.
' nlinTool fills a fresh FormGAnlinfit from those values, runs it and reports the outcome through
' ShowMatrix. The random generators write their results into the matrix display or into the symbol
' named by Names(0). Menu handlers branch on ToolStripComboBox_Type: index 0 works on the matrix
' stores and RichTextBox_math1, and other indexes work on the plural data and RichTextBox_express.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves and range-checks every option, then drives FormGAnlinfit through its controls and
    ''' RunFun. Any bad option skips the form entirely and reports 0.
    ''' </summary>
    Private Sub nlinTool(ByVal FunExpress As String, _
           ByVal X_Name As String, ByVal X_Data As String, ByVal a_Name As String, ByVal a0 As String, ByVal aMax As String, ByVal aMin As String, _
           ByRef DllPath As String, ByVal LimitCode As String, ByVal VBCode As String, ByVal SolveMainType As String, ByVal damp As String, ByVal SolveType As String, ByVal EquationType As String, ByVal Factor As String, ByVal BirdSum As String, ByVal LoopAll As String, ByVal LoopIn As String, Error_ As String)
        Dim SolveTypeInt, EquationTypeInt, BirdSumInt, N, FactorInt, LoopAllInt, LoopInInt As Integer
        Dim ErrorDouble, AdampDouble As Double
        Dim IsOK As Integer

        Dim xi As Integer
        Dim Oldans As String = ""

        ' For FunExpress, X_Name and X_Data, text that names a symbol variable is replaced by that
        ' symbol's first stored value; any other text is used literally.
        If FunExpress <> "" Then
            xi = GetSymIndex(FunExpress)
            If xi <> -1 Then
                FunExpress = SymValue_.Item(xi).ArryValue.Item(0)
            End If
        End If
        If X_Name <> "" Then
            xi = GetSymIndex(X_Name)
            If xi <> -1 Then
                X_Name = SymValue_.Item(xi).ArryValue.Item(0)
            End If
        End If
        If X_Data <> "" Then
            xi = GetSymIndex(X_Data)
            If xi <> -1 Then
                X_Data = SymValue_.Item(xi).ArryValue.Item(0)
            End If
        End If
        ' a_Name is the only required argument: an empty value jumps straight to ERR0 with IsOK 0.
        If a_Name = "" Then
            IsOK = 0
            GoTo ERR0
        End If
        xi = GetSymIndex(a_Name)
        If xi <> -1 Then
            a_Name = SymValue_.Item(xi).ArryValue.Item(0)
        End If
        ' Numeric options pass through getSymMatrix, so each may be a literal or a variable name.
        ' SolveMainType must be 1 to 3 and becomes combo index 0 to 2; when it is empty the index
        ' stays 0.
        If SolveMainType <> "" Then
            SolveMainType = getSymMatrix(SolveMainType)
            Try
                SolveTypeInt = CInt(SolveMainType)
                If SolveTypeInt > 3 Or SolveTypeInt < 1 Then
                    IsOK = 0
                    GoTo ERR0
                End If
                SolveTypeInt = SolveTypeInt - 1
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        End If
        ' SolveType accepts 1 to 13 and becomes index 0 to 12 for ComboBox_SolveType. When it is
        ' empty the index defaults to 11, the twelfth entry.
        If SolveType <> "" Then
            SolveType = getSymMatrix(SolveType)
            Try
                EquationTypeInt = CInt(SolveType)
                If EquationTypeInt > 13 Or EquationTypeInt < 1 Then
                    IsOK = 0
                    GoTo ERR0
                End If
                EquationTypeInt = EquationTypeInt - 1
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        Else
            EquationTypeInt = 11
        End If
        ' EquationType accepts 1 or 2 and becomes index 0 or 1 for ComboBox_SolveE. When it is
        ' empty the index stays 0.
        If EquationType <> "" Then
            EquationType = getSymMatrix(EquationType)
            Try
                BirdSumInt = CInt(EquationType)
                If BirdSumInt > 2 Or BirdSumInt < 1 Then
                    IsOK = 0
                    GoTo ERR0
                End If
                BirdSumInt = BirdSumInt - 1
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        End If
        ' damp and Error_ are only checked to parse as numbers, with no range. The form later
        ' receives the parsed value's ToString, so "1e-3" arrives as "0.001".
        If damp <> "" Then
            damp = getSymMatrix(damp)
            Try
                AdampDouble = CDbl(damp)
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        End If
        If Error_ <> "" Then
            Error_ = getSymMatrix(Error_)
            Try
                ErrorDouble = CDbl(Error_)
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        End If
        ' BirdSum must be an integer from 1 to 10000; it later sets NumericUpDown_Nbird.
        If BirdSum <> "" Then
            BirdSum = getSymMatrix(BirdSum)
            Try
                N = CInt(BirdSum)
                If N < 1 Or N > 10000 Then
                    IsOK = 0
                    GoTo ERR0
                End If
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        End If


        ' Factor must be an integer from 1 to 10000; it later sets NumericUpDown_MMax.
        If Factor <> "" Then
            Factor = getSymMatrix(Factor)
            Try
                FactorInt = CInt(Factor)
                If FactorInt < 1 Or FactorInt > 10000 Then
                    IsOK = 0
                    GoTo ERR0
                End If
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        End If
        If BirdSum <> "" Then
            BirdSum = getSymMatrix(BirdSum)
            Try
                N = CInt(BirdSum)
                If N < 1 Or N > 10000 Then
                    IsOK = 0
                    GoTo ERR0
                End If
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        End If
        ' LoopAll allows 1 to 1000000 and LoopIn allows 1 to 100000, matching
        ' NumericUpDown_LoopSum and NumericUpDown_LoopSum2.
        If LoopAll <> "" Then
            LoopAll = getSymMatrix(LoopAll)
            Try
                LoopAllInt = CInt(LoopAll)
                If LoopAllInt < 1 Or LoopAllInt > 1000000 Then
                    IsOK = 0
                    GoTo ERR0
                End If
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        End If
        If LoopIn <> "" Then
            LoopIn = getSymMatrix(LoopIn)
            Try
                LoopInInt = CInt(LoopIn)
                If LoopInInt < 1 Or LoopInInt > 100000 Then
                    IsOK = 0
                    GoTo ERR0
                End If
            Catch ex As Exception
                IsOK = 0
                GoTo ERR0
            End Try
        End If
        ' After the symbol lookup, text that is the path of an existing file is replaced by that
        ' file's contents, read in the system default encoding. Any other text is taken as the
        ' constraint code itself.
        If LimitCode <> "" Then
            xi = GetSymIndex(LimitCode)
            If xi <> -1 Then
                LimitCode = SymValue_.Item(xi).ArryValue.Item(0)
            End If
            If My.Computer.FileSystem.FileExists(LimitCode) = True Then
                LimitCode = My.Computer.FileSystem.ReadAllText(LimitCode, System.Text.Encoding.Default)
            End If
        End If
        ' DllPath takes precedence: when it is non-empty, VBCode is never resolved and FunExpress
        ' is not given to the form. Because DllPath is ByRef, the caller's variable receives the
        ' resolved path.
        If DllPath <> "" Then
            xi = GetSymIndex(DllPath)
            If xi <> -1 Then
                DllPath = SymValue_.Item(xi).ArryValue.Item(0)
            End If
        ElseIf VBCode <> "" Then
            xi = GetSymIndex(VBCode)
            If xi <> -1 Then
                VBCode = SymValue_.Item(xi).ArryValue.Item(0)
            End If
            If My.Computer.FileSystem.FileExists(VBCode) = True Then
                VBCode = My.Computer.FileSystem.ReadAllText(VBCode, System.Text.Encoding.Default)
            End If
        End If
        ' DoEvents lets pending window messages from showing the form run before its controls are
        ' filled.
        Dim f1 As New FormGAnlinfit
        f1.Show()

        Application.DoEvents()
        If X_Name <> "" Then
            f1.ComboBox_x_Name.Text = X_Name
        End If
        If X_Data <> "" Then
            f1.ComboBox_x.Text = X_Data
        End If
        If a_Name <> "" Then
            f1.ComboBox_a_Name.Text = a_Name
        End If
        If a0 <> "" Then
            f1.ComboBox_a0.Text = a0
        End If
        If aMax <> "" Then
            f1.ComboBox_a_Max.Text = aMax
        End If
        If aMin <> "" Then
            f1.ComboBox_aMin.Text = aMin
        End If
        If damp <> "" Then
            f1.ComboBox_Penalt.Text = AdampDouble.ToString
        End If

        ' These three indexes are always assigned, so omitted options select 0, 0 and 11.
        f1.ComboBox_SolveProblem.SelectedIndex = SolveTypeInt
        f1.ComboBox_SolveE.SelectedIndex = BirdSumInt
        f1.ComboBox_SolveType.SelectedIndex = EquationTypeInt
        If Factor <> "" Then
            f1.NumericUpDown_MMax.Value = FactorInt
        End If
        If BirdSum <> "" Then
            f1.NumericUpDown_Nbird.Value = N
        End If
        If LoopAll <> "" Then
            f1.NumericUpDown_LoopSum.Value = LoopAllInt
        End If
        If LoopIn <> "" Then
            f1.NumericUpDown_LoopSum2.Value = LoopInInt
        End If
        If Error_ <> "" Then
            f1.ComboBox_Error.Text = ErrorDouble.ToString
        End If
        ' The constraint box is always overwritten, and is left empty when no LimitCode was given.
        f1.RichTextBox_Limit.Text = LimitCode
        If DllPath <> "" Then
            f1.CheckBox_C.Checked = True
            f1.ComboBox_DllPath.Text = DllPath
        Else
            f1.RichTextBox_Code.Text = VBCode
            f1.ComboBox_Express.Text = FunExpress
        End If
        ' Names(0) is the result variable. A second Names entry is passed to RunFun as the
        ' previous answer; otherwise an empty string is passed. IsCall is set before RunFun, and
        ' RunFun's return value becomes IsOK.
        If Names.Length <> 1 Then
            Oldans = Names(1)
        End If
        f1.IsCall = True
        IsOK = f1.RunFun(Names(0), Oldans)
        f1.Dispose()
' Both paths end here. Validation failures arrive with IsOK 0 and a finished run arrives with
' RunFun's result; either value is shown through ShowMatrix with mode 2.
ERR0:
        Me.ShowMatrix(IsOK, 2)
    End Sub
    ''' <summary>
    ''' Produces n0 random values between MinA0 and MaxA0 whose total is SumA0, shown as a 1-row
    ''' matrix. Each unparsable argument reports its position (1 to 4) and exits.
    ''' </summary>
    Private Sub RandSum(ByVal SumA0 As String, ByVal n0 As String, ByVal MinA0 As String, ByVal MaxA0 As String)
        ' The call counter is added to TickCount for the seed, so two calls within the same tick
        ' still get different sequences.
        Static myN As Integer
        Dim SumA0Double, MinA0Double, MaxA0Double, AllSumDouble As Double
        Dim xD(0, 0) As Double
        Dim i, N As Integer
        Dim r As Random
        myN += 1
        SumA0 = getSymMatrix(SumA0)
        Try
            SumA0Double = CDbl(SumA0)
        Catch ex As Exception
            DispContant("第1个参数有误", False)
            Exit Sub
        End Try
        n0 = getSymMatrix(n0)
        Try
            N = CInt(n0)
            If N < 1 Then
                DispContant("第2个参数有误", False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第2个参数有误", False)
            Exit Sub
        End Try
        MinA0 = getSymMatrix(MinA0)
        Try
            MinA0Double = CDbl(MinA0)
        Catch ex As Exception
            DispContant("第3个参数有误", False)
            Exit Sub
        End Try
        MaxA0 = getSymMatrix(MaxA0)
        Try
            MaxA0Double = CDbl(MaxA0)
        Catch ex As Exception
            DispContant("第4个参数有误", False)
            Exit Sub
        End Try
        ' Reversed bounds are swapped, with AllSumDouble used as the temporary.
        If MaxA0Double < MinA0Double Then
            AllSumDouble = MaxA0Double
            MaxA0Double = MinA0Double
            MinA0Double = AllSumDouble
        End If
        ' A result exists only when N*Min ≤ Sum ≤ N*Max. For example, N=3, Min=2, Max=5 accepts
        ' totals from 6 to 15.
        If N * MinA0Double > SumA0Double Then
            DispContant("不能找到满足条件的数据", False)
            Exit Sub
        End If
        If N * MaxA0Double < SumA0Double Then
            DispContant("不能找到满足条件的数据", False)
            Exit Sub
        End If
        ' From here N is the upper index, so xD has 1 row and N+1 columns.
        N -= 1
        ReDim xD(0, N)
        ' With equal bounds every value is that bound; the feasibility checks have already forced
        ' Sum to equal count times the bound.
        If MaxA0Double = MinA0Double Then
            For i = 0 To N
                xD(0, i) = MaxA0Double
            Next
        Else
            ' MaxA0Double now holds the width of the range. Draws fall in [0, width), and up to
            ' three rounds are tried if every draw comes out 0.
            MaxA0Double -= MinA0Double
            r = New Random(Environment.TickCount + myN)
            AllSumDouble = 0
            For i = 0 To N
                xD(0, i) = r.NextDouble * MaxA0Double
                AllSumDouble += xD(0, i)
            Next
            If AllSumDouble = 0 Then
                For i = 0 To N
                    xD(0, i) = r.NextDouble * MaxA0Double
                    AllSumDouble += xD(0, i)
                Next
                If AllSumDouble = 0 Then
                    For i = 0 To N
                        xD(0, i) = r.NextDouble * MaxA0Double
                        AllSumDouble += xD(0, i)
                    Next
                    If AllSumDouble = 0 Then
                        DispContant("不能找到满足条件的数据", False)
                        Exit Sub
                    End If
                End If
            End If
            ' The draws are scaled by k = (Sum − count·Min) / total of the draws, then Min is
            ' added, so the values add up to Sum. Example: Sum 10, two values, Min 1, width 5,
            ' draws 2 and 3 give k = 8/5 = 1.6 and values 4.2 and 5.8.
            SumA0Double = (SumA0Double - (N + 1) * MinA0Double) / AllSumDouble
            For i = 0 To N
                xD(0, i) = xD(0, i) * SumA0Double + MinA0Double
            Next
        End If
        ShowMatrix(xD, 0)
    End Sub

    ''' <summary>
    ''' Builds a random string of n characters from a pool and appends it as a new value of the
    ''' symbol named Names(0).
    ''' </summary>
    Private Sub RandSym(ByVal n0 As String, ByVal t0 As String, ByVal s As String)
        Dim i, n, Tmpn As Integer
        Dim t(0) As String
        ' Length defaults to 9. A value outside 1 to 1000000, or text TryParse rejects (which
        ' leaves n at 0), exits silently.
        If n0 = "" Then
            n = 9
        Else
            n0 = getSymMatrix(n0)
            Integer.TryParse(n0, n)
            If n > 1000000 OrElse n < 1 Then
                Exit Sub
            End If
        End If
        ' Slot 0 of t is never drawn. The characters of s fill slots 1 upward, so custom
        ' characters join the pool.
        If s <> "" Then
            Tmpn = s.Length
            ReDim t(Tmpn)
            For i = 1 To Tmpn
                t(i) = Mid(s, i, 1)
            Next
        End If
        ' Character-set code defaults to 7; unparsable text leaves it 0.
        If t0 = "" Then
            Tmpn = 7
        Else
            t0 = getSymMatrix(t0)
            Integer.TryParse(t0, Tmpn)
        End If
        ' After Mod 8, a code above 3 adds digits, a code above 1 adds A–Z and is then reduced to
        ' its parity, and an odd remainder adds a–z. So 5 or 7 gives all three sets, 4 or 6 gives
        ' digits and uppercase, 3 gives both letter sets, 2 gives uppercase, 1 gives lowercase,
        ' and 0 or a negative code gives only s.
        Tmpn = Tmpn Mod 8
        Dim Ts, Ti As Integer
        If Tmpn > 3 Then
            Ts = t.Length
            ' Makes room for the ten entries 0 through 9.
            ReDim Preserve t(Ts + 9)
            For i = 0 To 9
                t(Ts) = i.ToString
                Ts += 1
            Next
        End If
        If Tmpn > 1 Then
            Ts = t.Length
            ' The new upper bound Ts+25 gives exactly 26 new slots for codes 65 to 90.
            ReDim Preserve t(Ts + 25)
            For i = 65 To 90
                t(Ts) = Chr(i)
                Ts += 1
            Next
            Tmpn = Tmpn Mod 2
        End If
        If Tmpn = 1 Then
            Ts = t.Length
            ReDim Preserve t(Ts + 25)
            For i = 97 To 122
                t(Ts) = Chr(i)
                Ts += 1
            Next
        End If
        Static MyN As Integer
        Dim MyMath As System.Text.StringBuilder
        Dim MyR As Random
        ' A length of 1 means only the unused slot exists, so nothing is generated. Next(1,
        ' Tmpn+1) picks slots 1 to Tmpn evenly, so a character present twice in the pool is drawn
        ' twice as often.
        If t.Length <> 1 Then
            MyN += 1
            MyMath = New Text.StringBuilder
            MyR = New Random(Environment.TickCount + MyN)
            Tmpn = t.Length - 1
            For i = 1 To n
                Ti = MyR.Next(1, Tmpn + 1)
                MyMath.Append(t(Ti))
            Next
            ' The string is added to the value list of Names(0)'s symbol, then DispSyms shows that
            ' symbol.
            i = SymIndex(Names(0))
            SymValue_.Item(i).ArryValue.Add(MyMath.ToString)
            DispSyms(i)
        End If
    End Sub
    ''' <summary>
    ''' The argument must name a matrix variable. Its K1 data goes to ModuleFun.SumAddCol, which
    ''' fills xD, and xD is shown as the result.
    ''' </summary>
    Private Sub SumAddCol(ByVal x As String)
        Dim xD(0, 0) As Double
        Dim xi As Integer
        xi = GetMathIndex(x)
        If xi = -1 Then
            DispContant("参数必须为矩阵变量", False)
            Exit Sub
        End If
        ModuleFun.SumAddCol(Math1(xi).K1, xD)
        ShowMatrix(xD, 0)
    End Sub
    ''' <summary>
    ''' Follows the same pattern as SumAddCol, delegating to ModuleFun.ReverseCol.
    ''' </summary>
    Private Sub ReverseCol(ByVal x As String)
        Dim xi As Integer
        Dim xD(0, 0) As Double
        xi = GetMathIndex(x)
        If xi = -1 Then
            DispContant("参数必须为矩阵变量", False)
            Exit Sub
        End If
        ModuleFun.ReverseCol(Math1(xi).K1, xD)
        ShowMatrix(xD, 0)
    End Sub
    ''' <summary>
    ''' ImportData's flag is True unless the type combo is at index 1. A return of -1 shows a
    ''' data-format error.
    ''' </summary>
    Private Sub 导入ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导入ToolStripMenuItem2.Click
        Dim Names(0) As String
        If ImportData(Names, ToolStripComboBox_Type.SelectedIndex <> 1, "*.stream;*.txt|*.stream;*.txt") = -1 Then
            MessageBox.Show("数据格式有误")
        End If
    End Sub
    ''' <summary>
    ''' Index 0 saves all matrix data; other modes save the "plural" data.
    ''' </summary>
    Private Sub 导出ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出ToolStripMenuItem2.Click
        If ToolStripComboBox_Type.SelectedIndex = 0 Then
            SaveData(New String() {"all"})
            RichTextBox_math1.AppendText(vbCrLf)
        Else
            SaveData(New String() {"plural"})
            ' SaveData's message (DispContant) goes to the command box in this mode too.
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_express.AppendText(vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' Lists the variables of whichever mode the type combo selects.
    ''' </summary>
    Private Sub 显示全部变量ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示全部变量ToolStripMenuItem2.Click
        If ToolStripComboBox_Type.SelectedIndex = 0 Then
            ShowAllMatrixVar()
            RichTextBox_math1.AppendText(vbCrLf)
        Else
            ShowAllPluralVar()
        End If
    End Sub
    ''' <summary>
    ''' Clears the variables of the current mode only.
    ''' </summary>
    Private Sub 清空全部变量ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空全部变量ToolStripMenuItem.Click
        System.GC.Collect()
        Dim i As Integer
        If ToolStripComboBox_Type.SelectedIndex = 0 Then
            ' Object variables from index 1 are disposed before their list entries are removed.
            For i = 1 To ObjVar_.Count - 1
                DisposeObj(ObjVar_.Item(i))
            Next
            ' Item 0 of each store stays: it is the unnamed entry Load_Main adds for the one-entry rule.
            SymValue_.RemoveRange(1, SymValue_.Count - 1)
            ObjVar_.RemoveRange(1, ObjVar_.Count - 1)
            ' Math1 is rebuilt as a single 1×1 zero matrix named ans with m set to 1. The key tips
            ' are reset to just "ans", and api_FreeAllHandle runs last.
            ReDim Math1(0)
            Math1(0) = New Matrix
            Dim xD(0, 0) As Double
            Math1(0).m = 1
            Math1(0).SetK(xD)
            Math1(0).Name = "ans"
            DispContant("变量全部清除" & vbCrLf, False)
            keyTipMatrix_.Clear(False)
            keyTipMatrix_.AddKey("ans", False)
            api_FreeAllHandle()
        Else
            ' In plural mode, more than one entry is replaced by a fresh "ans"; a lone entry is
            ' zeroed in place.
            If PluralRunData.Length <> 1 Then
                ReDim PluralRunData(0)
                PluralRunData(0) = New Plural
                PluralRunData(0).Name = "ans"
            Else
                PluralRunData(0).Imag = 0
                PluralRunData(0).Real = 0
            End If
            ' PopIsTrue is raised only while the notice is appended and the caret is moved to the
            ' end.
            PopIsTrue = True
            RichTextBox_express.AppendText(vbCrLf & "变量清空完毕(程序默认的变量不能清除)" & vbCrLf)
            RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
            PopIsTrue = False
            keyTipPlural_.Clear(False)
            keyTipPlural_.AddKey("ans", False)
        End If
    End Sub
    Private Sub 单位换算ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 单位换算ToolStripMenuItem.Click
        ShowForm(My.Forms.FormUnitConversion)
    End Sub

    ''' <summary>
    ''' Each of these toolbar buttons first runs ToolStripDropDownButton1_Click with no sender or
    ''' arguments, then shows its form.
    ''' </summary>
    Private Sub ToolStripButton_优化_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_优化.Click
        ToolStripDropDownButton1_Click(Nothing, Nothing)
        ShowForm(My.Forms.FormGAnlinfit)
    End Sub

    Private Sub ToolStripButton_代码编辑_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_代码编辑.Click
        ToolStripDropDownButton1_Click(Nothing, Nothing)
        ShowForm(My.Forms.FormProgram)
    End Sub

    Private Sub ToolStripButton_提取数据_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_提取数据.Click
        ToolStripDropDownButton1_Click(Nothing, Nothing)
        ShowForm(My.Forms.FormPlotData)
    End Sub

    Private Sub 选项设置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选项设置ToolStripMenuItem.Click
        ShowForm(My.Forms.FormSet)
    End Sub
    ''' <summary>
    ''' An already-visible form takes this form's TopMost setting and is restored if minimized
    ''' before Show; a hidden form is just shown.
    ''' </summary>
    Private Sub ShowForm(ByRef obj As Form)
        If obj.Visible Then
            obj.TopMost = Me.TopMost
            obj.TopLevel = True
            If obj.WindowState = FormWindowState.Minimized Then
                obj.WindowState = FormWindowState.Normal
            End If
        End If
        obj.Show()

    End Sub

    Private Sub 关于程序ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 关于程序ToolStripMenuItem.Click
        ShowForm(My.Forms.FormDescription)
    End Sub

    Private Sub 查看ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 查看ToolStripMenuItem1.Click
        HistoryPluralShow()
    End Sub

    ''' <summary>
    ''' When the current mode's history file exists, it is overwritten, not appended, with a newline
    ''' plus a "//" timestamp in UTF-8. The timestamp parts are not zero-padded. A missing file is
    ''' not created, and the text box is cleared either way.
    ''' </summary>
    Private Sub 清空ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空ToolStripMenuItem2.Click
        Dim k As String
        If ToolStripComboBox_Type.SelectedIndex = 0 Then
            If My.Computer.FileSystem.FileExists(History) Then
                k = vbCrLf & "//" & Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString & " " & Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString
                My.Computer.FileSystem.WriteAllText(History, k, False, System.Text.Encoding.UTF8)
            End If
            RichTextBox_math1.Clear()
        Else
            If My.Computer.FileSystem.FileExists(HistoryPlural) Then
                k = vbCrLf & "//" & Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString & " " & Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString
                My.Computer.FileSystem.WriteAllText(HistoryPlural, k, False, System.Text.Encoding.UTF8)
            End If
            RichTextBox_express.Clear()
        End If
    End Sub



End Class
