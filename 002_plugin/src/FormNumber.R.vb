Imports System.Text.RegularExpressions
Imports plugin.ModuleFun2
Partial Public Class FormNumber
    Inherits Form

    ' Helpers of the commands in Case_r (FormNumber.CaseR.vb), shared by the s commands too.

    ''' <summary>Reads argument k as a number (a literal, a 1×1 matrix or "inf"); shows the error otherwise.</summary>
    Private Function ArgDouble(ByVal s As String, ByVal k As Integer, ByRef v As Double) As Boolean
        If GetDoubleFromVar(s, v) Then Return True
        DispContant("第" & k.ToString & "个参数有误", False)
        Return False
    End Function

    ''' <summary>Reads argument k as text: a symbol gives its first item, anything else stays as typed.</summary>
    Private Function ArgText(ByVal s As String) As String
        Dim i As Integer = GetSymIndex(s)
        If i <> -1 Then Return CStr(SymValue_(i).ArryValue.Item(0))
        Return s
    End Function

    ''' <summary>True when "v op c" holds; op is one of &gt; &lt; &gt;= &lt;= = == &lt;&gt; !=.</summary>
    Private Shared Function CondHolds(ByVal v As Double, ByVal op As String, ByVal c As Double) As Boolean
        Select Case op.Trim
            Case ">" : Return v > c
            Case "<" : Return v < c
            Case ">=" : Return v >= c
            Case "<=" : Return v <= c
            Case "<>", "!=" : Return v <> c
            Case Else : Return v = c
        End Select
    End Function

    Private Function GetCondOp(ByVal op As String, ByVal k As Integer) As String
        op = ArgText(op).Trim
        If Array.IndexOf(New String() {">", "<", ">=", "<=", "=", "==", "<>", "!="}, op) = -1 Then
            DispContant("第" & k.ToString & "个参数应为比较符号(>,<,>=,<=,=,<>)", False)
            Return Nothing
        End If
        Return op
    End Function

    ''' <summary>rand(n[,digits[,seed]]): n uniform numbers in [0,1), rounded to digits decimals.</summary>
    Private Sub Rand(ByVal n0 As String, ByVal digits As String, ByVal seed As String)
        Dim n, d, s As Double
        If Not ArgDouble(n0, 1, n) OrElse Not ArgDouble(digits, 2, d) Then Return
        If n < 1 Then DispContant("第1个参数不能小于1", False) : Return
        Dim r As System.Random
        If seed = "" Then
            r = New System.Random()
        Else
            If Not ArgDouble(seed, 3, s) Then Return
            r = New System.Random(CInt(s))
        End If
        Dim y(CInt(n) - 1) As Double
        For i As Integer = 0 To y.Length - 1
            y(i) = Math.Round(r.NextDouble, Math.Max(0, Math.Min(15, CInt(d))))
        Next
        ShowMatrix(y, 0)
    End Sub

    ''' <summary>randcauchy/randuniform/randnorm/randlognorm/randgamma(a,b[,n]): n numbers of the distribution with parameters a, b.</summary>
    Private Sub RandFun(ByRef arry() As String, ByVal tp As APIFunType_E)
        Dim a, b, n As Double
        n = 1
        If Not ArgDouble(arry(0), 1, a) OrElse Not ArgDouble(arry(1), 2, b) Then Return
        If arry.Length > 2 AndAlso arry(2) <> "" AndAlso Not ArgDouble(arry(2), 3, n) Then Return
        If n < 1 Then DispContant("第3个参数不能小于1", False) : Return
        Dim z(CInt(n) - 1) As Double
        apiFun_randFun(a, b, z(0), z.Length, tp)
        ShowMatrix(z, 0)
    End Sub

    ''' <summary>
    ''' type 1, randlcg: x numbers of the linear congruential generator s = (k s + c) mod m from the
    ''' seed, after discarding the first "times" values; the result is s/m. type 2, randhalton: x
    ''' numbers of the van der Corput/Halton sequence in base k, starting at index start + times.
    ''' </summary>
    Private Sub RandNumber(ByVal k0 As String, ByVal c0 As String, ByVal m0 As String, ByVal start0 As String, ByVal times0 As String, ByVal seed0 As String, ByVal x0 As String, ByVal name As String, ByVal type As Integer)
        Dim k, c, m, st, times, seed, x As Double
        If Not ArgDouble(x0, 1, x) OrElse Not ArgDouble(times0, 2, times) OrElse Not ArgDouble(seed0, 3, seed) OrElse
           Not ArgDouble(k0, 4, k) OrElse Not ArgDouble(m0, 5, m) OrElse Not ArgDouble(c0, 6, c) OrElse Not ArgDouble(start0, 7, st) Then Return
        If x < 1 Then DispContant("第1个参数不能小于1", False) : Return
        If m < 1 OrElse times < 0 Then DispContant("参数范围有误", False) : Return
        Dim y(CInt(x) - 1, 0) As Double
        If type = 1 Then
            Dim s As Decimal = CDec(seed) Mod CDec(m)
            Dim kk As Decimal = CDec(k), cc As Decimal = CDec(c), mm As Decimal = CDec(m)
            For i As Integer = 0 To CInt(times) + y.Length - 1
                s = (kk * s + cc) Mod mm
                If s < 0 Then s += mm
                If i >= times Then y(i - CInt(times), 0) = CDbl(s) / m
            Next
        Else
            If k < 2 Then DispContant("基数不能小于2", False) : Return
            For i As Integer = 0 To y.Length - 1
                Dim idx As Long = CLng(st + times) + i, f As Double = 1, r As Double = 0
                While idx > 0
                    f /= k
                    r += f * (idx Mod CLng(k))
                    idx \= CLng(k)
                End While
                y(i, 0) = r
            Next
        End If
        ShowMatrix(y, name)
    End Sub

    ''' <summary>
    ''' randshuff(x,seed[,prob[,times]]): shuffles matrix x in place by seeded swaps (each element is
    ''' swapped with probability prob, times passes); randshuffinv replays the same swaps backwards
    ''' and so restores the order.
    ''' </summary>
    Private Sub RandShuffle(ByVal x As String, ByVal times0 As String, ByVal seed0 As String, ByVal prob0 As String, ByVal forward As Boolean)
        Dim m As Matrix = Nothing, times, seed, prob As Double
        If GetMatrixFromVar(x, 1, m) = False OrElse Not ArgDouble(seed0, 2, seed) OrElse Not ArgDouble(prob0, 3, prob) OrElse Not ArgDouble(times0, 4, times) Then Return
        Dim v() As Double = CopyArry2DTo1D(m.K1)
        Dim r As New System.Random(CInt(seed))
        Dim swaps As New List(Of Integer)
        For t As Integer = 1 To CInt(times)
            For i As Integer = 0 To v.Length - 1
                Dim j As Integer = r.Next(v.Length)
                If r.NextDouble < prob Then swaps.Add(i) : swaps.Add(j)
            Next
        Next
        Dim order As IEnumerable(Of Integer) = Enumerable.Range(0, swaps.Count \ 2)
        If Not forward Then order = order.Reverse
        For Each p As Integer In order
            Dim a As Integer = swaps(2 * p), b As Integer = swaps(2 * p + 1)
            Dim t As Double = v(a) : v(a) = v(b) : v(b) = t
        Next
        Dim k(m.K1.GetLength(0) - 1, m.K1.GetLength(1) - 1) As Double
        Copy1DTo2D(v, k.GetLength(0), k)
        ShowMatrix(k, x)
    End Sub

    ''' <summary>rangecount(x[,min],max): how many elements of x lie in [min,max].</summary>
    Private Sub RangeCount(ByVal x As String, ByVal a0 As String, ByVal b0 As String)
        Dim m As Matrix = Nothing, a, b As Double
        If GetMatrixFromVar(x, 1, m) = False OrElse Not ArgDouble(a0, 2, a) OrElse Not ArgDouble(b0, 3, b) Then Return
        Dim cnt As Integer = 0
        For Each v As Double In m.K1
            If v >= a AndAlso v <= b Then cnt += 1
        Next
        ShowMatrix(CDbl(cnt), 0)
    End Sub

    ''' <summary>readtext(file): the text of a file as a symbol.</summary>
    Private Sub ReadText(ByVal f As String)
        f = ArgText(f)
        If Not IO.File.Exists(f) Then DispContant("文件不存在:" & f, False) : Return
        ShowSym(IO.File.ReadAllText(f, System.Text.Encoding.Default), 0)
    End Sub

    ''' <summary>
    ''' readsymvectorincol(file[,col[,first[,last]]]) / readsymvectorinrow(file[,row[,first[,last]]]):
    ''' the fields (split at tabs, commas and blanks) of one column over lines first..last, or of one
    ''' line over fields first..last, as a symbol vector. Counts are 1-based; an empty last means to the end.
    ''' </summary>
    Private Sub ReadSymVector(ByVal f As String, ByVal first0 As String, ByVal last0 As String, ByVal index0 As String, ByVal inCol As Boolean)
        f = ArgText(f)
        If Not IO.File.Exists(f) Then DispContant("文件不存在:" & f, False) : Return
        Dim first, last, index As Double
        If Not ArgDouble(index0, 2, index) OrElse Not ArgDouble(first0, 3, first) Then Return
        If last0 <> "" AndAlso Not ArgDouble(last0, 4, last) Then Return
        Dim lines() As String = IO.File.ReadAllLines(f, System.Text.Encoding.Default)
        Dim sep() As Char = {vbTab(0), ","c, " "c}
        Dim ret As New List(Of String)
        If inCol Then
            Dim e As Integer = If(last0 = "", lines.Length, CInt(Math.Min(last, lines.Length)))
            For i As Integer = CInt(first) - 1 To e - 1
                Dim fs() As String = lines(i).Split(sep, StringSplitOptions.RemoveEmptyEntries)
                If index >= 1 AndAlso index <= fs.Length Then ret.Add(fs(CInt(index) - 1))
            Next
        ElseIf index >= 1 AndAlso index <= lines.Length Then
            Dim fs() As String = lines(CInt(index) - 1).Split(sep, StringSplitOptions.RemoveEmptyEntries)
            Dim e As Integer = If(last0 = "", fs.Length, CInt(Math.Min(last, fs.Length)))
            For i As Integer = CInt(first) - 1 To e - 1
                ret.Add(fs(i))
            Next
        End If
        If ret.Count = 0 Then DispContant("没有读到数据", False) : Return
        ShowSym(ret, 0)
    End Sub

    ''' <summary>regularexpressionfind(text,pattern[,split]): all matches of pattern in text, joined by split ("\n" is a line break).</summary>
    Private Sub RegularExpressionFind(ByVal text As String, ByVal pattern As String, ByVal split As String)
        text = ArgText(text)
        pattern = ArgText(pattern)
        split = ArgText(split).Replace("\n", vbCrLf).Replace("\t", vbTab)
        Dim ms As MatchCollection
        Try
            ms = Regex.Matches(text, pattern)
        Catch ex As ArgumentException
            DispContant("正则表达式有误:" & ex.Message, False)
            Return
        End Try
        ShowSym(String.Join(split, ms.Cast(Of Match).Select(Function(x) x.Value)), 0)
    End Sub

    ''' <summary>removebycol(x,col,op,value): x without the rows whose column col (1-based) satisfies "op value"; x is replaced.</summary>
    Private Sub RemoveByCol(ByVal x As String, ByVal col0 As String, ByVal op As String, ByVal v0 As String)
        Dim m As Matrix = Nothing, col, v As Double
        If GetMatrixFromVar(x, 1, m) = False OrElse Not ArgDouble(col0, 2, col) Then Return
        op = GetCondOp(op, 3)
        If op Is Nothing OrElse Not ArgDouble(v0, 4, v) Then Return
        Dim rows As Integer = m.K1.GetLength(0), cols As Integer = m.K1.GetLength(1)
        If col < 1 OrElse col > cols Then DispContant("第2个参数超出列数", False) : Return
        Dim keep As New List(Of Integer)
        For i As Integer = 0 To rows - 1
            If Not CondHolds(m.K1(i, CInt(col) - 1), op, v) Then keep.Add(i)
        Next
        If keep.Count = 0 Then DispContant("所有行都被删除", False) : Return
        Dim k(keep.Count - 1, cols - 1) As Double
        For i As Integer = 0 To keep.Count - 1
            For j As Integer = 0 To cols - 1
                k(i, j) = m.K1(keep(i), j)
            Next
        Next
        ShowMatrix(k, x)
    End Sub

    ''' <summary>Elements of x that satisfy "op value" become newValue; the result goes to name.</summary>
    Private Function ReplaceWhere(ByVal x As String, ByVal op As String, ByVal v0 As String, ByVal nv0 As String, ByVal name As String) As Boolean
        Dim m As Matrix = Nothing, v, nv As Double
        If GetMatrixFromVar(x, 1, m) = False Then Return False
        op = GetCondOp(op, 2)
        If op Is Nothing OrElse Not ArgDouble(v0, 3, v) OrElse Not ArgDouble(nv0, 4, nv) Then Return False
        Dim k(,) As Double = CType(m.K1.Clone, Double(,))
        For i As Integer = 0 To k.GetLength(0) - 1
            For j As Integer = 0 To k.GetLength(1) - 1
                If CondHolds(k(i, j), op, v) Then k(i, j) = nv
            Next
        Next
        ShowMatrix(k, name)
        Return True
    End Function

    ''' <summary>replacebycondition(x,op,value,new): x is changed in place.</summary>
    Private Sub ReplaceByCondition(ByVal x As String, ByVal op As String, ByVal v0 As String, ByVal nv0 As String)
        ReplaceWhere(x, op, v0, nv0, x)
    End Sub

    ''' <summary>setdatabycondition(x,op,value,new): the changed copy of x goes to name.</summary>
    Private Sub SetDataByCondition(ByVal x As String, ByVal op As String, ByVal v0 As String, ByVal nv0 As String, ByVal name As String)
        ReplaceWhere(x, op, v0, nv0, name)
    End Sub

    ''' <summary>replacerect(x,y[,row[,col]]): matrix y is written into x from (row,col), 1-based, default 1; x is changed in place.</summary>
    Private Sub ReplaceRect(ByVal x As String, ByVal y As String, ByVal r0 As String, ByVal c0 As String)
        Dim mx As Matrix = Nothing, my As Matrix = Nothing, r, c As Double
        r = 1 : c = 1
        If GetMatrixFromVar(x, 1, mx) = False OrElse GetMatrixFromVar(y, 2, my) = False Then Return
        If r0 <> "" AndAlso Not ArgDouble(r0, 3, r) Then Return
        If c0 <> "" AndAlso Not ArgDouble(c0, 4, c) Then Return
        Dim k(,) As Double = CType(mx.K1.Clone, Double(,))
        If r < 1 OrElse c < 1 OrElse r - 1 + my.K1.GetLength(0) > k.GetLength(0) OrElse c - 1 + my.K1.GetLength(1) > k.GetLength(1) Then
            DispContant("第2个参数超出第1个参数的范围", False) : Return
        End If
        For i As Integer = 0 To my.K1.GetLength(0) - 1
            For j As Integer = 0 To my.K1.GetLength(1) - 1
                k(CInt(r) - 1 + i, CInt(c) - 1 + j) = my.K1(i, j)
            Next
        Next
        ShowMatrix(k, x)
    End Sub

    ''' <summary>reverse(x): the elements of x in reverse order (ModuleFun.Reverse).</summary>
    Private Overloads Sub Reverse(ByVal x As String, ByVal name As String)
        Dim m As Matrix = Nothing
        If GetMatrixFromVar(x, 1, m) = False Then Return
        Dim k(0, 0) As Double
        ModuleFun.Reverse(m.K1, k)
        ShowMatrix(k, name)
    End Sub

    ''' <summary>runfile(file): opens the file with the program the system associates with it.</summary>
    Private Sub RunFile(ByVal f As String)
        f = ArgText(f)
        Try
            Process.Start(New ProcessStartInfo(f) With {.UseShellExecute = True})
        Catch ex As Exception
            DispContant("打开文件出错:" & ex.Message, False)
        End Try
    End Sub

    ''' <summary>Arguments 3.. of a call: numbers become Double, symbols their text, object variables their object.</summary>
    Private Function CallArgs(ByRef arry() As String, ByVal start As Integer) As Object()
        Dim ret As New List(Of Object)
        For i As Integer = start To arry.Length - 1
            Dim d As Double, oi As Integer = GetObjIndex(arry(i))
            If oi <> -1 Then
                ret.Add(ObjVar_(oi).Value)
            ElseIf GetDoubleFromVar(arry(i), d) Then
                ret.Add(d)
            Else
                ret.Add(ArgText(arry(i)))
            End If
        Next
        Return ret.ToArray
    End Function

    Private Sub ShowCallResult(ByVal r As Object)
        If r Is Nothing Then Return
        If TypeOf r Is String Then
            ShowSym(CStr(r), 0)
        ElseIf TypeOf r Is Boolean Then
            ShowMatrix(CBool(r), 0)
        ElseIf IsNumeric(r) Then
            ShowMatrix(CDbl(r), 0)
        Else
            ShowObject(r, 0)
        End If
    End Sub

    ''' <summary>
    ''' CreateObject of the COM commands: a class of the loaded assemblies whose ProgId attribute or
    ''' full name is progId (so a stand-in class plugs in by its ProgId), else the system's COM object.
    ''' </summary>
    Private Shared Function CreateObject(ByVal progId As String) As Object
        For Each a As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies
            Dim t As Type = a.GetType(progId, False, True)
            If t IsNot Nothing Then Return Activator.CreateInstance(t)
        Next
        For Each a As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies
            If a.IsDynamic Then Continue For
            Dim ts() As Type
            Try
                ts = a.GetExportedTypes
            Catch ex As Exception
                Continue For
            End Try
            For Each t As Type In ts
                Dim pa = TryCast(Attribute.GetCustomAttribute(t, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)
                If pa IsNot Nothing AndAlso String.Equals(pa.Value, progId, StringComparison.OrdinalIgnoreCase) Then Return Activator.CreateInstance(t)
            Next
        Next
        Return Interaction.CreateObject(progId)
    End Function

    ''' <summary>runcomfunction(progid,method,args...): creates the object by its ProgId and calls the method.</summary>
    Private Sub RunCOMFunction(ByRef arry() As String)
        Try
            ShowCallResult(CallByName(CreateObject(ArgText(arry(0))), ArgText(arry(1)), CallType.Method, CallArgs(arry, 2)))
        Catch ex As Exception
            DispContant("运行出错:" & If(ex.InnerException, ex).Message, False)
        End Try
    End Sub

    ''' <summary>runobjfunction(obj,method,args...): calls a method of an object variable.</summary>
    Private Sub RunObjFunction(ByRef arry() As String, ByRef e As KeyEventArgs)
        Dim i As Integer = GetObjIndex(arry(0))
        If i = -1 Then DispContant("第1个参数不是对象变量", False) : Return
        Try
            ShowCallResult(CallByName(ObjVar_(i).Value, ArgText(arry(1)), CallType.Method, CallArgs(arry, 2)))
        Catch ex As Exception
            DispContant("运行出错:" & If(ex.InnerException, ex).Message, False)
        End Try
    End Sub
End Class
