' Builds scripts that minimise a sum of squared residuals through the nlinSolveGA.sym template,
' and writes chosen workspace variables to files. The two solver methods check the per-variable
' settings and spread single values across all variables. They rewrite each expression so variable
' names become x(i), and for fitting, data names become Datak(i,j). They fill the template's @
' placeholders and hand the script to RunCode. Both share IntergalIndex and IntegralCodeReturn
' with IntegralFunctionReplace, so those are cleared before any integral rewrite. The save methods
' collect matrices, symbolic values, objects and plural data by keyword or by name and pass them
' to a writer.
Imports MathSwordDraw.ClassExpression
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '积分中避免相互嵌套的解决方案,先替换积分，然后替换求和，最后替换乘积,最后替换累乘
    '被求和以及裂项的数量(共有4类)
#Region "神经网络"
    '遗传算法求最小
    Public Sub nlinSolveGA(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal pc As String, ByVal pm As String, ByVal d As String, ByVal dw As String, ByVal x_max As String, ByVal x_min As String, ByVal N_DNA As String, ByVal LoopN As String, ByVal ErrorT As String, ByVal Randn As String, ByVal Name_ As String)
        ' Minimises the summed squares of the expressions in f over the variables in x, using the
        ' nlinSolveGA.sym template. On any setting mismatch it shows a message and returns before
        ' running anything.
        Dim Dispx0, StrCode, nlinSolveGAPath As String
        Dim ArryX() As String
        'x0要寻物数据
        Dim MinX0() As String
        'x_min定义域
        Dim ArryXMin() As String
        'd搜寻的精度
        Dim ArryD() As String
        'x_max定义域
        Dim ArryXMax() As String

        Dim residualExprs() As String
        Dim ErrorT_Int As Double
        '随机生成的染色体的个数
        Dim Randn_Int As Integer
        Dim N2 As Integer
        'DNA的数量,也就是种群的数量
        Dim N_DNA_Int As Integer
        '循环次数
        Dim LoopN_Int As Integer
        '突变率
        Dim pm_Int, pc_Int, dw_Int As Double


        ' The template is required, so a missing file stops the method before any parsing.
        nlinSolveGAPath = ApplicationDirectoryName & "nlinSolveGA.sym"
        If My.Computer.FileSystem.FileExists(nlinSolveGAPath) = False Then
            DispContant("文件丢失:" & nlinSolveGAPath, False)
            Return
        End If
        ' Names are normalised by NLinNames and re-joined, so the comma split below gives one
        ' entry per variable.
        x = String.Join(",", NLinNames(x))
        N_DNA = getSymMatrix(N_DNA)
        LoopN = getSymMatrix(LoopN)

        ErrorT = getSymMatrix(ErrorT)
        Randn = getSymMatrix(Randn)

        ' Per-variable settings go through GetSymMatrix2 and are later split on commas, while the
        ' scalar settings go through getSymMatrix.
        x0 = GetSymMatrix2(x0)
        x_min = GetSymMatrix2(x_min)
        x_max = GetSymMatrix2(x_max)
        pm = getSymMatrix(pm)
        pc = getSymMatrix(pc)
        d = GetSymMatrix2(d)
        dw = getSymMatrix(dw)

        ArryX = x.Split(","c)
        MinX0 = x0.Split(","c)
        ArryXMax = x_max.Split(","c)
        ArryXMin = x_min.Split(","c)
        ArryD = d.Split(","c)
        ' Seeded from the tick count, so random starting points differ between runs; it is used
        ' only when x0 is blank.
        Dim Rand As New Random(Environment.TickCount)
        ' Built from the unmodified f and appended after the filled template, before any rewriting
        ' below changes f.
        Dispx0 = SymFunction(f, ArryX, "")
        'x变量是经过排序之后的
        N2 = ArryX.Length

        ' With one variable, every per-variable list must also hold exactly one entry; nothing is
        ' spread across variables.
        If N2 = 1 Then
            If MinX0.Length <> 1 Then
                DispContant("第2、3个参数不对应", False)
                Return
            End If
            ' A blank start value becomes a random number in [0, 100).
            If MinX0(0) = "" Then MinX0(0) = (Rand.NextDouble() * 100).ToString()
            If ArryXMax.Length <> 1 Then
                DispContant("第2、7个参数不对应", False)
                Return
            End If
            If ArryXMin.Length <> 1 Then
                DispContant("第2、8个参数不对应", False)
                Return
            End If
            If ArryD.Length <> 1 Then
                DispContant("第2、6个参数不对应", False)
                Return
            End If
        Else


            ' N2 now holds the last index, the upper bound that ReDim expects.
            N2 -= 1
            ' One start value is copied to every variable; for example x="a,b,c" with x0="2" gives
            ' {2,2,2}, while a blank x0 gives three independent random values.
            If MinX0.Length = 1 Then
                If MinX0(0) = "" Then
                    ReDim MinX0(N2)
                    For i = 0 To N2
                        MinX0(i) = (Rand.NextDouble() * 100).ToString()
                    Next
                Else
                    ReDim Preserve MinX0(N2)
                    For i = 1 To N2
                        MinX0(i) = MinX0(0)
                    Next
                End If
            ElseIf MinX0.Length <> ArryX.Length Then
                DispContant("第2、3个参数不对应", False)
                Return
            End If

            ' The same spreading rule applies to d, x_max and x_min; a list whose length is
            ' neither 1 nor the variable count is rejected.
            If ArryD.Length = 1 Then
                ReDim Preserve ArryD(N2)
                For i = 1 To N2
                    ArryD(i) = ArryD(0)
                Next
            ElseIf ArryD.Length <> ArryX.Length Then
                DispContant("第2、7个参数不对应", False)
                Return
            End If

            If ArryXMax.Length = 1 Then
                ReDim Preserve ArryXMax(N2)
                For i = 1 To N2
                    ArryXMax(i) = ArryXMax(0)
                Next
            ElseIf ArryXMax.Length <> ArryX.Length Then
                DispContant("第2、7个参数不对应", False)
                Return
            End If


            If ArryXMin.Length = 1 Then
                ReDim Preserve ArryXMin(N2)
                For i = 1 To N2
                    ArryXMin(i) = ArryXMin(0)
                Next
            ElseIf ArryXMin.Length <> ArryX.Length Then
                DispContant("第2、8个参数不对应", False)
                Return
            End If

        End If
        ' Assigning the Double to an Integer rounds half to even, so 2.5 becomes 2; Math.Abs makes
        ' negative inputs count as positive.
        Randn_Int = Math.Abs(GetDouble(Randn))
        LoopN_Int = Math.Abs(GetDouble(LoopN))
        N_DNA_Int = Math.Abs(GetDouble(N_DNA))
        ErrorT_Int = Math.Abs(GetDouble(ErrorT))
        pm_Int = Math.Abs(GetDouble(pm))
        pc_Int = Math.Abs(GetDouble(pc))
        dw_Int = Math.Abs(GetDouble(dw))
        ' A setting that parses to zero falls back to these defaults.
        If dw_Int = 0 Then dw_Int = 0.955
        If pc_Int = 0 Then pc_Int = 0.9
        If pm_Int = 0 Then pm_Int = 0.2
        ' IntegralFunctionReplace builds on these shared fields, so they are reset to keep only
        ' this call's integral code for the append below.
        IntergalIndex = 0
        IntegralCodeReturn = ""
        ' Each returned element is one residual expression; each one is squared and summed below.
        residualExprs = IntergalArry(f)
        N2 = residualExprs.Length

        While N2 > 0
            N2 -= 1
            ' Integrals are rewritten before variable renaming, so the renaming also reaches text
            ' the integral rewrite produces.
            residualExprs(N2) = Reg_Integral_0.Replace(residualExprs(N2), AddressOf IntegralFunctionReplace)
            For i = 0 To ArryX.Length - 1
                ' The \b boundaries stop a name like "a" from matching inside "max".
                ' # marks a name already replaced, so a later variable named x skips the x of x(0).
                residualExprs(N2) = RegReplace(residualExprs(N2), "(?<!#)\b" & ArryX(i) & "\b", "#x(" & i.ToString() & ")")
            Next
        End While
        N2 = residualExprs.Length - 1

        For i = 0 To N2
            ' The # markers are stripped only after every variable has been renamed, then the
            ' expression is shortened.
            residualExprs(i) = GetShortFunctionExpress(residualExprs(i).Replace("#", ""))
        Next

        N2 = MinX0.Length - 1
        ' intYIndex is the last residual index; the objective loop below covers residuals 0 to
        ' intYIndex.
        Dim intYIndex As Integer = residualExprs.Length - 1
        Dim temp0, TempSA As String
        temp0 = ""
        ' Emits four assignment lines per variable for @SA; for one variable with x0=1, xmin=-5,
        ' xmax=5, d=0.01 this yields x(0)=1, xmin(0)=-5, xmax(0)=5, d(0)=0.01.
        For i = 0 To N2
            temp0 += vbCrLf & "x(" & i.ToString() & ")=" & MinX0(i)
            temp0 += vbCrLf & "xmin(" & i.ToString() & ")=" & ArryXMin(i)
            temp0 += vbCrLf & "xmax(" & i.ToString() & ")=" & ArryXMax(i)
            temp0 += vbCrLf & "d(" & i.ToString() & ")=" & ArryD(i)
        Next
        TempSA = ""
        ' Each residual is written to temp2 and its square is added to temp, so temp becomes the
        ' sum of squares.
        For i = 0 To intYIndex
            TempSA += vbCrLf & "temp2=" + residualExprs(i)
            TempSA += vbCrLf & "temp+=temp2^2"
        Next
        ' An infinite or NaN objective is replaced by 1e200, so temp never carries those values
        ' into the template's code.
        TempSA += vbCrLf & "If Double.IsInfinity(temp) Or Double.IsNaN(temp) Then" & vbCrLf & "temp=1e200" & vbCrLf & "End If"

        nlinSolveGAPath = My.Computer.FileSystem.ReadAllText(nlinSolveGAPath, System.Text.Encoding.Default)
        ' Patterns are case-insensitive, and @n would also match the start of @N_DNA, so @N_DNA
        ' must be replaced before @n.
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@N_DNA", N_DNA_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@LoopN", LoopN_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@Error", ErrorT_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@Rand", Randn_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@pm", pm_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@pc", pc_Int.ToString())
        ' N2 here is the last index of MinX0, so three variables insert "2".
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@n", N2.ToString)
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@SA", temp0)
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@SB", TempSA)
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@dw", dw_Int.ToString)


        ' Helper code produced by the integral rewrite is added only when at least one integral
        ' was replaced.
        If (IntergalIndex <> 0) Then
            nlinSolveGAPath = (nlinSolveGAPath + (vbCrLf + IntegralCodeReturn))
        End If

        StrCode = nlinSolveGAPath & vbCrLf & Dispx0
        ' A non-empty result from RunCode is passed to DispError; an empty result shows the
        ' calculation-error message.
        nlinSolveGAPath = RunCode(StrCode, False)
        If nlinSolveGAPath <> "" Then
            DispError(nlinSolveGAPath)
        Else
            DispContant("计算出错", False)
        End If
    End Sub
    ''' <summary>
    ''' Fits the unknowns in x so that f, evaluated over every data row, matches the response data.
    ''' It minimises the sum of squared differences using the same template as nlinSolveGA. The data
    ''' names in a take their values from matrix a0, and the responses come from matrix b0.
    ''' </summary>
    Public Sub nlinFitGA(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b0 As String, ByVal a0 As String, ByVal x0 As String, ByVal pc As String, ByVal pm As String, ByVal d As String, ByVal dw As String, ByVal x_max As String, ByVal x_min As String, ByVal N_DNA As String, ByVal LoopN As String, ByVal ErrorT As String, ByVal Randn As String, ByVal Name_ As String)
        Dim Dispx0, StrCode2, StrCode, nlinSolveGAPath As String
        Dim ArryX() As String
        Dim Arrya() As String
        'x0要寻物数据
        Dim MinX0() As String
        'x_min定义域
        Dim ArryXMin() As String
        'd搜寻的精度
        Dim ArryD() As String
        'x_max定义域
        Dim ArryXMax() As String

        Dim ErrorT_Int As Double
        '随机生成的染色体的个数
        Dim Randn_Int As Integer
        Dim N2, s, k, RowN, ColN As Integer
        'DNA的数量,也就是种群的数量
        Dim N_DNA_Int As Integer
        '循环次数
        Dim LoopN_Int As Integer
        '突变率
        Dim pm_Int, pc_Int, dw_Int As Double
        '符号求和展开
        Dim sum_0 As String
        Dim HasSymSum As Boolean
        Dim Arrya2() As String

        nlinSolveGAPath = ApplicationDirectoryName & "nlinSolveGA.sym"
        If My.Computer.FileSystem.FileExists(nlinSolveGAPath) = False Then
            DispContant("文件丢失:" & nlinSolveGAPath, False)
            Return
        End If


        x = String.Join(",", NLinNames(x))
        N_DNA = getSymMatrix(N_DNA)
        LoopN = getSymMatrix(LoopN)

        ErrorT = getSymMatrix(ErrorT)
        Randn = getSymMatrix(Randn)

        x0 = GetSymMatrix2(x0)
        x_min = GetSymMatrix2(x_min)
        x_max = GetSymMatrix2(x_max)
        pm = getSymMatrix(pm)
        pc = getSymMatrix(pc)
        d = GetSymMatrix2(d)
        dw = getSymMatrix(dw)
        ' The data names are normalised the same way as x; their order sets the Datak column
        ' order.
        a = String.Join(",", NLinNames(a))

        Arrya = a.Split(","c)

        ArryX = x.Split(","c)
        MinX0 = x0.Split(","c)
        ArryXMax = x_max.Split(","c)
        ArryXMin = x_min.Split(","c)
        ArryD = d.Split(","c)
        Dim Rand As New Random(Environment.TickCount)
        ' SymSum sets HasSymSum through its ByRef argument; the text it returns, sum_0, is
        ' appended after the template.
        sum_0 = SymSum(Arrya, ArryX, f, HasSymSum)

        ' Arrya2 lists the x names first and then the a names; it is used only when HasSymSum is
        ' set.
        N2 = Arrya.Length + ArryX.Length - 1
        ReDim Arrya2(N2)
        Dispx0 = ""

        N2 = 0
        For i = 0 To ArryX.Length - 1
            Arrya2(N2) = ArryX(i)
            N2 += 1
        Next
        For i = 0 To Arrya.Length - 1
            Arrya2(N2) = Arrya(i)
            N2 += 1
        Next


        If HasSymSum Then
            Dispx0 = SymFunction(f, Arrya2, "")
        End If

        ' Validation and spreading follow the same rules as in nlinSolveGA, with different
        ' parameter positions in the messages.
        N2 = ArryX.Length
        If N2 = 1 Then
            If MinX0.Length <> 1 Then
                DispContant("第2、6个参数不对应", False)
                Return
            End If
            If MinX0(0) = "" Then MinX0(0) = (Rand.NextDouble() * 100).ToString()
            If ArryXMax.Length <> 1 Then
                DispContant("第2、10个参数不对应", False)
                Return
            End If
            If ArryXMin.Length <> 1 Then
                DispContant("第2、11个参数不对应", False)
                Return
            End If
            If ArryD.Length <> 1 Then
                DispContant("第2、9个参数不对应", False)
                Return
            End If
        Else


            N2 -= 1
            If MinX0.Length = 1 Then
                If MinX0(0) = "" Then
                    ReDim MinX0(N2)
                    For i = 0 To N2
                        MinX0(i) = (Rand.NextDouble() * 100).ToString()
                    Next
                Else
                    ReDim Preserve MinX0(N2)
                    For i = 1 To N2
                        MinX0(i) = MinX0(0)
                    Next
                End If
            ElseIf MinX0.Length <> ArryX.Length Then
                DispContant("第2、6个参数不对应", False)
                Return
            End If

            If ArryD.Length = 1 Then
                ReDim Preserve ArryD(N2)
                For i = 1 To N2
                    ArryD(i) = ArryD(0)
                Next
            ElseIf ArryD.Length <> ArryX.Length Then
                DispContant("第2、10个参数不对应", False)
                Return
            End If

            If ArryXMax.Length = 1 Then
                ReDim Preserve ArryXMax(N2)
                For i = 1 To N2
                    ArryXMax(i) = ArryXMax(0)
                Next
            ElseIf ArryXMax.Length <> ArryX.Length Then
                DispContant("第2、10个参数不对应", False)
                Return
            End If

            If ArryXMin.Length = 1 Then
                ReDim Preserve ArryXMin(N2)
                For i = 1 To N2
                    ArryXMin(i) = ArryXMin(0)
                Next
            ElseIf ArryXMin.Length <> ArryX.Length Then
                DispContant("第2、11个参数不对应", False)
                Return
            End If

        End If

        ' GetMathIndex gives -1 when the name is not a matrix variable; N2 indexes a0 and k
        ' indexes b0 from here on.
        N2 = GetMathIndex(a0)

        k = GetMathIndex(b0)
        If (N2 = -1) Then
            DispContant("第5个参数必须为矩阵变量", False)
            Return
        End If
        If (k = -1) Then
            DispContant("第4个参数必须为矩阵变量", False)
            Return
        End If
        ' The Datak literal holds one row per sample: the a-values in order, then the response as
        ' the last column.
        StrCode = "Dim Datak(,) as Double={"
        ' Every sample needs one value per data name; for example 3 names and 5 responses need 15
        ' entries in a0.
        If (Math1(k).K1.Length * Arrya.Length) <> Math1(N2).K1.Length Then
            DispContant("第3、4、5个参数数据不对应", False)
            Return
        Else
            ' When m of b0 is 1, each sample of a0 is read down column s; s starts at its default
            ' 0.
            If (Math1(k).m = 1) Then
                If (Math1(N2).m <> Arrya.Length) Then
                    DispContant("第4、5个参数列数不对应", False)
                    Return
                End If
                ' RowN is the last sample index, which also becomes the upper bound of the
                ' generated For loop.
                RowN = (Math1(k).K1.Length - 1)
                ColN = (Arrya.Length - 1)
                While (s <= RowN)
                    StrCode = (StrCode + "{")
                    For s2 As Integer = 0 To ColN
                        StrCode = ((StrCode + Math1(N2).K1(s2, s).ToString + ","))
                    Next
                    StrCode = (StrCode + (Math1(k).K1(0, s).ToString + "}"))
                    If (s < RowN) Then
                        StrCode = (StrCode + ",")
                    Else
                        StrCode = (StrCode + "}")
                    End If
                    s = (s + 1)
                End While
            ElseIf (Math1(k).m = Math1(k).K1.Length) Then
                If (Math1(N2).m <> Math1(k).m) Then
                    DispContant("第4、5个参数行数不对应", False)
                    Return
                End If
                RowN = (Math1(N2).m - 1)
                ColN = (Arrya.Length - 1)
                While (s <= RowN)
                    StrCode = (StrCode + "{")
                    For s2 As Integer = 0 To ColN
                        StrCode = ((StrCode + Math1(N2).K1(s, s2).ToString + ","))
                    Next
                    StrCode = (StrCode + (Math1(k).K1(s, 0).ToString + "}"))
                    If (s < RowN) Then
                        StrCode = (StrCode + ",")
                    Else
                        StrCode = (StrCode + "}")
                    End If
                    s = (s + 1)
                End While
            Else
                ' A b0 shape that fits neither branch is rejected before any code is built.
                DispContant("第5个变量只能是行数或列数为1的矩阵", False)
                Return
            End If
        End If
        Randn_Int = Math.Abs(GetDouble(Randn))
        LoopN_Int = Math.Abs(GetDouble(LoopN))
        N_DNA_Int = Math.Abs(GetDouble(N_DNA))
        ErrorT_Int = Math.Abs(GetDouble(ErrorT))
        pm_Int = Math.Abs(GetDouble(pm))
        pc_Int = Math.Abs(GetDouble(pc))
        dw_Int = Math.Abs(GetDouble(dw))
        If dw_Int = 0 Then dw_Int = 0.955
        If pc_Int = 0 Then pc_Int = 0.9
        If pm_Int = 0 Then pm_Int = 0.2
        IntergalIndex = 0
        IntegralCodeReturn = ""
        ' Integrals are rewritten first, then data names, then unknowns, mirroring the order used
        ' in nlinSolveGA.
        f = Reg_Integral_0.Replace(f, AddressOf IntegralFunctionReplace)
        For i = 0 To Arrya.Length - 1
            ' Data name number i becomes column i of the current row, so a="u,v" maps u to
            ' Datak(i,0) and v to Datak(i,1).
            f = (RegReplace(f, "\b" & Arrya(i) & "\b", ("Datak(i," + (i).ToString + ")")))
        Next
        For i = 0 To ArryX.Length - 1
            f = (RegReplace(f, ("(?<!#)\b" + (ArryX(i) + "\b")), ("#x(" + (i).ToString + ")")))
        Next
        ' Subtracting the last column turns f into the residual for row i; with 2 data names this
        ' appends -Datak(i,2).
        f = (f + ("-Datak(i," + (Arrya.Length).ToString + ")"))
        f = GetShortFunctionExpress(f.Replace("#", ""))

        N2 = MinX0.Length - 1
        ' @SA receives the shortened Datak declaration followed by the per-variable start, bound
        ' and d lines.
        StrCode = (GetShortFunctionExpress(StrCode) & "")

        For i = 0 To N2
            StrCode = (StrCode + (vbCrLf + ("x(" + (i).ToString + ")=" + MinX0(i))))
            StrCode = (StrCode + (vbCrLf + ("xmin(" + (i).ToString + ")=" + ArryXMin(i))))
            StrCode = (StrCode + (vbCrLf + ("xmax(" + (i).ToString + ")=" + ArryXMax(i))))
            StrCode = (StrCode + (vbCrLf + ("d(" + (i).ToString + ")=" + ArryD(i))))
        Next
        StrCode2 = ""
        ' The generated loop sums squared residuals over rows 0 to RowN, so every sample
        ' contributes.
        StrCode2 = (StrCode2 + (vbCrLf + ("For i=0 to " + RowN.ToString)))
        StrCode2 = (StrCode2 + (vbCrLf + ("temp2=" + f)))
        StrCode2 = (StrCode2 + (vbCrLf + "temp+=temp2^2"))
        StrCode2 = (StrCode2 + (vbCrLf + "Next"))


        nlinSolveGAPath = My.Computer.FileSystem.ReadAllText(nlinSolveGAPath, System.Text.Encoding.Default)
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@N_DNA", N_DNA_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@LoopN", LoopN_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@Error", ErrorT_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@Rand", Randn_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@pm", pm_Int.ToString())
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@pc", pc_Int.ToString())
        ' N2 is again the last index of MinX0, not the sample count.
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@n", N2.ToString)
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@SA", StrCode)
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@SB", StrCode2)
        nlinSolveGAPath = RegReplace(nlinSolveGAPath, "(?i)@dw", dw_Int.ToString)

        If (IntergalIndex <> 0) Then
            nlinSolveGAPath = (nlinSolveGAPath + (vbCrLf + IntegralCodeReturn))
        End If

        ' Dispx0 is empty unless SymSum reported a symbolic sum.
        StrCode = nlinSolveGAPath & vbCrLf & Dispx0 & vbCrLf & sum_0
        nlinSolveGAPath = RunCode(StrCode, False)
        If nlinSolveGAPath <> "" Then
            DispError(nlinSolveGAPath)
        Else
            DispContant("计算出错", False)
        End If
    End Sub
    ''' <summary>
    ''' Reads Private.sym as gzip, decompresses it to a temporary file and reads the text. It
    ''' replaces the token 773 with commas, splits the text, and turns each field into a character
    ''' with ChrW. The result is added to the symbol Name_, displayed, and shown in a message box.
    ''' </summary>
    Private Sub I_Love_You(ByVal Name_ As String)
        Dim path As String = ApplicationDirectoryName & "Private.sym"
        If My.Computer.FileSystem.FileExists(path) Then
            Dim temp, TempString As String
            temp = Run_Function.GetTempFilePath()
            Run_Function.GZipDeCompress(path, temp)
            path = My.Computer.FileSystem.ReadAllText(temp, System.Text.Encoding.Default)
            ' Only the parsing and the symbol update are guarded; a failure there shows the
            ' tampered-file message.
            Try
                Dim Arry2 As String() = path.Replace("773", ",").Split(","c)
                Dim i As Integer
                TempString = vbCrLf
                ' The last split field is skipped, so the text is expected to end with a
                ' separator.
                For i = 0 To Arry2.Length - 2
                    TempString += ChrW(Arry2(i))
                Next
                i = SymIndex(Name_)
                SymValue_(i).ArryValue.Add(TempString)
                DispSyms(i)
                MessageBox.Show(TempString, "爱你这一生!")
            Catch ex As Exception
                DispContant("文件Private.sym被篡改数据", False)
            End Try

        Else
            DispContant("文件丢失:Private.sym", False)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Collects variables for SaveDataToStream, tagging each one as 0 for a matrix, 1 for a
    ''' symbolic value, 2 for an object or 255 for plural data. It returns the writer's result.
    ''' </summary>
    Public Function SaveOnlyStream(ByVal arry() As String, ByRef FilePath As String) As Boolean
        Dim DataList As New ArrayList
        Dim TypeList As New List(Of Byte)
        Dim N As Integer = arry.Length - 1
        Dim IsSym As Boolean = False
        Dim IsMatrix As Boolean = False
        Dim IsPlural As Boolean = False
        Dim IsObj As Boolean = False
        ' Objects go through this helper so their tag stays in step with DataList.
        Dim AddObj As Action(Of ClassObj) = Sub(obj As ClassObj)
                                                DataList.Add(obj)
                                                TypeList.Add(2)
                                            End Sub
        For i As Integer = 0 To N
            ' The array is a reference, so the caller's entries are lowercased and may be blanked
            ' below.
            arry(i) = arry(i).ToLower()
            Select Case arry(i)
                ' Only "all" includes every object; there is no separate object keyword.
                Case "all"
                    IsSym = True
                    IsMatrix = True
                    IsPlural = True
                    IsObj = True
                Case "sym"
                    IsSym = True
                Case "matrix"
                    IsMatrix = True
                Case "plural"
                    IsPlural = True
            End Select
        Next
        ' Whole groups are added first, in the order matrices, symbols, objects, plural data.
        If IsMatrix Then
            For i As Integer = 0 To Math1.Length - 1
                DataList.Add(Math1(i))
                TypeList.Add(0)
            Next
        End If
        If IsSym Then
            For i As Integer = 0 To SymValue_.Count - 1
                ' Empty symbol slots are skipped, so the tag list stays aligned with DataList.
                If SymValue_(i) IsNot Nothing Then
                    DataList.Add(SymValue_(i))
                    TypeList.Add(1)
                End If
            Next
        End If
        If IsObj Then
            For i As Integer = 0 To ObjVar_.Count - 1
                AddObj(CType(ObjVar_(i), ClassObj))
            Next
        End If
        If IsPlural Then
            For i As Integer = 0 To PluralRunData.Length - 1
                DataList.Add(PluralRunData(i))
                TypeList.Add(255)
            Next
        End If
        ' Other entries are looked up as a matrix name first, then a symbol, then an object; names
        ' that match nothing are ignored.
        For i As Integer = 0 To N
            If arry(i) <> "all" AndAlso arry(i) <> "sym" AndAlso arry(i) <> "matrix" AndAlso arry(i) <> "plural" Then
                Dim Index As Integer = GetMathIndex(arry(i))
                If Index <> -1 Then
                    ' A name whose whole group is already included is blanked, so it is not
                    ' written twice.
                    If IsMatrix Then
                        arry(i) = ""
                    Else
                        ' A name already seen earlier in the list is blanked, so a repeated name
                        ' is added only once.
                        For j As Integer = 0 To i - 1
                            If arry(j) = arry(i) Then
                                arry(i) = ""
                                Exit For
                            End If
                        Next
                        If arry(i) <> "" Then
                            DataList.Add(Math1(Index))
                            TypeList.Add(0)
                        End If
                    End If
                Else
                    Index = GetSymIndex(arry(i))
                    If Index <> -1 Then
                        If IsSym Then
                            arry(i) = ""
                        Else
                            For j As Integer = 0 To i - 1
                                If arry(j) = arry(i) Then
                                    arry(i) = ""
                                End If
                            Next
                            If arry(i) <> "" Then
                                DataList.Add(SymValue_(Index))
                                TypeList.Add(1)
                            End If
                        End If
                    Else
                        Index = GetObjIndex(arry(i))
                        If Index <> -1 Then
                            If IsObj Then
                                arry(i) = ""
                            Else
                                For j As Integer = 0 To i - 1
                                    If arry(j) = arry(i) Then
                                        arry(i) = ""
                                        Exit For
                                    End If
                                Next
                                If arry(i) <> "" Then
                                    AddObj(CType(ObjVar_(Index), ClassObj))
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return SaveDataToStream(FilePath, DataList, TypeList)
    End Function

    ''' <summary>
    ''' Picks symbol, matrix and plural indices by keyword or by name and writes them in the format
    ''' chosen by IsText. It returns False when nothing is selected.
    ''' </summary>
    Public Function SaveStream(ByVal arry() As String, ByRef FilePath As String, ByRef IsText As Integer) As Boolean
        Dim SymN, MathN, PluralN As Integer
        Dim ArrySym(0) As Integer
        Dim ArryMath(0) As Integer
        Dim ArryPlural(0) As Integer
        Dim i As Integer
        Dim Last As Integer = arry.Length - 1
        Dim k As Integer
        For i = 0 To Last
            ' Keywords are compared without lowercasing, and "all" ends the scan at once.
            If arry(i) = "all" Then
                SymN = -1
                MathN = -1
                PluralN = -1
                Exit For
            End If
            If arry(i) = "sym" Then
                SymN = -1
            ElseIf arry(i) = "matrix" Then
                MathN = -1
            ElseIf arry(i) = "plural" Then
                PluralN = -1
            End If
        Next
        ' The arrays start as Nothing, so a group with no selection can be detected below.
        ArrySym = Nothing
        ArryMath = Nothing
        ArryPlural = Nothing
        If SymN = -1 Then
            ' Indices start at 1; for example 4 symbols give SymN 3, then 2, filling ArrySym with
            ' {1,2,3}.
            SymN = SymValue_.Count - 1
            If SymN > 0 Then
                SymN -= 1
                ReDim ArrySym(SymN)
                While SymN >= 0
                    ArrySym(SymN) = SymN + 1
                    SymN -= 1
                End While
            End If
        Else
            ' Each name that resolves to a symbol index is appended in list order.
            SymN = -1
            For i = 0 To Last
                k = GetSymIndex(arry(i))
                If k <> -1 Then
                    SymN += 1
                    ReDim Preserve ArrySym(SymN)
                    ArrySym(SymN) = k
                End If
            Next
            If ArrySym IsNot Nothing Then
                Last = ArrySym.Length - 1
                i = 0
                ' Duplicates are removed by moving the last live entry into the duplicate slot and
                ' shrinking Last, so order is not kept: {3,5,3,7} becomes {3,5,7}.
                While i < Last
                    k = i + 1
                    While k <= Last
                        If ArrySym(i) = ArrySym(k) Then
                            ArrySym(k) = ArrySym(Last)
                            Last -= 1
                        Else
                            k += 1
                        End If
                    End While
                    i += 1
                End While
                If ArrySym.Length > Last + 1 Then
                    ReDim Preserve ArrySym(Last)
                End If
            End If
        End If
        ' With the keyword, every matrix index from 0 is taken.
        If MathN = -1 Then
            MathN = Math1.Length - 1
            ReDim ArryMath(MathN)
            For i = 0 To MathN
                ArryMath(i) = i
            Next
        Else
            ' SymN is reused here only as the matrix counter.
            SymN = -1
            For i = 0 To arry.Length - 1
                k = GetMathIndex(arry(i))
                If k <> -1 Then
                    SymN += 1
                    ReDim Preserve ArryMath(SymN)
                    ArryMath(SymN) = k
                End If
            Next
            If ArryMath IsNot Nothing Then
                Last = ArryMath.Length - 1
                i = 0
                While i < Last
                    k = i + 1
                    While k <= Last
                        If ArryMath(i) = ArryMath(k) Then
                            ArryMath(k) = ArryMath(Last)
                            Last -= 1
                        Else
                            k += 1
                        End If
                    End While
                    i += 1
                End While
                If ArryMath.Length > Last + 1 Then
                    ReDim Preserve ArryMath(Last)
                End If
            End If
        End If
        ' Plural data is written only through a keyword; plural names in the list are not looked
        ' up.
        If PluralN = -1 Then
            PluralN = PluralRunData.Length - 1
            ReDim ArryPlural(PluralN)
            While PluralN >= 0
                ArryPlural(PluralN) = PluralN
                PluralN -= 1
            End While
        End If
        ' When no group has any index, the file is left untouched and False is returned.
        If ArryMath IsNot Nothing Or ArrySym IsNot Nothing Or ArryPlural IsNot Nothing Then
            ' An existing file is deleted first, so each writer starts from an empty path.
            If My.Computer.FileSystem.FileExists(FilePath) Then
                My.Computer.FileSystem.DeleteFile(FilePath)
            End If
            ' IsText 0 writes text and 1 uses SK_Write, while 2 and 3 return the Excel or CSV
            ' writer's result; any other value writes nothing but still returns True after the
            ' delete.
            If IsText = 0 Then
                Run_Function.Txt_Write(FilePath, ArrySym, ArryMath, ArryPlural)
            ElseIf IsText = 1 Then
                Run_Function.SK_Write(FilePath, ArrySym, ArryMath, ArryPlural)
            ElseIf IsText = 2 Then
                Return SaveAsExcelFile(FilePath, ArryMath, ArrySym, ArryPlural)
            ElseIf IsText = 3 Then
                Return SaveAsCSVFile(FilePath, ArryMath, ArrySym, ArryPlural)
            End If
            Return True
        Else
            Return False
        End If
    End Function

End Class
