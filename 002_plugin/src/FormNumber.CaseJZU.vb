' Splits a typed command's argument text into strings and routes the command by its first letter
' to a per-letter handler that matches the full command name. Handlers set the shared ByRef flag
' IsRun to True when they do not recognise the name, so the dispatcher falls back to variable
' lookup and error messages. The j, z and u handlers, element-wise Beta and Gamma, and the Matlab
' automation switch all read stored variables from Math1. Every result or error goes to ShowMatrix
' or DispContant.
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles commands starting with "j". Argument counts are checked through n or arry.Length,
    ''' which agree because the parser leaves n equal to the number of parsed arguments.
    ''' </summary>
    Private Sub Case_j(ByRef comment As String, ByRef arry As String(), ByRef n As Integer,
                       ByRef IsRun As Boolean, ByRef e As System.Windows.Forms.KeyEventArgs)
        Select Case comment
            Case "jacobiansn"
                mulVarFun(arry, 2, APIFunType_E.JacobianSn_E)
            Case "jacobiancn"
                mulVarFun(arry, 2, APIFunType_E.JacobianCn_E)
            Case "jacobiandn"
                mulVarFun(arry, 2, APIFunType_E.JacobianDn_E)
            Case "jacobianamp"
                mulVarFun(arry, 2, APIFunType_E.JacobianAmp_E)
            Case "jacobizeta"
                ' On a wrong count the message is shown and Exit Select skips the call, so
                ' TwoParamFun never indexes a missing element.
                If arry.Length <> 2 Then DispContant("JacobiZeta只接收2个参数") : Exit Select
                TwoParamFun(arry(0), arry(1), APIFunType_E.JacobiZeta_E)
            Case "jacobitheta1"
                If arry.Length <> 2 Then DispContant("JacobiTheta1只接收2个参数") : Exit Select
                TwoParamFun(arry(0), arry(1), APIFunType_E.JacobiTheta1_E)
            Case "jacobitheta2"
                If arry.Length <> 2 Then DispContant("JacobiTheta2只接收2个参数") : Exit Select
                TwoParamFun(arry(0), arry(1), APIFunType_E.JacobiTheta2_E)
            Case "jacobitheta3"
                If arry.Length <> 2 Then DispContant("JacobiTheta3只接收2个参数") : Exit Select
                TwoParamFun(arry(0), arry(1), APIFunType_E.JacobiTheta3_E)
            Case "jacobitheta4"
                If arry.Length <> 2 Then DispContant("JacobiTheta4只接收2个参数") : Exit Select
                TwoParamFun(arry(0), arry(1), APIFunType_E.JacobiTheta4_E)
            Case "jordan"
                If n = 1 Then
                    OneVarFun1(arry(0), 16)
                Else
                    DispContant("Jordan只接受1个参数")
                End If

            Case Else
                ' A name this handler does not know is not an error here; IsRun hands it back to
                ' 命令2补充 for lookup.
                IsRun = True
        End Select
    End Sub

    ''' <summary>
    ''' zeros reuses Eye with mode 8, and passes an empty second argument when only one dimension is
    ''' given.
    ''' </summary>
    Private Sub Case_z(ByRef comment As String, ByRef arry As String(), ByRef n As Integer,
                       ByRef IsRun As Boolean, ByRef e As System.Windows.Forms.KeyEventArgs)
        Select Case comment
            Case "zeta"
                If n = 1 Then
                    MathCalculate(arry(0), APIFunType_E.Zeta_E)
                Else
                    DispContant("Zeta函数只接受1个参数")
                End If

            Case "zeros"
                Select Case n
                    Case 1
                        Eye(arry(0), "", 8)
                    Case 2
                        Eye(arry(0), arry(1), 8)
                    Case Else
                        DispContant("Zeros函数只接受1-2个参数")
                End Select
            Case Else
                IsRun = True
        End Select
    End Sub

    ''' <summary>
    ''' unsymsin needs exactly 5 arguments resolved to matrices. The first is the data, and the
    ''' other four each contribute only their first element. The result has the same row count and
    ''' element count as the data matrix.
    ''' </summary>
    Private Sub Case_u(ByRef comment As String, ByRef arry As String(), ByRef n As Integer,
                       ByRef IsRun As Boolean, ByRef e As System.Windows.Forms.KeyEventArgs)

        Select Case comment
            Case "unsymsin"
                If n <> 5 Then DispContant("UnsymSin函数只接受5个参数") : Exit Select
                Dim x_() As Matrix = GetAllMatrixData(arry)
                ' A Nothing result stops the command before any indexing.
                If x_ Is Nothing Then Exit Select
                Dim y_ As New Matrix
                y_.m = x_(0).m
                ' The column bound is the element count divided by the row count, minus one. For
                ' example, a 3x4 input gives 12 / 3 - 1 = 3.
                ReDim y_.K1(y_.m - 1, x_(0).K1.Length / y_.m - 1)
                ' The data matrix and the output are passed by their first element plus
                ' y_.K1.Length. The four parameters are passed as single values.
                ModuleFun.math_calcUnsymSin(x_(1).K1(0, 0), x_(2).K1(0, 0), x_(3).K1(0, 0), x_(4).K1(0, 0), x_(0).K1(0, 0), y_.K1(0, 0), y_.K1.Length)
                ShowMatrix(y_.K1)

            Case Else
                IsRun = True
        End Select
    End Sub

    ''' <summary>
    ''' Parses context into arry, then dispatches on the first letter of comment. Unrecognised
    ''' commands are resolved as variables, or reported as a bad-argument or unknown-command error.
    ''' </summary>
    Private Sub 命令2补充(ByRef comment As String, ByRef context As String, ByRef name_ As String,
                      ByRef e As System.Windows.Forms.KeyEventArgs)

        ' The bound is the match count minus one. With no matches Dim arry(-1) gives an empty
        ' array, and n ends at 0.
        Dim n As Integer = Reg_Arry.Matches(context).Count - 1
        Dim arry(n) As String
        n = 0
        Dim item As Match
        For Each item In Reg_Arry.Matches(context)
            If item.Value.StartsWith("""") Then
                ' Mid is 1-based, so Mid(v, 2, Length - 2) drops the surrounding quotes. For
                ' example, "ab" in quotes becomes ab.
                arry(n) = Mid(item.Value, 2, item.Length - 2)
            Else
                arry(n) = item.Value
            End If
            ' Index is 0-based, so Index + Length + 1 is the 1-based position just after the
            ' match. For context "1,2", the first match gives 2, which points at the comma. The
            ' second gives 4, which is past the end, so the check is skipped.
            Dim temp As Integer = item.Length + item.Index + 1
            If temp <= context.Length Then
                ' Any character other than a comma right after an argument rejects the whole
                ' command.
                If Mid(context, temp, 1) <> "," Then
                    DispContant("参数有误")
                    Exit Sub
                End If
            End If
            ' After the loop n equals the number of arguments, and it is passed on as the count.
            n += 1
        Next

        Dim cmd As String = Mid(comment, 1, 1)
        Dim IsRun As Boolean = False
        Select Case cmd
            Case "a"
                Case_a(comment, arry, n, IsRun, e)
            Case "b"
                Case_b(comment, arry, n, IsRun, e)
            Case "c"
                Case_c(comment, arry, n, IsRun, e)
            Case "d"
                Case_d(comment, arry, n, IsRun, e)
            Case "e"
                Case_e(comment, arry, n, IsRun, e)
            Case "f"
                Case_f(comment, arry, n, IsRun, e)
            Case "g"
                Case_g(comment, arry, n, IsRun, e)
            Case "h"
                Case_h(comment, arry, n, IsRun, e)
            Case "i"
                Case_i(comment, arry, n, IsRun, e)
            Case "j"
                Case_j(comment, arry, n, IsRun, e)
            Case "k"
                Case_k(comment, arry, n, IsRun, e)
            Case "l"
                Case_l(comment, arry, n, IsRun, e)
            Case "m"
                Case_m(comment, arry, n, IsRun, e)
            Case "n"
                Case_n(comment, arry, n, IsRun, e)
            Case "o"
                Case_o(comment, arry, n, IsRun, e)
            Case "p"
                ' The p, r and s handlers also receive the raw context text.
                Case_p(comment, arry, n, context, IsRun, e)
            Case "q"
                Case_q(comment, arry, n, IsRun, e)
            Case "r"
                Case_r(comment, arry, n, context, IsRun, e)
            Case "s"
                Case_s(comment, arry, n, context, IsRun, e)
            Case "t"
                Case_t(comment, arry, n, IsRun, e)
            Case "v"
                Case_v(comment, arry, n, IsRun, e)
            Case "w"
                Case_w(comment, arry, n, IsRun, e)
            Case "x"
                Case_x(comment, arry, n, IsRun, e)
            Case "z"
                Case_z(comment, arry, n, IsRun, e)
            Case "u"
                Case_u(comment, arry, n, IsRun, e)
            ' First letters with no handler, such as "y" or a digit, go straight to the fallback.
            Case Else
                IsRun = True
        End Select
        If IsRun Then
            ' If GetArryData also fails, a .sk file named after the command in Data\矩阵运算 beside
            ' the executable marks a known command used with bad arguments.
            If Not GetArryData(comment, context, name_) Then
                name_ = Application.ExecutablePath
                name_ = My.Computer.FileSystem.GetFileInfo(name_).DirectoryName & "\Data\矩阵运算\" & comment & ".sk"
                If My.Computer.FileSystem.FileExists(name_) Then
                    DispContant(comment & ":命令参数有误.")
                    Return
                End If

                ' Otherwise a known function key is reported as an unrecognised variable, and
                ' anything else as a wrong command.
                If keyTipMatrix_.isFunKey(comment) Then
                    DispContant("变量无法识别")
                Else
                    DispContant("错误的命令:" + comment)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Element-wise Beta of two operands. Each operand is a stored variable or a number. A number
    ''' is broadcast to the other operand's shape. Two variables must have equal row counts and
    ''' element counts. The result is shown under name_.
    ''' </summary>
    Private Sub Beta(x_ As String, y_ As String, name_ As String)
        Dim n As Integer
        Dim value(0, 0) As Double
        Dim az(0) As Double, bz(0) As Double
        Dim n1 As Integer = GetMathIndex(x_)
        Dim mm As Integer = 1
        If n1 <> -1 Then
            '判断是否是变量
            Math1(n1).GetK(value)
            mm = Math1(n1).m
            n = value.Length - 1
            ReDim az(n)
            n = 0
            ' Flattens the variable row by row into az, with the column count taken as Length \
            ' mm.
            For i As Integer = 0 To mm - 1
                For j As Integer = 0 To value.Length \ mm - 1
                    az(n) = value(i, j)
                    n += 1
                Next
            Next
        Else
            Try
                ' Non-numeric text that is not a variable is reported, and the command ends.
                az(0) = CDbl(x_)
            Catch ex As Exception
                DispContant("错误的参数:" & x_)
                Return
            End Try

            mm = 1
        End If

        Dim n2 As Integer = GetMathIndex(y_)
        Dim mm2 As Integer = 1
        If n2 <> -1 Then
            '判断是否是变量
            Math1(n2).GetK(value)
            mm2 = Math1(n2).m
            n = value.Length - 1
            ReDim bz(n)
            n = 0
            For i As Integer = 0 To mm2 - 1
                For j As Integer = 0 To value.Length \ mm2 - 1
                    bz(n) = value(i, j)
                    n += 1
                Next
            Next
        Else
            Try
                bz(0) = CDbl(y_)
            Catch ex As Exception
                DispContant("错误的参数:" & y_)
                Exit Sub
            End Try

            mm2 = 1
        End If

        ' Broadcasting step. For example, with x_ = 2 and y_ a 2x3 variable, az becomes six copies
        ' of 2 and mm takes y_'s row count of 2.
        If n1 = -1 Then
            If n2 = -1 Then
            Else
                '第二个是变量、但是第一个不是
                n = bz.Length - 1
                ReDim Preserve az(n)
                For i As Integer = 0 To n
                    az(i) = az(0)
                Next
                mm = mm2
            End If
        Else
            If n2 = -1 Then
                n = az.Length - 1
                ReDim Preserve bz(n)
                For i As Integer = 0 To n
                    bz(i) = bz(0)
                Next
            Else
                If az.Length <> bz.Length Or mm <> mm2 Then DispContant("矩阵" & x_ & "与矩阵" & y_ & "维数不一致") : Exit Sub
            End If
        End If

        ' Converts the row count and element count into upper bounds. Six elements with mm = 2
        ' give value(1, 2).
        mm2 = az.Length \ mm - 1
        mm -= 1
        n = 0
        ReDim value(mm, mm2)
        For i As Integer = 0 To mm
            For j As Integer = 0 To mm2
                value(i, j) = ModuleFun.math_beta(az(n), bz(n))
                n += 1
            Next
        Next
        ShowMatrix(value, name_)
    End Sub

    ''' <summary>
    ''' With IsOne set, computes gamma of x element-wise. Otherwise it computes igamma(a, x),
    ''' broadcasting whichever side holds a single value, else requiring equal shapes. Numbers are
    ''' tried with TryParse before variable lookup.
    ''' </summary>
    Private Sub Gamma(a As String, x As String, IsOne As Boolean)
        Dim i, j As Integer
        Dim Value_x(0, 0) As Double
        If Not Double.TryParse(x, Value_x(0, 0)) Then
            Dim m As Matrix = Nothing
            If IsOne Then
                If Not GetMatrixFromVar(x, 0, m) Then Exit Sub
            Else
                If Not GetMatrixFromVar(x, 2, m) Then Exit Sub
            End If
            Value_x = m.K1
        End If
        ' nx is the column count, derived from the element count and row count.
        Dim mx As Integer = Value_x.GetLength(0), nx As Integer = Value_x.Length \ mx
        If IsOne Then
            mx -= 1 : nx -= 1
            Dim Result_1(0, 0) As Double
            ReDim Result_1(mx, nx)
            For i = 0 To mx
                For j = 0 To nx
                    Result_1(i, j) = ModuleFun.math_gamma(Value_x(i, j))
                Next
            Next
            ShowMatrix(Result_1)
            Exit Sub
        End If

        Dim Value_A(0, 0) As Double
        If Not Double.TryParse(a, Value_A(0, 0)) Then
            Dim m As Matrix = Nothing
            If Not GetMatrixFromVar(a, 1, m) Then Exit Sub
            Value_A = m.K1
        End If

        ' A single a value is applied against every element of x.
        If Value_A.Length = 1 Then
            mx -= 1 : nx -= 1
            Dim Result_1(0, 0) As Double
            ReDim Result_1(mx, nx)
            For i = 0 To mx
                For j = 0 To nx
                    Result_1(i, j) = ModuleFun.math_igamma(Value_A(0, 0), Value_x(i, j))
                Next
            Next
            ShowMatrix(Result_1)
            Exit Sub
        End If

        ' A single x value is applied against every element of a, and the result takes a's shape.
        If Value_x.Length = 1 Then
            mx = Value_A.GetLength(0) : nx = Value_A.Length \ mx
            mx -= 1 : nx -= 1
            Dim Result_1(0, 0) As Double
            ReDim Result_1(mx, nx)
            For i = 0 To mx
                For j = 0 To nx
                    Result_1(i, j) = ModuleFun.math_igamma(Value_A(i, j), Value_x(0, 0))
                Next
            Next
            ShowMatrix(Result_1)
            Exit Sub
        End If

        ' mx is still the row count of x here because each earlier branch exits. Both row count
        ' and element count must match.
        If Value_A.GetLength(0) <> mx Or Value_A.Length <> Value_x.Length Then DispContant("两个参数维度不一致") : Exit Sub

        mx -= 1 : nx -= 1
        Dim Result_2(0, 0) As Double
        ReDim Result_2(mx, nx)
        For i = 0 To mx
            For j = 0 To nx
                Result_2(i, j) = ModuleFun.math_igamma(Value_A(i, j), Value_x(i, j))
            Next
        Next
        ShowMatrix(Result_2)
    End Sub

    ''' <summary>
    ''' "on" starts Matlab automation once, hides its window and copies every stored variable into
    ''' it. "off" quits it and clears the reference. Any other argument only shows usage. The
    ''' parameter is reused as the message text.
    ''' </summary>
    Private Sub MatlabONorOFF(comment As String)
        If comment = "on" Then
            If Matlab Is Nothing Then
                Try
                    ' CreateObject failure is caught, so a missing or unregistered Matlab leaves
                    ' Matlab as Nothing and shows the failure message.
                    Matlab = CreateObject("Matlab.Application")
                Catch ex As Exception
                    Matlab = Nothing
                End Try
                If Matlab Is Nothing Then
                    comment = "启动失败:Matlab请仔细检查你电脑上是否已经安装Matlab或者安装的Matlab是否已经在系统注册."
                Else
                    Matlab.MinimizeCommandWindow()
                    Matlab.Visible = False
                    ' format long makes Matlab display values at full precision.
                    comment = "format long;"
                    Dim index As Integer = Math1.Length
                    Dim i, j, s, m2 As Integer
                    Dim value(0, 0) As Double
                    ' Walks Math1 from last to first and builds one script of matrix literals. For
                    ' example, a 2x2 variable A holding 1,2,3,4 becomes "A=[1 2 ;3 4 ];".
                    Do While index > 0
                        index -= 1
                        comment = comment & vbCrLf & Math1(index).Name & "=["
                        s = Math1(index).m
                        Math1(index).GetK(value) : m2 = value.Length \ s - 1
                        s -= 1
                        For i = 0 To s
                            For j = 0 To m2
                                comment = comment & value(i, j).ToString & " "
                            Next
                            ' Semicolons separate rows only, so no trailing semicolon appears
                            ' before the closing bracket.
                            If i < s Then
                                comment = comment & ";"
                            End If
                        Next
                        comment = comment & "];"
                    Loop
                    ' All variables are sent in a single Execute call.
                    Matlab.Execute(comment)
                    comment = "Matlab已经开启"
                End If
            Else
                comment = "Matlab已经开启"
            End If
        ElseIf comment = "off" Then
            If Matlab IsNot Nothing Then
                Matlab.Quit()
                Matlab = Nothing
            End If
            comment = "Matlab调用已经关闭"
        Else
            comment = "Matlab命令只接受参数为:on或者off的参数"
        End If
        DispContant(comment)

    End Sub
End Class
