' Solves a constrained minimization problem by filling a GA or PSO script template with the
' objective, bounds and constraint penalties, running the script through RunCode and showing what
' it returns. nlinProgGA resolves each argument that names a stored symbol or matrix and builds
' per-variable start values and bounds. It rewrites every constraint into squared-penalty code
' that is added to the objective, and writes the start point and bounds to a temporary file whose
' path goes into the template. When IsForm is set, a form module from Form.sym is appended to the
' script; otherwise empty subs take its place.
Option Strict Off
Option Explicit On
Imports System.IO
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Type_ 0 selects nlinProgGA.sym and 1 selects nlinProgPSO.sym; any other value leaves tmodule
    ''' as the bare directory, so the file check fails. Minf, Limit, x_Name, x0, MaxA and MinA may
    ''' each hold text or the name of a stored symbol or matrix.
    ''' </summary>
    Private Sub nlinProgGA(ByVal Minf As String, ByVal Limit As String, ByVal x_Name As String, ByVal x0 As String, ByVal NBird0 As String, ByVal LoopSum0 As String, ByVal MaxA As String, ByVal MinA As String, ByVal p0 As String, ByRef IsForm As Boolean, ByRef Type_ As Short)
        Dim k As Integer
        Dim j As Integer
        Dim NB, NBird, LP As Integer
        Dim p As Double
        Dim X() As Double = New Double() {0}
        Dim MaxA1() As Double = New Double() {0}
        Dim MinA1() As Double = New Double() {0}
        Dim L_ As Double
        Dim Mat_Func As Matrix = Nothing
        Dim Form_data As String
        Dim mModuleContant As String
        Dim tmodule As String = ApplicationDirectoryName
        Dim strCode, str1 As String
        Dim rx() As String
        Dim temp1() As String
        Dim x_temp, s1, s2 As String

        Form_data = ""
        mModuleContant = ""
        If Type_ = 0 Then
            tmodule = tmodule & "nlinProgGA.sym"
        ElseIf Type_ = 1 Then
            tmodule = tmodule & "nlinProgPSO.sym"
        End If
        If Not My.Computer.FileSystem.FileExists(tmodule) Then
            DispContant("文件丢失:" & tmodule, False)
            Exit Sub
        End If
        ' tmodule now holds the template text rather than its path.
        tmodule = My.Computer.FileSystem.ReadAllText(tmodule, System.Text.Encoding.UTF8)
        ' A Limit naming a stored symbol is replaced by its first stored value before the empty
        ' test.
        k = GetSymIndex(Limit)
        If k <> -1 Then
            Limit = SymValue_.Item(k).ArryValue.Item(0)
        End If
        ' With no constraints the problem goes to nlinSolvePSO3 with fixed settings, and the
        ' template read above is dropped.
        If Limit = "" Then
            nlinSolvePSO3(Minf, x_Name, x0, NBird0, LoopSum0, "1e-16", "2", "2", "1", "", "10", "-10", MaxA, MinA, 2, Names(0))
            Exit Sub
        End If

        k = GetSymIndex(Minf)
        If k <> -1 Then
            Minf = SymValue_.Item(k).ArryValue.Item(0)
        End If
        ' Objective and variable names are lowercased so the whole-word replacement further down
        ' matches them; Limit is lowercased at the operator rewrite.
        Minf = Minf.ToLower
        k = GetSymIndex(x_Name)
        If k <> -1 Then
            x_Name = SymValue_.Item(k).ArryValue.Item(0)
        End If
        ' Runs of commas collapse to one, and one leading or trailing comma is trimmed, so
        ' ",x,,y," becomes "x,y".
        x_Name = RegReplace(x_Name.ToLower, ",+", ",")
        If x_Name.EndsWith(",") Then
            x_Name = Mid(x_Name, 1, x_Name.Length - 1)
        End If
        If x_Name.StartsWith(",") And x_Name.Length > 1 Then
            x_Name = Mid(x_Name, 2, x_Name.Length - 1)
        End If
        ' Form.sym is only checked here so the run stops before any work; its text is read near
        ' the end.
        If IsForm Then
            mModuleContant = ApplicationDirectoryName & "Form.sym"
            If Not My.Computer.FileSystem.FileExists(mModuleContant) Then
                DispContant("文件丢失:" & mModuleContant, False)
                Exit Sub
            End If
        End If
        rx = x_Name.Split(",")

        tmodule = tmodule & vbCrLf & SymFunction(Minf, rx, "")
        rx = x_Name.Split(",")
        NB = rx.Length - 1
        If IsForm Then
            Form_data = ""
            For j = 0 To NB
                ' Each variable adds a list row with its name and an empty sub-item; this text
                ' later replaces @A in Form.sym.
                Form_data = Form_data & vbCrLf & "t = obj.Items.Add(""" & rx(j) & """)"
                Form_data = Form_data & vbCrLf & "t.SubItems.Add("""")"
            Next
        End If
        k = 0
        ReDim MaxA1(NB)
        ReDim MinA1(NB)
        ReDim X(NB)
        ' x0 is a matrix name, a number copied to every variable, or empty; empty leaves X at zero
        ' until the random start below.
        k = GetMathIndex(x0)
        If k = -1 Then
            If x0 <> "" Then
                Try
                    p = CDbl(x0)
                Catch ex As Exception
                    DispContant("第4个参数有误", False)
                    Exit Sub
                End Try
                For j = 0 To NB
                    X(j) = p
                Next
            End If
        Else
            Mat_Func = Math1(k)
            ' A matrix must hold exactly one entry per variable; its entries are copied row by row
            ' into X.
            If Mat_Func.K1.Length <> rx.Length Then
                DispContant("第3、4个参数不对应", False)
                Exit Sub
            End If
            NB = 0
            For j = 0 To Mat_Func.m - 1
                For k = 0 To Mat_Func.K1.Length \ Mat_Func.m - 1
                    X(NB) = Mat_Func.K1(j, k)
                    NB = NB + 1
                Next
            Next
        End If


        ' Unlike x0, empty MaxA text fails CDbl and stops the run.
        k = GetMathIndex(MaxA)
        If k = -1 Then
            Try
                p = CDbl(MaxA)
            Catch ex As Exception
                DispContant("第8个参数有误", False)
                Exit Sub
            End Try
            For j = 0 To rx.Length - 1
                MaxA1(j) = p
            Next
        Else
            Mat_Func = Math1(k)
            If Mat_Func.K1.Length <> rx.Length Then
                DispContant("第3、8个参数不对应", False)
                Exit Sub
            End If
            NB = 0
            For j = 0 To Mat_Func.m - 1
                For k = 0 To Mat_Func.K1.Length \ Mat_Func.m - 1
                    MaxA1(NB) = Mat_Func.K1(j, k)
                    NB = NB + 1
                Next
            Next

        End If
        k = GetMathIndex(MinA)
        If k = -1 Then
            Try
                p = CDbl(MinA)
            Catch ex As Exception
                DispContant("第9个参数有误", False)
                Exit Sub
            End Try
            For j = 0 To rx.Length - 1
                MinA1(j) = p
            Next
        Else
            Mat_Func = Math1(k)
            If Mat_Func.K1.Length <> rx.Length Then
                DispContant("第3、9个参数不对应", False)
                Exit Sub
            End If
            NB = 0
            For j = 0 To Mat_Func.m - 1
                For k = 0 To Mat_Func.K1.Length \ Mat_Func.m - 1
                    MinA1(NB) = Mat_Func.K1(j, k)
                    NB = NB + 1
                Next
            Next
        End If
        ' Swapping keeps MinA1(j) <= MaxA1(j) whichever order the user gave the bounds in.
        For j = 0 To rx.Length - 1
            If MaxA1(j) < MinA1(j) Then
                p = MaxA1(j)
                MaxA1(j) = MinA1(j)
                MinA1(j) = p
            End If
        Next

        ' Seeding from TickCount makes each random start differ between runs.
        Dim RM As Random = New Random(System.Environment.TickCount)
        If x0 = "" Then
            For j = 0 To rx.Length - 1
                ' Start values come from the middle 80% of each range: for bounds -10 and 10 it is
                ' 20*(U-0.5)*0.8+0, i.e. within [-8, 8).
                X(j) = (MaxA1(j) - MinA1(j)) * (RM.NextDouble - 0.5) * 0.8 + (MaxA1(j) + MinA1(j)) / 2
            Next
        Else
            ' With a given x0, only entries outside their bounds are redrawn.
            For j = 0 To rx.Length - 1
                If X(j) < MinA1(j) Or X(j) > MaxA1(j) Then
                    X(j) = (MaxA1(j) - MinA1(j)) * (RM.NextDouble - 0.5) * 0.8 + (MaxA1(j) + MinA1(j)) / 2

                End If

            Next
        End If
        NBird0 = getSymMatrix(NBird0)
        LoopSum0 = getSymMatrix(LoopSum0)
        p0 = getSymMatrix(p0)
        Try
            ' Values that do not parse fall back to 200, 3000 and 1000; Abs turns negative input
            ' positive.
            NBird = System.Math.Abs(CInt(NBird0))
        Catch ex As Exception
            NBird = 200
        End Try
        Try
            LP = System.Math.Abs(CInt(LoopSum0))
        Catch ex As Exception
            LP = 3000
        End Try
        Try
            L_ = System.Math.Abs(CDbl(p0))
        Catch ex As Exception
            L_ = 1000
        End Try
        ' Strict and non-strict inequalities both reduce to one-character > or <, so "x>=1" and
        ' "x>1" give the same penalty and the Mid splits below can skip one character.
        Limit = Limit.ToLower.Replace(">=", ">")

        Limit = Limit.Replace("=>", ">")
        Limit = Limit.Replace("<=", "<")
        Limit = Limit.Replace("=<", "<")
        Limit = Limit.Replace("≥", ">")
        Limit = Limit.Replace("≤", "<")
        Limit = RegReplace(Limit, ",+", ",")
        If Limit.EndsWith(",") Then
            Limit = Mid(Limit, 1, Limit.Length - 1)
        End If
        If Limit.Length > 1 And Limit.StartsWith(",") Then
            Limit = Mid(Limit, 2, Limit.Length - 1)
        End If
        NB = rx.Length - 1
        ' # marks a name already replaced, so a later variable named x skips the x of x(0).
        For k = 0 To NB
            ' With names "x,y", "x+y>1" becomes "#x(0)+#x(1)>1" and, once the # marks are removed,
            ' "x(0)+x(1)>1".
            Limit = RegReplace(Limit, "(?<!#)\b" & rx(k) & "\b", "#x(" & k.ToString & ")")
            Minf = RegReplace(Minf, "(?<!#)\b" & rx(k) & "\b", "#x(" & k.ToString & ")")
        Next
        Minf = GetShortFunctionExpress(Minf.Replace("#", ""))
        Limit = Limit.Replace("#", "")
        temp1 = Limit.Split(",")
        x_temp = ""
        NB = temp1.Length - 1

        ' Each constraint becomes code where temp is a slack that should not be negative: a>b
        ' gives temp=a-(b) and a<b gives temp=b-(a), both penalised only when temp<0. a=b gives
        ' temp=b-(a), always squared into ret, and a bare expression e is treated as e>=0. An
        ' operator at either end means a missing side and stops with an error.
        For k = 0 To NB
            j = temp1(k).IndexOf(">")
            If j = -1 Then
                j = temp1(k).IndexOf("<")
                If j = -1 Then
                    j = temp1(k).IndexOf("=")
                    If j = 0 Or j = temp1(k).Length - 1 Then
                        DispContant("第2个参数有误", False)
                        Exit Sub
                    End If
                    If j = -1 Then
                        s1 = temp1(k)
                        s2 = "0"
                        j = 0
                    Else
                        s2 = Mid(temp1(k), 1, j)
                        s1 = Mid(temp1(k), j + 2, temp1(k).Length - j - 1)
                        j = 1
                    End If
                Else
                    If j = 0 Or j = temp1(k).Length - 1 Then
                        DispContant("第2个参数有误", False)
                        Exit Sub
                    End If
                    s2 = Mid(temp1(k), 1, j)
                    s1 = Mid(temp1(k), j + 2, temp1(k).Length - j - 1)
                    j = 0
                End If
            Else
                If j = 0 Or j = temp1(k).Length - 1 Then
                    DispContant("第2个参数有误", False)
                    Exit Sub
                End If
                ' For "x(0)>1", j is 4, s1 takes the first 4 characters "x(0)", and Mid from
                ' position 6 gives s2 = "1".
                s1 = Mid(temp1(k), 1, j)
                s2 = Mid(temp1(k), j + 2, temp1(k).Length - j - 1)
                j = 0
            End If
            x_temp = x_temp & "temp=" & s1 & "-(" & s2 & ")" & vbCrLf
            If j = 0 Then
                x_temp = x_temp & "If temp<0" & vbCrLf
                x_temp = x_temp & "ret+=temp*temp" & vbCrLf
                x_temp = x_temp & "End If" & vbCrLf
            Else
                x_temp = x_temp & "ret+=temp*temp" & vbCrLf
            End If
        Next
        x_temp = x_temp & "minf=" & GetShortFunctionExpress(Minf) & vbCrLf
        ' ret becomes the objective plus the summed squared violations times L_; with L_ 1000, a
        ' violation of 0.1 adds 10.
        x_temp = x_temp & "ret=minf+ret*" & L_.ToString
        str1 = tmodule
        ' Placeholders are matched case-insensitively: @NB gets the population size, @LS the loop
        ' count and @F the generated penalty code.
        str1 = RegReplace(str1, "(?i)@NB", NBird.ToString)
        str1 = RegReplace(str1, "(?i)@LS", LP.ToString)
        str1 = RegReplace(str1, "(?i)@F", x_temp)
        ' Minf now holds a temporary file path. The start point, upper bounds and lower bounds are
        ' written there as comma lists joined by semicolons, e.g. "1,2,;5,5,;0,0," for two
        ' variables, and the path replaces @PH.
        Minf = Run_Function.GetTempFilePath()
        x_temp = ""
        NB = MaxA1.Length - 1

        j = 0
        For k = 0 To NB
            x_temp = x_temp & X(k).ToString & ","
            j = j + 1
            ' The text is appended to the file each time j passes 512 values, keeping the string
            ' short; j carries over across all three lists.
            If j > 512 Then
                j = 0
                File.AppendAllText(Minf, x_temp, System.Text.Encoding.UTF8)
                x_temp = ""
            End If
        Next

        x_temp = x_temp & ";"
        For k = 0 To NB
            x_temp = x_temp & MaxA1(k).ToString & ","
            j = j + 1
            If j > 512 Then
                j = 0
                File.AppendAllText(Minf, x_temp, System.Text.Encoding.UTF8)
                x_temp = ""
            End If
        Next
        x_temp = x_temp & ";"
        For k = 0 To NB
            x_temp = x_temp & MinA1(k).ToString & ","
            j = j + 1
            If j > 512 Then
                j = 0
                File.AppendAllText(Minf, x_temp, System.Text.Encoding.UTF8)
                x_temp = ""
            End If
        Next
        File.AppendAllText(Minf, x_temp, System.Text.Encoding.UTF8)

        str1 = RegReplace(str1, "(?i)@PH", Minf)
        If IsForm Then

            ' Form.sym receives the list-building code at @A, and each "Loop" in its text becomes
            ' "MinValue".
            mModuleContant = My.Computer.FileSystem.ReadAllText(mModuleContant, System.Text.Encoding.Default)
            mModuleContant = RegReplace(mModuleContant, "@A", Form_data)
            mModuleContant = mModuleContant.Replace("Loop", "MinValue")
        Else
            ' Without a form, empty ShowValue, ShowK, FormLoad and FormC subs are appended in
            ' place of the form module.
            mModuleContant = "Private Sub ShowValue(ByRef Error_ As Double, ByRef y() As Double, ByRef k As Integer)"
            mModuleContant = mModuleContant & vbCrLf & "End Sub" & vbCrLf & "Private Sub ShowK(ByRef k As Integer)" & vbCrLf & "End Sub"
            mModuleContant = mModuleContant & vbCrLf & "Private Sub FormLoad()" & vbCrLf & "End Sub"
            mModuleContant = mModuleContant & vbCrLf & "Private Sub FormC()" & vbCrLf & "End Sub"
        End If
        str1 = str1 & mModuleContant
        strCode = RunCode(str1, False)
        ' A result of "1" is reported as no solution meeting the constraints, and an empty result
        ' as a failed run.
        If strCode = "1" Then
            DispContant("抱歉程序没有找到一个满足限制条件的解,请尝试放宽限制条件或者给一个满足限制条件的初始值", False)
            Exit Sub

        End If
        If strCode = "" Then
            DispContant("运行失败,请检查参数表达式是否有误", False)
            Exit Sub

        End If
        ' The result is comma-separated: the first rx.Length fields are the variable values and
        ' the next is the objective value sent to output 0, so with two variables temp1(2) holds
        ' the minimum.
        temp1 = strCode.Split(",")
        NB = rx.Length
        ShowMatrix(CDbl(temp1(NB)), 0)
        ' L_ is reused to keep the minimum. Names(1) receives the solution as a one-row matrix,
        ' and when a third name exists, the field after the minimum minus the minimum is shown at
        ' output 2.
        If Names.Length > 1 Then
            L_ = CDbl(temp1(NB))
            k = MathIndex(Names(1))
            Mat_Func = Math1(k)
            Mat_Func.m = 1
            ReDim Mat_Func.K1(0, NB - 1)
            For j = 0 To NB - 1
                Mat_Func.K1(0, j) = CDbl(temp1(j))
            Next
            显示矩阵(Mat_Func.K1, 1, k)
            If Names.Length > 2 Then
                ShowMatrix(CDbl(temp1(NB + 1)) - L_, 2)
            End If
        End If
    End Sub


End Class
