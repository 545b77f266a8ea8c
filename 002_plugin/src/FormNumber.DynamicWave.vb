' These are form commands that take string arguments, validate them and write a result into the
' variable named by Names(0). Each argument is either the name of a stored matrix or symbol, found
' through GetMathIndex or GetSymIndex, or a literal converted implicitly. Bad input is reported
' through DispContant and the command returns early. DynamicWave1D writes its checked parameters
' to a temporary file and fills a script template with that file's path and the wave functions. It
' then runs the template with RunCode and reshapes the returned comma list into a matrix.
' MapToString turns text or a grayscale image into character art, MeshGrid2 builds an evenly
' spaced grid, and SmoothGrid passes a stored matrix to Run_Function.SmoothData.
Imports System.Text.RegularExpressions
Imports text

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '动态显示1维随着时间变化的波动 波动方程
    '函数 DynamicWave1D(x0,t0,ModeLVar,f,WaveSpeed,[DirectionIsLeftToRight],[ApplayX],[PeriodTime],[StartTime],[EndTime])
    '此处:ModeLVar为1*5的矩阵变量行为模型数据，列为xn(半径方向网格数，随需求调整),tn，x0,x1,M0;f为函数，x为变量;t0,x0为常数;WaveSpeed为速度函数
    '[DirectionIsLeftToRight]、[ApplayX]、[PeriodTime]、[StartTime]、[EndTime]为与函数f相同的数组1行n个数或常数，
    ' 前者决定波动方向，是为小于等于0，否为大于0，默认为是，后者为作用点，默认为0,
    ' 第8、9、10用于调制函数的周期，第8个为周期，若为0或小于0，则默认为1，第9个为开始时间，第10个为结束时间,默认周期性函数，动态函数
    '返回矩阵行为时间t,列为坐标
    Private Sub DynamicWave1D(x0 As String, t0 As String, ModeLVar As String, f As String, WaveSpeed As String, DirectionIsLeftToRight As String, ApplayX As String, PeriodTime As String, StartTime As String, EndTime As String)
        ' Coordinate taken from the first argument; it is range-checked against the model and
        ' written first on the model line of the temporary file.
        Dim x As Double
        ' Each of these arrays gets one slot per wave function once the function list has been
        ' split; until then they hold one element.
        Dim OutputTime(0) As Double
        Dim Speed1(0) As Double
        Dim DirectionIsRIghe(0) As Double
        Dim ApplayX1(0) As Double
        Dim PeriodTime1(0) As Double
        Dim StartTime1(0) As Double
        Dim EndTime1(0) As Double

        Dim m As Integer
        Dim i As Integer, j As Integer, n As Integer, i0 As Integer
        Dim Model1(0, 4) As Double

        Dim waveSpeed1 As Double

        Dim Funs1(0) As String
        Dim funstr As String
        Dim TimeVar(0) As String

        ' The script template must exist before any argument is parsed; without it nothing can be
        ' computed.
        Dim str As String = ApplicationDirectoryName & "DynamicWave1D.sym"
        If My.Computer.FileSystem.FileExists(str) = False Then
            DispContant("文件丢失:" & str, False)
            Exit Sub
        End If

        ' A matrix name contributes only its first element K1(0,0); otherwise the text is
        ' converted directly, and a failed conversion ends the command.
        m = GetMathIndex(x0)
        If m = -1 Then
            Try
                x = x0
            Catch ex As Exception
                DispContant("第1个参数有误", False)
                Exit Sub
            End Try
        Else
            x = Me.Math1(m).K1(0, 0)
        End If

        Dim tempMath As Matrix
        Dim timeMath As Matrix

        ' The model must be a stored matrix with one row and five elements; the GoTo jumps past
        ' the error message that every other case falls through to.
        m = GetMathIndex(ModeLVar)
        If m <> -1 Then
            tempMath = Me.Math1(m)
            If tempMath.K1.Length = 5 And tempMath.m = 1 Then
                GoTo l1
            End If
        End If
        DispContant("第3个参数必须为1*5的矩阵变量", False)
        Exit Sub
l1:
        ' Copying the array lets later rounding and swapping of Model1 leave the stored variable
        ' untouched.
        Model1 = tempMath.K1.Clone


        ' When f names a symbol, its first stored string replaces f. The comma split then gives
        ' one function per element, and j becomes the last function index.
        m = GetSymIndex(f)
        If m <> -1 Then
            f = Me.SymValue_(m).ArryValue.Item(0)
        End If
        Funs1 = f.Split(","c)
        TimeVar(0) = "x"
        funstr = ""
        j = Funs1.Length - 1
        For m = 0 To j
            funstr += SymFunction(Funs1(m), TimeVar, "") & vbCrLf
            ' Funs1 keeps the shortened expression, which is what gets pasted into the generated
            ' If/ElseIf chain.
            Funs1(m) = GetShortFunctionExpress(Funs1(m))
        Next

        ' All per-function parameter arrays are sized to the function count, so the index m means
        ' the same function in each of them.
        ReDim DirectionIsRIghe(j)
        ReDim ApplayX1(j)
        ReDim PeriodTime1(j)
        ReDim StartTime1(j)
        ReDim EndTime1(j)
        ReDim Speed1(j)

        ' A time matrix is flattened into OutputTime, and its shape is kept in timeMath to shape
        ' the result. A literal gives one time and a one-row timeMath.
        m = GetMathIndex(t0)
        If m <> -1 Then
            timeMath = Me.Math1(m)
            OutputTime = CopyArry2DTo1D(timeMath.K1)
        Else
            Try
                OutputTime(0) = t0
            Catch ex As Exception
                DispContant("第2个参数有误", False)
                Exit Sub
            End Try
            timeMath = New Matrix
            timeMath.m = 1
        End If

        ' Speed follows the pattern used by every later parameter. A literal is broadcast to every
        ' function, a one-element matrix is broadcast the same way, and any other matrix must have
        ' exactly one value per function. Only the literal form is checked here for being greater
        ' than zero.
        m = GetMathIndex(WaveSpeed)
        If m = -1 Then
            Try
                waveSpeed1 = WaveSpeed

                If waveSpeed1 <= 0 Then
                    DispContant("第5个参数必须大于0", False)
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("第5个参数有误", False)
                Exit Sub
            End Try

            For m = 0 To j
                Speed1(m) = waveSpeed1
            Next
        Else
            tempMath = Me.Math1(m)
            If tempMath.K1.Length = 1 Then
                For m = 0 To j
                    Speed1(m) = tempMath.K1(0, 0)
                Next
            Else
                If tempMath.K1.Length <> Funs1.Length Then
                    DispContant("第4、5个参数不对应", False)
                    Exit Sub
                End If
                Speed1 = CopyArry2DTo1D(tempMath.K1)
            End If
        End If

        m = GetMathIndex(DirectionIsLeftToRight)
        If m = -1 Then
            Try
                ' waveSpeed1 is reused as a scratch value for each later literal parameter; its
                ' speed meaning ends after the Speed1 fill.
                waveSpeed1 = DirectionIsLeftToRight
            Catch ex As Exception
                DispContant("第6个参数有误", False)
                Exit Sub
            End Try

            For m = 0 To j
                DirectionIsRIghe(m) = waveSpeed1
            Next
        Else
            tempMath = Me.Math1(m)
            If tempMath.K1.Length = 1 Then
                For m = 0 To j
                    DirectionIsRIghe(m) = tempMath.K1(0, 0)
                Next
            Else
                If tempMath.K1.Length <> Funs1.Length Then
                    DispContant("第4、6个参数不对应", False)
                    Exit Sub
                End If
                DirectionIsRIghe = CopyArry2DTo1D(tempMath.K1)
            End If
        End If

        'ApplayX

        m = GetMathIndex(ApplayX)
        ' Application points, periods, start times and end times follow the same literal,
        ' single-value or per-function rule as speed and direction.
        If m = -1 Then
            Try
                waveSpeed1 = ApplayX
            Catch ex As Exception
                DispContant("第7个参数有误", False)
                Exit Sub
            End Try

            For m = 0 To j
                ApplayX1(m) = waveSpeed1
            Next
        Else
            tempMath = Me.Math1(m)
            If tempMath.K1.Length = 1 Then
                For m = 0 To j
                    ApplayX1(m) = tempMath.K1(0, 0)
                Next
            Else
                If tempMath.K1.Length <> Funs1.Length Then
                    DispContant("第4、7个参数不对应", False)
                    Exit Sub
                End If
                ApplayX1 = CopyArry2DTo1D(tempMath.K1)
            End If
        End If

        m = GetMathIndex(PeriodTime)
        If m = -1 Then
            Try
                waveSpeed1 = PeriodTime
            Catch ex As Exception
                DispContant("第8个参数有误", False)
                Exit Sub
            End Try

            For m = 0 To j
                PeriodTime1(m) = waveSpeed1
            Next
        Else
            tempMath = Me.Math1(m)
            If tempMath.K1.Length = 1 Then
                For m = 0 To j
                    PeriodTime1(m) = tempMath.K1(0, 0)
                Next
            Else
                If tempMath.K1.Length <> Funs1.Length Then
                    DispContant("第4、8个参数不对应", False)
                    Exit Sub
                End If
                PeriodTime1 = CopyArry2DTo1D(tempMath.K1)
            End If
        End If

        m = GetMathIndex(StartTime)
        If m = -1 Then
            Try
                waveSpeed1 = StartTime
            Catch ex As Exception
                DispContant("第9个参数有误", False)
                Exit Sub
            End Try

            For m = 0 To j
                StartTime1(m) = waveSpeed1
            Next
        Else
            tempMath = Me.Math1(m)
            If tempMath.K1.Length = 1 Then
                For m = 0 To j
                    StartTime1(m) = tempMath.K1(0, 0)
                Next
            Else
                If tempMath.K1.Length <> Funs1.Length Then
                    DispContant("第4、9个参数不对应", False)
                    Exit Sub
                End If
                StartTime1 = CopyArry2DTo1D(tempMath.K1)
            End If
        End If

        m = GetMathIndex(EndTime)
        If m = -1 Then
            Try
                waveSpeed1 = EndTime
            Catch ex As Exception
                DispContant("第10个参数有误", False)
                Exit Sub
            End Try

            For m = 0 To j
                EndTime1(m) = waveSpeed1
            Next
        Else
            tempMath = Me.Math1(m)
            If tempMath.K1.Length = 1 Then
                For m = 0 To j
                    EndTime1(m) = tempMath.K1(0, 0)
                Next
            Else
                If tempMath.K1.Length <> Funs1.Length Then
                    DispContant("第4、10个参数不对应", False)
                    Exit Sub
                End If
                EndTime1 = CopyArry2DTo1D(tempMath.K1)
            End If
        End If

        ' j is set back to the last function index before the per-function checks.
        j = Funs1.Length - 1

        For m = 0 To j
            ' Periods must be positive, and each start/end pair is swapped when reversed, so start
            ' is never after end. For example, start 5 and end 2 become start 2 and end 5.
            If PeriodTime1(m) <= 0 Then
                DispContant("第8个参数数据必须大于0", False)
                Exit Sub
            End If
            If StartTime1(m) > EndTime1(m) Then
                waveSpeed1 = EndTime1(m)
                EndTime1(m) = StartTime1(m)
                StartTime1(m) = waveSpeed1
            End If
            ' Directions are rounded with CInt, which rounds halves to even, so 0.5 becomes 0 and
            ' 1.5 becomes 2.
            DirectionIsRIghe(m) = CInt(DirectionIsRIghe(m))
        Next

        ' Column 4 selects the coordinate mode after rounding: -1 straight, 1 polar, 0 interval,
        ' and any other value becomes 2 with no range check. Columns 2 and 3 are also rounded to
        ' whole numbers.
        m = CInt(Model1(0, 4))
        Model1(0, 4) = m
        Model1(0, 2) = CInt(Model1(0, 2))
        Model1(0, 3) = CInt(Model1(0, 3))
        If m = -1 Then '直坐标系
            ' An out-of-range coordinate only prints a warning and the run continues, while an
            ' out-of-range application point ends the command.
            If x > Model1(0, 0) Then
                DispContant("第1个参数的坐标不在模型范围内", False)
            End If

            For m = 0 To j
                If ApplayX1(m) > Model1(0, 0) Then
                    DispContant("第7个参数有作用点不在模型范围内", False)
                    Exit Sub
                End If
            Next

        ElseIf m = 1 Then '极坐标系
            If x < Model1(0, 1) Then
                DispContant("第1个参数的坐标不在模型范围内", False)
            End If

            For m = 0 To j
                If ApplayX1(m) < Model1(0, 0) Then
                    DispContant("第7个参数有作用点不在模型范围内", False)
                    Exit Sub
                End If
            Next

        ElseIf m = 0 Then
            ' In interval mode columns 0 and 1 are ordered as bounds. For example, a model
            ' starting 10,2 becomes 2,10, and then x = 11 triggers the warning.
            If Model1(0, 0) > Model1(0, 1) Then
                waveSpeed1 = Model1(0, 0)
                Model1(0, 0) = Model1(0, 1)
                Model1(0, 1) = waveSpeed1
            End If

            If x > Model1(0, 1) Or x < Model1(0, 0) Then
                DispContant("第1个参数的坐标不在模型范围内", False)
            End If

            For m = 0 To j
                If (ApplayX1(m) < Model1(0, 0) Or ApplayX1(m) > Model1(0, 1)) Then
                    DispContant("第7个参数有作用点不在模型范围内", False)
                    Exit Sub
                End If
            Next
        Else
            Model1(0, 4) = 2
        End If

        ' The temporary file holds six semicolon-terminated groups, each with one comma-terminated
        ' value per function, in this order: speed, start, end, period, application point and
        ' direction. With speeds 1 and 2 the first group reads "1,2,;".
        Dim str1 As String = Run_Function.GetTempFilePath()
        Dim str2 As String = ""

        For m = 0 To j
            str2 += Speed1(m).ToString & ","
        Next
        str2 += ";"

        For m = 0 To j
            str2 += StartTime1(m).ToString & ","
        Next
        str2 += ";"

        For m = 0 To j
            str2 += EndTime1(m).ToString & ","
        Next
        str2 += ";"
        For m = 0 To j
            str2 += PeriodTime1(m).ToString & ","
        Next
        str2 += ";"
        For m = 0 To j
            str2 += ApplayX1(m).ToString & ","
        Next
        str2 += ";"
        For m = 0 To j
            str2 += DirectionIsRIghe(m).ToString & ","
        Next
        str2 += ";"

        My.Computer.FileSystem.WriteAllText(str1, str2, False, System.Text.Encoding.UTF8)

        ' The appended model line is x followed by the five model values, for example
        ' "3,0,10,50,100,0,;".
        str2 = x.ToString & ","
        For m = 0 To 4
            str2 += Model1(0, m).ToString & ","
        Next
        str2 += ";"

        My.Computer.FileSystem.WriteAllText(str1, str2, True, System.Text.Encoding.UTF8)

        str2 = ""
        ' Output times are appended in batches of 512 so the string does not keep growing. The
        ' last write flushes the remainder, which may be empty.
        j = OutputTime.Length - 1
        n = 0
        For m = 0 To j
            str2 += OutputTime(m).ToString & ","
            n += 1
            If n >= 512 Then
                n = 0
                My.Computer.FileSystem.WriteAllText(str1, str2, True, System.Text.Encoding.UTF8)
                str2 = ""
            End If
        Next
        My.Computer.FileSystem.WriteAllText(str1, str2, True, System.Text.Encoding.UTF8)

        ' The generated chain sets y from function number i. With two functions it reads If i=0 /
        ' y=f0 / ElseIf i=1 / y=f1 / End If, each part on its own line.
        str2 = "If i=0 " & vbCrLf & "y=" & Funs1(0) & vbCrLf
        For m = 1 To Funs1.Length - 1
            str2 += "ElseIf i=" & CStr(m) & vbCrLf & "y=" & Funs1(m) & vbCrLf
        Next
        str2 += "End If"

        ' In the template, @P is replaced by the parameter file path and @F by the function chain.
        ' RunCode returns the path of the output file, or "" on failure; that file is read and
        ' then deleted.
        str = My.Computer.FileSystem.ReadAllText(str, System.Text.Encoding.Default)
        str = str.Replace("@P", str1)
        str = str.Replace("@F", str2)
        str = RunCode(str, False)
        If str = "" Then
            DispContant("运算出错", False)
            Exit Sub
        End If
        str2 = My.Computer.FileSystem.ReadAllText(str, System.Text.Encoding.UTF8)
        My.Computer.FileSystem.DeleteFile(str)
        Funs1 = str2.Split(","c)

        ' The result matrix takes the shape of timeMath: m rows and Length \ m columns. Values are
        ' read in row order, so a 2×3 time matrix fills row 0 from values 0–2 and row 1 from
        ' values 3–5.
        Dim resultIndex As Integer = MathIndex(Me.Names(0))

        j = timeMath.m - 1
        i = timeMath.K1.Length \ timeMath.m - 1
        ReDim Me.Math1(resultIndex).K1(j, i)
        i0 = 0

        For m = 0 To j
            For n = 0 To i
                Me.Math1(resultIndex).K1(m, n) = CDbl(Funs1(i0))
                i0 += 1
            Next
        Next

        ' j turns from the last row index into the row count, which is stored as m and used for
        ' display.
        j += 1
        Me.Math1(resultIndex).m = j
        Me.显示矩阵(Me.Math1(resultIndex).K1, j, resultIndex)


    End Sub

    '寻找字体FindFont
    Public Function FindFont(ByRef fName As String, ByRef Size As Single, ByRef Typei As FontStyle) As Font
        ' The name comparison ignores case. Size is ByRef, so the clamp to the range 6–36 is also
        ' seen by the caller.
        Dim fName0 As String = fName.ToLower
        If Size < 6 Then
            Size = 6
        ElseIf Size > 36 Then
            Size = 36
        End If
        For Each A In FontFamily.Families
            If A.Name.ToLower = fName0 Then
                Dim f As New Font(fName, Size, Typei)
                Dim sizef As Single = Size
                Dim Count0 As Byte = 0
                ' If the created font comes out more than one point smaller than requested, the
                ' size grows in 0.5 steps. The 255-try cap also keeps the Byte counter from
                ' overflowing.
                Do While f.Size + 1 < Size And Count0 <> 255
                    sizef += 0.5
                    f = New Font(fName, sizef, Typei)
                    Count0 += 1
                Loop
                Return f
            End If
        Next
        ' When no installed family matches the name, the form's own font is returned.
        Return Me.Font
    End Function

    Public Sub MapToString(ByVal obj As String, ByVal FontSize As String, ByVal n0 As String, ByVal FillString0 As String, ByVal SpaceString0 As String)
        Dim i As Integer
        Dim m1, n1 As Integer
        Dim SpaceString1(0) As String
        Dim FillString1(0) As String
        Dim Regex0 As Regex
        Dim Match1 As Match

        Dim n As Integer
        Dim obj1 As Bitmap
        Dim Flag1 As Boolean

        ' Font size defaults to 72 and has a minimum of 5; a value that fails to convert also
        ' falls back to 72.
        If FontSize = "" Then
            n1 = 72
        Else
            FontSize = getSymMatrix(FontSize)
            Try
                n1 = FontSize
                If n1 < 5 Then
                    n1 = 5
                End If
            Catch ex As Exception
                n1 = 72
            End Try
        End If


        i = GetSymIndex(obj)
        If i <> -1 Then
            obj = Me.SymValue_(i).ArryValue.Item(0)
        End If

        If obj <> "" Then
            ' The 400×400 bitmap only provides a Graphics object for measuring the text. The real
            ' bitmap is then made at the measured size and the text is drawn in black on white.
            obj1 = New Bitmap(400, 400)
            Dim g1 As Graphics = Graphics.FromImage(obj1)
            Dim font1 As New Font(Me.Font.FontFamily.Name, n1)

            Dim sf As SizeF = g1.MeasureString(obj, font1)

            obj1 = New Bitmap(CInt(sf.Width), CInt(sf.Height))

            g1 = Graphics.FromImage(obj1)

            g1.Clear(Color.White)
            SetHQForGraph(g1)
            g1.DrawString(obj, font1, System.Drawing.Brushes.Black, 0, 0)
            g1.Save()
            ' Flag1 tells Run_Function.MapToString whether the source was rendered text (True) or
            ' a loaded image (False).
            Flag1 = True
        Else
            ' With no text, an image is chosen by dialog; cancelling or an unreadable file ends
            ' the command.
            Dim fileDialog1 As New OpenFileDialog()
            Dim b As Bitmap = Nothing
            fileDialog1.Filter = "*.图片|*.PNG;*.JPG;*.JPEG;*.BMP;*.TIFF;*.GIF"
            If fileDialog1.ShowDialog = DialogResult.OK Then
                Try
                    b = Bitmap.FromFile(fileDialog1.FileName)
                Catch ex As Exception
                    DispContant("错误的图片文件", False)
                    Exit Sub
                End Try
            End If
            If b Is Nothing Then
                Exit Sub
            End If

            obj1 = New Bitmap(b.Width, b.Height)
            ' The picture is converted to grayscale into a new bitmap of the same size, using the
            ' three weights passed.
            ModuleFun.ImageToGray(b, 0.299, 0.587, 0.114, obj1)
            Flag1 = False
        End If

        ' n1 now means output rows. By default it is the bitmap height capped at 64; an explicit
        ' value is made absolute, and zero becomes 64.
        If n0 = "" Then
            n1 = obj1.Height
            If n1 > 64 Then
                n1 = 64
            End If
        Else
            n0 = getSymMatrix(n0)
            Try
                n1 = Math.Abs(CInt(n0))
                If n1 = 0 Then n1 = 64
            Catch ex As Exception
                n1 = 64
            End Try
        End If

        ' The pattern "." splits a string into single characters, line breaks excluded.
        Regex0 = New Regex(".")

        If SpaceString0 = "" Then
            ReDim SpaceString1(0)
            SpaceString1(0) = " "
        Else
            i = GetSymIndex(SpaceString0)
            If i <> -1 Then
                SpaceString0 = Me.SymValue_(i).ArryValue.Item(0)
            End If
            If SpaceString0 = "" Then
                ReDim SpaceString1(0)
                SpaceString1(0) = " "
            Else
                ' Characters are stored in reverse order, so "ab" becomes {"b","a"}. An empty or
                ' missing string defaults to a single space here and to "a" for the fill
                ' characters.
                m1 = Regex0.Matches(SpaceString0).Count - 1
                ReDim SpaceString1(m1)
                For Each Match1 In Regex0.Matches(SpaceString0)
                    SpaceString1(m1) = Match1.Value
                    m1 -= 1
                Next
            End If

        End If

        If FillString0 = "" Then
            ReDim FillString1(0)
            FillString1(0) = "a"
        Else
            i = GetSymIndex(FillString0)
            If i <> -1 Then
                FillString0 = Me.SymValue_(i).ArryValue.Item(0)
            End If
            If FillString0 = "" Then
                ReDim FillString1(0)
                FillString1(0) = "a"
            Else
                m1 = Regex0.Matches(FillString0).Count - 1
                ReDim FillString1(m1)
                For Each Match1 In Regex0.Matches(FillString0)
                    FillString1(m1) = Match1.Value
                    m1 -= 1
                Next
            End If

        End If

        ' The column count keeps the aspect ratio: a 200×100 bitmap with 64 rows gives 128
        ' columns.
        m1 = CInt((obj1.Width * n1) / obj1.Height)

        Dim obj_1 As String = Run_Function.MapToString(obj1, m1, n1, SpaceString1, FillString1, Flag1)

        ' The character art is appended after a line break to the symbol named by Names(0), and
        ' then displayed.
        n = SymIndex(Me.Names(0))
        Me.SymValue_(n).ArryValue.Add(vbCrLf & obj_1)
        Me.DispSyms(n)
    End Sub


    '产生网格
    '函数 MeshGrid2(min,max,n0,[m0])
    '产生数值从min到max的等差数列,个数为n0,[m0]为行数，默认为n0
    Private Sub MeshGrid2(Min As String, Max As String, n0 As String, m0 As String)
        Dim m As Integer, n As Integer
        Dim dMath(,) As Double

        ' Both bounds may be variable references, which getSymMatrix resolves before conversion to
        ' Double.
        Min = getSymMatrix(Min)
        Max = getSymMatrix(Max)

        Dim Min1 As Double
        Dim Max1 As Double
        Dim n1 As Integer, m1 As Integer

        Dim dotVar As Double

        Try
            Min1 = CDbl(Min)
        Catch ex As Exception
            DispContant("第1个参数有误", False)
            Exit Sub
        End Try

        Try
            Max1 = CDbl(Max)
        Catch ex As Exception
            DispContant("第2个参数有误", False)
            Exit Sub
        End Try

        ' The column count defaults to 10, and the row count defaults to the column count;
        ' explicit counts below 1 end the command.
        If n0 = "" Then
            n1 = 10
        Else
            n0 = getSymMatrix(n0)
            Try
                n1 = CInt(n0)
                If n1 < 1 Then
                    DispContant("第3个参数必须大于0", False)
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("第3个参数有误", False)
                Exit Sub
            End Try
        End If

        If m0 = "" Then
            m1 = n1
        Else
            m0 = getSymMatrix(m0)
            Try
                m1 = CInt(m0)
                If m1 < 1 Then
                    DispContant("第4个参数必须大于0", False)
                    Exit Sub
                End If
            Catch ex1 As Exception
                DispContant("第4个参数有误", False)
                Exit Sub
            End Try
        End If

        ' Counts become last indices from here on.
        n1 -= 1
        m1 -= 1

        ' The step is the range divided by (columns − 1). With one column the step stays 0 and
        ' that single column holds Max.
        If n1 > 0 Then
            dotVar = (Max1 - Min1) / n1
        End If

        ReDim dMath(m1, n1)

        ' Every row is identical, and all columns but the last hold Min plus a multiple of the
        ' step. For min 0, max 1 and 5 columns: 0, 0.25, 0.5, 0.75.
        For n = 0 To n1 - 1
            For m = 0 To m1
                dMath(m, n) = Min1
            Next
            Min1 += dotVar
        Next

        ' The last column is set to Max exactly rather than accumulated, so repeated additions
        ' cannot leave it slightly off.
        For m = 0 To m1
            dMath(m, n1) = Max1
        Next

        ShowMatrix(dMath, 0)

    End Sub


    Private Sub SmoothGrid(obj As String, n0 As String, ByRef Type_ As Short)
        Dim i As Integer, n As Integer

        Dim Math1(0, 0) As Double

        ' Only a stored matrix variable is accepted; literal values are rejected.
        i = GetMathIndex(obj)
        If i = -1 Then
            DispContant("第1个参数必须为矩阵变量", False)
            Exit Sub
        End If

        ' The smoothing count falls back to 1 when it is missing, unreadable or below 1. Type_ is
        ' passed to SmoothData unchanged.
        n0 = getSymMatrix(n0)

        Try
            n = CInt(n0)
            If n < 1 Then
                n = 1
            End If
        Catch ex As Exception
            n = 1
        End Try

        Math1 = Run_Function.SmoothData(Me.Math1(i).K1, n, Type_)

        ShowMatrix(Math1, 0)
    End Sub

End Class
