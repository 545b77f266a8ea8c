' Resolves user-defined functions from files under a DefineFunction folder in the application
' directory, either by rewriting a text script's parameter and return names and running it, or by
' passing an .exe, .dll, .vb or .txt file on to RunDefineFunctionVBNET. A shared set of small type
' codes (1 to 8, 0 for no value, 255 for unknown) is built both from reflected types and from
' lowercase type words, and TypeIsMatch compares them. The root-finding, expression-checking and
' value-mapping wrappers first turn a symbol or matrix name into its stored value, then call
' Run_Function and display the outcome. Dropping a file on the form starts an import.
Imports MathSwordDraw.MathExchange.ExchangeDigital
Imports System.Text
Imports MathSword
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The "&amp;" is removed because a ByRef parameter's type prints with a trailing "&amp;", so
    ''' "System.Double&amp;" gets the same code 1 as "System.Double".
    ''' </summary>
    Private Function GetMethodVarType(ByRef t As System.Type) As Byte '获得变量类型
        Select Case t.ToString.Replace("&", "")
            Case "System.Double"
                Return 1
            Case "System.Double[,]"
                Return 2
            Case "System.Single"
                Return 3
            Case "System.Single[,]"
                Return 4
            Case "System.Int32"
                Return 5
            Case "System.Int32[,]"
                Return 6
            Case "System.String"
                Return 7
            Case "System.String[]"
                Return 8
            Case "System.Void"
                Return 0
        End Select
        Return 255
    End Function
    ''' <summary>
    ''' Only b is reduced: scalars 1, 3, 5 become 1 and matrices 2, 4, 6 become 2. Then a must be
    ''' divisible by 3 for 1, by 2 for 2 and also for code 0, by 7 for string, and by 5 for anything
    ''' else. For example, b=5 with a=6 matches, while b=4 with a=3 does not. a=0 matches every b.
    ''' </summary>
    Private Function TypeIsMatch(ByRef a As Byte, ByRef b As Byte) As Boolean '类型相匹配
        Dim d As Byte
        d = b
        Select Case d
            Case Is < 7 ' Double,Single,Int32 均可以转换为 double 矩阵
                If d > 4 Then
                    d = d - 4
                ElseIf d > 2 Then
                    d = d - 2
                End If
                If d = 1 Then
                    If a Mod 3 = 0 Then Return True
                Else
                    If a Mod 2 = 0 Then Return True
                End If
            Case 7
                If a Mod 7 = 0 Then Return True
            Case Else
                If a Mod 5 = 0 Then Return True
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Gives the same codes as GetMethodVarType for type words written in lowercase: the "&amp;"
    ''' suffix marks the matrix form, and "string#" marks the string array.
    ''' </summary>
    Private Function GetVarType(ByVal s As String) As Byte
        Select Case s
            Case "double"
                Return 1
            Case "double&"
                Return 2
            Case "single"
                Return 3
            Case "single&"
                Return 4
            Case "string"
                Return 7
            Case "string#"
                Return 8
            Case "integer"
                Return 5
            Case "integer&"
                Return 6
        End Select
        Return 255
    End Function
    ''' <summary>
    ''' Keeps the text after the first ")" with a leading space. Mid is 1-based, so i+2 is the
    ''' character just after it. "#" is added when ")" is the second character, otherwise "&amp;".
    ''' For example, "()b" gives " b#" and "(a)b" gives " b&amp;".
    ''' </summary>
    Private Function VBFUN(ByVal match As Match) As String
        Dim i As Integer
        i = match.Value.IndexOf(")")
        VBFUN = " " & Mid(match.Value, i + 2, match.Length - i - 1)
        If i = 1 Then
            VBFUN = VBFUN & "#"
        Else
            VBFUN = VBFUN & "&"
        End If
    End Function
    '为了加快执行效率编写本函数
    Public Function RunDefineFunctions(ByVal name_ As String, ByVal FunctionName As String, ByVal var() As String, ByRef e As System.Windows.Forms.KeyEventArgs) As Boolean
        Dim s, s1 As String
        Dim pos1 As Integer 'var(*) 的定位
        Dim ar() As String
        Dim reg As System.Text.RegularExpressions.Regex

        Dim i, j As Integer

        s = Application.ExecutablePath

        s = ApplicationDirectoryName & "DefineFunction\"

        ' Matrix\<name>.txt scripts are checked first and take priority over every VBNET file of
        ' the same name.
        s1 = s & "Matrix\" & FunctionName & ".txt"
        If My.Computer.FileSystem.FileExists(s1) Then
            s = My.Computer.FileSystem.ReadAllText(s1, Encoding.Default)
            s = StrConvSK(s)

            ' The character class has no line break, so the declaration ends at the end of its
            ' line. Every such declaration is then removed from the script before it runs.
            reg = New Regex("(?i)\bvar *=[, a-z\d_]+")
            s1 = reg.Match(s).Value ' 定义传入的参数
            If s1 <> "" Then
                s = reg.Replace(s, "")
                pos1 = s1.IndexOf("=") + 1
                s1 = Mid(s1, pos1 + 1, s1.Length - pos1).Replace(" ", "").ToLower
                ar = s1.Split(","c)
                ' A count mismatch or an empty name, as in "a,,b", still returns True: the
                ' function was found and the error has already been shown, so the caller should
                ' not look further.
                If ar.Length <> var.Length Then
                    DispContant("自定义函数接收的参数个数为:" & ar.Length.ToString, False)
                    RunDefineFunctions = True
                    Exit Function
                Else
                    i = ar.Length
                    While i > 0
                        i = i - 1
                        If ar(i) = "" Then
                            DispContant("自定义函数定义的参数名称不符合规范", False)
                            RunDefineFunctions = True
                            Exit Function
                        End If
                    End While

                    i = ar.Length
                    While i > 0
                        i = i - 1
                        ' Each declared name is replaced as a whole word by the caller's argument
                        ' in the same position.
                        s = RegReplace(s, "\b" & ar(i) & "\b", var(i))
                    End While
                End If
            End If

            reg = New Regex("(?i)\bret *=[, a-z\d_]+")
            s1 = reg.Match(s).Value ' 定义返回的参数
            If s1 <> "" Then
                s = reg.Replace(s, "")
                pos1 = s1.IndexOf("=") + 1
                s1 = Mid(s1, pos1 + 1, s1.Length - pos1).Replace(" ", "").ToLower
                ar = s1.Split(","c)
                ' Only as many return names as both lists hold are mapped, so extra names on
                ' either side are ignored.
                j = (Names.Length - 1)
                If j > (ar.Length - 1) Then
                    j = ar.Length - 1
                End If

                For i = 0 To j
                    s = RegReplace(s, "\b" & ar(i) & "\b", Names(i))
                Next i
            End If
            RunProgromCode(s, e)
            RunDefineFunctions = True
            Exit Function
        End If

        ' The lookup order is .exe, .dll, .vb and then .txt, and the first file found is used.
        ' False means no definition exists under any of these names.
        s1 = s & "VBNET\" & FunctionName & ".exe"
        If My.Computer.FileSystem.FileExists(s1) Then
            RunDefineFunctions = RunDefineFunctionVBNET(name_, FunctionName, var, s1)
            Exit Function
        End If

        s1 = s & "VBNET\" & FunctionName & ".dll"
        If My.Computer.FileSystem.FileExists(s1) Then
            RunDefineFunctions = RunDefineFunctionVBNET(name_, FunctionName, var, s1)
            Exit Function
        End If

        s1 = s & "VBNET\" & FunctionName & ".vb"
        If My.Computer.FileSystem.FileExists(s1) Then
            RunDefineFunctions = RunDefineFunctionVBNET(name_, FunctionName, var, s1)
            Exit Function
        End If
        s1 = s & "VBNET\" & FunctionName & ".txt"
        If My.Computer.FileSystem.FileExists(s1) Then
            RunDefineFunctions = RunDefineFunctionVBNET(name_, FunctionName, var, s1)
            Exit Function
        End If
        RunDefineFunctions = False
    End Function
    Private Sub SolveRootSteffensen(ByVal f As String, ByVal x As String, ByVal x0 As String, _
                                        ByVal error_ As String, ByVal loopn As String, ByVal name_ As String)
        Dim p As Integer
        ' If f names a stored symbol, its first stored expression is used in place of the name.
        p = GetSymIndex(f)
        If p > -1 Then
            f = SymValue_.Item(p).ArryValue.Item(0)
        End If

        x0 = getSymMatrix(x0)
        error_ = getSymMatrix(error_)
        loopn = getSymMatrix(loopn)
        f = Run_Function.SolveRootSteffensen(f, x, x0, error_, loopn)
        ' A non-empty result from Run_Function goes to DispError. An empty result means the solver
        ' produced nothing, so the user is asked to check the input.
        If f <> "" Then
            DispError(f)
        Else
            DispContant("请仔细检查你的输入是否有误", False)
        End If
    End Sub
    Private Sub SolveRootNewton(ByVal f As String, ByVal x As String, ByVal x0 As String, _
                                        ByVal error_ As String, ByVal loopn As String, ByVal loopk As String, ByVal name_ As String)
        Dim p As Integer
        p = GetSymIndex(f)
        If p <> -1 Then
            f = SymValue_.Item(p).ArryValue.Item(0)
        End If

        x0 = getSymMatrix(x0)
        error_ = getSymMatrix(error_)
        loopn = getSymMatrix(loopn)
        loopk = getSymMatrix(loopk)
        f = Run_Function.SolveRootNewton(f, x, x0, error_, loopn, loopk)
        If f = "" Then
            DispContant("执行出错,请仔细检查你的表达式是否有误", False)
        Else
            DispError(f)
        End If
    End Sub

    ''' <summary>
    ''' Builds a 1×m row in which entry m is 1 when expression m passes SimpleIsOK and stays 0
    ''' otherwise. For example, {"x+1","?"} might give [1, 0]. Symbol names are replaced in the
    ''' caller's array itself, because array elements are shared even when the array is passed
    ''' ByVal.
    ''' </summary>
    Private Sub ExpressIsOK(ByVal ar() As String, ByVal name_ As String)
        Dim i As Integer
        Dim m As Integer
        Dim f(,) As Double

        m = ar.Length
        ReDim f(0, m - 1)

        While m > 0
            m = m - 1
            i = GetSymIndex(ar(m))
            If i >= 0 Then
                ar(m) = SymValue_.Item(i).ArryValue.item(0)
            End If
            If Run_Function.SimpleIsOK(ar(m)) Then
                f(0, m) = 1
            End If
        End While
        ShowMatrix(f, name_)

    End Sub

    Private Sub ValueMapping(ByVal a As String, ByVal down_ As String, ByVal up_ As String, _
                             ByVal name_ As String, ByRef Type_ As Integer)
        Dim b(0, 0) As Double
        Dim b_up, b_down As Double
        Dim p As Integer
        Dim i As Integer

        ' A itself can be a numeric literal, which becomes a 1×1 matrix with one row, or the name
        ' of a stored matrix, whose values and row count m are copied out.
        p = GetMathIndex(a)
        If p = -1 Then
            Try
                b(0, 0) = CDbl(a)
            Catch ex As Exception
                DispContant("参数" & a & "无法识别", False)
                Exit Sub
            End Try
            i = 1
        Else
            Math1(p).GetK(b)
            i = Math1(p).m
        End If

        Try
            b_up = CDbl(up_)
            b_down = CDbl(down_)
        Catch ex As Exception
            DispContant(ex.Message, False)
            Exit Sub
        End Try

        ' Type_ 0 maps the whole matrix, -1 uses the column routine, and any other value uses the
        ' row routine.
        If Type_ = 0 Then
            Run_Function.Math_Matrix_ValueMapping(b, i, b_up, b_down)
        ElseIf Type_ = -1 Then
            Run_Function.Math_Matrix_ValueMappingCol(b, i, b_up, b_down)
        Else
            Run_Function.Math_Matrix_ValueMappingRow(b, i, b_up, b_down)
        End If

        ShowMatrix(b, name_)
    End Sub

    Private Sub FormNumber_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' The Copy effect is needed for DragDrop to be raised. Any other data gets None and is
        ' refused at the cursor.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' The import runs when a file is dropped on the window. Data that is
    ''' not a file list is ignored.
    ''' </summary>
    Private Sub FormNumber_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim s As String
        Dim sar() As String

        Try
            ' Only the first dropped path is used. A path that is not an existing file, such as a
            ' folder, ends the drop without importing.
            s = e.Data.GetData(DataFormats.FileDrop)(0)
            If My.Computer.FileSystem.FileExists(s) = False Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        ' The path goes into index 1 and index 0 is left empty. The second argument is True when
        ' the first entry of the type box is selected.
        ReDim sar(1)
        sar(1) = s
        ImportData(sar, ToolStripComboBox_Type.SelectedIndex = 0, "") '处理拽拉文件

    End Sub

End Class
