''' <summary>
''' Command helpers for the commands starting with a, b and c (Case_a, Case_b, Case_c).
''' </summary>
Partial Public Class FormNumber

#Region "G2 shared helpers"
    ''' <summary>
    ''' Stores a text result in the symbol variable name and shows it.
    ''' </summary>
    Private Sub G2ShowStr(ByVal s As String, ByVal name As String)
        Dim i As Integer = SymIndex(name)
        SymValue_.Item(i).ArryValue.Add(s)
        DispSyms(i)
    End Sub
    Private Function G2Mat(ByVal s As String, ByVal k As Integer, ByRef a(,) As Double) As Boolean
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(s, k, p) = False Then Return False
        a = p.K1
        Return True
    End Function
    Private Function G2Vec(ByVal s As String, ByVal k As Integer, ByRef v() As Double) As Boolean
        Dim a(,) As Double = Nothing
        If G2Mat(s, k, a) = False Then Return False
        v = CopyArry2DTo1D(a)
        Return True
    End Function
    Private Function G2Dbl(ByVal s As String, ByVal k As Integer, ByRef v As Double) As Boolean
        If GetDoubleFromVar(s, v) Then Return True
        DispContant("第" & k.ToString & "个参数有误", False)
        Return False
    End Function
    Private Function G2Big(ByVal s As String, ByVal k As Integer, ByRef v As System.Numerics.BigInteger) As Boolean
        If System.Numerics.BigInteger.TryParse(getSymMatrix(s).Trim, v) Then Return True
        DispContant("第" & k.ToString & "个参数有误", False)
        Return False
    End Function
    ''' <summary>
    ''' Eigenvalues of a symmetric matrix by the cyclic Jacobi method.
    ''' </summary>
    Private Function G2SymEig(ByVal a(,) As Double, Optional ByRef vec(,) As Double = Nothing) As Double()
        Dim n As Integer = a.GetLength(0)
        Dim b(,) As Double = a.Clone
        ReDim vec(n - 1, n - 1)
        For i As Integer = 0 To n - 1 : vec(i, i) = 1 : Next
        For sweep As Integer = 0 To 100
            Dim off As Double = 0
            For i As Integer = 0 To n - 1
                For j As Integer = i + 1 To n - 1
                    off += b(i, j) * b(i, j)
                Next
            Next
            If off < 1.0E-30 Then Exit For
            For p As Integer = 0 To n - 2
                For q As Integer = p + 1 To n - 1
                    If b(p, q) = 0 Then Continue For
                    Dim th As Double = (b(q, q) - b(p, p)) / (2 * b(p, q))
                    Dim t As Double = Math.Sign(th) / (Math.Abs(th) + Math.Sqrt(th * th + 1))
                    If th = 0 Then t = 1
                    Dim c As Double = 1 / Math.Sqrt(t * t + 1), s As Double = t * c
                    For k As Integer = 0 To n - 1
                        Dim bkp As Double = b(k, p), bkq As Double = b(k, q)
                        b(k, p) = c * bkp - s * bkq : b(k, q) = s * bkp + c * bkq
                    Next
                    For k As Integer = 0 To n - 1
                        Dim bpk As Double = b(p, k), bqk As Double = b(q, k)
                        b(p, k) = c * bpk - s * bqk : b(q, k) = s * bpk + c * bqk
                    Next
                    For k As Integer = 0 To n - 1
                        Dim vkp As Double = vec(k, p), vkq As Double = vec(k, q)
                        vec(k, p) = c * vkp - s * vkq : vec(k, q) = s * vkp + c * vkq
                    Next
                Next
            Next
        Next
        Dim ev(n - 1) As Double
        For i As Integer = 0 To n - 1 : ev(i) = b(i, i) : Next
        Return ev
    End Function
#End Region

#Region "Case_b: big integers"
    ''' <summary>
    ''' k-th root of a decimal number to prec decimal places (bgsqrt).
    ''' </summary>
    Private Sub BgSqrt2(ByVal x As String, ByVal kS As String, ByVal precS As String, ByVal name As String)
        Dim k, prec As Integer
        If GetIntFromVar(kS, k, 2, 1, 1000) = False Then Exit Sub
        If GetIntFromVar(precS, prec, 3, 0, 100000) = False Then Exit Sub
        x = getSymMatrix(x).Trim
        Dim neg As Boolean = x.StartsWith("-")
        If neg Then x = x.Substring(1)
        Dim ip As String = x, fp As String = ""
        If x.Contains(".") Then ip = x.Substring(0, x.IndexOf(".")) : fp = x.Substring(x.IndexOf(".") + 1)
        Dim v As System.Numerics.BigInteger
        If Not System.Numerics.BigInteger.TryParse(ip & fp, v) OrElse (neg And k Mod 2 = 0) Then
            DispContant("第1个参数有误", False) : Exit Sub
        End If
        ' x * 10^(k*prec) as an integer: the root then carries prec decimal digits.
        Dim sh As Integer = k * prec - fp.Length
        Dim s As Integer = 0
        While sh < 0
            sh += k : s += 1
        End While
        v *= System.Numerics.BigInteger.Pow(10, sh)
        Dim r As System.Numerics.BigInteger = G2IRoot(v, k)
        Dim str As String = r.ToString.PadLeft(prec + s + 1, "0"c)
        Dim d As Integer = prec + s
        If d > 0 Then str = str.Substring(0, str.Length - d) & "." & str.Substring(str.Length - d)
        If d > prec Then str = str.Substring(0, str.Length - (d - prec))
        If str.EndsWith(".") Then str = str.TrimEnd("."c)
        If neg Then str = "-" & str
        G2ShowStr(str, name)
    End Sub
    Private Function G2IRoot(ByVal v As System.Numerics.BigInteger, ByVal k As Integer) As System.Numerics.BigInteger
        If v.IsZero Then Return v
        Dim x As System.Numerics.BigInteger = System.Numerics.BigInteger.Pow(2, CInt(Math.Ceiling((System.Numerics.BigInteger.Log(v, 2) + 1) / k)))
        Do
            Dim y As System.Numerics.BigInteger = ((k - 1) * x + v / System.Numerics.BigInteger.Pow(x, k - 1)) / k
            If y >= x Then Exit Do
            x = y
        Loop
        While System.Numerics.BigInteger.Pow(x, k) > v : x -= 1 : End While
        Return x
    End Function
    ''' <summary>
    ''' a^b mod n (bgmod with three arguments).
    ''' </summary>
    Private Sub BgModN(ByVal a As String, ByVal b As String, ByVal nS As String, ByVal name As String)
        Dim x, y, m As System.Numerics.BigInteger
        If G2Big(a, 1, x) = False OrElse G2Big(b, 2, y) = False OrElse G2Big(nS, 3, m) = False Then Exit Sub
        If y.Sign < 0 Or m.Sign <= 0 Then DispContant("第2个参数不能为负,第3个参数必须为正", False) : Exit Sub
        Dim r As System.Numerics.BigInteger = System.Numerics.BigInteger.ModPow(x, y, m)
        If r.Sign < 0 Then r += m
        G2ShowStr(r.ToString, name)
    End Sub
    ''' <summary>
    ''' Type 1: is the number a perfect square; type 2: is it prime (Miller-Rabin, fixed bases).
    ''' </summary>
    Private Sub BigIsSqureNumber(ByVal x As String, ByVal type_ As Integer, ByVal name As String)
        Dim v As System.Numerics.BigInteger
        If G2Big(x, 1, v) = False Then Exit Sub
        Dim ok As Boolean
        If type_ = 1 Then
            ok = v.Sign >= 0 AndAlso System.Numerics.BigInteger.Pow(G2IRoot(v, 2), 2) = v
        Else
            ok = G2IsPrime(v)
        End If
        If name = "" Then DispContant(ok.ToString, False) Else G2ShowBool(ok, name)
    End Sub
    Private Function G2IsPrime(ByVal v As System.Numerics.BigInteger) As Boolean
        If v < 2 Then Return False
        For Each p As Integer In {2, 3, 5, 7, 11, 13, 17, 19, 23, 29, 31, 37}
            If v = p Then Return True
            If (v Mod p).IsZero Then Return False
        Next
        Dim d As System.Numerics.BigInteger = v - 1, s As Integer = 0
        While d.IsEven : d /= 2 : s += 1 : End While
        For Each p As Integer In {2, 3, 5, 7, 11, 13, 17, 19, 23, 29, 31, 37}
            Dim y As System.Numerics.BigInteger = System.Numerics.BigInteger.ModPow(p, d, v)
            If y.IsOne OrElse y = v - 1 Then Continue For
            Dim comp As Boolean = True
            For r As Integer = 1 To s - 1
                y = System.Numerics.BigInteger.ModPow(y, 2, v)
                If y = v - 1 Then comp = False : Exit For
            Next
            If comp Then Return False
        Next
        Return True
    End Function
    Private Sub G2ShowBool(ByVal v As Boolean, ByVal name As String)
        ShowMatrix(If(v, 1.0, 0.0), name)
    End Sub
    ''' <summary>
    ''' Binomial coefficient C(n, k) as a big integer.
    ''' </summary>
    Private Sub Combination(ByVal nS As String, ByVal kS As String, ByVal name As String)
        Dim n, k As System.Numerics.BigInteger
        If G2Big(nS, 1, n) = False OrElse G2Big(kS, 2, k) = False Then Exit Sub
        If n.Sign < 0 Or k.Sign < 0 Or k > n Then DispContant("参数必须满足0<=k<=n", False) : Exit Sub
        If k > n - k Then k = n - k
        Dim r As System.Numerics.BigInteger = 1
        For i As Integer = 1 To CInt(k)
            r = r * (n - k + i) / i
        Next
        G2ShowStr(r.ToString, name)
    End Sub
    ''' <summary>
    ''' Integer sequences: 1 Euler (secant) numbers, 2 Catalan, 3 Stirling of the second kind S(n,k),
    ''' 4 unsigned Stirling of the first kind, 5 Pell, 6 Lucas, 7 Fibonacci, 8 Jacobsthal.
    ''' </summary>
    Private Sub EulerOrCatalan(ByVal nS As String, ByVal name As String, ByVal kS As String, ByVal type_ As Integer)
        Dim n, k As Integer
        If GetIntFromVar(nS, n, 1, 0, 100000) = False Then Exit Sub
        If type_ = 3 Or type_ = 4 Then If GetIntFromVar(kS, k, 2, 0, 100000) = False Then Exit Sub
        Dim r As System.Numerics.BigInteger
        Select Case type_
            Case 1 ' E_n from the Seidel (boustrophedon) triangle; odd n give 0
                If n Mod 2 = 1 Then
                    r = 0
                Else
                    Dim row As New List(Of System.Numerics.BigInteger) From {1}
                    For i As Integer = 1 To n
                        Dim nr As New List(Of System.Numerics.BigInteger) From {0}
                        For j As Integer = 0 To i - 1
                            nr.Add(nr(j) + row(i - 1 - j))
                        Next
                        row = nr
                    Next
                    r = row(n)
                    If (n \ 2) Mod 2 = 1 Then r = -r
                End If
            Case 2
                r = 1
                For i As Integer = 0 To n - 1
                    r = r * 2 * (2 * i + 1) / (i + 2)
                Next
            Case 3, 4
                If k > n Then
                    r = 0
                Else
                    Dim t(k) As System.Numerics.BigInteger
                    t(0) = 1
                    For i As Integer = 1 To n
                        For j As Integer = Math.Min(i, k) To 1 Step -1
                            If type_ = 3 Then t(j) = j * t(j) + t(j - 1) Else t(j) = (i - 1) * t(j) + t(j - 1)
                        Next
                        t(0) = 0
                    Next
                    r = t(k)
                End If
            Case Else ' linear recurrences a(n) = p*a(n-1) + q*a(n-2)
                Dim a0, a1 As System.Numerics.BigInteger, p, q As Integer
                Select Case type_
                    Case 5 : a0 = 0 : a1 = 1 : p = 2 : q = 1
                    Case 6 : a0 = 2 : a1 = 1 : p = 1 : q = 1
                    Case 7 : a0 = 0 : a1 = 1 : p = 1 : q = 1
                    Case Else : a0 = 0 : a1 = 1 : p = 1 : q = 2
                End Select
                For i As Integer = 1 To n
                    Dim t As System.Numerics.BigInteger = p * a1 + q * a0
                    a0 = a1 : a1 = t
                Next
                r = a0
        End Select
        G2ShowStr(r.ToString, name)
    End Sub
    ''' <summary>
    ''' Bitwise operations on big integers: 1 and, 2 or, 3 xor, 4 not.
    ''' </summary>
    Private Sub BitCompute(ByVal a As String, ByVal b As String, ByVal type_ As Integer, ByVal name As String)
        Dim x, y As System.Numerics.BigInteger
        If G2Big(a, 1, x) = False Then Exit Sub
        If type_ <> 4 AndAlso G2Big(b, 2, y) = False Then Exit Sub
        Select Case type_
            Case 1 : x = x And y
            Case 2 : x = x Or y
            Case 3 : x = x Xor y
            Case Else : x = Not x
        End Select
        G2ShowStr(x.ToString, name)
    End Sub
#End Region

#Region "Case_a"
    ''' <summary>
    ''' Calls a function address through a parameter set made by ApiParameterCreate:
    ''' arry(0) is the parameter ID, arry(1) the address, the rest the arguments.
    ''' </summary>
    Private Sub APIMethod(ByVal arry() As String)
        Dim id, addr As Long
        If Not Long.TryParse(getSymMatrix(arry(0)), id) Then DispContant("第1个参数有误", False) : Exit Sub
        If Not Long.TryParse(getSymMatrix(arry(1)), addr) OrElse addr = 0 Then DispContant("第2个参数有误", False) : Exit Sub
        Dim api As ClassAPIFun = Nothing
        For Each v As ClassAPIFun In APIVar
            If v IsNot Nothing AndAlso v.ID = id Then api = v
        Next
        If api Is Nothing Then DispContant("第1个参数不是有效的参数ID", False) : Exit Sub
        Dim n As Integer = If(api.IsVar, api.VarType.Length, 0)
        If arry.Length - 2 <> n Then DispContant("函数需要" & n.ToString & "个参数", False) : Exit Sub
        Dim args(n - 1) As Object
        For i As Integer = 0 To n - 1
            Dim s As String = arry(i + 2), a(,) As Double = Nothing
            Select Case api.VarType(i)
                Case 1 : Dim d As Double : If G2Dbl(s, i + 3, d) = False Then Exit Sub
                    args(i) = d
                Case 4 : Dim d As Double : If G2Dbl(s, i + 3, d) = False Then Exit Sub
                    args(i) = CInt(d)
                Case 2 : If G2Mat(s, i + 3, a) = False Then Exit Sub
                    args(i) = a
                Case 8 : If G2Mat(s, i + 3, a) = False Then Exit Sub
                    Dim b(a.GetLength(0) - 1, a.GetLength(1) - 1) As Integer
                    For r As Integer = 0 To a.GetLength(0) - 1
                        For c As Integer = 0 To a.GetLength(1) - 1 : b(r, c) = CInt(a(r, c)) : Next
                    Next
                    args(i) = b
                Case Else : args(i) = GetStringFromVar(s)
            End Select
        Next
        Try
            Dim f As [Delegate] = Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(New IntPtr(addr), api.AsmFun)
            Dim ret As Object = f.DynamicInvoke(args)
            If api.IsRet Then
                If api.RetType = 16 Then
                    G2ShowStr(Runtime.InteropServices.Marshal.PtrToStringAnsi(CType(ret, IntPtr)), Names(0))
                ElseIf TypeOf ret Is IntPtr Then
                    ShowMatrix(CDbl(CType(ret, IntPtr).ToInt64), 0)
                Else
                    ShowMatrix(CDbl(ret), 0)
                End If
            End If
        Catch ex As Exception
            DispContant("调用失败:" & ex.Message, False)
        End Try
    End Sub
    Private Function G2Handle(ByVal s As String, ByVal k As Integer, ByRef h As IntPtr) As Boolean
        Dim v As Long
        If s = "" Then h = IntPtr.Zero : Return True
        If Long.TryParse(getSymMatrix(s), v) Then h = New IntPtr(v) : Return True
        DispContant("第" & k.ToString & "个参数有误", False)
        Return False
    End Function
    ''' <summary>
    ''' Sends (isSend) or posts a window message; the result is shown.
    ''' </summary>
    Private Sub API_Message(ByVal hwnd As String, ByVal msg As String, ByVal wp As String, ByVal lp As String, ByVal isSend As Boolean)
        Dim h As IntPtr, m, w As Integer
        If G2Handle(hwnd, 1, h) = False Then Exit Sub
        If GetIntFromVar(msg, m, 2, Integer.MinValue, Integer.MaxValue) = False Then Exit Sub
        If GetIntFromVar(wp, w, 3, Integer.MinValue, Integer.MaxValue) = False Then Exit Sub
        Dim l As Integer, lIsInt As Boolean = Integer.TryParse(getSymMatrix(lp), l)
        Try
            Dim r As Integer
            If isSend Then
                r = If(lIsInt, SendMessageA(h, m, w, l), SendMessageA(h, m, w, GetStringFromVar(lp)))
            Else
                r = If(lIsInt, PostMessageA(h, m, w, l), PostMessageA(h, m, w, GetStringFromVar(lp)))
            End If
            ShowMatrix(CDbl(r), 0)
        Catch ex As Exception
            DispContant("调用失败:" & ex.Message, False)
        End Try
    End Sub
    ''' <summary>
    ''' FindWindow (isTop) or FindWindowEx with parent and child-after handles; the program's own
    ''' windows are matched by class or title first, the system's through the native call.
    ''' </summary>
    Private Sub API_FindWindow(ByVal cls As String, ByVal title As String, ByVal parent As String, ByVal after As String, ByVal isTop As Boolean)
        cls = GetStringFromVar(cls) : title = GetStringFromVar(title)
        Dim hp, ha As IntPtr
        If isTop = False Then
            If G2Handle(parent, 1, hp) = False OrElse G2Handle(after, 2, ha) = False Then Exit Sub
        End If
        Dim r As IntPtr = IntPtr.Zero
        If isTop Then
            For Each f As Form In Application.OpenForms
                If (title = "" OrElse f.Text = title) AndAlso (cls = "" OrElse f.GetType.Name = cls) Then r = f.Handle : Exit For
            Next
        Else
            Dim p As Control = Control.FromHandle(hp)
            If p IsNot Nothing Then
                Dim passed As Boolean = (ha = IntPtr.Zero)
                For Each c As Control In p.Controls
                    If passed AndAlso (title = "" OrElse c.Text = title) AndAlso (cls = "" OrElse c.GetType.Name = cls) Then r = c.Handle : Exit For
                    If c.Handle = ha Then passed = True
                Next
            End If
        End If
        If r = IntPtr.Zero Then
            Try
                If isTop Then r = FindWindowA(If(cls = "", Nothing, cls), If(title = "", Nothing, title)) Else r = New IntPtr(FindWindowExA(hp, ha, If(cls = "", Nothing, cls), If(title = "", Nothing, title)))
            Catch ex As Exception
                r = IntPtr.Zero
            End Try
        End If
        ShowMatrix(CDbl(r.ToInt64), 0)
    End Sub
    ''' <summary>
    ''' SetWindowPos(hwnd, insertAfter, x, y, cx, cy, flags).
    ''' </summary>
    Private Sub API_SetWindowPos(ByVal arry() As String)
        Dim h As IntPtr, v(5) As Integer
        If G2Handle(arry(0), 1, h) = False Then Exit Sub
        For i As Integer = 0 To 5
            If GetIntFromVar(arry(i + 1), v(i), i + 2, Integer.MinValue, Integer.MaxValue) = False Then Exit Sub
        Next
        Dim c As Control = Control.FromHandle(h)
        Dim r As Integer
        If c IsNot Nothing Then
            ' SWP_NOSIZE = 1, SWP_NOMOVE = 2; HWND_TOPMOST = -1, HWND_NOTOPMOST = -2.
            If (v(5) And 2) = 0 Then c.Location = New Point(v(1), v(2))
            If (v(5) And 1) = 0 Then c.Size = New Size(v(3), v(4))
            If TypeOf c Is Form AndAlso (v(0) = -1 Or v(0) = -2) Then CType(c, Form).TopMost = (v(0) = -1)
            r = 1
        Else
            Try
                r = SetWindowPos(h, v(0), v(1), v(2), v(3), v(4), v(5))
            Catch ex As Exception
                r = 0
            End Try
        End If
        ShowMatrix(CDbl(r), 0)
    End Sub
    Private Sub API_GetDC(ByVal hwnd As String)
        Dim h As IntPtr
        If G2Handle(hwnd, 1, h) = False Then Exit Sub
        Try
            ShowMatrix(CDbl(GetDC(h).ToInt64), 0)
        Catch ex As Exception
            DispContant("调用失败:" & ex.Message, False)
        End Try
    End Sub
    Private Sub API_ReleaseDC(ByVal hwnd As String, ByVal hdc As String)
        Dim h, d As IntPtr
        If hdc = "" Then hdc = hwnd : hwnd = ""
        If G2Handle(hwnd, 1, h) = False OrElse G2Handle(hdc, 2, d) = False Then Exit Sub
        Try
            ShowMatrix(CDbl(ReleaseDC(h, d)), 0)
        Catch ex As Exception
            DispContant("调用失败:" & ex.Message, False)
        End Try
    End Sub
    ''' <summary>
    ''' Invalidates the whole desktop (null window) so every window repaints.
    ''' </summary>
    Private Sub API_InvalidateRect()
        For Each f As Form In Application.OpenForms
            f.Invalidate(True)
        Next
        Try
            InvalidateRect(IntPtr.Zero, IntPtr.Zero, True)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adjugate: the transposed cofactor matrix.
    ''' </summary>
    Private Sub Adj(ByVal s As String)
        Dim a(,) As Double = Nothing
        If G2Mat(s, 1, a) = False Then Exit Sub
        Dim n As Integer = a.GetLength(0)
        If n <> a.GetLength(1) Then DispContant("Adj只接受方阵", False) : Exit Sub
        Dim r(n - 1, n - 1) As Double
        If n = 1 Then
            r(0, 0) = 1
        Else
            Dim mi(n - 2, n - 2) As Double
            For i As Integer = 0 To n - 1
                For j As Integer = 0 To n - 1
                    For p As Integer = 0 To n - 2
                        For q As Integer = 0 To n - 2
                            mi(p, q) = a(If(p < i, p, p + 1), If(q < j, q, q + 1))
                        Next
                    Next
                    r(j, i) = If((i + j) Mod 2 = 0, 1, -1) * Determinant(mi)
                Next
            Next
        End If
        ShowMatrix(r, 0)
    End Sub
    Private Sub ApplicationFun(ByVal t As ApplicationType_E)
        Select Case t
            Case ApplicationType_E.WindowNorm_E : Me.WindowState = FormWindowState.Normal
            Case ApplicationType_E.WindowMaximize_E : Me.WindowState = FormWindowState.Maximized
            Case ApplicationType_E.WindowMinimization_E : Me.WindowState = FormWindowState.Minimized
            Case ApplicationType_E.Hide_E : Me.Hide()
            Case ApplicationType_E.Show_E : Me.Show()
            Case ApplicationType_E.TopMost : Me.TopMost = True
            Case ApplicationType_E.Path_E : DispContant(Application.ExecutablePath, False)
            Case ApplicationType_E.Restart_E : Application.Restart()
            Case ApplicationType_E.Exit_E : Application.Exit()
        End Select
    End Sub
    ''' <summary>
    ''' Array object commands: 0 create, 1 append, 2 count, 3 item (1-based), 4 replace item c with b.
    ''' A matrix variable is stored by value, anything else as its text.
    ''' </summary>
    Private Sub ArrayListFun(ByVal a As String, ByVal b As String, ByVal c As String, ByVal type_ As Integer)
        If type_ = 0 Then ShowObject(New ArrayList, 0) : Exit Sub
        Dim obj As Object = Nothing
        If GetObjFromVar(a, obj, "ArrayList") = False Then DispContant("第1个参数不是数组对象", False) : Exit Sub
        Dim lst As ArrayList = obj
        Dim idx As Integer
        Select Case type_
            Case 1
                lst.Add(G2ArrayValue(b))
                ShowMatrix(CDbl(lst.Count), 0)
            Case 2
                ShowMatrix(CDbl(lst.Count), 0)
            Case 3
                If GetIntFromVar(b, idx, 2, 1, lst.Count) = False Then Exit Sub
                Dim v As Object = lst(idx - 1)
                If TypeOf v Is Double(,) Then
                    ShowMatrix(CType(CType(v, Double(,)).Clone, Double(,)), 0)
                Else
                    G2ShowStr(v.ToString, Names(0))
                End If
            Case 4
                If GetIntFromVar(c, idx, 2, 1, lst.Count) = False Then Exit Sub
                lst(idx - 1) = G2ArrayValue(b)
        End Select
    End Sub
    Private Function G2ArrayValue(ByVal s As String) As Object
        Dim i As Integer = GetMathIndex(s)
        If i <> -1 Then Return Math1(i).K1.Clone
        Return GetStringFromVar(s)
    End Function
#End Region

#Region "Case_c"
    ''' <summary>
    ''' Condition number: 1-norm (cond) or 2-norm (cond2, from the singular values).
    ''' </summary>
    Private Sub Cond(ByVal s As String, ByVal is2 As Boolean)
        Dim a(,) As Double = Nothing
        If G2Mat(s, 1, a) = False Then Exit Sub
        Dim n As Integer = a.GetLength(0)
        If n <> a.GetLength(1) AndAlso Not is2 Then DispContant("Cond只接受方阵", False) : Exit Sub
        If is2 Then
            Dim ev() As Double = G2SymEig(ClassMatrix.MulM(ClassMatrix.TransM(a), a))
            Dim mx As Double = ev.Max, mn As Double = ev.Min
            ShowMatrix(If(mn <= 0, Double.PositiveInfinity, Math.Sqrt(mx / mn)), 0)
        Else
            Dim inv(,) As Double = Nothing
            If Run_Function.MatrixInv(a, inv) = False Then ShowMatrix(Double.PositiveInfinity, 0) : Exit Sub
            ShowMatrix(G2Norm1(a) * G2Norm1(inv), 0)
        End If
    End Sub
    Private Function G2Norm1(ByVal a(,) As Double) As Double
        Dim best As Double = 0
        For j As Integer = 0 To a.GetLength(1) - 1
            Dim s As Double = 0
            For i As Integer = 0 To a.GetLength(0) - 1 : s += Math.Abs(a(i, j)) : Next
            best = Math.Max(best, s)
        Next
        Return best
    End Function
    ''' <summary>
    ''' Product of each column, as a row.
    ''' </summary>
    Private Sub ColMul(ByVal s As String)
        Dim a(,) As Double = Nothing
        If G2Mat(s, 1, a) = False Then Exit Sub
        Dim r(0, a.GetLength(1) - 1) As Double
        For j As Integer = 0 To a.GetLength(1) - 1
            r(0, j) = 1
            For i As Integer = 0 To a.GetLength(0) - 1 : r(0, j) *= a(i, j) : Next
        Next
        ShowMatrix(r, 0)
    End Sub
    ''' <summary>
    ''' Full two-dimensional convolution of two matrices.
    ''' </summary>
    Private Sub Convolution(ByVal sa As String, ByVal sb As String, ByVal name As String)
        Dim a(,) As Double = Nothing, b(,) As Double = Nothing
        If G2Mat(sa, 1, a) = False OrElse G2Mat(sb, 2, b) = False Then Exit Sub
        Dim ma As Integer = a.GetLength(0), na As Integer = a.GetLength(1), mb As Integer = b.GetLength(0), nb As Integer = b.GetLength(1)
        Dim r(ma + mb - 2, na + nb - 2) As Double
        For i As Integer = 0 To ma - 1
            For j As Integer = 0 To na - 1
                For p As Integer = 0 To mb - 1
                    For q As Integer = 0 To nb - 1
                        r(i + p, j + q) += a(i, j) * b(p, q)
                    Next
                Next
            Next
        Next
        ShowMatrix(r, name)
    End Sub
    ''' <summary>
    ''' Simple continued fraction [a0; a1, a2, ...] of x, at most n terms, as a row.
    ''' </summary>
    Private Sub ContinueFraction(ByVal xs As String, ByVal ns As String)
        Dim x As Double, n As Integer
        If G2Dbl(xs, 1, x) = False Then Exit Sub
        If GetIntFromVar(ns, n, 2, 1, 1000) = False Then Exit Sub
        Dim t As New List(Of Double)
        ' The expansion ends once its convergent h/k gives x back: the remainders beyond carry
        ' only rounding error. A last term 1 joins the one before it ([..., a, 1] = [..., a + 1]).
        Dim x0 As Double = x, h0 As Double = 1, h1 As Double = 0, k0 As Double = 0, k1 As Double = 1, ended As Boolean = False
        For i As Integer = 1 To n
            Dim a As Double = Math.Floor(x)
            t.Add(a)
            Dim h As Double = a * h0 + h1, k As Double = a * k0 + k1
            h1 = h0 : h0 = h : k1 = k0 : k0 = k
            If Math.Abs(h / k - x0) <= 4.0E-16 * Math.Max(1, Math.Abs(x0)) OrElse Math.Abs(x - a) < 1.0E-12 Then ended = True : Exit For
            x = 1 / (x - a)
        Next
        If ended AndAlso t.Count >= 2 AndAlso t(t.Count - 1) = 1 Then t(t.Count - 2) += 1 : t.RemoveAt(t.Count - 1)
        Dim r(0, t.Count - 1) As Double
        For i As Integer = 0 To t.Count - 1 : r(0, i) = t(i) : Next
        ShowMatrix(r, 0)
    End Sub
    ''' <summary>
    ''' A matrix [r g b] or [a r g b] gives the ARGB integer; a number or colour name gives [a r g b].
    ''' </summary>
    Private Sub ColorArgb(ByVal s As String)
        Dim a(,) As Double = Nothing
        Dim i As Integer = GetMathIndex(s)
        If i <> -1 AndAlso (Math1(i).K1.Length = 3 Or Math1(i).K1.Length = 4) Then
            Dim v() As Double = CopyArry2DTo1D(Math1(i).K1)
            Dim c As Color
            Try
                If v.Length = 3 Then c = Color.FromArgb(CInt(v(0)), CInt(v(1)), CInt(v(2))) Else c = Color.FromArgb(CInt(v(0)), CInt(v(1)), CInt(v(2)), CInt(v(3)))
            Catch ex As Exception
                DispContant("颜色分量必须在0-255之间", False) : Exit Sub
            End Try
            ShowMatrix(CDbl(c.ToArgb), 0)
            Exit Sub
        End If
        Dim col As Color, d As Double
        If GetDoubleFromVar(s, d) Then
            col = Color.FromArgb(CInt(d))
        Else
            col = Color.FromName(GetStringFromVar(s))
            If Not col.IsKnownColor Then DispContant("无法识别的颜色:" & s, False) : Exit Sub
        End If
        Dim r(0, 3) As Double
        r(0, 0) = col.A : r(0, 1) = col.R : r(0, 2) = col.G : r(0, 3) = col.B
        ShowMatrix(r, 0)
    End Sub
    Private Sub CARTCreate()
        Dim t As New CARTTree
        t.Init()
        ShowObject(t, 0)
    End Sub
    ''' <summary>
    ''' CART tree commands on arry(0): 0 train, 1 stop, 2 input size, 3 is training, 4 predict
    ''' (arry(1) one sample per row), 5 limits (min count, split distance, min score, depth),
    ''' 6 data (x one sample per row, y, optional per-variable class flags, output-is-class flag).
    ''' </summary>
    Private Sub CARTFun(ByVal arry() As String, ByVal type_ As Integer)
        Dim obj As Object = Nothing
        If GetObjFromVar(arry(0), obj, "CARTTree") = False Then DispContant("第1个参数不是CART对象", False) : Exit Sub
        Dim t As CARTTree = obj
        Select Case type_
            Case 0 : ShowMatrix(t.Train(), 0)
            Case 1 : t.StopRun()
            Case 2 : ShowMatrix(CDbl(t.GetVarSize()), 0)
            Case 3 : ShowMatrix(t.isTrain(), 0)
            Case 4
                Dim x(,) As Double = Nothing, y(,) As Double = Nothing
                If G2Mat(arry(1), 2, x) = False Then Exit Sub
                If x.GetLength(1) <> t.GetVarSize() Then DispContant("第2个参数的列数应为" & t.GetVarSize().ToString, False) : Exit Sub
                t.Predict(x, y)
                ShowMatrix(y, 0)
            Case 5
                Dim v() As Double = {0, -1, -1, -1}
                For i As Integer = 1 To arry.Length - 1
                    If G2Dbl(arry(i), i + 1, v(i - 1)) = False Then Exit Sub
                Next
                t.SetLimitCondition(CInt(v(0)), v(1), v(2), CInt(v(3)))
            Case 6
                Dim x(,) As Double = Nothing, y(,) As Double = Nothing
                If G2Mat(arry(1), 2, x) = False OrElse G2Mat(arry(2), 3, y) = False Then Exit Sub
                If x.GetLength(0) <> y.GetLength(0) Then DispContant("第2,3个参数的行数不一致", False) : Exit Sub
                Dim isClass(x.GetLength(1) - 1) As Boolean, outClass As Boolean = False
                If arry.Length > 3 Then
                    Dim f() As Double = Nothing
                    If G2Vec(arry(3), 4, f) = False Then Exit Sub
                    For i As Integer = 0 To Math.Min(f.Length, isClass.Length) - 1 : isClass(i) = f(i) <> 0 : Next
                End If
                If arry.Length > 4 Then Dim d As Double : If G2Dbl(arry(4), 5, d) = False Then Exit Sub Else outClass = d <> 0
                ' ClassData2d keeps one sample per row (Height = variable count).
                Dim dx As New ClassData2d(x.GetLength(0), x.GetLength(1)), dy As New ClassData2d(y.GetLength(0), y.GetLength(1))
                dx.SetData(x) : dy.SetData(y)
                t.SetData(dx, dy, isClass, outClass)
        End Select
    End Sub
    ''' <summary>
    ''' Calls a function of a .NET assembly: file, type name, method name, then the arguments.
    ''' </summary>
    Private Sub CallFunction(ByVal arry() As String)
        Dim f As String = GetStringFromVar(arry(0))
        Try
            Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(f)
            Dim tp As Type = asm.GetType(GetStringFromVar(arry(1)), True, True)
            Dim mname As String = GetStringFromVar(arry(2))
            Dim args(arry.Length - 4) As Object
            Dim mi As Reflection.MethodInfo = Nothing
            For Each m As Reflection.MethodInfo In tp.GetMethods()
                If String.Compare(m.Name, mname, True) = 0 AndAlso m.GetParameters.Length = args.Length Then mi = m : Exit For
            Next
            If mi Is Nothing Then DispContant("找不到函数" & mname, False) : Exit Sub
            Dim ps() As Reflection.ParameterInfo = mi.GetParameters
            For i As Integer = 0 To args.Length - 1
                Dim pt As Type = ps(i).ParameterType
                If pt.IsByRef Then pt = pt.GetElementType
                Dim s As String = arry(i + 3)
                If pt Is GetType(Double(,)) Then
                    Dim a(,) As Double = Nothing
                    If G2Mat(s, i + 4, a) = False Then Exit Sub
                    args(i) = a
                ElseIf pt Is GetType(String) Then
                    args(i) = GetStringFromVar(s)
                Else
                    args(i) = System.Convert.ChangeType(getSymMatrix(s), pt)
                End If
            Next
            Dim inst As Object = If(mi.IsStatic, Nothing, Activator.CreateInstance(tp))
            Dim r As Object = mi.Invoke(inst, args)
            If r Is Nothing Then Exit Sub
            AddObjToSystem(r, 0)
        Catch ex As Exception
            DispContant("调用失败:" & ex.Message, False)
        End Try
    End Sub
    ''' <summary>
    ''' Two-vector commands: 0 full 1-D convolution, 1 and 2 derivative of y (first) over x (second)
    ''' with second-order and fourth-order accurate central differences.
    ''' </summary>
    Private Sub TwoMatrixVar(ByVal sa As String, ByVal sb As String, ByVal type_ As Integer)
        Dim a() As Double = Nothing, b() As Double = Nothing
        If G2Vec(sa, 1, a) = False OrElse G2Vec(sb, 2, b) = False Then Exit Sub
        If type_ = 0 Then
            Dim r(a.Length + b.Length - 2) As Double
            For i As Integer = 0 To a.Length - 1
                For j As Integer = 0 To b.Length - 1 : r(i + j) += a(i) * b(j) : Next
            Next
            ShowMatrix(r, 0)
            Exit Sub
        End If
        If a.Length <> b.Length Then DispContant("第1,2个参数维度不一致", False) : Exit Sub
        Dim need As Integer = If(type_ = 1, 3, 5)
        If a.Length < need Then DispContant("数据至少需要" & need.ToString & "个点", False) : Exit Sub
        ShowMatrix(G2Deriv(a, b, type_ = 2), 0)
    End Sub
    Private Function G2Deriv(ByVal y() As Double, ByVal x() As Double, ByVal fourth As Boolean) As Double()
        Dim n As Integer = y.Length
        Dim d(n - 1) As Double
        For i As Integer = 0 To n - 1
            If fourth AndAlso i >= 2 AndAlso i <= n - 3 Then
                Dim h As Double = (x(i + 2) - x(i - 2)) / 4
                d(i) = (-y(i + 2) + 8 * y(i + 1) - 8 * y(i - 1) + y(i - 2)) / (12 * h)
            ElseIf i = 0 Then
                d(i) = (-3 * y(0) + 4 * y(1) - y(2)) / (x(2) - x(0))
            ElseIf i = n - 1 Then
                d(i) = (3 * y(n - 1) - 4 * y(n - 2) + y(n - 3)) / (x(n - 1) - x(n - 3))
            Else
                d(i) = (y(i + 1) - y(i - 1)) / (x(i + 1) - x(i - 1))
            End If
        Next
        Return d
    End Function
#End Region


End Class
