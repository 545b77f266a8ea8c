' Turns a text model with [IntegerVariable], [BinaryVariable], [FloatVariable], [MaxExpress] and
' [Constraint] sections into symbolic constraint objects and passes them to one of several
' solvers. Init must run first. It normalizes the text, records declared variable types in mapVar,
' parses the objective into maxExpress, and stores the relations of [Constraint] in allConstraint
' as expressions compared with zero. CheckConstraint then sorts the variables and fixes their
' indices. It also builds linear forms and folds single-variable constraints into the shared bound
' arrays pMin_ and pMax_. SolveLineEqu, SolveLineProg and SolveByOpt build on those results, while
' SolveQuadProg hands the symbolic constraints and objective straight to the native quadratic
' solver.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' 定义优化工具模型类
''' </summary>
Public Class ClassOptTool

    ''' <summary>
    ''' 定义一个变量结构
    ''' </summary>
    Public Class OptVar
        ''' <summary>
        ''' 定义变量的SymObject对象
        ''' </summary>
        Public ptr As IntPtr = Nothing

        ''' <summary>
        ''' 定义变量的种类
        ''' </summary>
        Public type As LineProgVar_E = LineProgVar_E.Float_E

        ''' <summary>
        ''' 定义变量的名称
        ''' </summary>
        Public name As String

        ''' <summary>
        ''' 变量的值
        ''' </summary>
        Public var As LineProgVar

        ''' <summary>
        ''' 变量的索引
        ''' </summary>
        Public index As Integer = 0

        ''' <summary>
        ''' 初始化变量的名称
        ''' </summary>
        Public Sub InitName()
            ' The native call needs a buffer and its capacity, so a 100-character ANSI buffer
            ' filled with spaces is allocated first; every allocation here is released with
            ' FreeHGlobal.
            Dim address As IntPtr = Marshal.StringToHGlobalAnsi(StrDup(100, " "))
            ' The return value is the length the full name needs; a value above 100 means the
            ' first buffer was too small.
            Dim dim0 As Integer = sym_getBaseSymName(ptr, address, 100)
            If dim0 > 100 Then
                Marshal.FreeHGlobal(address)
                ' Retry with a buffer exactly as large as the reported length, freeing the first
                ' one before the address is replaced.
                address = Marshal.StringToHGlobalAnsi(StrDup(dim0, " "))
                sym_getBaseSymName(ptr, address, dim0)
            End If
            ' Trim removes the leftover padding spaces, so the stored name is only the symbol
            ' text.
            name = Trim(Marshal.PtrToStringAnsi(address))
            Marshal.FreeHGlobal(address)
        End Sub
    End Class

    ''' <summary>
    ''' 定义一个优化约束
    ''' </summary>
    Public Class OptConstraint

        ''' <summary>
        ''' 约束表达式
        ''' </summary>
        Public ptr As ClassSymMatrix = Nothing

        ''' <summary>
        ''' 约束类型
        ''' </summary>
        Public type As LineProgEquation_E = LineProgEquation_E.LessEqual_E

        ''' <summary>
        ''' 约束的线性化表示
        ''' </summary>
        Public express As LineProgExpress

        ''' <summary>
        ''' 释放约束表达式
        ''' </summary>
        Public Sub Dispose()
            ' Dispose the native matrix and clear the reference, so a repeated call skips the
            ' native dispose.
            If ptr IsNot Nothing Then
                ptr.Dispose()
            End If
            ptr = Nothing
        End Sub

        ''' <summary>
        ''' 约束是否是一个线性表达式
        ''' </summary>
        ''' <returns></returns>
        Public Function IsLineExpress() As Boolean
            ' A nonzero native result means the expression is linear in its symbols;
            ' CheckConstraint and resetMaxMin use this to decide which constraints get a
            ' LineProgExpress. ptr must be set.
            If sym_isLineExpress(ptr.ptr, 0, 0) <> 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' 约束是否是一个凸二次约束
        ''' </summary>
        ''' <returns></returns>
        Public Function IsQuadExpress() As Boolean
            ' Same pattern as IsLineExpress, using the native quadratic test; ptr must be set.
            If sym_isQuadExpress(ptr.ptr, 0, 0) <> 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' 初始化线性表达式
        ''' </summary>
        ''' <param name="map"></param>
        ''' <param name="address">表达式里的变量地址</param>
        ''' <param name="outK">对应的系数</param>
        Public Sub InitExpress(ByRef map As Dictionary(Of IntPtr, LineProgVar), ByRef address() As ULong, ByRef outK() As Double)
            ' express is rebuilt from scratch on each call, so repeated calls don't accumulate
            ' terms; the relation type is copied from the constraint.
            express = New LineProgExpress
            express.type = type
            express.constant = 0
            ' The native call writes one symbol address and one coefficient per term into the
            ' caller's arrays and returns the term count. CheckConstraint sizes both arrays with
            ' one slot per variable plus one for the constant term.
            Dim dim0 As Integer = sym_getLineExpress(ptr.ptr, 0, 0, address(0), outK(0))
            If dim0 > 0 Then
                dim0 -= 1
                For i As Integer = 0 To dim0
                    ' A zero address marks the constant term, which is moved to the right side
                    ' with its sign changed: for 2x+3 compared with zero, the constant becomes -3,
                    ' giving 2x op -3.
                    If address(i) = Nothing Then
                        express.constant = -outK(i)
                    Else
                        ' Every symbol address must already be a key of map, or the lookup throws;
                        ' CheckConstraint fills map with all variables before calling this.
                        express.mapExpress.Add(map(address(i)), outK(i))
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' 获取表达式内的所有变量, 表达式为常数且不成立时返回'@'
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        Public Function GetAllVar(ByRef obj As Dictionary(Of IntPtr, OptVar)) As String
            ' Start with room for 1001 symbol addresses; when the returned count exceeds the
            ' buffer, the array is resized to exactly that count and the call is repeated.
            Dim dim0(1000) As ULong
            Dim rows As Integer = sym_getAllBaseSym(ptr.ptr, 0, 0, dim0(0), dim0.Length)
            If rows > dim0.Length Then
                ReDim dim0(rows - 1)
                rows = sym_getAllBaseSym(ptr.ptr, 0, 0, dim0(0), dim0.Length)
            End If
            ' No symbols means the expression reduced to a constant. The native matrix is released
            ' and ptr cleared, which InitConstraintFun reads as nothing to add. The return value
            ' tells whether the constant relation holds.
            If rows = 0 Then
                Dim s As String = ptr.GetExpress(0, 0)
                ptr.Dispose()
                ptr = Nothing
                Dim value As Double
                ' Text that does not parse as a number is reported as an error with "@".
                If Double.TryParse(s, value) Then
                    ' Constraints are stored as an expression compared with zero. An equation
                    ' holds only if the constant is within 1e-16 of zero; a less-than form fails
                    ' when the constant is above 1e-16. For example, 5 <= 0 gives "@" while -2 <=
                    ' 0 gives "".
                    If type = LineProgEquation_E.Equal_E Then
                        If Math.Abs(value) < 1e-16 Then
                            Return ""
                        Else
                            Return "@"
                        End If
                    Else
                        If value > 1e-16 Then
                            Return "@"
                        Else
                            Return ""
                        End If
                    End If
                Else
                    Return "@"
                End If
            End If
            ' Each symbol found is registered once in obj, keyed by its native address and named
            ' from the native side; a symbol seen in an earlier constraint reuses its existing
            ' OptVar.
            rows -= 1
            For i As Integer = 0 To rows
                If obj.ContainsKey(dim0(i)) = False Then
                    Dim var As New OptVar
                    var.ptr = dim0(i)
                    var.InitName()
                    obj.Add(var.ptr, var)
                End If
            Next
            Return ""
        End Function

    End Class

    ''' <summary>
    ''' 定义所有的变量
    ''' </summary>
    Public allVar As New Dictionary(Of IntPtr, OptVar)

    ''' <summary>
    ''' 定义所有的优化约束项
    ''' </summary>
    Public allConstraint As New List(Of OptConstraint)

    ''' <summary>
    ''' 求最大值的表达式
    ''' </summary>
    Public maxExpress As OptConstraint = Nothing

    ''' <summary>
    ''' 定义所有的名字映射关系
    ''' </summary>
    Public mapVar As New Dictionary(Of String, OptVar)

    ''' <summary>
    ''' 求解归一化的代码
    ''' </summary>
    Private normCode_ As String

    ''' <summary>
    ''' 定义所有的变量
    ''' </summary>
    Private listVar_ As New List(Of OptVar)

    ''' <summary>
    ''' 变量的最大值
    ''' </summary>
    Private pMax_(0) As Double

    ''' <summary>
    ''' 变量的最小值
    ''' </summary>
    Private pMin_(1) As Double

    ''' <summary>
    ''' 初始化三种变量
    ''' </summary>
    ''' <returns></returns>
    Public Function Init(ByRef code As String) As String
        ' Strip // comments up to the line end first, so comment text cannot contribute symbols or
        ' separators.
        Dim reg As New Regex("//.*")
        code = reg.Replace(code, "")
        ' # and & are reserved below as single-character codes for >= and <=, so user text
        ' containing them is rejected.
        If code.IndexOf("#") <> -1 Or code.IndexOf("&") <> -1 Then
            Return "不能出现字符#&"
        End If
        ' Full-width commas become ASCII, spaces vanish, and each line break becomes ';'. CRLF is
        ' replaced before lone CR and LF, so a Windows line ending yields one separator, not two.
        code = code.Replace("，", ",").Replace(" ", "").Replace(vbCrLf, ";").Replace(vbCr, "").Replace(vbLf, ";")
        ' Two-character operators are folded to one character because FindSym scans single
        ' characters; without this, "<=" would be read as '<' followed by an operator at the start
        ' of the next part.
        code = code.Replace("<=", "&").Replace("=<", "&").Replace("≤", "&")
        code = code.Replace(">=", "#").Replace("=>", "#").Replace("≥", "#")
        reg = New Regex(";{2,}")
        ' Runs of ';' collapse to one, and a separator directly before a "[" header or directly
        ' after ":" is dropped, so section bodies don't start or end with an empty statement.
        code = reg.Replace(code, ";").Replace(";[", "[").Replace(":;", ":")
        ' Whole-word e and pi, in any case, are replaced by their numeric values, so neither can
        ' serve as a variable name.
        reg = New Regex("\be\b", RegexOptions.IgnoreCase)
        code = reg.Replace(code, Math.E.ToString)
        reg = New Regex("\bpi\b", RegexOptions.IgnoreCase)
        code = reg.Replace(code, Math.PI.ToString)
        ' A comma that follows a relation's right-hand side becomes a statement separator:
        ' "x+y&3,z#1" becomes "x+y&3;z#1". Only letters, digits and _ . + - * ^ / \ may lie
        ' between operator and comma, so the comma in "x<max(a,b)" stays. '=' is not in the
        ' operator set, so commas after an equation are not split.
        reg = New Regex("(?i)(?<=(<|>|&|#)[a-z\d_\.\+\-\*\^\/\\]+),")
        code = reg.Replace(code, ";")
        ' Declarations are read in the order integer, binary, float; a name declared in two
        ' sections with different types stops Init with AddVar's message.
        mapVar.Clear()
        Dim dim0 As String = AddVar(code, "IntegerVariable", LineProgVar_E.Integer_E)
        If dim0 <> "" Then Return dim0
        dim0 = AddVar(code, "BinaryVariable", LineProgVar_E.Binary_E)
        If dim0 <> "" Then Return dim0
        dim0 = AddVar(code, "FloatVariable", LineProgVar_E.Float_E)
        If dim0 <> "" Then Return dim0
        ' The parsed model is reset only after the declarations succeed. The objective is parsed
        ' before the constraints because InitConstraintFun also collects the objective's
        ' variables.
        allVar.Clear()
        allConstraint.Clear()
        maxExpress = Nothing
        dim0 = InitMaxExpress(code)
        If dim0 <> "" Then Return dim0
        dim0 = InitConstraintFun(code)
        If dim0 <> "" Then Return dim0
        Return ""
    End Function

    ''' <summary>
    ''' 所有的约束都是等式
    ''' </summary>
    ''' <returns></returns>
    Public Function AllConstIsEqu() As Boolean
        ' An empty constraint list counts as all equations.
        For Each t In allConstraint
            If t.type <> LineProgEquation_E.Equal_E Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 所有的变量都是flaot变量
    ''' </summary>
    ''' <returns></returns>
    Public Function AllVarIsFloat() As Boolean
        ' After Init, variables used in expressions but never declared appear here as Float_E.
        For Each t In mapVar
            If t.Value.type <> LineProgVar_E.Float_E Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 所有的约束是线性的
    ''' </summary>
    ''' <returns></returns>
    Public Function AllConstIsLine() As Boolean
        ' Each test calls the native library; an empty list returns True.
        For Each t In allConstraint
            If t.IsLineExpress = False Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 检测所有的约束
    ''' </summary>
    Private Function CheckConstraint() As String

        ' pMax_ and pMin_ start with lengths 1 and 2, so the first call proceeds. Afterwards both
        ' are sized to mapVar.Count, and later calls return at once, reusing the order, linear
        ' forms and bounds built here.
        If pMax_.Length = pMin_.Length Then
            Return ""
        End If
        '先把所有变量排序
        Dim listVar(mapVar.Count - 1) As OptVar
        Dim t As Integer = 0
        For Each kv In mapVar
            listVar(t) = kv.Value
            For c As Integer = t To 1 Step -1
                If CompareName(listVar(c - 1).name, listVar(c).name) = True Then
                    Exit For
                End If
                Dim tmp As OptVar = listVar(c)
                listVar(c) = listVar(c - 1)
                listVar(c - 1) = tmp
            Next
            t += 1
        Next
        t = 0
        listVar_.Clear()
        ' The sorted position becomes each variable's index, used as the LineProgVar id, the
        ' bound-array slot and the array index in generated code.
        For Each kv In listVar
            listVar_.Add(kv)
            kv.index = t
            t += 1
        Next
        t = 0
        '把所有变量添加进去
        Dim map As New Dictionary(Of IntPtr, LineProgVar)
        ReDim pMax_(mapVar.Count - 1)
        ReDim pMin_(mapVar.Count - 1)
        For Each kv In mapVar
            ' One LineProgVar per variable is stored on the OptVar and in map, keyed by the native
            ' symbol address that InitExpress reports.
            Dim var As New LineProgVar(False)
            var.type = kv.Value.type
            var.SetId1(kv.Value.index)
            var.name = kv.Value.name
            kv.Value.var = var
            map.Add(kv.Value.ptr, var)
            ' Binary variables start at [0,1]; the others start at the Double range limits, which
            ' later code treats as open by comparing against ±1e100.
            If var.type = LineProgVar_E.Binary_E Then
                pMax_(var.GetId1) = 1
                pMin_(var.GetId1) = 0
            Else
                pMax_(var.GetId1) = Double.MaxValue
                pMin_(var.GetId1) = Double.MinValue
            End If
        Next
        ' One slot per variable plus one for the constant term.
        Dim address(mapVar.Count) As ULong
        Dim outK(mapVar.Count) As Double
        If maxExpress IsNot Nothing Then
            maxExpress.InitExpress(map, address, outK)
            ' InitExpress moves the constant to the right side with a sign change; negating it
            ' again restores the objective's own constant, so x+5 keeps constant 5.
            maxExpress.express.constant = -maxExpress.express.constant
        End If
        ' t advances only when a constraint is kept, because RemoveAt shifts the next constraint
        ' into slot t. Nonlinear constraints are left untouched for other solvers.
        Do While t < allConstraint.Count
            Dim tc As OptConstraint = allConstraint(t)
            If tc.IsLineExpress Then
                tc.InitExpress(map, address, outK)
                Dim lpe As LineProgExpress = tc.express
                ' With no variables the relation is 0 op constant: a constant below -1e-14 makes
                ' it false, and otherwise the constraint is dropped as satisfied.
                If lpe.mapExpress.Count = 0 Then
                    If lpe.constant < -1e-14 Then
                        Return "有约束不满足条件"
                    Else
                        allConstraint.RemoveAt(t)
                    End If
                ElseIf lpe.mapExpress.Count = 1 Then
                    ' A single-variable constraint k·x op c is removed and folded into the bounds
                    ' of x, with dim0 = c/k as the boundary; 2x <= 6 gives dim0 = 3.
                    allConstraint.RemoveAt(t)
                    Dim kv As KeyValuePair(Of LineProgVar, Double) = lpe.mapExpress.ElementAt(0)
                    Dim dim0 As Double = lpe.constant / kv.Value
                    Dim id As Integer = kv.Key.GetId1
                    ' An equation pins x to dim0 if it lies within the current bounds, with 1e-14
                    ' tolerance. The type is used as a Boolean here: a nonzero type takes the
                    ' integral checks, where assigning to Int64 rounds to the nearest integer and
                    ' any remainder is a conflict.
                    If lpe.type = LineProgEquation_E.Equal_E Then
                        If dim0 + 1e-14 < pMin_(id) Or dim0 > pMax_(id) + 1e-14 Then
                            Return kv.Key.name & "变量约束冲突"
                        ElseIf kv.Key.type Then
                            Dim value As Int64 = dim0
                            If Math.Abs(dim0 - value) > 1e-14 Then
                                Return kv.Key.name & "变量约束冲突"
                            ElseIf kv.Key.type = LineProgVar_E.Binary_E Then
                                If value <> 0 And value <> 1 Then
                                    Return kv.Key.name & "变量约束冲突"
                                End If
                            End If
                            pMin_(id) = value
                            pMax_(id) = value
                        Else
                            pMin_(id) = dim0
                            pMax_(id) = dim0
                        End If
                    ElseIf kv.Value < 0 Then
                        If pMax_(id) < dim0 Then
                            If dim0 > pMax_(id) + 1e-14 Then
                                Return kv.Key.name & "变量约束冲突"
                            Else
                                pMin_(id) = dim0
                                pMax_(id) = dim0
                                If kv.Key.type Then
                                    If Math.Abs(dim0 - Math.Round(dim0)) > 1e-14 Then
                                        Return kv.Key.name & "变量约束冲突"
                                    ElseIf kv.Key.type = LineProgVar_E.Binary_E Then
                                        If dim0 < -0.1 Or dim0 > 1.1 Then
                                            Return kv.Key.name & "变量约束冲突"
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf dim0 > pMin_(id) Then
                            If kv.Key.type Then
                                Dim value As Int64 = dim0
                                If Math.Abs(dim0 - value) > 1e-14 Then
                                    pMin_(id) = Math.Ceiling(dim0)
                                    If pMin_(id) > pMax_(id) Then
                                        If pMin_(id) - pMax_(id) > 1e-14 Then
                                            Return kv.Key.name & "变量约束冲突"
                                        Else
                                            pMax_(id) = pMin_(id)
                                        End If
                                    End If
                                Else
                                    ' For a strict relation at an integral boundary, an integer x
                                    ' > 3 means x >= 4, so the bound becomes value+1; non-strict
                                    ' relations keep value.
                                    If lpe.type = LineProgEquation_E.Less_E Then
                                        pMin_(id) = value + 1
                                        If pMin_(id) > pMax_(id) + 1e-14 Then
                                            Return kv.Key.name & "变量约束冲突"
                                        End If
                                        If pMax_(id) < pMin_(id) Then
                                            pMax_(id) = pMin_(id)
                                        End If
                                    Else
                                        pMin_(id) = value
                                    End If
                                End If
                                ' A binary variable whose lower bound leaves [0,1], allowing 0.1
                                ' slack, is a conflict.
                                If kv.Key.type = LineProgVar_E.Binary_E Then
                                    If pMin_(id) < -0.1 Or pMin_(id) > 1.1 Then
                                        Return kv.Key.name & "变量约束冲突"
                                    End If
                                End If
                            Else
                                ' Float variables take dim0 directly; a strict relation is treated
                                ' as non-strict.
                                pMin_(id) = dim0
                            End If
                        End If
                    Else
                        ' A positive coefficient gives an upper bound x <= c/k. A value below the
                        ' lower bound by more than 1e-14 is a conflict; a smaller gap pins x to
                        ' dim0.
                        If pMin_(id) > dim0 Then
                            If pMin_(id) > dim0 + 1e-14 Then
                                Return kv.Key.name & "变量约束冲突"
                            Else
                                pMin_(id) = dim0
                                pMax_(id) = dim0
                                If kv.Key.type Then
                                    If Math.Abs(dim0 - Math.Round(dim0)) > 1e-14 Then
                                        Return kv.Key.name & "变量约束冲突"
                                    ElseIf kv.Key.type = LineProgVar_E.Binary_E Then
                                        If dim0 < -0.1 Or dim0 > 1.1 Then
                                            Return kv.Key.name & "变量约束冲突"
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf dim0 < pMax_(id) Then
                            If kv.Key.type Then
                                Dim value As Double = Math.Round(dim0)
                                If Math.Abs(value - dim0) > 1e-14 Then
                                    value = Math.Floor(dim0)
                                    pMax_(id) = value
                                    If value < pMin_(id) Then
                                        If value + 1e-14 < pMin_(id) Then
                                            Return kv.Key.name & "变量约束冲突"
                                        Else
                                            pMin_(id) = value
                                        End If
                                    End If
                                Else
                                    ' A strict relation at an integral boundary lowers it by one:
                                    ' an integer with 3x < 6 gives dim0 = 2 and pMax = 1.
                                    If lpe.type = LineProgEquation_E.Less_E Then
                                        pMax_(id) = value - 1
                                        If pMin_(id) > pMax_(id) + 1e-14 Then
                                            Return kv.Key.name & "变量约束冲突"
                                        End If
                                        If pMin_(id) > pMax_(id) Then
                                            pMin_(id) = pMax_(id)
                                        End If
                                    Else
                                        pMax_(id) = value
                                    End If
                                End If
                                ' A binary variable whose upper bound leaves [0,1], allowing 0.1
                                ' slack, is a conflict.
                                If kv.Key.type = LineProgVar_E.Binary_E Then
                                    If pMax_(id) < -0.1 Or pMax_(id) > 1.1 Then
                                        Return kv.Key.name & "变量约束冲突"
                                    End If
                                End If
                            Else
                                pMax_(id) = dim0
                            End If
                        End If
                    End If
                Else
                    ' Constraints with two or more variables stay in the list for the solvers.
                    t += 1
                End If
            Else
                t += 1
            End If
        Loop
        Return ""
    End Function

    ''' <summary>
    ''' 根据线性约束收紧变量的上下限
    ''' </summary>
    Private Sub resetMaxMin()
        ' Models with more than 10000 constraints skip tightening. Otherwise each pass hands every
        ' linear inequality to the native routine, which works on the shared pMax_ and pMin_
        ' arrays.
        If allConstraint.Count > 10000 Then Exit Sub
        Dim outMin(0) As Double
        Dim index(0) As Integer
        Dim tp(0) As Byte
        Dim isOK As Boolean = False
        Dim t As Integer = 0
        ' Passes repeat while the native routine returns nonzero, up to 17 passes, because one
        ' tightened bound can let another constraint tighten further.
        Do
            isOK = True
            For Each c In allConstraint
                If c.IsLineExpress Then
                    If c.type = LineProgEquation_E.LessEqual_E Or c.type = LineProgEquation_E.Less_E Then
                        Dim cout As Integer = 0
                        ' The scratch arrays are resized per constraint to hold coefficients,
                        ' bound-array slots and variable types; all arrays are passed through
                        ' their first elements.
                        ReDim outMin(c.express.mapExpress.Count - 1)
                        ReDim index(outMin.Length - 1)
                        ReDim tp(outMin.Length - 1)
                        For Each kv In c.express.mapExpress
                            outMin(cout) = kv.Value
                            index(cout) = kv.Key.GetId1
                            tp(cout) = kv.Key.type
                            cout += 1
                        Next
                        If lineProg_ResetMaxMin(pMax_(0), pMin_(0), outMin(0), index(0), tp(0), c.express.constant, outMin.Length) <> 0 Then
                            isOK = False
                        End If
                    ElseIf c.type = LineProgEquation_E.GreaterEqual_E Or c.type = LineProgEquation_E.Greater_E Then
                        Dim cout As Integer = 0
                        ReDim outMin(c.express.mapExpress.Count - 1)
                        ReDim index(outMin.Length - 1)
                        ReDim tp(outMin.Length - 1)
                        For Each kv In c.express.mapExpress
                            outMin(cout) = -kv.Value
                            index(cout) = kv.Key.GetId1
                            tp(cout) = kv.Key.type
                            cout += 1
                        Next
                        If lineProg_ResetMaxMin(pMax_(0), pMin_(0), outMin(0), index(0), tp(0), -c.express.constant, outMin.Length) <> 0 Then
                            isOK = False
                        End If
                    End If
                End If
            Next
            If isOK = True Then Exit Do
            t += 1
        Loop Until t > 16

    End Sub

    ''' <summary>
    ''' 添加所有的变量
    ''' </summary>
    ''' <param name="code"></param>
    ''' <param name="key"></param>
    ''' <param name="tp"></param>
    ''' <returns></returns>
    Private Function AddVar(ByRef code As String, key As String, tp As LineProgVar_E) As String
        ' GetCode returns "@" for a repeated or unreadable section and "" when the section is
        ' missing or empty, which is not an error.
        Dim dim0 As String = GetCode(code, key)
        If dim0 = "@" Then Return "关键字" & key & "有误"
        If dim0 = "" Then Return dim0
        ' Any mix of commas and semicolons separates names, and one leading and one trailing comma
        ' are trimmed: ";x;;y," becomes "x,y".
        Dim reg As New Regex("[,;]+")
        dim0 = reg.Replace(dim0, ",")
        If dim0.EndsWith(",") Then
            If dim0.Length = 1 Then
                Return ""
            Else
                dim0 = Mid(dim0, 1, dim0.Length - 1)
            End If
        End If
        If dim0.StartsWith(",") Then
            If dim0.Length = 1 Then
                Return ""
            Else
                dim0 = Mid(dim0, 2, dim0.Length - 1)
            End If
        End If
        ' Names are lowercased and must match [a-z][a-z_\d]* in full. "x1" passes, while "1x" and
        ' "_x" fail because the first match is shorter than the name.
        reg = New Regex("[a-z][a-z_\d]*")
        Dim s() As String = dim0.Split(",")
        For i As Integer = 0 To s.Length - 1
            dim0 = s(i).ToLower
            If reg.Match(dim0).Length <> dim0.Length Then
                Return "关键字[" & key & "]里的变量" & s(i) & "命名有误"
            Else
                ' Repeating a name with the same type is accepted. The OptVar made here carries
                ' only the declared type, which InitConstraintFun copies onto the variable found
                ' in the expressions.
                If mapVar.ContainsKey(dim0) Then
                    If mapVar(dim0).type <> tp Then
                        Return "关键字[" & key & "]里的变量" & s(i) & "有冲突的数据类型"
                    End If
                Else
                    Dim v As New OptVar
                    v.type = tp
                    mapVar.Add(dim0, v)
                End If
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' 获取关键字内所有的代码
    ''' </summary>
    ''' <param name="code"></param>
    ''' <param name="key"></param>
    ''' <returns></returns>
    Private Function GetCode(ByRef code As String, ByRef key As String) As String
        ' The body is the text after "[key]:" up to the next "[", matched case-insensitively, with
        ' key inserted into the pattern unescaped. One occurrence returns its body, none returns
        ' "", and several return "@".
        Dim reg As New Regex("(?i)(?<=\[" & key & "\]:)[^\[]+")
        Try
            Dim ms As MatchCollection = reg.Matches(code)
            If ms.Count = 0 Then
                Return ""
            ElseIf ms.Count = 1 Then
                Return ms(0).Value
            Else
                Return "@"
            End If
        Catch ex As Exception
            Return "@"
        End Try

    End Function

    ''' <summary>
    ''' 检测一个SymMatrix
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    Private Function InitConstraint(ByRef s As String) As OptConstraint
        ' The text is lowercased so symbol names agree with the lowercased declarations.
        ' ClassSymMatrix.Init returns "" on success; on failure its message is written back
        ' through s and Nothing is returned.
        Dim v As New OptConstraint
        v.ptr = New ClassSymMatrix
        s = s.ToLower()
        s = v.ptr.Init(s)
        If s <> "" Then
            Return Nothing
        Else
            Return v
        End If
    End Function

    ''' <summary>
    ''' 初始化最大值表达式
    ''' </summary>
    ''' <param name="code"></param>
    ''' <returns></returns>
    Private Function InitMaxExpress(ByRef code As String) As String
        ' A missing [MaxExpress] section is not an error and leaves maxExpress as Nothing.
        Dim dim0 As String = GetCode(code, "MaxExpress")
        If dim0 = "" Then
            Return dim0
        Else
            Dim te As String = dim0
            maxExpress = InitConstraint(te)
            If maxExpress Is Nothing Then
                ' te now holds the parser's message rather than the original text, because
                ' InitConstraint writes it back.
                Return "[MaxExpress]关键字的表达式有误:" & te
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' 初始化约束
    ''' </summary>
    ''' <param name="code"></param>
    ''' <returns></returns>
    Private Function InitConstraintFun(ByRef code As String) As String
        ' objName gathers every symbol met in constraints and objective, keyed by native address,
        ' and later becomes the new mapVar.
        Dim objName As New Dictionary(Of IntPtr, OptVar)
        Dim c As String = GetCode(code, "Constraint")
        If c <> "" Then
            Dim cs() As String = c.ToLower().Split(";")
            Dim t As String
            Dim rows As Integer
            Dim keyValue As KeyValuePair(Of Integer, LineProgEquation_E)
            Dim listV As New List(Of ClassSymMatrix)
            Dim listType As New List(Of LineProgEquation_E)
            Dim sym As ClassSymMatrix
            For Each k In cs
                ' Empty statements from leading or doubled ';' are skipped.
                If k.Length = 0 Then Continue For
                listV.Clear()
                listType.Clear()
                keyValue = FindSym(k, 0)
                ' The first operator needs text on both sides, so index -1 (none), index 0 (empty
                ' left side) and the last character are rejected.
                If keyValue.Key < 1 Or keyValue.Key + 1 = k.Length Then
                    Return "表达式有误:" & k
                End If
                rows = keyValue.Key
                ' Mid is 1-based, so Mid(k, 1, rows) is the text before the operator at zero-based
                ' index rows.
                t = Mid(k, 1, rows)
                listType.Add(keyValue.Value)
                sym = New ClassSymMatrix
                t = sym.Init(t)
                If t = "" Then
                Else
                    Return "表达式有误:" & k
                End If
                listV.Add(sym)
                ' A chain such as "0&x&5" (0 <= x <= 5) yields parts 0, x and 5 with operators &
                ' and &; no later operator may be the last character.
                keyValue = FindSym(k, rows + 1)
                Do While keyValue.Key <> -1
                    If keyValue.Key + 1 <> k.Length Then
                    Else
                        Return "表达式有误:" & k
                    End If
                    t = Mid(k, rows + 2, keyValue.Key - rows - 1)
                    listType.Add(keyValue.Value)
                    sym = New ClassSymMatrix
                    t = sym.Init(t)
                    If t = "" Then
                    Else
                        Return "表达式有误:" & k
                    End If
                    listV.Add(sym)
                    rows = keyValue.Key
                    keyValue = FindSym(k, rows + 1)
                Loop
                ' The text after the last operator is the final part, giving one more part than
                ' operators.
                t = Mid(k, rows + 2, k.Length - rows - 1)
                sym = New ClassSymMatrix
                t = sym.Init(t)
                If t = "" Then
                Else
                    Return "表达式有误:" & k
                End If
                listV.Add(sym)
                ' Each adjacent pair becomes one constraint. For =, < and <= the left side minus
                ' the right side is compared with zero; for > and >= the sides are swapped and the
                ' relation becomes < or <=. So "0&x&5" gives 0-x <= 0 and x-5 <= 0.
                For i As Integer = 0 To listType.Count - 1
                    Dim op As New OptConstraint
                    op.ptr = New ClassSymMatrix
                    op.ptr.rowNum = 1
                    op.ptr.colNum = 1
                    Dim p0 As ClassSymMatrix = listV(i)
                    Dim p1 As ClassSymMatrix = listV(i + 1)
                    Dim tp As LineProgEquation_E = listType(i)
                    If tp = LineProgEquation_E.Equal_E Then
                        op.ptr.ptr = sym_sameTwoFun(p0.ptr, p1.ptr, SymExpressType_E.Sub_E)
                        op.type = LineProgEquation_E.Equal_E
                    ElseIf tp = LineProgEquation_E.Less_E Then
                        op.ptr.ptr = sym_sameTwoFun(p0.ptr, p1.ptr, SymExpressType_E.Sub_E)
                        op.type = LineProgEquation_E.Less_E
                    ElseIf tp = LineProgEquation_E.LessEqual_E Then
                        op.ptr.ptr = sym_sameTwoFun(p0.ptr, p1.ptr, SymExpressType_E.Sub_E)
                        op.type = LineProgEquation_E.LessEqual_E
                    ElseIf tp = LineProgEquation_E.Greater_E Then
                        op.ptr.ptr = sym_sameTwoFun(p1.ptr, p0.ptr, SymExpressType_E.Sub_E)
                        op.type = LineProgEquation_E.Less_E
                    ElseIf tp = LineProgEquation_E.GreaterEqual_E Then
                        op.ptr.ptr = sym_sameTwoFun(p1.ptr, p0.ptr, SymExpressType_E.Sub_E)
                        op.type = LineProgEquation_E.LessEqual_E
                    End If
                    ' GetAllVar registers the constraint's variables. A constant relation that
                    ' holds comes back with ptr cleared and is not added; one that fails rejects
                    ' the statement.
                    t = op.GetAllVar(objName)
                    If t = "" Then
                        If op.ptr IsNot Nothing Then allConstraint.Add(op)
                    Else
                        Return "表达式有误:" & k
                    End If
                Next
            Next
        End If
        ' A constant objective keeps the default LessEqual_E type, so it is rejected when its
        ' value is above 1e-16 and otherwise kept with ptr cleared.
        If maxExpress IsNot Nothing Then
            If maxExpress.GetAllVar(objName) <> "" Then
                Return "[MaxExpress]定义的表达式没有意义"
            End If
        End If
        ' A model whose expressions contain no variables is rejected.
        If objName.Count = 0 Then
            Return "当前问题无意义,没有任何变量需要被求解"
        Else
            ' Variables are re-keyed by their native names and default to Float_E. Each declared
            ' name must appear in some expression and passes on its type; names used but never
            ' declared stay float.
            Dim newMap As New Dictionary(Of String, OptVar)
            For Each kv In objName
                kv.Value.type = LineProgVar_E.Float_E
                newMap.Add(kv.Value.name, kv.Value)
            Next
            For Each kv In mapVar
                If newMap.ContainsKey(kv.Key) = False Then
                    Return "变量" & kv.Key & "没有在任何表达式里进行体现"
                Else
                    newMap(kv.Key).type = kv.Value.type
                End If
            Next
            ' mapVar now holds OptVars with native pointers, which CheckConstraint and the solvers
            ' need.
            mapVar = newMap
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Finds the earliest relation character at or after startIndex among &lt;, &gt;, =, # (&gt;=)
    ''' and &amp; (&lt;=), returning its zero-based index and relation type, or -1 when none is
    ''' found.
    ''' </summary>
    Private Function FindSym(ByRef s As String, startIndex As Integer) As KeyValuePair(Of Integer, LineProgEquation_E)
        Dim findIndex As Integer = s.IndexOf("<", startIndex)
        Dim foundSym As LineProgEquation_E = LineProgEquation_E.Less_E
        Dim sym() As String = {">", "=", "#", "&"}
        Dim tp() As LineProgEquation_E = {LineProgEquation_E.Greater_E, LineProgEquation_E.Equal_E, LineProgEquation_E.GreaterEqual_E, LineProgEquation_E.LessEqual_E}
        For i As Integer = 0 To sym.Length - 1
            Dim dim0 As Integer = s.IndexOf(sym(i), startIndex)
            If dim0 <> -1 Then
                If findIndex = -1 Or dim0 < findIndex Then
                    findIndex = dim0
                    foundSym = tp(i)
                End If
            End If
        Next
        Return New KeyValuePair(Of Integer, LineProgEquation_E)(findIndex, foundSym)
    End Function

    ''' <summary>
    ''' 求解方程组
    ''' </summary>
    ''' <returns></returns>
    Public Function SolveLineEqu() As String

        ' CheckConstraint supplies bounds and linear forms and removes single-variable
        ' constraints. Each remaining constraint must be linear, since its express is read below.
        ' Its relation type is not consulted, so every row is treated as an equation.
        Dim ret As String = CheckConstraint()
        If ret <> "" Then
            Return ret
        End If
        ' key maps a variable index to its column in the reduced system. Variables whose bounds
        ' lie within 1e-14 are fixed at pMin and marked -1.
        Dim key(mapVar.Count) As Integer
        Dim cu As Integer = 0
        For i As Integer = 0 To pMin_.Length - 1
            If pMax_(i) - pMin_(i) < 1e-14 Then
                listVar_(i).var.value = pMin_(i)
                key(i) = -1
            Else
                key(i) = cu
                cu += 1
            End If
        Next
        ' With no constraints left, only the fixed values are set.
        If allConstraint.Count = 0 Then

        Else
            Dim matrixA(0, 0) As Double
            Dim matrixB(0) As Double
            Dim outP(0) As Double
            Dim rows As Integer = allConstraint.Count - 1
            ReDim matrixA(rows, cu - 1)
            ReDim matrixB(rows)
            ReDim outP(cu - 1)
            Dim dim0 As Integer = 0
            Dim dim1 As Integer = 0
            For Each c In allConstraint
                ' Each row starts from the constraint's constant, and fixed variables move to the
                ' right side: 2x+3y = 10 with y fixed at 2 gives 2x = 4.
                matrixB(dim1) = c.express.constant
                For Each kv In c.express.mapExpress
                    dim0 = key(kv.Key.GetId1)
                    If dim0 = -1 Then
                        matrixB(dim1) -= kv.Key.value * kv.Value
                    Else
                        matrixA(dim1, dim0) = kv.Value
                    End If
                Next
                dim1 += 1
            Next
            rows += 1
            ' The arrays are passed through their first elements, and .NET stores matrixA in
            ' row-major order. Results in outP are copied back to the free variables by column.
            math_solveLineEqu(matrixA(0, 0), rows, outP.Length, matrixB(0), rows, 1, outP(0))
            For Each kv In mapVar
                dim0 = key(kv.Value.index)
                If dim0 <> -1 Then
                    kv.Value.var.value = outP(dim0)
                End If
            Next
        End If
        ' Results list the variables in sorted order.
        Dim s As New StringBuilder
        s.AppendLine("求解成功: ")
        For Each v In listVar_
            s.AppendLine(v.name & " = " & v.var.value.ToString)
        Next
        Return s.ToString
    End Function

    ''' <summary>
    ''' 调用simplex求解线性规划
    ''' </summary>
    ''' <returns></returns>
    Public Function SolveLineProg(ByRef isOK As Boolean) As String
        ' If constraints remain and any variable is integer or binary, isOK is set False and "" is
        ' returned, so the caller can take another route.
        Dim ret As String = CheckConstraint()
        If ret <> "" Then
            Return ret
        End If
        If allConstraint.Count <> 0 Then
            If AllVarIsFloat() = False Then
                isOK = False
                Return ""
            End If
        End If
        ' map is indexed by the sorted variable index, matching the bound arrays.
        Dim map(mapVar.Count - 1) As LineProgVar
        For Each kv In mapVar
            map(kv.Value.index) = kv.Value.var
        Next
        Dim solver As New LineProgSolver
        ' The simplex path reads maxExpress and its linear form, so an objective must exist.
        solver.SetMaxEpress(maxExpress.express)
        For Each kv In allConstraint
            ' Strict < is relaxed to <= for the simplex solver.
            If kv.type = LineProgEquation_E.Less_E Then
                solver.AddConstraint(kv.express, LineProgEquation_E.LessEqual_E)
            Else
                solver.AddConstraint(kv.express, kv.express.type)
            End If
        Next
        ' Bounds become extra rows: a fixed variable as x = value, a finite upper bound as x <=
        ' pMax, and a finite lower bound as -x <= -pMin. Limits beyond ±1e100, including the
        ' initial Double range limits, add no row.
        For i As Integer = 0 To pMax_.Count - 1
            Dim var As LineProgVar = map(i)
            If pMax_(i) - pMin_(i) < 1e-14 Then
                Dim equ As New LineProgExpress
                equ.type = LineProgEquation_E.Equal_E
                equ.constant = pMax_(i)
                equ.mapExpress.Add(var, 1)
                solver.AddConstraint(equ, equ.type)
            Else
                If pMax_(i) < 1e+100 Then
                    Dim le As New LineProgExpress
                    le.type = LineProgEquation_E.LessEqual_E
                    le.constant = pMax_(i)
                    le.mapExpress.Add(var, 1)
                    solver.AddConstraint(le, le.type)
                End If
                If pMin_(i) > -1e+100 Then
                    Dim le As New LineProgExpress
                    le.type = LineProgEquation_E.LessEqual_E
                    le.constant = -pMin_(i)
                    le.mapExpress.Add(var, -1)
                    solver.AddConstraint(le, le.type)
                End If
            End If
        Next
        ' isOK True marks the result text as final. It turns False only when the user accepts the
        ' offer to search for an approximate solution.
        isOK = True
        Dim dim0 As LineProgResType_E = solver.Solve
        If dim0 = LineProgResType_E.NoSolution_E Then
            If MessageBox.Show("当前无解,是否启用优化寻找一个近似解?", "无解", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                isOK = False
            End If
            Return "当前无解"
        ElseIf dim0 = LineProgResType_E.NoBoundary_E Then
            Return "当前问题解无界"
        ElseIf dim0 = LineProgResType_E.BestSolution_E Then
            Dim s As New StringBuilder
            ' Variable values are read from the LineProgVar objects after Solve.
            s.AppendLine("求解成功: MaxExpress = " & maxExpress.express.CalcExpress.ToString)
            For Each v In listVar_
                s.AppendLine(v.name & " = " & v.var.value.ToString)
            Next
            Return s.ToString
        Else
            If MessageBox.Show("当前求解失败,是否启用优化寻找一个近似解?", "无解", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                isOK = False
            End If
            Return "求解失败"
        End If
    End Function


    ''' <summary>
    ''' 调用quadprog求解二次规划
    ''' </summary>
    ''' <returns></returns>
    Public Function SolveQuadProg(ByRef isOK As Boolean) As String
        ' CheckConstraint is not called; allConstraint is used as it stands. The arrays get one
        ' slot more than the constraint count, so index 0 exists even with no constraints.
        Dim address(0) As ULong
        Dim equ(0) As LineProgEquation_E
        Dim rows As Integer = allConstraint.Count
        ReDim address(rows), equ(rows)
        Dim ti As Integer = 0
        For Each c In allConstraint
            address(ti) = allConstraint(ti).ptr.ptr.ToInt64
            equ(ti) = allConstraint(ti).type
            ti += 1
        Next
        isOK = True
        Dim ret As LineProgResType_E
        ' The objective's pointer is Nothing when GetAllVar found it constant, and the native
        ' solver then gets no objective; maxExpress itself must exist.
        If maxExpress.ptr Is Nothing Then
            ret = quadProg_solveSym(address(0), equ(0), rows, Nothing)
        Else
            ret = quadProg_solveSym(address(0), equ(0), rows, maxExpress.ptr.ptr)
        End If
        If ret = LineProgResType_E.BestSolution_E Then
            Dim s As New StringBuilder
            s.AppendLine("求解成功!")
            If maxExpress.ptr IsNot Nothing Then
                s.AppendLine("目标最大值: " & maxExpress.ptr.CalcExpress.ToString)
            End If
            s.AppendLine("求解参数:")
            ' Values are read back from the native symbols and listed in mapVar order.
            For Each kv In mapVar
                s.Append(kv.Key)
                s.Append(" = ")
                s.AppendLine(sym_getBaseSymValue(kv.Value.ptr).ToString)
            Next
            Return s.ToString
        End If
        Return "求解失败,请检查模型参数"
    End Function

    ''' <summary>
    ''' 开启优化窗口, 使用启发式算法求解
    ''' </summary>
    ''' <returns></returns>
    Public Function SolveByOpt(ByRef vMain As FormNumber) As String
        ' CheckConstraint supplies variable order and bounds, and the penalty function is
        ' generated next; text not starting with "Public" is passed back as a message.
        Dim dim0 As String = CheckConstraint()
        If dim0 <> "" Then
            Return dim0
        End If
        dim0 = GetNlinSolverCode()
        If dim0.StartsWith("Public") = False Then
            Return dim0
        End If
        ' resetMaxMin tightens bounds from the linear inequalities before open bounds are replaced
        ' by finite ones.
        resetMaxMin()
        ' Limits beyond ±1e100 become finite. If both are open, the range is [-1e4, 1e4]. If only
        ' the lower is open, pMin = -1e4 when pMax > -1, else 1e4·pMax, so pMax = -3 gives -30000.
        ' If only the upper is open, pMax = 1e4 when pMin < 1, else 1e4·pMin, so pMin = 2 gives
        ' 20000.
        For t As Integer = 0 To pMin_.Length - 1
            If pMin_(t) < -1e+100 Then
                If pMax_(t) > 1e+100 Then
                    pMax_(t) = 1e+4
                    pMin_(t) = -pMax_(t)
                ElseIf pMax_(t) > -1 Then
                    pMin_(t) = -1e+4
                Else
                    pMin_(t) = 1e+4 * pMax_(t)
                End If
            ElseIf pMax_(t) > 1e+100 Then
                If pMin_(t) < 1 Then
                    pMax_(t) = 1e+4
                Else
                    pMax_(t) = pMin_(t) * 1e+4
                End If
            End If
        Next
        ' The bounds are registered as pmin and pmax, the names the combo boxes below refer to.
        vMain.AddMatrix(pMin_, "pmin")
        vMain.AddMatrix(pMax_, "pmax")
        Dim form As New FormRCSolver
        form.setForm(vMain)
        form.RichTextBox_code.Text = dim0
        ' normCode_ was filled by GetNlinSolverCode above, so this must follow that call.
        form.normCode = normCode_
        For Each v In listVar_
            form.varName.Add(v.name)
        Next
        form.ComboBox_VarSize.Enabled = False
        form.setForm(vMain)
        form.ColorCode()
        form.Show()
        ' The variable count equals pMax_.Length, one entry per sorted variable.
        form.ComboBox_VarSize.Text = pMax_.Length.ToString
        form.ComboBox_MaxVar.Text = "pmax"
        form.ComboBox_MinVar.Text = "pmin"
        Return "开启优化窗口,使用启发式算法求解."
    End Function

    ''' <summary>
    ''' Appends "1" until no model variable matches case-insensitively: "var" becomes "var1", or
    ''' "var11" if var1 also exists. This stops generated locals from clashing with model variables,
    ''' and the casing of s is kept.
    ''' </summary>
    Private Function GetSignleVar(s As String) As String
        Dim isOK As Boolean = True
        Dim dim0 As String = s.ToLower(), dim1 As String = s
        While (True)
            isOK = True
            For Each kv In mapVar
                If kv.Key.ToLower = dim0 Then
                    isOK = False
                    Exit For
                End If
            Next
            If isOK = True Then Exit While
            dim1 &= "1"
            dim0 &= "1"
        End While
        Return dim1
    End Function

    ''' <summary>
    ''' Writes VB source for TargetFun, a value to minimize made of minus the objective plus squared
    ''' constraint violations. The NormVar and ProgMaxExpress code goes to normCode_ instead of the
    ''' return value.
    ''' </summary>
    Private Function GetNlinSolverCode() As String
        Dim s As New StringBuilder
        Dim findBin As Boolean = False
        Dim dim0 As String = GetSignleVar("var")
        s.AppendLine("Public Function TargetFun(ByRef " & dim0 & "() As Double, ByRef " & GetSignleVar("obj") & " As List(Of Object)) As Double")
        For Each var In listVar_
            ' Each model variable becomes a local read from the parameter array at its sorted
            ' index.
            s.AppendLine("  Dim " & var.name & " As Double = " & dim0 & "(" & var.index.ToString & ")")
            If var.type = LineProgVar_E.Binary_E Then
                findBin = True
            ElseIf var.type = LineProgVar_E.Integer_E Then
                findBin = True
            End If
        Next
        ' The weight damp (1e9) is used when there is an objective or any inequality. A pure
        ' equation system without objective just sums squared residuals, and since no inequality
        ' exists then, the undeclared damp is never referenced.
        Dim useDamp As Boolean = False
        If maxExpress IsNot Nothing Then
            useDamp = True
        Else
            For Each con In allConstraint
                If con.type <> LineProgEquation_E.Equal_E Then
                    useDamp = True
                    Exit For
                End If
            Next
        End If
        Dim f As String = GetSignleVar("y")
        Dim t0 As String = GetSignleVar("f")
        Dim damp As String = GetSignleVar("damp")
        s.AppendLine("  Dim " & t0 & " As Double = 0")
        If useDamp Then
            s.AppendLine("  Dim " & damp & " As Double = 1e9")
        End If
        s.AppendLine("")
        If maxExpress Is Nothing Then
            s.AppendLine("  Dim " & f & " As Double  = 0")
        Else
            ' The objective is negated because TargetFun is minimized while MaxExpress is
            ' maximized.
            s.AppendLine("  Dim " & f & " As Double = -(" & GetShortFunctionExpress(maxExpress.ptr.GetExpress(0, 0)) & ")")
        End If
        s.AppendLine("")
        For Each con In allConstraint
            ' Nonlinear constraints have no linear form and are written from their symbolic text.
            ' Linear ones are written as left side minus constant, so t0 is zero on the boundary;
            ' a negative constant is written as "+|c|", so constant -3 gives "…+3".
            If con.express Is Nothing Then
                s.AppendLine("  " & t0 & "=" & GetShortFunctionExpress(con.ptr.GetExpress(0, 0)))
            ElseIf con.express.constant < 0 Then
                s.AppendLine("  " & t0 & "=" & con.express.GetStrExpress(False) & "+" & Math.Abs(con.express.constant).ToString)
            Else
                s.AppendLine("  " & t0 & "=" & con.express.GetStrExpress(False) & "-" & con.express.constant.ToString)
            End If
            ' Equations add the squared residual, and less-than forms add only positive residuals
            ' through Max(t0,0); residual 0.5 on x <= 5 adds 1e9·0.25. Other types use Min(t0,0).
            If con.type = LineProgEquation_E.Equal_E Then
                If useDamp Then
                    s.AppendLine("  " & f & " += " & damp & "*" & t0 & "^2")
                Else
                    s.AppendLine("  " & f & " += " & t0 & "^2")
                End If
            ElseIf con.type = LineProgEquation_E.Less_E Or con.type = LineProgEquation_E.LessEqual_E Then
                s.AppendLine("  " & f & " += " & damp & "*Max(" & t0 & ", 0)^2")
            Else
                s.AppendLine("  " & f & " += " & damp & "*Min(" & t0 & ", 0)^2")
            End If
        Next
        s.AppendLine("  Return " & f)
        s.AppendLine("End Function")
        Dim st As New StringBuilder()
        ' NormVar is generated only when some variable is integer or binary: binary entries go
        ' through BinFun and integer entries are rounded, each addressed by index.
        If findBin Then
            st.AppendLine("Public Sub NormVar(ByRef var() As Double, ByRef obj As List(Of Object))")
            For Each kv In mapVar
                If kv.Value.type = LineProgVar_E.Binary_E Then
                    Dim item As String = "var(" & kv.Value.index.ToString & ")"
                    st.AppendLine("  " & item & "= BinFun(" & item & ")")
                ElseIf kv.Value.type = LineProgVar_E.Integer_E Then
                    Dim item As String = "var(" & kv.Value.index.ToString & ")"
                    st.AppendLine("  " & item & "= Round(" & item & ")")
                End If
            Next
            st.AppendLine("End Sub")
        End If
        ' ProgMaxExpress returns the objective's value for a given variable array.
        If maxExpress IsNot Nothing Then
            st.AppendLine("Public Function ProgMaxExpress(ByRef " & dim0 & "() As Double) As Double")
            For Each t In listVar_
                st.AppendLine("  Dim " & t.name & " As Double = " & dim0 & "(" & t.index.ToString & ")")
            Next
            st.AppendLine("  Return " & GetShortFunctionExpress(maxExpress.ptr.GetExpress(0, 0)))
            st.AppendLine("End Function")
        End If
        normCode_ = st.ToString
        Return s.ToString
    End Function

    ''' <summary>
    ''' 如果a的名字先与b,返回true 
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <returns></returns>
    Public Function CompareName(ByRef a As String, ByRef b As String) As Boolean
        ' Returns True when a sorts before or equal to b, judged first by the leading letter run.
        ' Runs of different length are compared as strings ("ab" before "x1"). With equal run
        ' lengths the shorter name comes first ("x2" before "x10"). Equal lengths compare the
        ' runs, then numeric tails as numbers ("x10" before "x11"), and otherwise as strings.
        Dim reg As New Regex("[a-zA-Z_]+")
        If reg.IsMatch(a) And reg.IsMatch(b) Then
            Dim t0 As Match = reg.Match(a)
            Dim t1 As Match = reg.Match(b)
            If t0.Index = 0 And t1.Index = 0 Then
                If t0.Length = t1.Length Then
                    If a.Length < b.Length Then
                        Return True
                    ElseIf a.Length > b.Length Then
                        Return False
                    Else
                        Dim rows As Integer = t0.Value.CompareTo(t1.Value)
                        If rows < 0 Then
                            Return True
                        ElseIf rows > 0 Then
                            Return False
                        Else
                            If t0.Length < a.Length Then
                                Dim tailA As String = Mid(a, t0.Length + 1, a.Length - t0.Length)
                                Dim tailB As String = Mid(b, t1.Length + 1, b.Length - t1.Length)
                                Dim v0, v1 As Integer
                                If Integer.TryParse(tailA, v0) And Integer.TryParse(tailB, v1) Then
                                    Return v0 < v1
                                Else
                                    Return tailA.CompareTo(tailB) <= 0
                                End If
                            Else
                                Return a.CompareTo(b) <= 0
                            End If
                        End If
                    End If
                Else
                    Return t0.Value.CompareTo(t1.Value) <= 0
                End If
            End If
            ' When either letter run does not start at position 0, or a name has no letters, plain
            ' string comparison decides.
            Return a.CompareTo(b) <= 0
        Else
            Return a.CompareTo(b) <= 0
        End If
    End Function
End Class
