' Generates numerical results from the form's matrix and symbol variables: a swept surface of
' revolution, helpers that turn a variable name or literal into text, numbers, matrices or arrays,
' and two particle-swarm optimizers. SurfRota moves a surface's point grid so the axis passes
' through the origin and turns it with CoordinateTransformation using angles taken from the axis
' direction. It then rotates each point in the second and third coordinates and undoes both steps
' before display. The swarm routines resolve their arguments through getSymMatrix, GetSymMatrix2
' and GetDouble, and turn the user's expressions into code that sums squared residuals over sk_x.
' They paste that code and the numeric settings into a .sym template read from the application
' directory and hand the result to RunCode.
Imports System.Math
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sweeps a surface given as three equally shaped matrices of X, Y and Z coordinates around an
    ''' axis. It shows rota_x, rota_y and rota_z, each with nCircle+1 rows and one column per grid
    ''' point: row 0 holds the starting points and row r the points after r steps. The axis runs
    ''' through the two points in the 2x3 matrix Line_Point, or is the first coordinate axis through
    ''' the origin when Line_Point is empty.
    ''' </summary>
    Private Sub SurfRota(ByVal Curve_X As String, ByVal Curve_Y As String, ByVal Curve_Z As String, _
                                       ByVal Rota As Double, _
                                       ByVal Line_Point As String, ByVal nc As String)
        Dim nCircle As Integer
        Dim ix, iy, iz, i, j, Mn, k, n, nCol, Nx, ir As Integer
        Dim t, st, sf, cf As Double
        Dim rota_x(,) As Double, rota_y(,) As Double, rota_z(,) As Double
        Dim A, B As Double
        ' rota_Curve holds the axis point in row 0 and, after the subtraction below, the axis
        ' direction in row 1; ku, kv and kw receive working copies of the coordinate grids from
        ' GetK.
        Dim rota_Curve(1, 2), ku(0, 0), kv(0, 0), kw(0, 0) As Double
        ix = GetMathIndex(Curve_X)
        If ix = -1 Then
            DispContant("第1个参数必须是矩阵变量", False)
            Exit Sub
        End If
        iy = GetMathIndex(Curve_Y)
        If iy = -1 Then
            DispContant("第2个参数必须是矩阵变量", False)
            Exit Sub
        End If

        iz = GetMathIndex(Curve_Z)
        If iz = -1 Then
            DispContant("第3个参数必须是矩阵变量", False)
            Exit Sub
        End If

        Mn = Math1(ix).m
        ' All three matrices must agree in row count and element count, because their points are
        ' walked with shared row and column indices.
        If (Mn <> Math1(iy).m) Or (Math1(ix).K1.Length <> Math1(iy).K1.Length) Then
            DispContant("第1、2个矩阵变量参数维数不一致", False)
            Exit Sub
        End If
        If (Mn <> Math1(iz).m) Or (Math1(ix).K1.Length <> Math1(iz).K1.Length) Then
            DispContant("第1、3个矩阵变量参数维数不一致", False)
            Exit Sub
        End If

        Try
            t = Rota
        Catch ex As Exception
            DispContant("第4个旋转角度参数有误", False)
            Exit Sub
        End Try
        ' With no axis given, the direction is (1,0,0) through the origin, so both Atan2 angles
        ' below come out as 0.
        If Line_Point = "" Then
            A = 0.0
            B = 0.0
            rota_Curve(1, 0) = 1
        Else
            k = GetMathIndex(Line_Point)
            If k = -1 Then
nn0:
                DispContant("第5个参数必须是一个2*3的矩阵变量", False)
                Exit Sub
            End If
            ' Anything other than exactly 2 rows and 6 elements jumps back to the error message
            ' above.
            If (Math1(k).m <> 2) Or (Math1(k).K1.Length <> 6) Then GoTo nn0
            For i = 0 To 1
                For j = 0 To 2
                    rota_Curve(i, j) = Math1(k).K1(i, j)
                Next j
            Next i

            ' Row 1 becomes the vector from the first point to the second; a zero vector cannot
            ' define an axis and is rejected.
            For i = 0 To 2
                rota_Curve(1, i) -= rota_Curve(0, i)
            Next i
            If (Abs(rota_Curve(1, 0)) + Abs(rota_Curve(1, 1)) + Abs(rota_Curve(1, 2))) = 0 Then
                DispContant("第4个参数代表的轴不能是一个点", False)
                Exit Sub
            End If
        End If
        ' A step count that cannot be parsed, or is zero or negative, falls back to 8 steps.
        Try
            nCircle = CInt(nc)
            If nCircle <= 0 Then
                nCircle = 8
            End If
        Catch exV As Exception
            nCircle = 8
        End Try

        ' Slot i holds the sine and cosine of (i+1)*Rota/nCircle, so the last slot reaches the
        ' full angle; for Rota = pi and nc = 4 the angles are pi/4, pi/2, 3pi/4 and pi.
        Dim sinStep(nCircle - 1), cosStep(nCircle - 1) As Double
        st = t / nCircle
        t = 0.0
        For i = 0 To nCircle - 1
            t += st
            sinStep(i) = Run_Function.Sin(t)
            cosStep(i) = Run_Function.Cos(t)
        Next i
        k = nCircle
        Nx = Math1(ix).K1.Length - 1
        ReDim rota_x(k, Nx)
        ReDim rota_y(k, Nx)
        ReDim rota_z(k, Nx)
        ' nCol is the grid's last column index and Mn, after the decrement, its last row index; Nx
        ' is the last index over all points.
        nCol = Math1(ix).K1.Length \ Mn - 1
        Mn -= 1
        Math1(ix).GetK(ku)
        Math1(iy).GetK(kv)
        Math1(iz).GetK(kw)

        ' Shifting every point by the axis point puts the axis through the origin, so the rotation
        ' below needs no offset.
        For i = 0 To Mn
            For j = 0 To nCol
                ku(i, j) -= rota_Curve(0, 0)
                kv(i, j) -= rota_Curve(0, 1)
                kw(i, j) -= rota_Curve(0, 2)
            Next j
        Next i

        ' These are the axis direction's angles in the first-second and first-third coordinate
        ' planes; they feed CoordinateTransformation here and are negated later to transform back.
        A = Atan2(rota_Curve(1, 1), rota_Curve(1, 0))
        B = Atan2(rota_Curve(1, 2), rota_Curve(1, 0))

        Run_Function.CoordinateTransformation(ku, kv, kw, A, 0, B)
        n = 0
        ' n counts points row by row, so grid element (i, j) lands in output column i*(nCol+1)+j.
        For i = 0 To Mn
            For j = 0 To nCol
                rota_x(0, n) = ku(i, j)
                rota_y(0, n) = kv(i, j)
                rota_z(0, n) = kw(i, j)


                ' st is the point's distance from the first coordinate axis in the transformed
                ' frame; the first coordinate stays fixed through the sweep.
                st = Sqrt(kv(i, j) ^ 2 + kw(i, j) ^ 2)

                If st <> 0 Then

                    ' With cf and sf as cosine and sine of the point's angle phi, the formulas
                    ' below give st*sin(phi-theta) and st*cos(phi-theta), moving the point along a
                    ' circle of radius st by each step angle theta.
                    cf = kw(i, j) / st

                    sf = kv(i, j) / st
                    For ir = 1 To k
                        rota_x(ir, n) = ku(i, j)
                        rota_y(ir, n) = st * (sf * cosStep(ir - 1) - cf * sinStep(ir - 1))
                        rota_z(ir, n) = st * (cf * cosStep(ir - 1) + sf * sinStep(ir - 1))
                    Next ir
                Else
                    For ir = 1 To k
                        rota_x(ir, n) = ku(i, j)
                    Next ir
                End If
                n += 1
            Next j
        Next i
        ' The negated angles take the swept points back through CoordinateTransformation, and
        ' adding the axis point restores the original position.
        A = -A
        B = -B

        Run_Function.CoordinateTransformation(rota_x, rota_y, rota_z, A, 0, B)
        For i = 0 To k
            For j = 0 To Nx
                rota_x(i, j) = rota_x(i, j) + rota_Curve(0, 0)
                rota_y(i, j) = rota_y(i, j) + rota_Curve(0, 1)
                rota_z(i, j) = rota_z(i, j) + rota_Curve(0, 2)
            Next j
        Next i
        ShowMatrix(rota_x, "rota_x")
        ShowMatrix(rota_y, "rota_y")
        ShowMatrix(rota_z, "rota_z")

    End Sub
    ''' <summary>
    ''' Resolves a name to text: a symbol variable yields the first item of its value list, and a
    ''' matrix variable yields its (0,0) element. Anything else, including an empty string, comes
    ''' back unchanged.
    ''' </summary>
    Public Function getSymMatrix(ByVal x As String) As String
        If x = "" Then Return x
        Dim v As Integer
        v = GetSymIndex(x)
        If v <> -1 Then Return SymValue_(v).ArryValue.Item(0)
        v = GetMathIndex(x)
        If v <> -1 Then Return Math1(v).K1(0, 0).ToString
        Return x
    End Function
    ''' <summary>
    ''' Text that does not parse yields 0.0 rather than an error, so an unset optimizer setting
    ''' becomes zero.
    ''' </summary>
    Public Function GetDouble(ByVal f As String) As Double
        Dim x As Double
        If Double.TryParse(f, x) Then
            Return x
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Reads a variable or literal as a whole number in [minR, maxR], with k as the argument
    ''' position shown in messages; ret changes only on success. Math.Round rounds halves to even,
    ''' so 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Public Function GetIntFromVar(ByRef name As String, ByRef ret As Integer, k As Integer, minR As Integer, maxR As Integer) As Boolean
        Dim tm As Double
        tm = ret
        If GetDoubleFromVar(name, tm) = False Then
            DispContant("第" & k.ToString + "变量非整数值", False)
            Return False
        End If
        tm = Math.Round(tm)
        If tm < minR Or tm > maxR Then
            DispContant("第" & k.ToString + "变量范围有误", False)
            Return False
        End If
        ret = CInt(tm)
        Return True
    End Function
    ''' <summary>
    ''' Returns False when the text is not a number or names a matrix with more than one element.
    ''' </summary>
    Public Function GetDoubleFromVar(ByRef name As String, ByRef v As Double) As Boolean
        Dim f As String
        f = getSymMatrix(name)
        ' The resolved text is checked for "inf"/"-inf" and parsed as an ordinary number.
        If f = "inf" Then
            v = Double.PositiveInfinity
            Return True
        ElseIf f = "-inf" Then
            v = Double.NegativeInfinity
            Return True
        End If
        Dim i As Integer
        ' A matrix is read directly from its single element, so one with more elements is refused
        ' even though getSymMatrix already returned its first element.
        i = GetMathIndex(name)
        If i <> -1 Then
            If Math1(i).K1.Length <> 1 Then Return False
            v = Math1(i).K1(0, 0)
            Return True
        End If
        Return Double.TryParse(f, v)
    End Function
    ''' <summary>
    ''' Integer parse of the resolved text; a matrix contributes only its (0,0) element.
    ''' </summary>
    Public Function GetIntFormVar(ByVal x As String, ByRef v As Integer) As Boolean
        Return Integer.TryParse(getSymMatrix(x), v)
    End Function
    ''' <summary>
    ''' Boolean parse of the resolved text, so only the words True and False succeed.
    ''' </summary>
    Public Function GetBooleanFormVar(ByVal x As String, ByRef v As Boolean) As Boolean
        Return Boolean.TryParse(getSymMatrix(x), v)
    End Function
    ''' <summary>
    ''' Accepts a matrix variable, or a numeric literal wrapped in a new Matrix holding that number
    ''' at (0,0). When k is 0 the error names the variable; any other k names the argument position.
    ''' </summary>
    Public Function GetMatrixFromVar(ByVal s As String, ByVal k As Integer, ByRef p As Matrix) As Boolean
        Dim t As Double
        Dim i As Integer
        i = GetMathIndex(s)
        If i = -1 Then
            If Double.TryParse(s, t) = True Then
                p = New Matrix
                p.K1(0, 0) = t
                Return True
            End If
            If k = 0 Then
                DispContant("变量" + s + "非矩阵变量", False)
            Else
                DispContant("第" & k.ToString + "个参数非矩阵变量", False)
            End If

            Return False
        End If
        p = Math1(i)
        Return True
    End Function
    ''' <summary>
    ''' Fills x from s: an empty s puts x0 in every slot, and a number or one-element matrix is
    ''' repeated. A larger matrix must have exactly x.Length elements and replaces the caller's
    ''' array with its flattened contents. For x of length 3 and s = "2.5" the result is {2.5, 2.5,
    ''' 2.5}.
    ''' </summary>
    Public Function Get1DFromVar(ByRef s As String, ByVal k As Integer, ByRef x0 As Double, ByRef x() As Double) As Boolean
        Dim n As Integer
        Dim i As Integer
        Dim t As Double
        Dim ff As Matrix = Nothing
        n = x.Length - 1
        If s = "" Then
            For i = 0 To n
                x(i) = x0
            Next i
            Return True
        End If

        If Double.TryParse(s, t) = True Then
            For i = 0 To n
                x(i) = t
            Next i
            Return True
        End If


        If GetMatrixFromVar(s, k, ff) = False Then Return False
        If ff.K1.Length = 1 Then
            t = ff.K1(0, 0)
            For i = 0 To n
                x(i) = t
            Next i
            Return True
        End If

        If ff.K1.Length <> x.Length Then
            DispContant("第" & k.ToString + "矩阵变量维度有误", False)
            Return False
        End If
        x = CopyArry2DTo1D(ff.K1)
        Return True
    End Function
    ''' <summary>
    ''' Like getSymMatrix, but a matrix becomes all of its elements, row by row, joined with commas:
    ''' [[1,2],[3,4]] gives "1,2,3,4", and a 1x1 matrix gives just its value.
    ''' </summary>
    Public Function GetSymMatrix2(ByVal x As String) As String

        Dim i As Integer
        Dim Nn As Integer
        Dim j, n, k As Integer

        i = GetMathIndex(x)
        If i <> -1 Then
            Nn = Math1(i).m - 1
            n = Math1(i).K1.Length \ Math1(i).m - 1
            x = ""
            ' Every row but the last ends each element with a comma; the last row is written
            ' separately so the string has no trailing comma.
            For j = 0 To Nn - 1
                For k = 0 To n
                    x = x + Math1(i).K1(j, k).ToString + ","
                Next k
            Next j
            For k = 0 To n - 1
                x = x & Math1(i).K1(Nn, k).ToString + ","
            Next k
            Return x & Math1(i).K1(Nn, n).ToString
        End If
        i = GetSymIndex(x)
        If i <> -1 Then Return SymValue_(i).ArryValue.Item(0)
        Return x
    End Function
    ''' <summary>
    ''' Minimizes the sum of squares of the expressions in f over the unknowns named in x, using a
    ''' particle swarm that runs as generated code. Is2 picks the template file, x0 gives the
    ''' starting values, and the other strings are swarm settings written into the template.
    ''' </summary>
    Public Sub nlinSolvePSO(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal v_Max As String, ByVal v_min As String, _
                            ByVal w_Max As String, ByVal w_Min As String, ByVal c1 As String, ByVal c2 As String, ByVal X2 As String, _
                            ByVal LoopN As String, ByVal Error0 As String, ByVal NBird As String, ByVal Randn As String, _
                            ByVal Name_ As String, ByRef Is2 As Boolean)
        Dim file As String
        Dim SY, SYx, SZ, S_SZ As String
        Dim tem As Double
        Dim inum_x As Integer
        Dim inum1, i, j As Integer
        Dim v_max1, v_min1 As Double
        Dim w_max1, w_min1 As Double
        Dim c1_1, c2_1 As Double
        Dim rr_error As Double
        Dim loopN1, NB1 As Integer
        Dim Rand1, r2 As Double
        ' The directory name is joined directly to the file name, so it must already end with a
        ' path separator.
        file = ApplicationDirectoryName
        If Is2 Then
            file += "nlinSolvePSO2.sym"
        Else
            file += "nlinSolvePSO.sym"
        End If
        If My.Computer.FileSystem.FileExists(file) = False Then
            DispContant("文件丢失:" + file, False)
            Exit Sub
        End If

        x = String.Join(",", NLinNames(x))
        x0 = GetSymMatrix2(x0)
        w_Max = getSymMatrix(w_Max)
        w_Min = getSymMatrix(w_Min)
        c1 = getSymMatrix(c1)
        c2 = getSymMatrix(c2)
        LoopN = getSymMatrix(LoopN)
        Error0 = getSymMatrix(Error0)
        NBird = getSymMatrix(NBird)

        v_Max = getSymMatrix(v_Max)
        v_min = getSymMatrix(v_min)
        Randn = getSymMatrix(Randn)
        X2 = getSymMatrix(X2)
        ' Without a given seed the tick count is used, so repeated runs differ.
        If Randn = "" Then
            Randn = System.Environment.TickCount.ToString
        End If

        Dim ffx() As String = x.Split(","c)
        Dim ffx0() As String = x0.Split(","c)
        SYx = ""
        SY = SymFunction(f, ffx, SYx)
        inum_x = ffx.Length - 1
        ' One starting value is copied to every unknown, and an empty one gives each unknown a
        ' random start in [0, 100); otherwise there must be one start per unknown. With x =
        ' "a,b,c" and x0 = "1" the starts are 1, 1, 1.
        If ffx0.Length = 1 Then
            If ffx0(0) = "" Then
                ReDim ffx0(inum_x)
                Dim rd As New Random(System.Environment.TickCount)
                For i = 0 To inum_x
                    ffx0(i) = (rd.NextDouble * 100).ToString
                Next i
            ElseIf inum_x <> 0 Then
                ReDim Preserve ffx0(inum_x)
                For i = 1 To inum_x
                    ffx0(i) = ffx0(0)
                Next i
            End If
        ElseIf ffx0.Length <> inum_x + 1 Then
            DispContant("第2、3个参数不对应", False)
            Exit Sub
        End If

        Dim xy() As String = IntergalArry(f)
        inum1 = xy.Length - 1
        v_max1 = GetDouble(v_Max)
        v_min1 = GetDouble(v_min)
        ' Swapped so that v_min1 is never above v_max1.
        If v_min1 > v_max1 Then
            tem = v_min1
            v_min1 = v_max1
            v_max1 = tem
        End If
        w_max1 = GetDouble(w_Max)
        w_min1 = GetDouble(w_Min)

        c1_1 = GetDouble(c1)
        c2_1 = GetDouble(c2)
        rr_error = Abs(GetDouble(Error0))
        ' Counts and the seed are taken as absolute values; storing into an Integer rounds loopN1
        ' and NB1.
        loopN1 = Abs(GetDouble(LoopN))
        NB1 = Abs(GetDouble(NBird))
        Rand1 = Abs(GetDouble(Randn))
        r2 = GetDouble(X2)
        ' Reset before the integral rewriting so that IntegralCodeReturn from an earlier call is
        ' not appended to this template.
        IntergalIndex = 0
        IntegralCodeReturn = ""

        ' Integrals are rewritten first, then each unknown, matched as a whole word, becomes its
        ' sk_x slot: with x = "a,b", "a+b^2-3" turns into "sk_x(0)+sk_x(1)^2-3".
        For i = 0 To inum1
            xy(i) = Reg_Integral_0.Replace(xy(i), AddressOf IntegralFunctionReplace)
            For j = 0 To inum_x
                xy(i) = RegReplace(xy(i), "\b" + ffx(j) + "\b", "sk_x(" & j.ToString + ")")
            Next j
            xy(i) = GetShortFunctionExpress(xy(i))
        Next i

        ' The generated body sets sk_x to the starting values and adds each squared expression
        ' into sk_error. An infinite or NaN total is replaced by 1e200 so it stays a large finite
        ' value.
        SZ = ""
        For i = 0 To inum_x
            SZ = SZ & vbCrLf + "sk_x(" & i.ToString + ")=" + ffx0(i)
        Next i
        For i = 0 To inum1
            SZ = SZ & vbCrLf + "sk_temp=" & xy(i)
            SZ += vbCrLf & "sk_error+=sk_temp*sk_temp"
        Next i
        SZ += vbCrLf & "If Double.IsInfinity(sk_error) Or Double.IsNaN(sk_error) Then" + vbCrLf & "sk_error=1e200" + vbCrLf & "End If"
        ' Computes the same sum in sk_temp by way of sk_temp2, for the template's second code
        ' placeholder.
        S_SZ = ""
        For i = 0 To inum1
            S_SZ = S_SZ & vbCrLf + "sk_temp2=" & xy(i)
            S_SZ += vbCrLf + "sk_temp+=sk_temp2^2"
        Next i
        S_SZ += vbCrLf & "If Double.IsInfinity(sk_temp) Or Double.IsNaN(sk_temp) Then" + vbCrLf & "sk_temp=1e200" + vbCrLf & "End If"
        file = My.Computer.FileSystem.ReadAllText(file, System.Text.Encoding.Default)
        ' Placeholders match case-insensitively; the generated code blocks go in last, so the
        ' setting substitutions never touch text from the user's expressions. @SF is emptied
        ' because there is no data table here.
        file = RegReplace(file, "(?i)@xn", inum_x.ToString)
        file = RegReplace(file, "(?i)@v_max", v_max1.ToString)
        file = RegReplace(file, "(?i)@v_min", v_min1.ToString)
        file = RegReplace(file, "(?i)@Error", rr_error.ToString)
        file = RegReplace(file, "(?i)@c1", c1_1.ToString)
        file = RegReplace(file, "(?i)@c2", c2_1.ToString)
        file = RegReplace(file, "(?i)@LoopN", loopN1.ToString)
        file = RegReplace(file, "(?i)@w_max", w_max1.ToString)
        file = RegReplace(file, "(?i)@w_min", w_min1.ToString)
        file = RegReplace(file, "(?i)@Nbird", NB1.ToString)
        file = RegReplace(file, "(?i)@Rand", Rand1.ToString)
        file = RegReplace(file, "(?i)@x2", r2.ToString)
        file = RegReplace(file, "(?i)@SA", SZ)
        file = RegReplace(file, "(?i)@SB", S_SZ)
        file = RegReplace(file, "(?i)@SF", "")
        If IntergalIndex <> 0 Then
            file = file + vbCrLf & IntegralCodeReturn

        End If
        ' SY, the code built by SymFunction, follows the template and any integral helper code.
        file += vbCrLf + SY
        Dim ok As Boolean
        ' Nonempty output from RunCode is passed to DispError; an empty result produces the
        ' generic calculation-error message.
        Dim ss As String = RunCode(file, ok)
        If ss <> "" Then
            DispError(ss)
        Else
            DispContant("计算出错", False)
        End If
    End Sub

    ''' <summary>
    ''' Fits the parameters named in a so that model f, evaluated at the x0 data for the variables
    ''' named in x, matches y0 by least squares. It uses the same templates and swarm settings as
    ''' nlinSolvePSO, with a0 as the starting parameters.
    ''' </summary>
    Public Sub nlinFitPSO(ByVal f As String, ByVal a As String, ByVal x As String, ByVal y0 As String, ByVal x0 As String, ByVal a0 As String, ByVal v_Max As String, ByVal v_min As String, _
                            ByVal w_Max As String, ByVal w_Min As String, ByVal c1 As String, ByVal c2 As String, ByVal X2 As String, _
                            ByVal LoopN As String, ByVal Error0 As String, ByVal NBird As String, ByVal Randn As String, _
                            ByVal Name_ As String, ByRef Is2 As Boolean)
        Dim file As String
        Dim SY, SYx, SZ, SZx, S_SY, S_SZ As String
        Dim tem As Double
        Dim inum_x As Integer
        Dim inum1, i, j As Integer
        Dim v_max1, v_min1 As Double
        Dim w_max1, w_min1 As Double
        Dim c1_1, c2_1 As Double
        Dim rr_error As Double
        Dim loopN1, NB1 As Integer
        Dim Rand1, r2 As Double
        Dim symSumOK As Boolean
        Dim ffa() As String
        Dim ff0() As String
        Dim Ha, Hx As Integer
        Dim ny, Nn As Integer

        file = ApplicationDirectoryName
        If Is2 Then
            file += "nlinSolvePSO2.sym"
        Else
            file += "nlinSolvePSO.sym"
        End If
        If My.Computer.FileSystem.FileExists(file) = False Then
            DispContant("文件丢失:" + file, False)
            Exit Sub
        End If

        x = String.Join(",", NLinNames(x))
        a0 = GetSymMatrix2(a0)
        w_Max = getSymMatrix(w_Max)
        w_Min = getSymMatrix(w_Min)
        c1 = getSymMatrix(c1)
        c2 = getSymMatrix(c2)
        LoopN = getSymMatrix(LoopN)
        Error0 = getSymMatrix(Error0)
        NBird = getSymMatrix(NBird)

        v_Max = getSymMatrix(v_Max)
        v_min = getSymMatrix(v_min)
        Randn = getSymMatrix(Randn)
        X2 = getSymMatrix(X2)
        a = String.Join(",", NLinNames(a))
        If Randn = "" Then
            Randn = System.Environment.TickCount.ToString
        End If

        ffa = a.Split(","c)
        ff0 = a0.Split(","c)
        Dim ffx() As String = x.Split(","c)

        SY = SymSum(ffa, ffx, f, symSumOK)
        ' inum1 first sizes x_temp, which lists parameters before variables, then is reused as the
        ' fill index.
        inum1 = ffa.Length + ffx.Length - 1 '参数变量个数

        Dim x_temp(inum1) As String
        SYx = ""
        inum1 = 0
        For i = 0 To ffa.Length - 1
            x_temp(inum1) = ffa(i)
            inum1 += 1
        Next
        For i = 0 To ffx.Length - 1
            x_temp(inum1) = ffx(i)
            inum1 += 1
        Next i


        ' SYx is filled only when SymSum sets symSumOK; otherwise it stays empty.
        If symSumOK Then
            S_SY = ""
            SYx = SymFunction(f, x_temp, S_SY)
        End If



        Ha = GetMathIndex(y0)
        If Ha = -1 Then
            DispContant("第3个参数必须是矩阵变量", False)
            Exit Sub
        End If

        Hx = GetMathIndex(x0)
        If Hx = -1 Then
            DispContant("第4个参数必须是矩阵变量", False)
            Exit Sub
        End If


        ' Starting parameter values follow the same rule as in nlinSolvePSO, counted over the
        ' parameters only.
        inum_x = ffa.Length - 1
        If ff0.Length = 1 Then
            If ff0(0) = "" Then
                ReDim ff0(inum_x)
                Dim rd As New Random(System.Environment.TickCount)
                For i = 0 To inum_x
                    ff0(i) = (rd.NextDouble * 100).ToString
                Next i
            ElseIf inum_x <> 0 Then
                ReDim Preserve ff0(inum_x)
                For i = 1 To inum_x
                    ff0(i) = ff0(0)
                Next i
            End If
        ElseIf ff0.Length <> inum_x + 1 Then
            DispContant("第2、5个参数不对应", False)
            Exit Sub
        End If


        IntergalIndex = 0
        IntegralCodeReturn = ""
        ' Only parameter names become sk_x slots here; variable names are mapped to data columns
        ' once the table is built.
        f = Reg_Integral_0.Replace(f, AddressOf IntegralFunctionReplace)
        For i = 0 To inum_x
            f = RegReplace(f, "\b" + ffa(i) + "\b", "sk_x(" & i.ToString + ")")
        Next i


        ' Builds an array literal Data whose row i holds the observed y in column 0 and variable j
        ' in column j+1.
        SZ = "Dim Data(,)As Double={"
        ' For a single-column y0, x0 needs the same row count and one column per variable: y0 =
        ' [1;2] and x0 = [0.5;0.7] give {{1,0.5},{2,0.7}}.
        If Math1(Ha).m = Math1(Ha).K1.Length Then '单列数据
            If Math1(Hx).m <> Math1(Ha).m Then '第4、5个参数的行数必须一样
                DispContant("第4、5个矩阵参数的行数不一致", False)
                Exit Sub
            End If
            If Math1(Hx).K1.Length <> Math1(Hx).m * ffx.Length Then '第3个参数的变量个数必须是第5个矩阵参数行数的m倍数
                DispContant("第3个参数的变量个数与第5个矩阵变量的列数不一致", False)
                Exit Sub
            End If
            Nn = Math1(Ha).m - 1
            ny = ffx.Length - 1
            For i = 0 To Nn
                SZ = SZ & "{" + Math1(Ha).K1(i, 0).ToString + ","
                For j = 0 To ny - 1
                    SZ = SZ & Math1(Hx).K1(i, j).ToString + ","
                Next j
                SZ = SZ & Math1(Hx).K1(i, ny).ToString + "}"
                If i < Nn Then
                    SZ += ","
                Else
                    SZ += "}"
                End If

            Next i
        Else

            ' For a single-row y0, x0 must be one row of the same length: y0 = [1,2,3] and x0 =
            ' [4,5,6] give {{1,4},{2,5},{3,6}}, and the loop leaves i at the last index, which
            ' becomes Nn.
            If Math1(Ha).m <> 1 Then
                DispContant("第4个参数必须是行数为1或者列数为1的矩阵变量", False)
                Exit Sub
            End If
            If (Math1(Hx).m <> 1) Or (Math1(Hx).K1.Length <> Math1(Ha).K1.Length) Then
                DispContant("第4、5个矩阵参数维数不一致", False)
                Exit Sub
            End If

            Nn = Math1(Ha).K1.Length - 2
            For i = 0 To Nn
                SZ = SZ & "{" + Math1(Ha).K1(0, i).ToString + "," + Math1(Hx).K1(0, i).ToString + "},"
            Next i
            SZ = SZ & "{" + Math1(Ha).K1(0, i).ToString + "," + Math1(Hx).K1(0, i).ToString + "}}"
            Nn = i

        End If

        ' For row data ny is still 0, so only the first variable name is mapped, to column 1.
        For i = 0 To ny
            f = RegReplace(f, "\b" + ffx(i) + "\b", "Data(i," & (i + 1).ToString + ")")
        Next i
        SZ = GetShortFunctionExpress(SZ)



        v_max1 = GetDouble(v_Max)
        v_min1 = GetDouble(v_min)
        If v_min1 > v_max1 Then
            tem = v_min1
            v_min1 = v_max1
            v_max1 = tem
        End If
        w_max1 = GetDouble(w_Max)
        w_min1 = GetDouble(w_Min)

        c1_1 = GetDouble(c1)
        c2_1 = GetDouble(c2)
        rr_error = Abs(GetDouble(Error0))
        loopN1 = Abs(GetDouble(LoopN))
        NB1 = Abs(GetDouble(NBird))
        Rand1 = Abs(GetDouble(Randn))
        r2 = GetDouble(X2)

        ' Each row's residual is the model value minus the observed y.
        f = GetShortFunctionExpress(f) + "-Data(i,0)"
        SZx = ""
        For i = 0 To inum_x
            SZx = SZx & vbCrLf + "sk_x(" & i.ToString + ")=" + ff0(i)
        Next i

        ' The generated loop adds every row's squared residual into sk_error; unlike nlinSolvePSO,
        ' it adds no infinity or NaN guard.
        SZx = SZx & vbCrLf + "For i=0 to " + Nn.ToString
        SZx = SZx & vbCrLf + "sk_temp=" & f
        SZx += vbCrLf & "sk_error+=sk_temp*sk_temp"
        SZx += vbCrLf & "Next"

        S_SZ = "" & vbCrLf + "For i=0 to " + Nn.ToString
        S_SZ = S_SZ & vbCrLf + "sk_temp2=" & f
        S_SZ += vbCrLf + "sk_temp+=sk_temp2^2"
        S_SZ += vbCrLf + "Next"

        file = My.Computer.FileSystem.ReadAllText(file, System.Text.Encoding.Default)
        file = RegReplace(file, "(?i)@xn", inum_x.ToString)
        file = RegReplace(file, "(?i)@v_max", v_max1.ToString)
        file = RegReplace(file, "(?i)@v_min", v_min1.ToString)
        file = RegReplace(file, "(?i)@Error", rr_error.ToString)
        file = RegReplace(file, "(?i)@c1", c1_1.ToString)
        file = RegReplace(file, "(?i)@c2", c2_1.ToString)
        file = RegReplace(file, "(?i)@LoopN", loopN1.ToString)
        file = RegReplace(file, "(?i)@w_max", w_max1.ToString)
        file = RegReplace(file, "(?i)@w_min", w_min1.ToString)
        file = RegReplace(file, "(?i)@Nbird", NB1.ToString)
        file = RegReplace(file, "(?i)@Rand", Rand1.ToString)
        file = RegReplace(file, "(?i)@x2", r2.ToString)
        file = RegReplace(file, "(?i)@SA", SZx)
        file = RegReplace(file, "(?i)@SB", S_SZ)
        ' @SF receives the Data declaration, so the generated loops can index the table.
        file = RegReplace(file, "(?i)@SF", SZ)
        If IntergalIndex <> 0 Then
            file = file + vbCrLf & IntegralCodeReturn
        End If
        file += vbCrLf + SYx
        file += vbCrLf + SY
        Dim ok As Boolean
        Dim ss As String = RunCode(file, ok)
        If ss <> "" Then
            DispError(ss)
        Else
            DispContant("计算出错", False)
        End If
    End Sub

End Class
