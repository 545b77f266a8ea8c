Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' 矩阵与数值运算: the helper object that FormNumber and the tool windows call as Run_Function.
''' </summary>
Partial Public Class ClassMatrix

#Region "三角函数"
    ''' <summary>The main window whose variables the file functions read and write.</summary>
    Private Shared Function MainForm_() As FormNumber
        Dim f As FormNumber = ModuleExportFun.GetObjForm()
        If f Is Nothing Then f = My.Forms.FormNumber
        Return f
    End Function

    ''' <summary>2π, used by Plural.Sin/Cos/Tan to reduce large arguments in Decimal.</summary>
    Public ReadOnly PI2 As Double = 2.0 * Math.PI

    Public Function Sin(x As Double) As Double
        Return Plural.Sin(x)
    End Function

    Public Function Cos(x As Double) As Double
        Return Plural.Cos(x)
    End Function

    Public Function Tan(x As Double) As Double
        Return Plural.Tan(x)
    End Function

    ''' <summary>
    ''' sin (type 1), cos (2) or tan (3) of an argument too large for a Double reduction: the exact
    ''' binary value of x is reduced modulo 2π in integer arithmetic with π carried to enough digits.
    ''' </summary>
    Public Function Sin_Cos_Tan_Call(value As Double, type As Integer) As Double
        If Double.IsNaN(value) OrElse Double.IsInfinity(value) Then Return Double.NaN
        Dim neg As Boolean = value < 0
        Dim x As New BigInteger(Math.Abs(value)) ' exact: |value| >= 2^53 is an integer
        Const D As Integer = 60                 ' fractional decimal digits kept after reduction
        Dim digits As Integer = x.ToString.Length + D + 10
        Dim scale As BigInteger = BigInteger.Pow(10, digits)
        Dim twoPi As BigInteger = BigPi(digits) * 2
        Dim r As BigInteger = BigInteger.Remainder(x * scale, twoPi)
        ' r / scale is the reduced angle; keep 17 significant digits
        Dim red As Double = CDbl(r / BigInteger.Pow(10, digits - D)) / Math.Pow(10, D)
        If neg Then red = -red
        Select Case type
            Case 1 : Return Math.Sin(red)
            Case 2 : Return Math.Cos(red)
            Case Else : Return Math.Tan(red)
        End Select
    End Function

    ''' <summary>π·10^digits (truncated) by Machin's formula in BigInteger fixed point.</summary>
    Public Shared Function BigPi(digits As Integer) As BigInteger
        Dim guard As Integer = 10
        Dim unit As BigInteger = BigInteger.Pow(10, digits + guard)
        Dim p As BigInteger = 16 * ArcTanInv(5, unit) - 4 * ArcTanInv(239, unit)
        Return p / BigInteger.Pow(10, guard)
    End Function

    Private Shared Function ArcTanInv(n As Integer, unit As BigInteger) As BigInteger
        Dim sum As BigInteger = BigInteger.Zero
        Dim n2 As BigInteger = New BigInteger(n) * n
        Dim term As BigInteger = unit / n
        Dim k As Integer = 1
        Dim sign As Integer = 1
        While Not term.IsZero
            If sign > 0 Then sum += term / k Else sum -= term / k
            term /= n2
            k += 2
            sign = -sign
        End While
        Return sum
    End Function
#End Region

#Region "进制转换"
    ''' <summary>
    ''' Converts a number between bases 2, 10 and 16, fractions included. Modes: 1 binary→decimal,
    ''' 2 binary→hex, 3 decimal→binary, 4 decimal→hex, 5 hex→binary, 6 hex→decimal. n is the most
    ''' digits written after the point. Bad input gives "".
    ''' </summary>
    Public Function Cov_2_10_16(value As String, n As Integer, mode As Integer) As String
        If value Is Nothing Then Return ""
        Dim s As String = value.Trim.ToLower.Replace(" ", "").Replace(",", "")
        If s = "" Then Return ""
        Dim fromB, toB As Integer
        Select Case mode
            Case 1 : fromB = 2 : toB = 10
            Case 2 : fromB = 2 : toB = 16
            Case 3 : fromB = 10 : toB = 2
            Case 4 : fromB = 10 : toB = 16
            Case 5 : fromB = 16 : toB = 2
            Case 6 : fromB = 16 : toB = 10
            Case Else : Return ""
        End Select
        If n < 0 Then n = 0
        Dim neg As Boolean = False
        If s.StartsWith("-") Then neg = True : s = s.Substring(1)
        If s.StartsWith("+") Then s = s.Substring(1)
        If fromB = 16 AndAlso s.StartsWith("0x") Then s = s.Substring(2)
        If fromB = 2 AndAlso s.StartsWith("0b") Then s = s.Substring(2)
        Dim parts() As String = s.Split("."c)
        If parts.Length > 2 Then Return ""
        Dim ip As String = parts(0), fp As String = If(parts.Length = 2, parts(1), "")
        If ip = "" AndAlso fp = "" Then Return ""
        ' value = num / den exactly
        Dim num As BigInteger = BigInteger.Zero
        For Each c As Char In ip & fp
            Dim d As Integer = DigitValue(c)
            If d < 0 OrElse d >= fromB Then Return ""
            num = num * fromB + d
        Next
        Dim den As BigInteger = BigInteger.Pow(fromB, fp.Length)
        Dim intPart As BigInteger = BigInteger.Divide(num, den)
        Dim remd As BigInteger = num - intPart * den
        Dim sb As New StringBuilder
        If intPart.IsZero Then
            sb.Append("0")
        Else
            Dim t As BigInteger = intPart
            Dim ds As New List(Of Char)
            While Not t.IsZero
                ds.Add("0123456789ABCDEF"(CInt(BigInteger.Remainder(t, toB))))
                t = BigInteger.Divide(t, toB)
            End While
            ds.Reverse()
            sb.Append(ds.ToArray)
        End If
        If Not remd.IsZero AndAlso n > 0 Then
            sb.Append(".")
            Dim k As Integer = 0
            While Not remd.IsZero AndAlso k < n
                remd *= toB
                Dim d As BigInteger = BigInteger.Divide(remd, den)
                sb.Append("0123456789ABCDEF"(CInt(d)))
                remd -= d * den
                k += 1
            End While
        End If
        Dim r As String = sb.ToString
        If neg AndAlso r <> "0" Then r = "-" & r
        Return r
    End Function

    Private Shared Function DigitValue(c As Char) As Integer
        If c >= "0"c AndAlso c <= "9"c Then Return AscW(c) - AscW("0"c)
        If c >= "a"c AndAlso c <= "f"c Then Return AscW(c) - AscW("a"c) + 10
        If c >= "A"c AndAlso c <= "F"c Then Return AscW(c) - AscW("A"c) + 10
        Return -1
    End Function
#End Region

#Region "文件"
    ''' <summary>
    ''' Encoding of a text file: a BOM decides (UTF-8, UTF-16 LE/BE, UTF-32 LE); without one, bytes
    ''' that decode as strict UTF-8 are UTF-8, anything else is GB18030 (the program's Chinese
    ''' files), falling back to the system default.
    ''' </summary>
    Public Function GetFileEncoding(path As String) As Encoding
        Dim b() As Byte
        Try
            b = IO.File.ReadAllBytes(path)
        Catch ex As Exception
            Return Encoding.Default
        End Try
        If b.Length >= 4 AndAlso b(0) = &HFF AndAlso b(1) = &HFE AndAlso b(2) = 0 AndAlso b(3) = 0 Then Return Encoding.UTF32
        If b.Length >= 3 AndAlso b(0) = &HEF AndAlso b(1) = &HBB AndAlso b(2) = &HBF Then Return Encoding.UTF8
        If b.Length >= 2 AndAlso b(0) = &HFF AndAlso b(1) = &HFE Then Return Encoding.Unicode
        If b.Length >= 2 AndAlso b(0) = &HFE AndAlso b(1) = &HFF Then Return Encoding.BigEndianUnicode
        Try
            Dim strict As New UTF8Encoding(False, True)
            strict.GetString(b)
            Return Encoding.UTF8
        Catch ex As Exception
        End Try
        Try
            Return Encoding.GetEncoding("GB18030")
        Catch ex As Exception
            Return Encoding.Default
        End Try
    End Function

    ''' <summary>
    ''' A new, not yet existing file name in the program's Calculator\TempFile folder (created on
    ''' demand), falling back to the system temp folder.
    ''' </summary>
    Public Function GetTempFilePath() As String
        Dim dir As String = ""
        Try
            dir = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ClassMatrix).Assembly.Location), "Calculator", "TempFile")
            IO.Directory.CreateDirectory(dir)
        Catch ex As Exception
            dir = IO.Path.GetTempPath()
        End Try
        Dim p As String
        Do
            p = IO.Path.Combine(dir, "sk" & Now.ToString("yyyyMMddHHmmssfff") & "_" & Guid.NewGuid.ToString("N").Substring(0, 8) & ".tmp")
        Loop While IO.File.Exists(p)
        Return p
    End Function

    ''' <summary>
    ''' Writes the chosen variables in the text form that ReadMatrixVariable reads back:
    ''' matrix{ name=[1 2
    ''' 3 4] } symbol{ name=text } plural{ name=re+imi }. Each array holds indices into the form's
    ''' symbol, matrix and complex-number stores; Nothing skips that store.
    ''' </summary>
    Public Function Txt_Write(FilePath As String, ArrySym() As Integer, ArryMath() As Integer, ArryPlural() As Integer) As Boolean
        Dim f As FormNumber = MainForm_()
        Dim sb As New StringBuilder
        If ArryMath IsNot Nothing AndAlso ArryMath.Length > 0 Then
            sb.Append("matrix{").Append(vbCrLf)
            For Each i As Integer In ArryMath
                If i < 0 OrElse i >= f.Math1.Length OrElse f.Math1(i) Is Nothing Then Continue For
                Dim k(,) As Double = f.Math1(i).K1
                Dim r As Integer = k.GetLength(0), c As Integer = k.GetLength(1)
                sb.Append(f.Math1(i).Name).Append("=[")
                For a As Integer = 0 To r - 1
                    If a > 0 Then sb.Append(vbCrLf)
                    For b As Integer = 0 To c - 1
                        If b > 0 Then sb.Append(" ")
                        sb.Append(NumToText(k(a, b)))
                    Next
                Next
                sb.Append("]").Append(vbCrLf)
            Next
            sb.Append("}").Append(vbCrLf)
        End If
        If ArrySym IsNot Nothing AndAlso ArrySym.Length > 0 Then
            sb.Append("symbol{").Append(vbCrLf)
            For Each i As Integer In ArrySym
                If i < 0 OrElse i >= f.SymValue_.Count Then Continue For
                Dim s As ClassSym = f.SymValue_(i)
                For Each v As Object In s.ArryValue
                    sb.Append(s.Name).Append("=").Append(CStr(v).Replace("}", ")").Replace(vbCrLf, " ").Replace(vbLf, " ")).Append(vbCrLf)
                Next
            Next
            sb.Append("}").Append(vbCrLf)
        End If
        If ArryPlural IsNot Nothing AndAlso ArryPlural.Length > 0 Then
            sb.Append("plural{").Append(vbCrLf)
            For Each i As Integer In ArryPlural
                If i < 0 OrElse i >= f.PluralRunData.Length OrElse f.PluralRunData(i) Is Nothing Then Continue For
                Dim p As Plural = f.PluralRunData(i)
                If p.Name = "i" OrElse p.Name = "e" OrElse p.Name = "pi" Then Continue For
                sb.Append(p.Name).Append("=").Append(NumToText(p.Real))
                If p.Imag >= 0 Then sb.Append("+")
                sb.Append(NumToText(p.Imag)).Append("*i").Append(vbCrLf)
            Next
            sb.Append("}").Append(vbCrLf)
        End If
        Try
            IO.File.WriteAllText(FilePath, sb.ToString, Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Shared Function NumToText(v As Double) As String
        If Double.IsPositiveInfinity(v) Then Return "inf"
        If Double.IsNegativeInfinity(v) Then Return "-inf"
        If Double.IsNaN(v) Then Return "nan"
        Return v.ToString("R", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The program's own input box (ModuleFun.InputBoxStr).</summary>
    Public Function InputBoxStr(ByRef Tip As String, ByRef Title As String, ByVal DefaultReturn As String, ByRef Fonts As Font) As String
        Return ModuleFun.InputBoxStr(Tip, Title, DefaultReturn, Fonts)
    End Function
#End Region

#Region "屏幕"
    ''' <summary>A copy of the screen rectangle (x, y, w, h); a blank bitmap where no screen can be read.</summary>
    Public Function ImageCaptureScreen(x As Integer, y As Integer, w As Integer, h As Integer) As Bitmap
        If w < 1 Then w = 1
        If h < 1 Then h = 1
        Dim bmp As New Bitmap(w, h)
        Try
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(x, y, 0, 0, New Size(w, h))
            End Using
        Catch ex As Exception
        End Try
        Return bmp
    End Function
#End Region

#Region "矩阵基本运算"
    ''' <summary>ret = A·B. m is the inner dimension the caller expects (columns of A); False when the shapes do not fit.</summary>
    Public Function Math_Matrix_Mul(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Boolean
        If A Is Nothing OrElse B Is Nothing Then Return False
        Dim ra As Integer = A.GetLength(0), ca As Integer = A.GetLength(1)
        Dim rb As Integer = B.GetLength(0), cb As Integer = B.GetLength(1)
        If ca <> rb Then Return False
        Dim r(ra - 1, cb - 1) As Double
        For i As Integer = 0 To ra - 1
            For k As Integer = 0 To ca - 1
                Dim aik As Double = A(i, k)
                If aik = 0 Then Continue For
                For j As Integer = 0 To cb - 1
                    r(i, j) += aik * B(k, j)
                Next
            Next
        Next
        ret = r
        Return True
    End Function

    ''' <summary>ret = transpose of A.</summary>
    Public Function Math_Matrix_T(ByVal A(,) As Double, ByRef ret(,) As Double) As Boolean
        If A Is Nothing Then Return False
        Dim r As Integer = A.GetLength(0), c As Integer = A.GetLength(1)
        Dim t(c - 1, r - 1) As Double
        For i As Integer = 0 To r - 1
            For j As Integer = 0 To c - 1
                t(j, i) = A(i, j)
            Next
        Next
        ret = t
        Return True
    End Function

    ''' <summary>
    ''' Solves A·X = B (B may hold several columns) by Gaussian elimination with partial pivoting.
    ''' A must be square; isOk tells whether it was solvable (not singular).
    ''' </summary>
    Public Function Math_Matrix_Div_Gauss(ByVal A(,) As Double, ByVal B(,) As Double, ByRef isOk As Boolean) As Double(,)
        isOk = False
        Dim n As Integer = A.GetLength(0)
        If A.GetLength(1) <> n OrElse B.GetLength(0) <> n Then Return New Double(0, 0) {}
        Dim nb As Integer = B.GetLength(1)
        Dim a_(,) As Double = CType(A.Clone, Double(,))
        Dim x(,) As Double = CType(B.Clone, Double(,))
        Dim scale As Double = 0
        For Each v As Double In A
            scale = Math.Max(scale, Math.Abs(v))
        Next
        Dim tiny As Double = If(scale = 0, 0, scale * 1.0E-15)
        For k As Integer = 0 To n - 1
            Dim p As Integer = k
            Dim best As Double = Math.Abs(a_(k, k))
            For i As Integer = k + 1 To n - 1
                If Math.Abs(a_(i, k)) > best Then best = Math.Abs(a_(i, k)) : p = i
            Next
            If best <= tiny OrElse best = 0 Then Return x
            If p <> k Then
                For j As Integer = 0 To n - 1
                    Dim t As Double = a_(k, j) : a_(k, j) = a_(p, j) : a_(p, j) = t
                Next
                For j As Integer = 0 To nb - 1
                    Dim t As Double = x(k, j) : x(k, j) = x(p, j) : x(p, j) = t
                Next
            End If
            For i As Integer = k + 1 To n - 1
                Dim f As Double = a_(i, k) / a_(k, k)
                If f = 0 Then Continue For
                For j As Integer = k To n - 1
                    a_(i, j) -= f * a_(k, j)
                Next
                For j As Integer = 0 To nb - 1
                    x(i, j) -= f * x(k, j)
                Next
            Next
        Next
        For j As Integer = 0 To nb - 1
            For i As Integer = n - 1 To 0 Step -1
                Dim s As Double = x(i, j)
                For k As Integer = i + 1 To n - 1
                    s -= a_(i, k) * x(k, j)
                Next
                x(i, j) = s / a_(i, i)
            Next
        Next
        isOk = True
        Return x
    End Function

    ''' <summary>
    ''' Solves A·X = B for the (n+1)×(n+1) system of a nonlinear fit step. A and B stay unchanged
    ''' (callers retry with more damping on False); Index receives the pivot order.
    ''' </summary>
    Public Function MathSove_nlinFit(ByRef A(,) As Double, ByRef B() As Double, ByVal n As Integer, ByRef X() As Double, ByRef Index() As Integer) As Boolean
        Dim sz As Integer = n + 1
        If A.GetLength(0) < sz OrElse A.GetLength(1) < sz OrElse B.Length < sz Then Return False
        Dim a_(n, n) As Double, b_(n, 0) As Double
        For i As Integer = 0 To n
            For j As Integer = 0 To n
                a_(i, j) = A(i, j)
            Next
            b_(i, 0) = B(i)
        Next
        Dim ok As Boolean
        Dim r(,) As Double = Math_Matrix_Div_Gauss(a_, b_, ok)
        If Not ok Then Return False
        If X Is Nothing OrElse X.Length < sz Then ReDim X(n)
        If Index Is Nothing OrElse Index.Length < sz Then ReDim Index(n)
        For i As Integer = 0 To n
            If Double.IsNaN(r(i, 0)) OrElse Double.IsInfinity(r(i, 0)) Then Return False
            X(i) = r(i, 0)
            Index(i) = i
        Next
        Return True
    End Function

    ''' <summary>
    ''' Solves the symmetric system A·X = B by Cholesky (A = L·Lᵀ). A non-positive pivot (A not
    ''' positive definite) falls back to Gaussian elimination; False if that fails too.
    ''' </summary>
    Public Function SolveByLLT(ByRef A(,) As Double, ByRef B() As Double, ByRef X() As Double) As Boolean
        Dim n As Integer = B.Length
        Dim L(n - 1, n - 1) As Double
        Dim ok As Boolean = True
        For j As Integer = 0 To n - 1
            Dim s As Double = A(j, j)
            For k As Integer = 0 To j - 1
                s -= L(j, k) * L(j, k)
            Next
            If s <= 0 OrElse Double.IsNaN(s) Then ok = False : Exit For
            L(j, j) = Math.Sqrt(s)
            For i As Integer = j + 1 To n - 1
                Dim t As Double = A(i, j)
                For k As Integer = 0 To j - 1
                    t -= L(i, k) * L(j, k)
                Next
                L(i, j) = t / L(j, j)
            Next
        Next
        If X Is Nothing OrElse X.Length <> n Then ReDim X(n - 1)
        If Not ok Then
            Dim idx(0) As Integer
            Return MathSove_nlinFit(A, B, n - 1, X, idx)
        End If
        Dim y(n - 1) As Double
        For i As Integer = 0 To n - 1
            Dim s As Double = B(i)
            For k As Integer = 0 To i - 1
                s -= L(i, k) * y(k)
            Next
            y(i) = s / L(i, i)
        Next
        For i As Integer = n - 1 To 0 Step -1
            Dim s As Double = y(i)
            For k As Integer = i + 1 To n - 1
                s -= L(k, i) * X(k)
            Next
            X(i) = s / L(i, i)
        Next
        Return True
    End Function

    ''' <summary>
    ''' One Gauss-Newton step: forms A = JᵀJ and B = JᵀF from the Jacobian Jack ((m+1)×(k+1)) and
    ''' the residuals JackF, then solves A·dx = B (the caller steps x0 - w·dx). IsMathSolve picks the
    ''' solver: 1 Gaussian elimination with growing damping, 2 and others Cholesky (L receives the
    ''' factor). Index is the pivot work array. False when no step could be found.
    ''' </summary>
    Public Function SolveX(ByRef Jack(,) As Double, ByRef JackF() As Double, ByRef A(,) As Double, ByRef L(,) As Double,
                           ByRef B() As Double, ByRef Index() As Integer, ByRef dx() As Double, ByVal IsMathSolve As Integer,
                           ByVal m As Integer, ByVal k As Integer) As Boolean
        If A Is Nothing OrElse A.GetLength(0) <> k + 1 OrElse A.GetLength(1) <> k + 1 Then ReDim A(k, k)
        If L Is Nothing OrElse L.GetLength(0) <> k + 1 OrElse L.GetLength(1) <> k + 1 Then ReDim L(k, k)
        If B Is Nothing OrElse B.Length <> k + 1 Then ReDim B(k)
        If dx Is Nothing OrElse dx.Length <> k + 1 Then ReDim dx(k)
        For i As Integer = 0 To k
            For j As Integer = i To k
                Dim s As Double = 0
                For r As Integer = 0 To m
                    s += Jack(r, i) * Jack(r, j)
                Next
                A(i, j) = s : A(j, i) = s
            Next
            Dim t As Double = 0
            For r As Integer = 0 To m
                t += Jack(r, i) * JackF(r)
            Next
            B(i) = t
        Next
        If IsMathSolve = 1 Then
            Dim lambda As Double = 0
            For tries As Integer = 0 To 30
                Dim G(,) As Double = CType(A.Clone, Double(,))
                For i As Integer = 0 To k
                    G(i, i) += lambda
                Next
                If MathSove_nlinFit(G, B, k, dx, Index) Then Return True
                lambda = If(lambda = 0, 0.1, lambda * 8)
            Next
            Return False
        End If
        ' Cholesky with damping until A + λI is positive definite
        Dim lam As Double = 0
        For tries As Integer = 0 To 30
            Dim ok As Boolean = True
            For j As Integer = 0 To k
                Dim s As Double = A(j, j) + lam
                For q As Integer = 0 To j - 1
                    s -= L(j, q) * L(j, q)
                Next
                If s <= 0 OrElse Double.IsNaN(s) Then ok = False : Exit For
                L(j, j) = Math.Sqrt(s)
                For i As Integer = j + 1 To k
                    Dim t As Double = A(i, j)
                    For q As Integer = 0 To j - 1
                        t -= L(i, q) * L(j, q)
                    Next
                    L(i, j) = t / L(j, j)
                Next
            Next
            If ok Then
                Dim y(k) As Double
                For i As Integer = 0 To k
                    Dim s As Double = B(i)
                    For q As Integer = 0 To i - 1
                        s -= L(i, q) * y(q)
                    Next
                    y(i) = s / L(i, i)
                Next
                For i As Integer = k To 0 Step -1
                    Dim s As Double = y(i)
                    For q As Integer = i + 1 To k
                        s -= L(q, i) * dx(q)
                    Next
                    dx(i) = s / L(i, i)
                Next
                Return True
            End If
            lam = If(lam = 0, 0.1, lam * 8)
        Next
        Return False
    End Function
#End Region


#Region "文本与数据"
    ''' <summary>Removes spaces, tabs, line breaks and the separators "," ";" from both ends.</summary>
    Public Function Trim_(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s.Trim(" "c, ","c, ";"c, ChrW(9), ChrW(10), ChrW(13))
    End Function

    ''' <summary>
    ''' Counts the elements of data in each interval [a, b] given by the rows of intervals (two
    ''' columns); ret(i, 0) is the count of row i.
    ''' </summary>
    Public Sub DataCount(ByRef data(,) As Double, ByRef intervals(,) As Double, ByRef ret(,) As Double)
        Dim m As Integer = intervals.GetLength(0)
        ReDim ret(m - 1, 0)
        For i As Integer = 0 To m - 1
            Dim a As Double = Math.Min(intervals(i, 0), intervals(i, 1))
            Dim b As Double = Math.Max(intervals(i, 0), intervals(i, 1))
            Dim c As Integer = 0
            For Each v As Double In data
                If v >= a AndAlso v <= b Then c += 1
            Next
            ret(i, 0) = c
        Next
    End Sub

    ''' <summary>
    ''' The elements of y that also occur in x (within the tolerance err), in y's order without
    ''' repeats, as a column; found tells whether there was any.
    ''' </summary>
    Public Function DataIntersection(ByRef y(,) As Double, ByRef x(,) As Double, ByVal err As Double, ByRef found As Boolean) As Double(,)
        Dim l As New List(Of Double)
        For Each v As Double In y
            Dim inX As Boolean = False
            For Each w As Double In x
                If Math.Abs(v - w) <= err Then inX = True : Exit For
            Next
            If Not inX Then Continue For
            Dim dup As Boolean = False
            For Each u As Double In l
                If Math.Abs(u - v) <= err Then dup = True : Exit For
            Next
            If Not dup Then l.Add(v)
        Next
        found = l.Count > 0
        Dim r(Math.Max(l.Count, 1) - 1, 0) As Double
        For i As Integer = 0 To l.Count - 1
            r(i, 0) = l(i)
        Next
        Return r
    End Function
#End Region

#Region "复数表达式"
    ''' <summary>
    ''' Variables of the complex-number expressions: entries 1..n are the stored variables
    ''' (PluralRunData), entry 0 is unused.
    ''' </summary>
    Public PluralData(0) As Plural

    Private pluralFun_ As HashSet(Of String)

    ''' <summary>Builds the table of functions the complex-number expressions know.</summary>
    Public Sub InitMapKey()
        pluralFun_ = New HashSet(Of String) From {"sin", "cos", "tan", "cot", "sec", "csc", "asin", "acos", "atan",
            "sinh", "cosh", "tanh", "exp", "log", "ln", "lg", "log10", "sqrt", "abs", "arg", "conj", "real", "imag",
            "pow", "gamma", "erf", "sign"}
    End Sub

    ''' <summary>
    ''' Evaluates a complex-number expression (i is the imaginary unit, 2i = 2*i) with the
    ''' variables of PluralData. False when the expression is not valid.
    ''' </summary>
    Public Function PluralRunMain(ByVal expr As String, ByRef re As Double, ByRef im As Double) As Boolean
        If pluralFun_ Is Nothing Then InitMapKey()
        Try
            Dim s As String = Regex.Replace(expr, "(\d|\.)i\b", "$1*i")
            Dim t As ExprNode = ExprNode.Parse(s)
            Dim c As Complex = EvalComplex(t)
            re = c.Real : im = c.Imaginary
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function EvalComplex(ByVal n As ExprNode) As Complex
        Select Case n.Kind
            Case "n"c : Return New Complex(n.Value, 0)
            Case "v"c
                If PluralData IsNot Nothing Then
                    For k As Integer = PluralData.Length - 1 To 0 Step -1
                        If PluralData(k) IsNot Nothing AndAlso PluralData(k).Name = n.Name Then Return New Complex(PluralData(k).Real, PluralData(k).Imag)
                    Next
                End If
                Select Case n.Name
                    Case "i" : Return Complex.ImaginaryOne
                    Case "pi" : Return New Complex(Math.PI, 0)
                    Case "e" : Return New Complex(Math.E, 0)
                    Case "inf" : Return New Complex(Double.PositiveInfinity, 0)
                End Select
                Throw New ArgumentException(n.Name)
            Case "o"c
                Dim a As Complex = EvalComplex(n.Args(0))
                If n.Name = "neg" Then Return Complex.Zero - a   ' -1 keeps +0i (arg(-1) = π)
                If n.Name = "'" Then Return Complex.Conjugate(a)
                Dim b As Complex = EvalComplex(n.Args(1))
                Select Case n.Name
                    Case "+" : Return a + b
                    Case "-" : Return a - b
                    Case "*", ".*" : Return a * b
                    Case "/", "./" : Return a / b
                    Case "\" : Return b / a
                    Case "^", ".^" : Return CPow(a, b)
                    Case "%"
                        If a.Imaginary <> 0 OrElse b.Imaginary <> 0 Then Throw New ArgumentException("%")
                        Return New Complex(a.Real - b.Real * Math.Floor(a.Real / b.Real), 0)
                End Select
            Case "f"c
                Dim args As New List(Of Complex)
                For Each a As ExprNode In n.Args
                    args.Add(EvalComplex(a))
                Next
                If args.Count = 2 AndAlso n.Name = "pow" Then Return CPow(args(0), args(1))
                If args.Count = 2 AndAlso n.Name = "log" Then Return Complex.Log(args(1)) / Complex.Log(args(0))
                If Not pluralFun_.Contains(n.Name) Then
                    ' the main window's functions of complex arguments (Run_a .. Run_s) at one point
                    Dim vd(Math.Max(args.Count, 1) - 1, 0, 1) As Double, K(0, 1) As Double
                    For a As Integer = 0 To args.Count - 1
                        vd(a, 0, 0) = args(a).Real : vd(a, 0, 1) = args(a).Imaginary
                    Next
                    If Not MainForm_().RunPluralFunction(n.Name, args.Count, vd, K) Then Throw New ArgumentException(n.Name)
                    Return New Complex(K(0, 0), K(0, 1))
                End If
                If args.Count <> 1 Then Throw New ArgumentException(n.Name)
                Dim z As Complex = args(0)
                Dim realArg As Boolean = z.Imaginary = 0
                Select Case n.Name
                    Case "sin" : Return If(realArg, New Complex(Math.Sin(z.Real), 0), Complex.Sin(z))
                    Case "cos" : Return If(realArg, New Complex(Math.Cos(z.Real), 0), Complex.Cos(z))
                    Case "tan" : Return If(realArg, New Complex(Math.Tan(z.Real), 0), Complex.Tan(z))
                    Case "cot" : Return 1 / Complex.Tan(z)
                    Case "sec" : Return 1 / Complex.Cos(z)
                    Case "csc" : Return 1 / Complex.Sin(z)
                    Case "asin" : Return If(realArg AndAlso Math.Abs(z.Real) <= 1, New Complex(Math.Asin(z.Real), 0), Complex.Asin(z))
                    Case "acos" : Return If(realArg AndAlso Math.Abs(z.Real) <= 1, New Complex(Math.Acos(z.Real), 0), Complex.Acos(z))
                    Case "atan" : Return If(realArg, New Complex(Math.Atan(z.Real), 0), Complex.Atan(z))
                    Case "sinh" : Return Complex.Sinh(z)
                    Case "cosh" : Return Complex.Cosh(z)
                    Case "tanh" : Return Complex.Tanh(z)
                    Case "exp" : Return Complex.Exp(z)
                    Case "log", "ln" : Return Complex.Log(z)
                    Case "lg", "log10" : Return Complex.Log10(z)
                    Case "sqrt" : Return If(realArg AndAlso z.Real >= 0, New Complex(Math.Sqrt(z.Real), 0), Complex.Sqrt(z))
                    Case "abs" : Return New Complex(Complex.Abs(z), 0)
                    Case "arg" : Return New Complex(z.Phase, 0)
                    Case "conj" : Return Complex.Conjugate(z)
                    Case "real" : Return New Complex(z.Real, 0)
                    Case "imag" : Return New Complex(z.Imaginary, 0)
                    Case "sign" : Return New Complex(Math.Sign(z.Real), 0)
                    Case "gamma"
                        If realArg Then Return New Complex(GammaReal(z.Real), 0)
                        Dim g As New Plural(z.Real, z.Imaginary)
                        Dim r As Plural = g.PluralGamma(g)
                        Return New Complex(r.Real, r.Imag)
                    Case "erf"
                        Dim g As New Plural(z.Real, z.Imaginary)
                        Dim r As Plural = g.PluralErf(g)
                        Return New Complex(r.Real, r.Imag)
                End Select
        End Select
        Throw New ArgumentException(n.Name)
    End Function

    Private Shared Function CPow(a As Complex, b As Complex) As Complex
        If a.Imaginary = 0 AndAlso b.Imaginary = 0 AndAlso (a.Real >= 0 OrElse b.Real = Math.Floor(b.Real)) Then
            Return New Complex(Math.Pow(a.Real, b.Real), 0)
        End If
        If a = Complex.Zero Then Return Complex.Zero
        Return Complex.Pow(a, b)
    End Function
#End Region

#Region "矩阵分解"
    Private Shared Function Eye_(n As Integer) As Double(,)
        Dim r(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            r(i, i) = 1
        Next
        Return r
    End Function

    Friend Shared Function MulM(a(,) As Double, b(,) As Double) As Double(,)
        Dim ra As Integer = a.GetLength(0), ca As Integer = a.GetLength(1), cb As Integer = b.GetLength(1)
        Dim r(ra - 1, cb - 1) As Double
        For i As Integer = 0 To ra - 1
            For k As Integer = 0 To ca - 1
                Dim v As Double = a(i, k)
                If v = 0 Then Continue For
                For j As Integer = 0 To cb - 1
                    r(i, j) += v * b(k, j)
                Next
            Next
        Next
        Return r
    End Function

    Friend Shared Function TransM(a(,) As Double) As Double(,)
        Dim r(a.GetLength(1) - 1, a.GetLength(0) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1
                r(j, i) = a(i, j)
            Next
        Next
        Return r
    End Function

    ''' <summary>1: symmetric positive definite, 0: symmetric only, -1: not symmetric (or not square).</summary>
    Public Function Math_Matrix_SPD(ByVal A(,) As Double) As Integer
        Dim n As Integer = A.GetLength(0)
        If n <> A.GetLength(1) Then Return -1
        For i As Integer = 0 To n - 1
            For j As Integer = i + 1 To n - 1
                If Math.Abs(A(i, j) - A(j, i)) > 1.0E-12 * (1 + Math.Abs(A(i, j))) Then Return -1
            Next
        Next
        Dim L(,) As Double = Nothing
        Return If(Math_Matrix_LLt(A, L), 1, 0)
    End Function

    ''' <summary>Cholesky factor: A = L·Lᵀ with L lower triangular. False when A is not positive definite.</summary>
    Public Function Math_Matrix_LLt(ByVal A(,) As Double, ByRef L(,) As Double) As Boolean
        Dim n As Integer = A.GetLength(0)
        If n <> A.GetLength(1) Then Return False
        Dim r(n - 1, n - 1) As Double
        For j As Integer = 0 To n - 1
            Dim s As Double = A(j, j)
            For k As Integer = 0 To j - 1
                s -= r(j, k) * r(j, k)
            Next
            If s <= 0 OrElse Double.IsNaN(s) Then Return False
            r(j, j) = Math.Sqrt(s)
            For i As Integer = j + 1 To n - 1
                Dim t As Double = A(i, j)
                For k As Integer = 0 To j - 1
                    t -= r(i, k) * r(j, k)
                Next
                r(i, j) = t / r(j, j)
            Next
        Next
        L = r
        Return True
    End Function

    ''' <summary>A = L·U without pivoting, L with unit diagonal (Doolittle); n is the size.</summary>
    Public Function Math_Matrix_LU(ByVal A(,) As Double, ByVal n As Integer, ByRef L(,) As Double, ByRef U(,) As Double) As Boolean
        n = A.GetLength(0)
        Dim l_(n - 1, n - 1) As Double, u_(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            For k As Integer = i To n - 1
                Dim s As Double = A(i, k)
                For j As Integer = 0 To i - 1
                    s -= l_(i, j) * u_(j, k)
                Next
                u_(i, k) = s
            Next
            If Math.Abs(u_(i, i)) < 1.0E-300 Then Return False
            l_(i, i) = 1
            For k As Integer = i + 1 To n - 1
                Dim s As Double = A(k, i)
                For j As Integer = 0 To i - 1
                    s -= l_(k, j) * u_(j, i)
                Next
                l_(k, i) = s / u_(i, i)
            Next
        Next
        L = l_ : U = u_
        Return True
    End Function

    ''' <summary>A = L·U without pivoting, U with unit diagonal (Crout).</summary>
    Public Function Math_Matrix_LU2(ByVal A(,) As Double, ByVal n As Integer, ByRef L(,) As Double, ByRef U(,) As Double) As Boolean
        Dim lt(,) As Double = Nothing, ut(,) As Double = Nothing
        ' Crout of A is the transpose of Doolittle of Aᵀ
        If Not Math_Matrix_LU(TransM(A), n, lt, ut) Then Return False
        L = TransM(ut) : U = TransM(lt)
        Return True
    End Function

    ''' <summary>
    ''' P·A = L·U with partial (row) pivoting; n is the last index. crout True gives U a unit
    ''' diagonal instead of L.
    ''' </summary>
    Public Function Math_Matrix_LUP(ByVal A(,) As Double, ByRef U(,) As Double, ByRef L(,) As Double, ByRef P(,) As Double, ByVal n As Integer, ByVal crout As Boolean) As Boolean
        Dim sz As Integer = A.GetLength(0)
        Dim a_(,) As Double = CType(A.Clone, Double(,))
        Dim perm(sz - 1) As Integer
        For i As Integer = 0 To sz - 1
            perm(i) = i
        Next
        Dim l_(sz - 1, sz - 1) As Double
        For k As Integer = 0 To sz - 1
            Dim pv As Integer = k
            For i As Integer = k + 1 To sz - 1
                If Math.Abs(a_(i, k)) > Math.Abs(a_(pv, k)) Then pv = i
            Next
            If Math.Abs(a_(pv, k)) < 1.0E-300 Then Return False
            If pv <> k Then
                For j As Integer = 0 To sz - 1
                    Dim t As Double = a_(k, j) : a_(k, j) = a_(pv, j) : a_(pv, j) = t
                    t = l_(k, j) : l_(k, j) = l_(pv, j) : l_(pv, j) = t
                Next
                Dim ti As Integer = perm(k) : perm(k) = perm(pv) : perm(pv) = ti
            End If
            For i As Integer = k + 1 To sz - 1
                Dim f As Double = a_(i, k) / a_(k, k)
                l_(i, k) = f
                For j As Integer = k To sz - 1
                    a_(i, j) -= f * a_(k, j)
                Next
            Next
        Next
        Dim u_(sz - 1, sz - 1) As Double, p_(sz - 1, sz - 1) As Double
        For i As Integer = 0 To sz - 1
            l_(i, i) = 1
            p_(i, perm(i)) = 1
            For j As Integer = i To sz - 1
                u_(i, j) = a_(i, j)
            Next
        Next
        If crout Then
            ' move the diagonal of U into L
            For i As Integer = 0 To sz - 1
                Dim d As Double = u_(i, i)
                For j As Integer = i To sz - 1
                    u_(i, j) /= d
                Next
                For k As Integer = i To sz - 1
                    l_(k, i) *= d
                Next
            Next
        End If
        U = u_ : L = l_ : P = p_
        Return True
    End Function

    ''' <summary>P·A·Q = L·U with full pivoting (rows P, columns Q); n is the last index.</summary>
    Public Function Math_Matrix_LUPQ(ByVal A(,) As Double, ByRef U(,) As Double, ByRef L(,) As Double, ByRef Q(,) As Double, ByRef P(,) As Double, ByVal n As Integer, ByVal crout As Boolean) As Boolean
        Dim sz As Integer = A.GetLength(0)
        Dim a_(,) As Double = CType(A.Clone, Double(,))
        Dim pr(sz - 1) As Integer, pc(sz - 1) As Integer
        For i As Integer = 0 To sz - 1
            pr(i) = i : pc(i) = i
        Next
        Dim l_(sz - 1, sz - 1) As Double
        For k As Integer = 0 To sz - 1
            Dim bi As Integer = k, bj As Integer = k
            For i As Integer = k To sz - 1
                For j As Integer = k To sz - 1
                    If Math.Abs(a_(i, j)) > Math.Abs(a_(bi, bj)) Then bi = i : bj = j
                Next
            Next
            If Math.Abs(a_(bi, bj)) < 1.0E-300 Then Return False
            If bi <> k Then
                For j As Integer = 0 To sz - 1
                    Dim t As Double = a_(k, j) : a_(k, j) = a_(bi, j) : a_(bi, j) = t
                    t = l_(k, j) : l_(k, j) = l_(bi, j) : l_(bi, j) = t
                Next
                Dim ti As Integer = pr(k) : pr(k) = pr(bi) : pr(bi) = ti
            End If
            If bj <> k Then
                For i As Integer = 0 To sz - 1
                    Dim t As Double = a_(i, k) : a_(i, k) = a_(i, bj) : a_(i, bj) = t
                Next
                Dim ti As Integer = pc(k) : pc(k) = pc(bj) : pc(bj) = ti
            End If
            For i As Integer = k + 1 To sz - 1
                Dim f As Double = a_(i, k) / a_(k, k)
                l_(i, k) = f
                For j As Integer = k To sz - 1
                    a_(i, j) -= f * a_(k, j)
                Next
            Next
        Next
        Dim u_(sz - 1, sz - 1) As Double, p_(sz - 1, sz - 1) As Double, q_(sz - 1, sz - 1) As Double
        For i As Integer = 0 To sz - 1
            l_(i, i) = 1
            p_(i, pr(i)) = 1
            q_(pc(i), i) = 1
            For j As Integer = i To sz - 1
                u_(i, j) = a_(i, j)
            Next
        Next
        If crout Then
            For i As Integer = 0 To sz - 1
                Dim d As Double = u_(i, i)
                For j As Integer = i To sz - 1
                    u_(i, j) /= d
                Next
                For k As Integer = i To sz - 1
                    l_(k, i) *= d
                Next
            Next
        End If
        U = u_ : L = l_ : P = p_ : Q = q_
        Return True
    End Function

    ''' <summary>Inverse of a square matrix; False when singular.</summary>
    Public Function MatrixInv(ByVal A(,) As Double, ByRef ret(,) As Double) As Boolean
        Dim n As Integer = A.GetLength(0)
        If n <> A.GetLength(1) Then Return False
        Dim ok As Boolean
        Dim r(,) As Double = Math_Matrix_Div_Gauss(A, Eye_(n), ok)
        If Not ok Then Return False
        ret = r
        Return True
    End Function

    ''' <summary>Trace (sum of the diagonal).</summary>
    Public Function Math_Matrix_Trace(ByVal A(,) As Double, ByVal n As Integer) As Double
        Dim s As Double = 0
        For i As Integer = 0 To Math.Min(A.GetLength(0), A.GetLength(1)) - 1
            s += A(i, i)
        Next
        Return s
    End Function

    ''' <summary>Product of all elements.</summary>
    Public Function Math_MulSum(ByVal A(,) As Double, ByVal m As Integer, ByVal len As Integer) As Double
        Dim p As Double = 1
        For Each v As Double In A
            p *= v
        Next
        Return p
    End Function

    ''' <summary>Area of the polygon whose vertices are the columns of a 2×n matrix (shoelace formula).</summary>
    Public Function POlyArea(ByVal A(,) As Double) As Double
        Dim n As Integer = A.GetLength(1)
        Dim s As Double = 0
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod n
            s += A(0, i) * A(1, j) - A(0, j) * A(1, i)
        Next
        Return Math.Abs(s) / 2
    End Function

    ''' <summary>Pseudo-inverse; returns its row count (the columns of A), 0 on failure.</summary>
    Public Function Math_Matrix_Pinv2(ByVal A(,) As Double, ByVal tol As Double, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        If Not Math_Matrix_Pinv(A, ret) Then Return 0
        Return ret.GetLength(0)
    End Function

    ''' <summary>Symmetric square root of a symmetric positive semi-definite matrix (through its eigenvectors).</summary>
    Private Shared Function SqrtSym(S(,) As Double) As Double(,)
        Dim U(,) As Double = Nothing, sv() As Double = Nothing, V(,) As Double = Nothing
        SvdJacobi(S, U, sv, V)
        Dim n As Integer = S.GetLength(0)
        Dim r(n - 1, n - 1) As Double
        For k As Integer = 0 To sv.Length - 1
            Dim sq As Double = Math.Sqrt(sv(k))
            For i As Integer = 0 To n - 1
                For j As Integer = 0 To n - 1
                    r(i, j) += U(i, k) * sq * V(j, k)
                Next
            Next
        Next
        Return r
    End Function

    ''' <summary>Right polar decomposition A = U·P (U orthogonal, P = (AᵀA)^½ symmetric).</summary>
    Public Function Math_Matrix_RU(ByVal A(,) As Double, ByVal n As Integer, ByRef U(,) As Double, ByRef P(,) As Double) As Boolean
        Return Polar(A, U, P, False)
    End Function

    ''' <summary>Left polar decomposition A = P·U (P = (AAᵀ)^½ symmetric, U orthogonal): P first, U second.</summary>
    Public Function Math_Matrix_VR(ByVal A(,) As Double, ByVal n As Integer, ByRef P(,) As Double, ByRef U(,) As Double) As Boolean
        Return Polar(A, U, P, True)
    End Function

    ''' <summary>A = Uu·S·Vᵀ gives U = Uu·Vᵀ, and P = V·S·Vᵀ (right) or Uu·S·Uuᵀ (left).</summary>
    Private Function Polar(ByVal A(,) As Double, ByRef U(,) As Double, ByRef P(,) As Double, ByVal isLeft As Boolean) As Boolean
        Dim Uu(,) As Double = Nothing, s() As Double = Nothing, V(,) As Double = Nothing
        If A.GetLength(0) <> A.GetLength(1) Then Return False
        SvdJacobi(A, Uu, s, V)
        If s(s.Length - 1) <= 1.0E-14 * Math.Max(1, s(0)) Then Return False
        U = MulM(Uu, TransM(V))
        Dim sz As Integer = s.Length
        Dim D(sz - 1, sz - 1) As Double
        For i As Integer = 0 To sz - 1
            D(i, i) = s(i)
        Next
        Dim W(,) As Double = If(isLeft, Uu, V)
        P = MulM(MulM(W, D), TransM(W))
        Return True
    End Function

    ''' <summary>Gram-Schmidt: A = Q·R with orthonormal columns Q and upper triangular R; returns the rank found.</summary>
    Public Function Math_Matrix_SG(ByVal A(,) As Double, ByRef Q(,) As Double, ByRef R(,) As Double) As Integer
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1)
        Dim q_(m - 1, n - 1) As Double, r_(n - 1, n - 1) As Double
        Dim rank As Integer = 0
        For j As Integer = 0 To n - 1
            Dim v(m - 1) As Double
            For i As Integer = 0 To m - 1
                v(i) = A(i, j)
            Next
            For k As Integer = 0 To j - 1
                Dim d As Double = 0
                For i As Integer = 0 To m - 1
                    d += q_(i, k) * v(i)
                Next
                r_(k, j) = d
                For i As Integer = 0 To m - 1
                    v(i) -= d * q_(i, k)
                Next
            Next
            Dim nv As Double = 0
            For i As Integer = 0 To m - 1
                nv += v(i) * v(i)
            Next
            nv = Math.Sqrt(nv)
            r_(j, j) = nv
            If nv > 1.0E-13 Then
                rank += 1
                For i As Integer = 0 To m - 1
                    q_(i, j) = v(i) / nv
                Next
            End If
        Next
        Q = q_ : R = r_
        Return rank
    End Function

    ''' <summary>Orthonormalizes the columns of a square matrix (Gram-Schmidt); False when they are dependent.</summary>
    Public Function Math_Matrix_Schmidt(ByVal A(,) As Double, ByRef ret(,) As Double) As Boolean
        If A.GetLength(0) <> A.GetLength(1) Then Return False
        Dim R(,) As Double = Nothing
        If Math_Matrix_SG(A, ret, R) < A.GetLength(1) Then Return False
        Return True
    End Function

    ''' <summary>Scatter matrix Σ(xᵢ-x̄)(xᵢ-x̄)ᵀ of the rows xᵢ of A; returns its size.</summary>
    Public Function Math_Matrix_Scatter(ByVal A(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        Dim r As Integer = A.GetLength(0), c As Integer = A.GetLength(1)
        Dim mean(c - 1) As Double
        For j As Integer = 0 To c - 1
            For i As Integer = 0 To r - 1
                mean(j) += A(i, j)
            Next
            mean(j) /= r
        Next
        Dim s(c - 1, c - 1) As Double
        For i As Integer = 0 To r - 1
            For ia As Integer = 0 To c - 1
                For ib As Integer = 0 To c - 1
                    s(ia, ib) += (A(i, ia) - mean(ia)) * (A(i, ib) - mean(ib))
                Next
            Next
        Next
        ret = s
        Return c
    End Function

    ''' <summary>Householder reduction of a symmetric matrix to tridiagonal form; False when A is not symmetric.</summary>
    Public Function Math_Matrix_SymTridMatrix(ByVal A(,) As Double, ByVal n As Integer, ByVal keepQ As Boolean, ByRef ret(,) As Double) As Boolean
        If Math_Matrix_SPD(A) = -1 Then Return False
        Dim sz As Integer = A.GetLength(0)
        Dim a_(,) As Double = CType(A.Clone, Double(,))
        For col As Integer = 0 To sz - 3
            Dim alpha As Double = 0
            For i As Integer = col + 1 To sz - 1
                alpha += a_(i, col) * a_(i, col)
            Next
            alpha = Math.Sqrt(alpha)
            If alpha = 0 Then Continue For
            If a_(col + 1, col) > 0 Then alpha = -alpha
            Dim v(sz - 1) As Double
            v(col + 1) = a_(col + 1, col) - alpha
            For i As Integer = col + 2 To sz - 1
                v(i) = a_(i, col)
            Next
            Dim vv As Double = 0
            For i As Integer = col + 1 To sz - 1
                vv += v(i) * v(i)
            Next
            If vv = 0 Then Continue For
            Dim H(,) As Double = Eye_(sz)
            For i As Integer = 0 To sz - 1
                For j As Integer = 0 To sz - 1
                    H(i, j) -= 2 * v(i) * v(j) / vv
                Next
            Next
            a_ = MulM(MulM(H, a_), H)
        Next
        For i As Integer = 0 To sz - 1
            For j As Integer = 0 To sz - 1
                If Math.Abs(i - j) > 1 OrElse Math.Abs(a_(i, j)) < 1.0E-15 Then If Math.Abs(i - j) > 1 Then a_(i, j) = 0
            Next
        Next
        ret = a_
        Return True
    End Function

    ''' <summary>Householder QR of a square matrix: A = Q·R.</summary>
    Public Function Math_Matrix_QR(ByVal A(,) As Double, ByRef Q(,) As Double, ByRef R(,) As Double) As Boolean
        If A.GetLength(0) <> A.GetLength(1) Then Return False
        Dim rr As Integer = 0, nn As Integer = 0
        Return Math_Matrix_QR22(A, Q, R, nn, rr)
    End Function

    ''' <summary>Householder QR of an m×n matrix: Q is m×m orthogonal, R is m×n upper triangular; m and n are returned.</summary>
    Public Function Math_Matrix_QR22(ByVal A(,) As Double, ByRef Q(,) As Double, ByRef R(,) As Double, ByRef n As Integer, ByRef m As Integer) As Boolean
        Dim rows As Integer = A.GetLength(0), cols As Integer = A.GetLength(1)
        Dim r_(,) As Double = CType(A.Clone, Double(,))
        Dim q_(,) As Double = Eye_(rows)
        For k As Integer = 0 To Math.Min(rows - 1, cols) - 1
            Dim alpha As Double = 0
            For i As Integer = k To rows - 1
                alpha += r_(i, k) * r_(i, k)
            Next
            alpha = Math.Sqrt(alpha)
            If alpha = 0 Then Continue For
            If r_(k, k) > 0 Then alpha = -alpha
            Dim v(rows - 1) As Double
            v(k) = r_(k, k) - alpha
            For i As Integer = k + 1 To rows - 1
                v(i) = r_(i, k)
            Next
            Dim vv As Double = 0
            For i As Integer = k To rows - 1
                vv += v(i) * v(i)
            Next
            If vv = 0 Then Continue For
            For j As Integer = 0 To cols - 1
                Dim s As Double = 0
                For i As Integer = k To rows - 1
                    s += v(i) * r_(i, j)
                Next
                s = 2 * s / vv
                For i As Integer = k To rows - 1
                    r_(i, j) -= s * v(i)
                Next
            Next
            For i As Integer = 0 To rows - 1
                Dim s As Double = 0
                For j As Integer = k To rows - 1
                    s += q_(i, j) * v(j)
                Next
                s = 2 * s / vv
                For j As Integer = k To rows - 1
                    q_(i, j) -= s * v(j)
                Next
            Next
            For i As Integer = k + 1 To rows - 1
                r_(i, k) = 0
            Next
        Next
        Q = q_ : R = r_ : n = rows : m = cols
        Return True
    End Function

    ''' <summary>Singular values of A (descending) as a column in ret; returns their number.</summary>
    Public Function Math_Matrix_Svd(ByVal A(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        Dim U(,) As Double = Nothing, s() As Double = Nothing, V(,) As Double = Nothing
        Try
            SvdJacobi(A, U, s, V)
        Catch ex As Exception
            Return 0
        End Try
        Dim r(s.Length - 1, 0) As Double
        For i As Integer = 0 To s.Length - 1
            r(i, 0) = s(i)
        Next
        ret = r
        Return s.Length
    End Function

    ''' <summary>
    ''' Eigenvalues of an n×n matrix by Hessenberg reduction and shifted QR: ret(i, 0) real part,
    ''' ret(i, 1) imaginary part. With round, they are rounded to the given number of decimals.
    ''' </summary>
    Public Function Math_Matrix_EigenValue(ByVal A(,) As Double, ByVal n As Integer, ByVal maxIter As Integer, ByVal digits As Integer, ByRef ret(,) As Double, ByVal round As Boolean) As Boolean
        n = A.GetLength(0)
        If n <> A.GetLength(1) Then Return False
        Dim wr(n - 1) As Double, wi(n - 1) As Double
        If Not Hqr(Hess_(A), n, wr, wi, Math.Max(maxIter, 60)) Then Return False
        Dim r(n - 1, 1) As Double
        For i As Integer = 0 To n - 1
            r(i, 0) = wr(i) : r(i, 1) = wi(i)
            If round Then
                r(i, 0) = Math.Round(r(i, 0), Math.Min(Math.Max(digits, 0), 15))
                r(i, 1) = Math.Round(r(i, 1), Math.Min(Math.Max(digits, 0), 15))
            End If
        Next
        ret = r
        Return True
    End Function

    Private Shared Function Hess_(A(,) As Double) As Double(,)
        Dim n As Integer = A.GetLength(0)
        Dim a_(,) As Double = CType(A.Clone, Double(,))
        For m As Integer = 1 To n - 2
            Dim x As Double = 0
            Dim i As Integer = m
            For j As Integer = m To n - 1
                If Math.Abs(a_(j, m - 1)) > Math.Abs(x) Then x = a_(j, m - 1) : i = j
            Next
            If i <> m Then
                For j As Integer = m - 1 To n - 1
                    Dim t As Double = a_(i, j) : a_(i, j) = a_(m, j) : a_(m, j) = t
                Next
                For j As Integer = 0 To n - 1
                    Dim t As Double = a_(j, i) : a_(j, i) = a_(j, m) : a_(j, m) = t
                Next
            End If
            If x <> 0 Then
                For i2 As Integer = m + 1 To n - 1
                    Dim y As Double = a_(i2, m - 1)
                    If y <> 0 Then
                        y /= x
                        a_(i2, m - 1) = y
                        For j As Integer = m To n - 1
                            a_(i2, j) -= y * a_(m, j)
                        Next
                        For j As Integer = 0 To n - 1
                            a_(j, m) += y * a_(j, i2)
                        Next
                    End If
                Next
            End If
        Next
        For i As Integer = 2 To n - 1
            For j As Integer = 0 To i - 2
                a_(i, j) = 0
            Next
        Next
        Return a_
    End Function

    ''' <summary>Eigenvalues of an upper Hessenberg matrix (Francis double shift QR, after Numerical Recipes hqr).</summary>
    Private Shared Function Hqr(a(,) As Double, n As Integer, wr() As Double, wi() As Double, maxIter As Integer) As Boolean
        Dim nn, m, l, k, j, its, i, mmin As Integer
        Dim z, y, x, w, v, u, t, s, r, q, p, anorm As Double
        r = 0 : q = 0 : p = 0
        anorm = 0
        For i = 0 To n - 1
            For j = Math.Max(i - 1, 0) To n - 1
                anorm += Math.Abs(a(i, j))
            Next
        Next
        nn = n - 1
        t = 0.0
        While nn >= 0
            its = 0
            Do
                For l = nn To 1 Step -1
                    s = Math.Abs(a(l - 1, l - 1)) + Math.Abs(a(l, l))
                    If s = 0.0 Then s = anorm
                    If Math.Abs(a(l, l - 1)) + s = s Then
                        a(l, l - 1) = 0.0
                        Exit For
                    End If
                Next
                If l < 0 Then l = 0
                x = a(nn, nn)
                If l = nn Then
                    wr(nn) = x + t : wi(nn) = 0.0 : nn -= 1
                    Exit Do
                Else
                    y = a(nn - 1, nn - 1)
                    w = a(nn, nn - 1) * a(nn - 1, nn)
                    If l = nn - 1 Then
                        p = 0.5 * (y - x)
                        q = p * p + w
                        z = Math.Sqrt(Math.Abs(q))
                        x += t
                        If q >= 0.0 Then
                            z = p + If(p >= 0, Math.Abs(z), -Math.Abs(z))
                            wr(nn - 1) = x + z : wr(nn) = wr(nn - 1)
                            If z <> 0 Then wr(nn) = x - w / z
                            wi(nn - 1) = 0.0 : wi(nn) = 0.0
                        Else
                            wr(nn - 1) = x + p : wr(nn) = x + p
                            wi(nn - 1) = -z : wi(nn) = z
                        End If
                        nn -= 2
                        Exit Do
                    Else
                        If its = maxIter Then Return False
                        If its = 10 OrElse its = 20 Then
                            t += x
                            For i = 0 To nn
                                a(i, i) -= x
                            Next
                            s = Math.Abs(a(nn, nn - 1)) + Math.Abs(a(nn - 1, nn - 2))
                            x = 0.75 * s : y = x
                            w = -0.4375 * s * s
                        End If
                        its += 1
                        For m = nn - 2 To l Step -1
                            z = a(m, m)
                            r = x - z
                            s = y - z
                            p = (r * s - w) / a(m + 1, m) + a(m, m + 1)
                            q = a(m + 1, m + 1) - z - r - s
                            r = a(m + 2, m + 1)
                            s = Math.Abs(p) + Math.Abs(q) + Math.Abs(r)
                            p /= s : q /= s : r /= s
                            If m = l Then Exit For
                            u = Math.Abs(a(m, m - 1)) * (Math.Abs(q) + Math.Abs(r))
                            v = Math.Abs(p) * (Math.Abs(a(m - 1, m - 1)) + Math.Abs(z) + Math.Abs(a(m + 1, m + 1)))
                            If u + v = v Then Exit For
                        Next
                        If m < l Then m = l
                        For i = m + 2 To nn
                            a(i, i - 2) = 0.0
                            If i <> m + 2 Then a(i, i - 3) = 0.0
                        Next
                        For k = m To nn - 1
                            If k <> m Then
                                p = a(k, k - 1)
                                q = a(k + 1, k - 1)
                                r = 0.0
                                If k <> nn - 1 Then r = a(k + 2, k - 1)
                                x = Math.Abs(p) + Math.Abs(q) + Math.Abs(r)
                                If x <> 0.0 Then
                                    p /= x : q /= x : r /= x
                                End If
                            End If
                            Dim sq As Double = Math.Sqrt(p * p + q * q + r * r)
                            s = If(p >= 0, sq, -sq)
                            If s <> 0 Then
                                If k = m Then
                                    If l <> m Then a(k, k - 1) = -a(k, k - 1)
                                Else
                                    a(k, k - 1) = -s * x
                                End If
                                p += s
                                x = p / s : y = q / s : z = r / s
                                q /= p : r /= p
                                For j = k To nn
                                    p = a(k, j) + q * a(k + 1, j)
                                    If k <> nn - 1 Then
                                        p += r * a(k + 2, j)
                                        a(k + 2, j) -= p * z
                                    End If
                                    a(k + 1, j) -= p * y
                                    a(k, j) -= p * x
                                Next
                                mmin = If(nn < k + 3, nn, k + 3)
                                For i = l To mmin
                                    p = x * a(i, k) + y * a(i, k + 1)
                                    If k <> nn - 1 Then
                                        p += z * a(i, k + 2)
                                        a(i, k + 2) -= p * r
                                    End If
                                    a(i, k + 1) -= p * q
                                    a(i, k) -= p
                                Next
                            End If
                        Next
                    End If
                End If
            Loop While l < nn - 1
        End While
        Return True
    End Function

    ''' <summary>Simplifies an expression text (constant folding, 0 and 1 terms); unparsable text comes back unchanged.</summary>
    Public Function Simplef(ByVal f As String) As String
        Try
            Return ExprNode.Simplify(ExprNode.Parse(f)).ToString
        Catch ex As Exception
            Return f
        End Try
    End Function
#End Region

#Region "高精度"
    ''' <summary>ln(10) as text (cached for bglog10).</summary>
    Public MyLog10 As String = ""

    ''' <summary>Working digits of the high-precision functions (sin, exp, log, ...).</summary>
    Public BigDigits As Integer = 60

    Private Shared ReadOnly NumRe As New Regex("^\s*([+-]?)(\d*)(?:\.(\d*))?(?:[eE]([+-]?\d+))?\s*$")

    ''' <summary>Parses a decimal text to the fixed-point value v·10^-p. False when it is no number.</summary>
    Private Shared Function BigParse(ByVal s As String, ByVal p As Integer, ByRef v As BigInteger) As Boolean
        If s Is Nothing Then Return False
        Dim m As Match = NumRe.Match(s)
        If Not m.Success OrElse (m.Groups(2).Value = "" AndAlso m.Groups(3).Value = "") Then Return False
        Dim digits As String = m.Groups(2).Value & m.Groups(3).Value
        If digits = "" Then digits = "0"
        Dim ex As Integer = -m.Groups(3).Value.Length
        If m.Groups(4).Value <> "" Then ex += Integer.Parse(m.Groups(4).Value)
        v = BigInteger.Parse(digits)
        ex += p
        If ex >= 0 Then v *= BigInteger.Pow(10, ex) Else v /= BigInteger.Pow(10, -ex)
        If m.Groups(1).Value = "-" Then v = -v
        Return True
    End Function

    ''' <summary>Text of v·10^-p with at most d decimals, trailing zeros removed.</summary>
    Private Shared Function BigFormat(ByVal v As BigInteger, ByVal p As Integer, ByVal d As Integer) As String
        Dim neg As Boolean = v.Sign < 0
        v = BigInteger.Abs(v)
        If d < p Then
            Dim f As BigInteger = BigInteger.Pow(10, p - d)
            v = (v + f / 2) / f
            p = d
        End If
        Dim s As String = v.ToString.PadLeft(p + 1, "0"c)
        Dim ip As String = s.Substring(0, s.Length - p), fp As String = s.Substring(s.Length - p).TrimEnd("0"c)
        Dim r As String = ip & If(fp = "", "", "." & fp)
        If neg AndAlso r <> "0" Then r = "-" & r
        Return r
    End Function

    Private Shared Function One(p As Integer) As BigInteger
        Return BigInteger.Pow(10, p)
    End Function

    Private Shared Function FMul(a As BigInteger, b As BigInteger, p As Integer) As BigInteger
        Return a * b / One(p)
    End Function

    Private Shared Function FDiv(a As BigInteger, b As BigInteger, p As Integer) As BigInteger
        Return a * One(p) / b
    End Function

    Private Shared Function ISqrt(n As BigInteger) As BigInteger
        If n.Sign <= 0 Then Return BigInteger.Zero
        Dim x As BigInteger = BigInteger.Pow(2, CInt(Math.Ceiling(BigInteger.Log(n, 2) / 2)) + 1)
        Do
            Dim y As BigInteger = (x + n / x) / 2
            If y >= x Then Return x
            x = y
        Loop
    End Function

    Private Shared Function FSqrt(a As BigInteger, p As Integer) As BigInteger
        Return ISqrt(a * One(p))
    End Function

    Private Shared Function FPi(p As Integer) As BigInteger
        Return BigPi(p)
    End Function

    Private Shared Function FExp(x As BigInteger, p As Integer) As BigInteger
        ' exp(x) = exp(x/2^k)^(2^k)
        Dim k As Integer = 0
        Dim one_ As BigInteger = One(p)
        While BigInteger.Abs(x) > one_ / 100
            x /= 2 : k += 1
        End While
        Dim sum As BigInteger = one_, term As BigInteger = one_
        Dim n As Integer = 1
        Do
            term = term * x / one_ / n
            If term.IsZero Then Exit Do
            sum += term
            n += 1
        Loop
        For i As Integer = 1 To k
            sum = FMul(sum, sum, p)
        Next
        Return sum
    End Function

    Private Shared Function FLn(x As BigInteger, p As Integer) As BigInteger
        If x.Sign <= 0 Then Throw New ArgumentException("ln")
        Dim one_ As BigInteger = One(p)
        ' x = m·2^e with m in [0.5, 1)... reduce by powers of 2
        Dim e As Integer = 0
        While x > 2 * one_
            x /= 2 : e += 1
        End While
        While x < one_ / 2
            x *= 2 : e -= 1
        End While
        Dim z As BigInteger = FDiv(x - one_, x + one_, p)
        Dim z2 As BigInteger = FMul(z, z, p)
        Dim sum As BigInteger = BigInteger.Zero, term As BigInteger = z
        Dim k As Integer = 1
        Do
            Dim t As BigInteger = term / k
            If t.IsZero Then Exit Do
            sum += t
            term = FMul(term, z2, p)
            k += 2
        Loop
        sum *= 2
        If e <> 0 Then sum += e * FLn2(p)
        Return sum
    End Function

    Private Shared Function FLn2(p As Integer) As BigInteger
        ' ln2 = 2 atanh(1/3)
        Dim one_ As BigInteger = One(p)
        Dim z As BigInteger = one_ / 3, z2 As BigInteger = one_ / 9
        Dim sum As BigInteger = BigInteger.Zero, term As BigInteger = z
        Dim k As Integer = 1
        Do
            Dim t As BigInteger = term / k
            If t.IsZero Then Exit Do
            sum += t
            term = FMul(term, z2, p)
            k += 2
        Loop
        Return 2 * sum
    End Function

    Private Shared Function FSinCos(x As BigInteger, p As Integer, wantSin As Boolean) As BigInteger
        Dim one_ As BigInteger = One(p)
        Dim twoPi As BigInteger = 2 * FPi(p)
        x = BigInteger.Remainder(x, twoPi)
        Dim sum As BigInteger, term As BigInteger
        Dim x2 As BigInteger = FMul(x, x, p)
        Dim n As Integer
        If wantSin Then
            sum = x : term = x : n = 1
        Else
            sum = one_ : term = one_ : n = 0
        End If
        Do
            term = -term * x2 / one_ / ((n + 1) * (n + 2))
            If term.IsZero Then Exit Do
            sum += term
            n += 2
        Loop
        Return sum
    End Function

    Private Shared Function FAtan(x As BigInteger, p As Integer) As BigInteger
        Dim one_ As BigInteger = One(p)
        Dim neg As Boolean = x.Sign < 0
        x = BigInteger.Abs(x)
        Dim inv As Boolean = x > one_
        If inv Then x = FDiv(one_, x, p)
        ' halve the angle twice: atan(x) = 2 atan(x / (1 + sqrt(1 + x²)))
        Dim doubling As Integer = 0
        For i As Integer = 1 To 3
            x = FDiv(x, one_ + FSqrt(one_ + FMul(x, x, p), p), p)
            doubling += 1
        Next
        Dim x2 As BigInteger = FMul(x, x, p)
        Dim sum As BigInteger = BigInteger.Zero, term As BigInteger = x
        Dim k As Integer = 1, sg As Integer = 1
        Do
            Dim t As BigInteger = term / k
            If t.IsZero Then Exit Do
            sum += sg * t
            term = FMul(term, x2, p)
            k += 2 : sg = -sg
        Loop
        sum *= BigInteger.Pow(2, doubling)
        If inv Then sum = FPi(p) / 2 - sum
        Return If(neg, -sum, sum)
    End Function

    Private Function BigUnary(ByVal s As String, ByVal f As Func(Of BigInteger, Integer, BigInteger)) As String
        Dim p As Integer = BigDigits + 15
        Dim x As BigInteger
        If Not BigParse(s, p, x) Then Return ""
        Try
            Return BigFormat(f(x, p), p, BigDigits)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>a op b for big numbers: 1 +, 2 -, 3 ×, 4 ÷ (n decimals), 5 a·(a+1)·…·b, 6 gcd, 7 mod, 8 lcm.</summary>
    Public Function BigNumberRun(ByVal a As String, ByVal b As String, ByVal n As Integer, ByVal type As Integer) As String
        Select Case type
            Case 1, 2, 3, 4
                Dim p As Integer = Math.Max(n, 0) + 20
                If type <> 4 Then p = Math.Max(DecimalsOf(a), DecimalsOf(b))
                Dim x, y As BigInteger
                If Not BigParse(a, p, x) OrElse Not BigParse(b, p, y) Then Return ""
                Select Case type
                    Case 1 : Return BigFormat(x + y, p, p)
                    Case 2 : Return BigFormat(x - y, p, p)
                    Case 3 : Return BigFormat(x * y, 2 * p, 2 * p)
                    Case Else
                        If y.IsZero Then Return ""
                        Return BigFormat(FDiv(x, y, p), p, Math.Max(n, 0))
                End Select
            Case 5 : Return Factorials_(a, b)
            Case 6, 7, 8
                Dim x, y As BigInteger
                If Not BigInteger.TryParse(a.Trim, x) OrElse Not BigInteger.TryParse(b.Trim, y) Then Return ""
                Select Case type
                    Case 6 : Return BigInteger.GreatestCommonDivisor(x, y).ToString
                    Case 7
                        If y.IsZero Then Return ""
                        Dim r As BigInteger = BigInteger.Remainder(x, y)
                        If r.Sign <> 0 AndAlso r.Sign <> y.Sign Then r += y
                        Return r.ToString
                    Case Else
                        If x.IsZero OrElse y.IsZero Then Return "0"
                        Return BigInteger.Abs(x / BigInteger.GreatestCommonDivisor(x, y) * y).ToString
                End Select
        End Select
        Return ""
    End Function

    Private Shared Function DecimalsOf(s As String) As Integer
        Dim m As Match = NumRe.Match(If(s, ""))
        If Not m.Success Then Return 0
        Dim d As Integer = m.Groups(3).Value.Length
        If m.Groups(4).Value <> "" Then d -= Integer.Parse(m.Groups(4).Value)
        Return Math.Max(d, 0)
    End Function

    ''' <summary>sin (1), cos (2), tan (3) or cot (4) of a big number.</summary>
    Public Function BigNumberTriCal(ByVal s As String, ByVal type As Integer) As String
        Return BigUnary(s, Function(x, p)
                               Select Case type
                                   Case 1 : Return FSinCos(x, p, True)
                                   Case 2 : Return FSinCos(x, p, False)
                                   Case 3 : Return FDiv(FSinCos(x, p, True), FSinCos(x, p, False), p)
                                   Case Else : Return FDiv(FSinCos(x, p, False), FSinCos(x, p, True), p)
                               End Select
                           End Function)
    End Function

    Public Function BigNumberArctan(ByVal s As String) As String
        Return BigUnary(s, AddressOf FAtan)
    End Function

    Public Function BigNumberArccot(ByVal s As String) As String
        Return BigUnary(s, Function(x, p)
                               If x.IsZero Then Return FPi(p) / 2
                               Dim r As BigInteger = FAtan(FDiv(One(p), x, p), p)
                               If x.Sign < 0 Then r += FPi(p)
                               Return r
                           End Function)
    End Function

    Public Function BigNumberArcsin(ByVal s As String) As String
        Return BigUnary(s, Function(x, p)
                               Dim one_ As BigInteger = One(p)
                               If BigInteger.Abs(x) > one_ Then Throw New ArgumentException("asin")
                               If BigInteger.Abs(x) = one_ Then Return x.Sign * FPi(p) / 2
                               Return FAtan(FDiv(x, FSqrt(one_ - FMul(x, x, p), p), p), p)
                           End Function)
    End Function

    Public Function BigNumberArccos(ByVal s As String) As String
        Return BigUnary(s, Function(x, p)
                               Dim one_ As BigInteger = One(p)
                               If BigInteger.Abs(x) > one_ Then Throw New ArgumentException("acos")
                               If BigInteger.Abs(x) = one_ Then Return If(x.Sign > 0, BigInteger.Zero, FPi(p))
                               Return FPi(p) / 2 - FAtan(FDiv(x, FSqrt(one_ - FMul(x, x, p), p), p), p)
                           End Function)
    End Function

    Public Function BigNumberLog(ByVal s As String) As String
        Return BigUnary(s, AddressOf FLn)
    End Function

    Public Function BigNumberExp(ByVal s As String) As String
        Return BigUnary(s, AddressOf FExp)
    End Function

    ''' <summary>Hyperbolic functions: 1 sinh, 2 cosh, 4 tanh, 8 coth; negative codes their inverses.</summary>
    Public Function BigNumberHyperbolic(ByVal s As String, ByVal type As Integer) As String
        Return BigUnary(s, Function(x, p)
                               Dim one_ As BigInteger = One(p)
                               Select Case type
                                   Case 1, 2, 4, 8
                                       Dim ep As BigInteger = FExp(x, p), em As BigInteger = FDiv(one_, ep, p)
                                       Select Case type
                                           Case 1 : Return (ep - em) / 2
                                           Case 2 : Return (ep + em) / 2
                                           Case 4 : Return FDiv(ep - em, ep + em, p)
                                           Case Else : Return FDiv(ep + em, ep - em, p)
                                       End Select
                                   Case -1 : Return FLn(x + FSqrt(FMul(x, x, p) + one_, p), p)
                                   Case -2 : Return FLn(x + FSqrt(FMul(x, x, p) - one_, p), p)
                                   Case -4 : Return FLn(FDiv(one_ + x, one_ - x, p), p) / 2
                                   Case Else : Return FLn(FDiv(x + one_, x - one_, p), p) / 2
                               End Select
                           End Function)
    End Function

    ''' <summary>π to n decimals.</summary>
    Public Function BigNumberGetPi(ByVal n As Integer) As String
        If n < 1 Then n = 1
        Return BigFormat(BigPi(n + 10), n + 10, n)
    End Function

    ''' <summary>e to n decimals.</summary>
    Public Function BigNumberGetE(ByVal n As Integer) As String
        If n < 1 Then n = 1
        Dim p As Integer = n + 10
        Dim one_ As BigInteger = One(p), sum As BigInteger = one_, term As BigInteger = one_
        Dim k As Integer = 1
        Do
            term /= k
            If term.IsZero Then Exit Do
            sum += term
            k += 1
        Loop
        Return BigFormat(sum, p, n)
    End Function

    ''' <summary>a^n exactly for an integer n ≥ 0 (a may have decimals).</summary>
    Public Function BigNumberPow6(ByVal a As String, ByVal n As String) As String
        Dim e As Integer
        If Not Integer.TryParse(n.Trim, e) OrElse e < 0 Then Return ""
        Dim d As Integer = DecimalsOf(a)
        Dim x As BigInteger
        If Not BigParse(a, d, x) Then Return ""
        Return BigFormat(BigInteger.Pow(x, e), d * e, d * e)
    End Function

    ''' <summary>Γ(n) = (n-1)! for a positive integer n.</summary>
    Public Function BigNumberGamma(ByVal s As String) As String
        Dim n As Integer
        If Not Integer.TryParse(s.Trim, n) OrElse n < 1 OrElse n > 100000 Then Return ""
        Return Factorials_(1, n - 1)
    End Function

    ''' <summary>The product n1·(n1+1)·…·n2 (1 when n2 &lt; n1).</summary>
    Public Function Factorials_(ByVal n1 As Long, ByVal n2 As Long) As String
        If n2 - n1 > 200000 Then Return ""
        Dim r As BigInteger = BigInteger.One
        For k As Long = Math.Max(n1, 1) To n2
            r *= k
        Next
        If n1 <= 0 AndAlso n2 >= 0 Then r = BigInteger.Zero
        Return r.ToString
    End Function

    ''' <summary>The product Π(a + k·L), k = 0 … n-1.</summary>
    Public Function BigNumberContinueMul(ByVal a As String, ByVal L As Long, ByVal n As Integer) As String
        Dim d As Integer = DecimalsOf(a)
        Dim x As BigInteger
        If Not BigParse(a, d, x) OrElse n > 200000 Then Return ""
        Dim stepv As BigInteger = New BigInteger(L) * One(d)
        Dim r As BigInteger = BigInteger.One
        For k As Integer = 0 To n - 1
            r *= x + k * stepv
        Next
        Return BigFormat(r, d * n, d * n)
    End Function

    ''' <summary>
    ''' Prime factorization of a big integer as "p1^e1*p2^e2…" (trial division, then Pollard's rho
    ''' for up to seconds s).
    ''' </summary>
    Public Function FactorialSpeed_(ByVal a As String, ByVal s As String) As String
        Dim n As BigInteger
        If Not BigInteger.TryParse(a.Trim, n) OrElse n.Sign <= 0 Then Return ""
        If n.IsOne Then Return "1"
        Dim secs As Double = 30
        Double.TryParse(s, secs)
        Dim until As DateTime = Now.AddSeconds(Math.Max(secs, 1))
        Dim fs As New SortedDictionary(Of BigInteger, Integer)
        For Each p As Integer In New Integer() {2, 3, 5}
            While BigInteger.Remainder(n, p).IsZero
                AddFactor(fs, p) : n /= p
            End While
        Next
        Dim d As Long = 7
        Dim inc() As Integer = {4, 2, 4, 2, 4, 6, 2, 6}
        Dim ii As Integer = 0
        While d < 100000 AndAlso New BigInteger(d) * d <= n
            While BigInteger.Remainder(n, d).IsZero
                AddFactor(fs, d) : n /= d
            End While
            d += inc(ii) : ii = (ii + 1) Mod 8
        End While
        Dim stack As New Stack(Of BigInteger)
        If n > 1 Then stack.Push(n)
        While stack.Count > 0
            Dim m As BigInteger = stack.Pop
            If IsProbablePrime(m) Then AddFactor(fs, m) : Continue While
            If Now > until Then AddFactor(fs, m) : Continue While
            Dim f As BigInteger = PollardRho(m, until)
            If f.IsOne OrElse f = m Then AddFactor(fs, m) : Continue While
            stack.Push(f) : stack.Push(m / f)
        End While
        Dim parts As New List(Of String)
        For Each kv As KeyValuePair(Of BigInteger, Integer) In fs
            parts.Add(kv.Key.ToString & If(kv.Value > 1, "^" & kv.Value, ""))
        Next
        Return String.Join("*", parts)
    End Function

    Private Shared Sub AddFactor(fs As SortedDictionary(Of BigInteger, Integer), p As BigInteger)
        If fs.ContainsKey(p) Then fs(p) += 1 Else fs(p) = 1
    End Sub

    Private Shared Function IsProbablePrime(n As BigInteger) As Boolean
        If n < 2 Then Return False
        For Each p As Integer In New Integer() {2, 3, 5, 7, 11, 13, 17, 19, 23, 29, 31, 37}
            If n = p Then Return True
            If BigInteger.Remainder(n, p).IsZero Then Return False
        Next
        Dim d As BigInteger = n - 1
        Dim r As Integer = 0
        While d.IsEven
            d /= 2 : r += 1
        End While
        For Each a As Integer In New Integer() {2, 3, 5, 7, 11, 13, 17, 19, 23, 29, 31, 37}
            Dim x As BigInteger = BigInteger.ModPow(a, d, n)
            If x.IsOne OrElse x = n - 1 Then Continue For
            Dim comp As Boolean = True
            For i As Integer = 1 To r - 1
                x = BigInteger.ModPow(x, 2, n)
                If x = n - 1 Then comp = False : Exit For
            Next
            If comp Then Return False
        Next
        Return True
    End Function

    Private Shared Function PollardRho(n As BigInteger, until As DateTime) As BigInteger
        If n.IsEven Then Return 2
        For c As Integer = 1 To 50
            Dim x As BigInteger = 2, y As BigInteger = 2, d As BigInteger = 1
            Dim cnt As Integer = 0
            While d.IsOne
                x = BigInteger.Remainder(x * x + c, n)
                y = BigInteger.Remainder(y * y + c, n)
                y = BigInteger.Remainder(y * y + c, n)
                d = BigInteger.GreatestCommonDivisor(BigInteger.Abs(x - y), n)
                cnt += 1
                If cnt Mod 1000 = 0 AndAlso Now > until Then Return n
            End While
            If d <> n Then Return d
        Next
        Return n
    End Function

    ''' <summary>A decimal text as an exact reduced fraction "p/q".</summary>
    Public Function BigNumberToFraction(ByVal s As String) As String
        Dim d As Integer = DecimalsOf(s)
        Dim x As BigInteger
        If Not BigParse(s, d, x) Then Return ""
        Dim q As BigInteger = One(d)
        Dim g As BigInteger = BigInteger.GreatestCommonDivisor(x, q)
        If g.IsZero Then Return "0"
        x /= g : q /= g
        If q.IsOne Then Return x.ToString
        Return x.ToString & "/" & q.ToString
    End Function
#End Region

#Region "插值"
    ''' <summary>The (x, y) points sorted by x, from two matrices of the same size.</summary>
    Private Shared Sub SortedPoints(x(,) As Double, y(,) As Double, ByRef xs() As Double, ByRef ys() As Double)
        Dim n As Integer = x.Length
        xs = New Double(n - 1) {} : ys = New Double(n - 1) {}
        Dim k As Integer = 0
        For Each v As Double In x
            xs(k) = v : k += 1
        Next
        k = 0
        For Each v As Double In y
            ys(k) = v : k += 1
        Next
        Array.Sort(xs, ys)
    End Sub

    Private Shared Function MapZ(z(,) As Double, f As Func(Of Double, Double)) As Double(,)
        Dim r(z.GetLength(0) - 1, z.GetLength(1) - 1) As Double
        For i As Integer = 0 To z.GetLength(0) - 1
            For j As Integer = 0 To z.GetLength(1) - 1
                r(i, j) = f(z(i, j))
            Next
        Next
        Return r
    End Function

    Private Shared Function LagrangeAt(xs() As Double, ys() As Double, lo As Integer, hi As Integer, t As Double) As Double
        Dim s As Double = 0
        For i As Integer = lo To hi
            Dim l As Double = 1
            For j As Integer = lo To hi
                If j <> i Then l *= (t - xs(j)) / (xs(i) - xs(j))
            Next
            s += l * ys(i)
        Next
        Return s
    End Function

    ''' <summary>Lagrange interpolation through all points (x, y) at the values z; returns the rows of ret, 0 on failure.</summary>
    Public Function Math_Matrix_LagrangeInterplation(ByVal x(,) As Double, ByVal y(,) As Double, ByVal xm As Integer, ByVal ym As Integer, ByVal z(,) As Double, ByVal zm As Integer, ByRef ret(,) As Double) As Integer
        If x.Length < 2 OrElse x.Length <> y.Length Then Return 0
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        SortedPoints(x, y, xs, ys)
        For i As Integer = 1 To xs.Length - 1
            If xs(i) = xs(i - 1) Then Return 0
        Next
        ret = MapZ(z, Function(t) LagrangeAt(xs, ys, 0, xs.Length - 1, t))
        Return ret.GetLength(0)
    End Function

    ''' <summary>Piecewise Lagrange interpolation with n+1 neighbouring points per piece.</summary>
    Public Function Math_Matrix_PiecewiseInterpolation(ByVal x(,) As Double, ByVal y(,) As Double, ByVal xm As Integer, ByVal z(,) As Double, ByVal zm As Integer, ByRef ret(,) As Double, ByVal eps As Double, ByVal n As Integer) As Integer
        If x.Length < 2 OrElse x.Length <> y.Length Then Return 0
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        SortedPoints(x, y, xs, ys)
        Dim np As Integer = Math.Max(2, Math.Min(n + 1, xs.Length))
        ret = MapZ(z, Function(t)
                          Dim k As Integer = Array.BinarySearch(xs, t)
                          If k < 0 Then k = Not k
                          Dim lo As Integer = Math.Max(0, Math.Min(k - np \ 2, xs.Length - np))
                          Return LagrangeAt(xs, ys, lo, lo + np - 1, t)
                      End Function)
        Return ret.GetLength(0)
    End Function

    ''' <summary>Bézier curve with the points (x, y) as control points, evaluated where its x equals each z.</summary>
    Public Function Math_Matrix_BezierInterpolation(ByVal x(,) As Double, ByVal y(,) As Double, ByVal xm As Integer, ByVal z(,) As Double, ByVal zm As Integer, ByRef ret(,) As Double, ByVal eps As Double) As Integer
        If x.Length < 2 OrElse x.Length <> y.Length Then Return 0
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        SortedPoints(x, y, xs, ys)
        Dim bez As Func(Of Double(), Double, Double) = Function(c, t)
                                                           Dim w() As Double = CType(c.Clone, Double())
                                                           For r As Integer = w.Length - 1 To 1 Step -1
                                                               For i As Integer = 0 To r - 1
                                                                   w(i) = (1 - t) * w(i) + t * w(i + 1)
                                                               Next
                                                           Next
                                                           Return w(0)
                                                       End Function
        Dim ok As Boolean = True
        ret = MapZ(z, Function(v)
                          If v < xs(0) OrElse v > xs(xs.Length - 1) Then ok = False : Return Double.NaN
                          Dim a As Double = 0, b As Double = 1
                          For it As Integer = 1 To 200
                              Dim m As Double = (a + b) / 2
                              If bez(xs, m) < v Then a = m Else b = m
                              If b - a < Math.Max(eps, 1.0E-15) Then Exit For
                          Next
                          Return bez(ys, (a + b) / 2)
                      End Function)
        Return If(ok, ret.GetLength(0), 0)
    End Function

    ''' <summary>Slopes of a monotone piecewise cubic Hermite interpolant (Fritsch-Carlson).</summary>
    Private Shared Function HermiteSlopes(xs() As Double, ys() As Double) As Double()
        Dim n As Integer = xs.Length
        Dim d(n - 1) As Double, m(n - 1) As Double
        For i As Integer = 0 To n - 2
            d(i) = (ys(i + 1) - ys(i)) / (xs(i + 1) - xs(i))
        Next
        m(0) = d(0) : m(n - 1) = d(n - 2)
        For i As Integer = 1 To n - 2
            If d(i - 1) * d(i) <= 0 Then m(i) = 0 Else m(i) = (d(i - 1) + d(i)) / 2
        Next
        Return m
    End Function

    Private Shared Function HermiteAt(xs() As Double, ys() As Double, m() As Double, t As Double) As Double
        Dim k As Integer = Array.BinarySearch(xs, t)
        If k >= 0 Then Return ys(k)
        k = (Not k) - 1
        If k < 0 Then k = 0
        If k > xs.Length - 2 Then k = xs.Length - 2
        Dim h As Double = xs(k + 1) - xs(k), s As Double = (t - xs(k)) / h
        Dim h00 As Double = 2 * s ^ 3 - 3 * s ^ 2 + 1, h10 As Double = s ^ 3 - 2 * s ^ 2 + s
        Dim h01 As Double = -2 * s ^ 3 + 3 * s ^ 2, h11 As Double = s ^ 3 - s ^ 2
        Return h00 * ys(k) + h10 * h * m(k) + h01 * ys(k + 1) + h11 * h * m(k + 1)
    End Function

    ''' <summary>Piecewise cubic Hermite interpolation at z; Nothing on failure.</summary>
    Public Function Math_Matrix_HermiteInterpolation(ByVal x(,) As Double, ByVal y(,) As Double, ByVal xm As Integer, ByVal z(,) As Double, ByVal zm As Integer) As Double(,)
        If x.Length < 2 OrElse x.Length <> y.Length Then Return Nothing
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        SortedPoints(x, y, xs, ys)
        For i As Integer = 1 To xs.Length - 1
            If xs(i) = xs(i - 1) Then Return Nothing
        Next
        Dim m() As Double = HermiteSlopes(xs, ys)
        Return MapZ(z, Function(t) HermiteAt(xs, ys, m, t))
    End Function

    ''' <summary>Linear interpolation at z (extrapolating from the end pieces).</summary>
    Public Function InterpolationLine(ByVal x(,) As Double, ByVal y(,) As Double, ByVal z(,) As Double) As Double(,)
        If x.Length < 2 OrElse x.Length <> y.Length Then Return Nothing
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        SortedPoints(x, y, xs, ys)
        Return MapZ(z, Function(t)
                           Dim k As Integer = Array.BinarySearch(xs, t)
                           If k >= 0 Then Return ys(k)
                           k = (Not k) - 1
                           If k < 0 Then k = 0
                           If k > xs.Length - 2 Then k = xs.Length - 2
                           Return ys(k) + (ys(k + 1) - ys(k)) * (t - xs(k)) / (xs(k + 1) - xs(k))
                       End Function)
    End Function

    ''' <summary>Natural cubic spline through (x, y), evaluated at z.</summary>
    Public Function InterpolationSpline(ByVal x(,) As Double, ByVal y(,) As Double, ByVal z(,) As Double) As Double(,)
        If x.Length < 2 OrElse x.Length <> y.Length Then Return Nothing
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        SortedPoints(x, y, xs, ys)
        Dim n As Integer = xs.Length
        Dim M2(n - 1) As Double
        If n > 2 Then
            Dim a(n - 1) As Double, b(n - 1) As Double, c(n - 1) As Double, r(n - 1) As Double
            b(0) = 1 : b(n - 1) = 1
            For i As Integer = 1 To n - 2
                Dim h0 As Double = xs(i) - xs(i - 1), h1 As Double = xs(i + 1) - xs(i)
                a(i) = h0 : b(i) = 2 * (h0 + h1) : c(i) = h1
                r(i) = 6 * ((ys(i + 1) - ys(i)) / h1 - (ys(i) - ys(i - 1)) / h0)
            Next
            For i As Integer = 1 To n - 1
                Dim w As Double = a(i) / b(i - 1)
                b(i) -= w * c(i - 1) : r(i) -= w * r(i - 1)
            Next
            M2(n - 1) = r(n - 1) / b(n - 1)
            For i As Integer = n - 2 To 0 Step -1
                M2(i) = (r(i) - c(i) * M2(i + 1)) / b(i)
            Next
        End If
        Return MapZ(z, Function(t)
                           Dim k As Integer = Array.BinarySearch(xs, t)
                           If k >= 0 Then Return ys(k)
                           k = (Not k) - 1
                           If k < 0 Then k = 0
                           If k > n - 2 Then k = n - 2
                           Dim h As Double = xs(k + 1) - xs(k)
                           Dim A_ As Double = (xs(k + 1) - t) / h, B_ As Double = (t - xs(k)) / h
                           Return A_ * ys(k) + B_ * ys(k + 1) + ((A_ ^ 3 - A_) * M2(k) + (B_ ^ 3 - B_) * M2(k + 1)) * h * h / 6
                       End Function)
    End Function

    ''' <summary>VB.NET source of a function Interpolation(x) doing the piecewise interpolation of (x, y) with n+1 points per piece.</summary>
    Public Function Math_Matrix_InterpolationFunctionCode(ByVal x(,) As Double, ByVal y(,) As Double, ByVal xm As Integer, ByVal eps As Double, ByVal n As Integer) As String
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        SortedPoints(x, y, xs, ys)
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim sb As New StringBuilder
        sb.AppendLine("Public Function Interpolation(ByVal x As Double) As Double")
        sb.Append("    Dim xs() As Double = {").Append(String.Join(", ", xs.Select(Function(v) v.ToString("R", inv)))).AppendLine("}")
        sb.Append("    Dim ys() As Double = {").Append(String.Join(", ", ys.Select(Function(v) v.ToString("R", inv)))).AppendLine("}")
        sb.AppendLine("    Dim np As Integer = " & Math.Max(2, Math.Min(n + 1, xs.Length)).ToString)
        sb.AppendLine("    Dim k As Integer = Array.BinarySearch(xs, x)")
        sb.AppendLine("    If k < 0 Then k = Not k")
        sb.AppendLine("    Dim lo As Integer = Math.Max(0, Math.Min(k - np \ 2, xs.Length - np))")
        sb.AppendLine("    Dim s As Double = 0")
        sb.AppendLine("    For i As Integer = lo To lo + np - 1")
        sb.AppendLine("        Dim l As Double = 1")
        sb.AppendLine("        For j As Integer = lo To lo + np - 1")
        sb.AppendLine("            If j <> i Then l *= (x - xs(j)) / (xs(i) - xs(j))")
        sb.AppendLine("        Next")
        sb.AppendLine("        s += l * ys(i)")
        sb.AppendLine("    Next")
        sb.AppendLine("    Return s")
        sb.AppendLine("End Function")
        Return sb.ToString
    End Function
#End Region

#Region "多项式"
    ' Polynomials are one-row matrices of coefficients, highest power first.
    Private Shared Function RowToList(a(,) As Double) As List(Of Double)
        Dim l As New List(Of Double)
        For Each v As Double In a
            l.Add(v)
        Next
        While l.Count > 1 AndAlso l(0) = 0
            l.RemoveAt(0)
        End While
        Return l
    End Function

    Private Shared Function ListToRow(l As List(Of Double), digits As Integer) As Double(,)
        Dim r(0, Math.Max(l.Count, 1) - 1) As Double
        For i As Integer = 0 To l.Count - 1
            r(0, i) = If(digits > 0, Math.Round(l(i), Math.Min(digits, 15)), l(i))
        Next
        Return r
    End Function

    Private Shared Sub PolyDivide(a As List(Of Double), b As List(Of Double), ByRef q As List(Of Double), ByRef r As List(Of Double))
        r = New List(Of Double)(a)
        q = New List(Of Double)
        If b.Count > a.Count Then q.Add(0) : Return
        Dim n As Integer = a.Count - b.Count
        For i As Integer = 0 To n
            Dim f As Double = r(i) / b(0)
            q.Add(f)
            For j As Integer = 0 To b.Count - 1
                r(i + j) -= f * b(j)
            Next
        Next
        r = r.GetRange(n + 1, b.Count - 1)
        If r.Count = 0 Then r.Add(0)
    End Sub

    ''' <summary>Remainder of A ÷ B (rounded to digits decimals).</summary>
    Public Sub Math_Matrix_PolyMod(ByVal A(,) As Double, ByVal B(,) As Double, ByRef Ret(,) As Double, ByVal digits As Integer)
        Dim q As List(Of Double) = Nothing, r As List(Of Double) = Nothing
        PolyDivide(RowToList(A), RowToList(B), q, r)
        Dim rl As New List(Of Double)(r)
        While rl.Count > 1 AndAlso Math.Abs(rl(0)) < 1.0E-12
            rl.RemoveAt(0)
        End While
        Ret = ListToRow(rl, digits)
    End Sub

    ''' <summary>Quotient of A ÷ B in Ret (and the remainder in R when given).</summary>
    Public Sub Math_Matrix_PolyDiv(ByVal A(,) As Double, ByVal B(,) As Double, ByRef R(,) As Double, ByRef Ret(,) As Double, ByVal digits As Integer)
        Dim q As List(Of Double) = Nothing, rr As List(Of Double) = Nothing
        PolyDivide(RowToList(A), RowToList(B), q, rr)
        Ret = ListToRow(q, digits)
        R = ListToRow(rr, digits)
    End Sub

    ''' <summary>Product A·B.</summary>
    Public Sub Math_Matrix_PolyMul(ByVal A(,) As Double, ByVal B(,) As Double, ByRef Ret(,) As Double)
        Dim a_ As List(Of Double) = RowToList(A), b_ As List(Of Double) = RowToList(B)
        Dim r As New List(Of Double)(New Double(a_.Count + b_.Count - 2) {})
        For i As Integer = 0 To a_.Count - 1
            For j As Integer = 0 To b_.Count - 1
                r(i + j) += a_(i) * b_(j)
            Next
        Next
        Ret = ListToRow(r, 0)
    End Sub

    ''' <summary>Greatest common factor of A and B (monic).</summary>
    Public Sub Math_Matrix_PolyGCF(ByVal A(,) As Double, ByVal A_m As Integer, ByVal B(,) As Double, ByVal B_m As Integer, ByRef Ret(,) As Double, ByVal digits As Integer)
        Dim a_ As List(Of Double) = RowToList(A), b_ As List(Of Double) = RowToList(B)
        Dim scale As Double = 0
        For Each v As Double In a_.Concat(b_)
            scale = Math.Max(scale, Math.Abs(v))
        Next
        Dim tol As Double = Math.Max(scale, 1) * 1.0E-9
        While b_.Count > 1 OrElse Math.Abs(b_(0)) > tol
            Dim q As List(Of Double) = Nothing, r As List(Of Double) = Nothing
            PolyDivide(a_, b_, q, r)
            While r.Count > 1 AndAlso Math.Abs(r(0)) < tol
                r.RemoveAt(0)
            End While
            a_ = b_ : b_ = r
            If b_.Count = 1 AndAlso Math.Abs(b_(0)) <= tol Then Exit While
        End While
        Dim lead As Double = a_(0)
        Ret = ListToRow(a_.Select(Function(v) v / lead).ToList, digits)
    End Sub

    Private Shared Function PolyEvalL(p As List(Of Double), x As Double) As Double
        Dim s As Double = 0
        For Each c As Double In p
            s = s * x + c
        Next
        Return s
    End Function

    ''' <summary>Number of sign changes of the Sturm sequence of A at x.</summary>
    Public Function Math_Matrix_PolySturm(ByVal A(,) As Double, ByVal x As Double) As Integer
        Dim p0 As List(Of Double) = RowToList(A)
        Dim seq As New List(Of List(Of Double)) From {p0}
        Dim n As Integer = p0.Count - 1
        Dim d As New List(Of Double)
        For i As Integer = 0 To n - 1
            d.Add(p0(i) * (n - i))
        Next
        If d.Count = 0 Then d.Add(0)
        seq.Add(d)
        While seq(seq.Count - 1).Count > 1
            Dim q As List(Of Double) = Nothing, r As List(Of Double) = Nothing
            PolyDivide(seq(seq.Count - 2), seq(seq.Count - 1), q, r)
            While r.Count > 1 AndAlso Math.Abs(r(0)) < 1.0E-12
                r.RemoveAt(0)
            End While
            If r.Count = 1 AndAlso Math.Abs(r(0)) < 1.0E-12 Then Exit While
            seq.Add(r.Select(Function(v) -v).ToList)
        End While
        Dim changes As Integer = 0, last As Integer = 0
        For Each p As List(Of Double) In seq
            Dim v As Double = PolyEvalL(p, x)
            Dim s As Integer = Math.Sign(v)
            If s = 0 Then Continue For
            If last <> 0 AndAlso s <> last Then changes += 1
            last = s
        Next
        Return changes
    End Function

    ''' <summary>Roots of a polynomial (eigenvalues of its companion matrix) as rows [re, im].</summary>
    Public Function PolyRootsComplex(ByVal p As List(Of Double)) As Double(,)
        Dim n As Integer = p.Count - 1
        If n < 1 Then Return Nothing
        Dim C(n - 1, n - 1) As Double
        For j As Integer = 0 To n - 1
            C(0, j) = -p(j + 1) / p(0)
        Next
        For i As Integer = 1 To n - 1
            C(i, i - 1) = 1
        Next
        Dim r(,) As Double = Nothing
        If Not Math_Matrix_EigenValue(C, n, 400, 12, r, False) Then Return Nothing
        Return r
    End Function

    ''' <summary>
    ''' Real factorization of A into rows [a2, a1, a0, exponent] (linear factors x-r as
    ''' [0,1,-r,1], quadratics for complex pairs, the leading coefficient as [0,0,c,1]); returns
    ''' the number of rows, 0 on failure.
    ''' </summary>
    Public Function Math_Matrix_PolyFactor(ByVal A(,) As Double, ByVal n As Integer, ByRef Ret(,) As Double) As Integer
        Dim p As List(Of Double) = RowToList(A)
        If p.Count < 2 Then Return 0
        Dim roots(,) As Double = PolyRootsComplex(p)
        If roots Is Nothing Then Return 0
        Dim rows As New List(Of Double())
        If p(0) <> 1 Then rows.Add(New Double() {0, 0, p(0), 1})
        Dim used(roots.GetLength(0) - 1) As Boolean
        For i As Integer = 0 To roots.GetLength(0) - 1
            If used(i) Then Continue For
            Dim re As Double = Math.Round(roots(i, 0), 10), im As Double = Math.Round(roots(i, 1), 10)
            used(i) = True
            If im = 0 Then
                rows.Add(New Double() {0, 1, -re, 1})
            Else
                For j As Integer = i + 1 To roots.GetLength(0) - 1
                    If Not used(j) AndAlso Math.Abs(roots(j, 0) - roots(i, 0)) < 1.0E-8 AndAlso Math.Abs(roots(j, 1) + roots(i, 1)) < 1.0E-8 Then used(j) = True : Exit For
                Next
                rows.Add(New Double() {1, Math.Round(-2 * re, 10), Math.Round(re * re + im * im, 10), 1})
            End If
        Next
        Dim r(rows.Count - 1, 3) As Double
        For i As Integer = 0 To rows.Count - 1
            For j As Integer = 0 To 3
                r(i, j) = rows(i)(j)
            Next
        Next
        Ret = r
        Return rows.Count
    End Function

    ''' <summary>
    ''' Factors of a monic polynomial: linear ones in addret (row 0: the constant c of (x+c), row 1:
    ''' multiplicity) and quadratic ones in addret1 (rows: b, c, multiplicity of x²+bx+c). Returns 1
    ''' for linear factors only, -1 for quadratic only, 0 for both, 2 on failure.
    ''' </summary>
    Public Function Math_Matrix_PolyRoots(ByVal A(,) As Double, ByRef addret(,) As Double, ByRef addret1(,) As Double) As Short
        Dim F(,) As Double = Nothing
        Dim cnt As Integer = Math_Matrix_PolyFactor(A, A.Length, F)
        If cnt = 0 Then Return 2
        Dim lin As New List(Of Double()), quad As New List(Of Double())
        For i As Integer = 0 To cnt - 1
            If F(i, 0) = 0 AndAlso F(i, 1) = 0 Then Continue For
            If F(i, 0) = 0 Then
                Dim c As Double = F(i, 2)
                Dim hit As Double() = lin.FirstOrDefault(Function(v) Math.Abs(v(0) - c) < 1.0E-8)
                If hit Is Nothing Then lin.Add(New Double() {c, 1}) Else hit(1) += 1
            Else
                Dim b As Double = F(i, 1), c As Double = F(i, 2)
                Dim hit As Double() = quad.FirstOrDefault(Function(v) Math.Abs(v(0) - b) < 1.0E-8 AndAlso Math.Abs(v(1) - c) < 1.0E-8)
                If hit Is Nothing Then quad.Add(New Double() {b, c, 1}) Else hit(2) += 1
            End If
        Next
        If lin.Count > 0 Then
            ReDim addret(1, lin.Count - 1)
            For i As Integer = 0 To lin.Count - 1
                addret(0, i) = lin(i)(0) : addret(1, i) = lin(i)(1)
            Next
        End If
        If quad.Count > 0 Then
            ReDim addret1(2, quad.Count - 1)
            For i As Integer = 0 To quad.Count - 1
                addret1(0, i) = quad(i)(0) : addret1(1, i) = quad(i)(1) : addret1(2, i) = quad(i)(2)
            Next
        End If
        If lin.Count > 0 AndAlso quad.Count > 0 Then Return 0
        If lin.Count > 0 Then Return 1
        If quad.Count > 0 Then Return -1
        Return 2
    End Function

    ' Special polynomial families: coefficient arrays in ascending powers (index = power).
    Private Shared Function PAdd(a() As Double, b() As Double) As Double()
        Dim r(Math.Max(a.Length, b.Length) - 1) As Double
        For i As Integer = 0 To a.Length - 1
            r(i) += a(i)
        Next
        For i As Integer = 0 To b.Length - 1
            r(i) += b(i)
        Next
        Return r
    End Function

    Private Shared Function PScale(a() As Double, s As Double, Optional shift As Integer = 0) As Double()
        Dim r(a.Length - 1 + shift) As Double
        For i As Integer = 0 To a.Length - 1
            r(i + shift) = a(i) * s
        Next
        Return r
    End Function

    Private Shared Function Recur(n As Integer, p0() As Double, p1() As Double, f As Func(Of Integer, Double(), Double(), Double())) As Double()
        If n = 0 Then Return p0
        Dim a() As Double = p0, b() As Double = p1
        For k As Integer = 1 To n - 1
            Dim c() As Double = f(k, a, b)
            a = b : b = c
        Next
        Return b
    End Function

    Private Shared Function Binom(n As Integer, k As Integer) As Double
        Dim r As Double = 1
        For i As Integer = 1 To k
            r = r * (n - k + i) / i
        Next
        Return r
    End Function

    ''' <summary>Legendre P_n.</summary>
    Public Function LegendrePoly(ByVal n As Integer) As Double()
        Return Recur(n, {1.0}, {0.0, 1.0}, Function(k, a, b) PAdd(PScale(b, (2 * k + 1) / (k + 1), 1), PScale(a, -k / (k + 1))))
    End Function

    ''' <summary>Laguerre L_n.</summary>
    Public Function LaguerrePoly(ByVal n As Integer) As Double()
        Dim r(n) As Double
        Dim f As Double = 1
        For k As Integer = 0 To n
            If k > 0 Then f *= k
            r(k) = If(k Mod 2 = 0, 1, -1) * Binom(n, k) / f
        Next
        Return r
    End Function

    ''' <summary>Hermite H_n (physicists').</summary>
    Public Function HermitePoly(ByVal n As Integer) As Double()
        Return Recur(n, {1.0}, {0.0, 2.0}, Function(k, a, b) PAdd(PScale(b, 2, 1), PScale(a, -2 * k)))
    End Function

    ''' <summary>Lucas polynomials: L0 = 2, L1 = x, Ln = x·Ln-1 + Ln-2.</summary>
    Public Function LucasPoly(ByVal n As Integer) As Double()
        Return Recur(n, {2.0}, {0.0, 1.0}, Function(k, a, b) PAdd(PScale(b, 1, 1), a))
    End Function

    ''' <summary>Pell polynomials: P0 = 0, P1 = 1, Pn = 2x·Pn-1 + Pn-2.</summary>
    Public Function PellPoly(ByVal n As Integer) As Double()
        Return Recur(n, {0.0}, {1.0}, Function(k, a, b) PAdd(PScale(b, 2, 1), a))
    End Function

    ''' <summary>Spread polynomials: S0 = 0, S1 = x, Sn+1 = 2(1-2x)Sn - Sn-1 + 2x.</summary>
    Public Function SpreadPoly(ByVal n As Integer) As Double()
        Return Recur(n, {0.0}, {0.0, 1.0}, Function(k, a, b) PAdd(PAdd(PAdd(PScale(b, 2), PScale(b, -4, 1)), PScale(a, -1)), {0.0, 2.0}))
    End Function

    ''' <summary>Rook polynomial of the n×n board: Σ C(n,k)² k! x^k.</summary>
    Public Function RookPoly(ByVal n As Integer) As Double()
        Dim r(n) As Double
        Dim f As Double = 1
        For k As Integer = 0 To n
            If k > 0 Then f *= k
            r(k) = Binom(n, k) ^ 2 * f
        Next
        Return r
    End Function

    ''' <summary>Touchard polynomials: Σ S(n,k) x^k with Stirling numbers of the second kind.</summary>
    Public Function TouchardPoly(ByVal n As Integer) As Double()
        Dim S(n, n) As Double
        S(0, 0) = 1
        For i As Integer = 1 To n
            For k As Integer = 1 To i
                S(i, k) = k * S(i - 1, k) + S(i - 1, k - 1)
            Next
        Next
        Dim r(n) As Double
        For k As Integer = 0 To n
            r(k) = S(n, k)
        Next
        Return r
    End Function

    ''' <summary>Bernoulli polynomials B_n(x) = Σ C(n,k) B_k x^(n-k) (B1 = -1/2).</summary>
    Public Function BernoulliPoly(ByVal n As Integer) As Double()
        Dim B(n) As Double
        B(0) = 1
        For m As Integer = 1 To n
            Dim s As Double = 0
            For k As Integer = 0 To m - 1
                s += Binom(m + 1, k) * B(k)
            Next
            B(m) = -s / (m + 1)
        Next
        Dim r(n) As Double
        For k As Integer = 0 To n
            r(n - k) = Binom(n, k) * B(k)
        Next
        Return r
    End Function

    ''' <summary>Euler polynomials: E_n = x^n - ½ Σ_{k&lt;n} C(n,k) E_k.</summary>
    Public Function EulerPoly(ByVal n As Integer) As Double()
        Dim E As New List(Of Double())
        For m As Integer = 0 To n
            Dim r(m) As Double
            r(m) = 1
            For k As Integer = 0 To m - 1
                Dim c As Double = Binom(m, k) / 2
                For i As Integer = 0 To E(k).Length - 1
                    r(i) -= c * E(k)(i)
                Next
            Next
            E.Add(r)
        Next
        Return E(n)
    End Function

    ''' <summary>
    ''' Text of a special polynomial of degree n in x (type 1 Legendre, 2 Laguerre, 3 Hermite,
    ''' 4 Euler, 5 Bernoulli), for use in generated VB code.
    ''' </summary>
    Public Function GetPoly(ByVal n As Integer, ByVal type As Integer, ByVal unused As String, ByVal digits As Integer, ByVal asc As Boolean) As String
        Dim c() As Double
        Select Case type
            Case 2 : c = LaguerrePoly(n)
            Case 3 : c = HermitePoly(n)
            Case 4 : c = EulerPoly(n)
            Case 5 : c = BernoulliPoly(n)
            Case Else : c = LegendrePoly(n)
        End Select
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim parts As New List(Of String)
        For k As Integer = c.Length - 1 To 0 Step -1
            If c(k) = 0 Then Continue For
            Dim t As String = "(" & c(k).ToString("R", inv) & ")"
            If k = 1 Then t &= "*x" Else If k > 1 Then t &= "*x^" & k
            parts.Add(t)
        Next
        If parts.Count = 0 Then Return "0"
        Return "(" & String.Join("+", parts) & ")"
    End Function
#End Region

#Region "分布"
    ''' <summary>P(a, x), the regularized lower incomplete gamma.</summary>
    Public Shared Function RegGammaP(a As Double, x As Double) As Double
        If x <= 0 Then Return 0
        Dim lg As Double = LogGammaAbs(a)
        If x < a + 1 Then
            Dim sum As Double = 1 / a, del As Double = sum, ap As Double = a
            For n As Integer = 1 To 1000
                ap += 1 : del *= x / ap : sum += del
                If Math.Abs(del) < Math.Abs(sum) * 1.0E-16 Then Exit For
            Next
            Return sum * Math.Exp(-x + a * Math.Log(x) - lg)
        End If
        Dim b As Double = x + 1 - a, c As Double = 1.0E+300, d As Double = 1 / b, h As Double = d
        For i As Integer = 1 To 1000
            Dim an As Double = -i * (i - a)
            b += 2
            d = an * d + b : If Math.Abs(d) < 1.0E-300 Then d = 1.0E-300
            c = b + an / c : If Math.Abs(c) < 1.0E-300 Then c = 1.0E-300
            d = 1 / d
            Dim del As Double = d * c
            h *= del
            If Math.Abs(del - 1) < 1.0E-16 Then Exit For
        Next
        Return 1 - Math.Exp(-x + a * Math.Log(x) - lg) * h
    End Function

    ''' <summary>I_x(a, b), the regularized incomplete beta.</summary>
    Public Shared Function RegBeta(a As Double, b As Double, x As Double) As Double
        If x <= 0 Then Return 0
        If x >= 1 Then Return 1
        Dim bt As Double = Math.Exp(LogGammaAbs(a + b) - LogGammaAbs(a) - LogGammaAbs(b) + a * Math.Log(x) + b * Math.Log(1 - x))
        If x < (a + 1) / (a + b + 2) Then Return bt * BetaCF(a, b, x) / a
        Return 1 - bt * BetaCF(b, a, 1 - x) / b
    End Function

    Private Shared Function BetaCF(a As Double, b As Double, x As Double) As Double
        Dim qab As Double = a + b, qap As Double = a + 1, qam As Double = a - 1
        Dim c As Double = 1, d As Double = 1 - qab * x / qap
        If Math.Abs(d) < 1.0E-300 Then d = 1.0E-300
        d = 1 / d
        Dim h As Double = d
        For m As Integer = 1 To 1000
            Dim m2 As Integer = 2 * m
            Dim aa As Double = m * (b - m) * x / ((qam + m2) * (a + m2))
            d = 1 + aa * d : If Math.Abs(d) < 1.0E-300 Then d = 1.0E-300
            c = 1 + aa / c : If Math.Abs(c) < 1.0E-300 Then c = 1.0E-300
            d = 1 / d : h *= d * c
            aa = -(a + m) * (qab + m) * x / ((a + m2) * (qap + m2))
            d = 1 + aa * d : If Math.Abs(d) < 1.0E-300 Then d = 1.0E-300
            c = 1 + aa / c : If Math.Abs(c) < 1.0E-300 Then c = 1.0E-300
            d = 1 / d
            Dim del As Double = d * c
            h *= del
            If Math.Abs(del - 1) < 1.0E-16 Then Exit For
        Next
        Return h
    End Function

    ''' <summary>Inverts a nondecreasing cdf on [lo, hi] by bisection (hi grows while cdf(hi) &lt; p).</summary>
    Private Shared Function InvertCdf(cdf As Func(Of Double, Double), p As Double, lo As Double, hi As Double, Optional growHi As Boolean = True) As Double
        If growHi Then
            While cdf(hi) < p AndAlso hi < 1.0E+300
                lo = hi : hi *= 2
            End While
        End If
        For i As Integer = 1 To 200
            Dim m As Double = (lo + hi) / 2
            If cdf(m) < p Then lo = m Else hi = m
            If hi - lo <= 1.0E-15 * Math.Max(1, Math.Abs(m)) Then Exit For
        Next
        Return (lo + hi) / 2
    End Function

    ''' <summary>Student t cumulative distribution at x with n degrees of freedom.</summary>
    Public Function Tdis(ByVal x As Double, ByVal n As Integer) As Double
        Dim t As Double = 0.5 * RegBeta(n / 2.0, 0.5, n / (n + x * x))
        Return If(x >= 0, 1 - t, t)
    End Function

    ''' <summary>x with Tdis(x, n) = p.</summary>
    Public Function Tdisp(ByVal p As Double, ByVal n As Double) As Double
        If p <= 0 Then Return Double.NegativeInfinity
        If p >= 1 Then Return Double.PositiveInfinity
        Dim nn As Integer = CInt(n)
        Dim lo As Double = -1, hi As Double = 1
        While Tdis(lo, nn) > p AndAlso lo > -1.0E+300
            lo *= 2
        End While
        While Tdis(hi, nn) < p AndAlso hi < 1.0E+300
            hi *= 2
        End While
        Return InvertCdf(Function(x) Tdis(x, nn), p, lo, hi, False)
    End Function

    ''' <summary>x with χ²(df) cumulative probability p.</summary>
    Public Function X2disp(ByVal p As Double, ByVal df As Double) As Double
        If p <= 0 Then Return 0
        If p >= 1 Then Return Double.PositiveInfinity
        Return InvertCdf(Function(x) RegGammaP(df / 2, x / 2), p, 0, Math.Max(1, df))
    End Function

    ''' <summary>F with F(d1, d2) cumulative probability p.</summary>
    Public Function FdisP(ByVal p As Double, ByVal d1 As Double, ByVal d2 As Double) As Double
        If p <= 0 Then Return 0
        If p >= 1 Then Return Double.PositiveInfinity
        Return InvertCdf(Function(f) RegBeta(d1 / 2, d2 / 2, d1 * f / (d1 * f + d2)), p, 0, 2)
    End Function

    ''' <summary>Beta(a, b) cumulative distribution at x.</summary>
    Public Function BetaDis3(ByVal x As Double, ByVal a As Double, ByVal b As Double) As Double
        Return RegBeta(a, b, x)
    End Function

    ''' <summary>x with Beta(a, b) cumulative probability p (0 when it cannot be found).</summary>
    Public Function InverseBeta(ByVal a As Double, ByVal b As Double, ByVal p As Double) As Double
        If p < 0 OrElse p > 1 OrElse a <= 0 OrElse b <= 0 Then Return 0
        If p = 0 Then Return 0
        If p = 1 Then Return 1
        Return InvertCdf(Function(x) RegBeta(a, b, x), p, 0, 1, False)
    End Function

    ''' <summary>Binomial probability P(X = k) for n trials with probability p.</summary>
    Public Function Binomial(ByVal k As Double, ByVal p As Double, ByVal n As Double) As Double
        If k < 0 OrElse k > n OrElse k <> Math.Floor(k) Then Return 0
        Dim lc As Double = LogGammaAbs(n + 1) - LogGammaAbs(k + 1) - LogGammaAbs(n - k + 1)
        If p = 0 Then Return If(k = 0, 1, 0)
        If p = 1 Then Return If(k = n, 1, 0)
        Return Math.Exp(lc + k * Math.Log(p) + (n - k) * Math.Log(1 - p))
    End Function
#End Region

#Region "方程与映射"
    ''' <summary>Real value of an expression with one variable (x = v); functions as in the command line.</summary>
    Public Function EvalReal(ByVal e As ExprNode, ByVal x As String, ByVal v As Double) As Double
        Select Case e.Kind
            Case "n"c : Return e.Value
            Case "v"c
                If e.Name = x Then Return v
                Select Case e.Name
                    Case "pi" : Return Math.PI
                    Case "e" : Return Math.E
                    Case "inf" : Return Double.PositiveInfinity
                End Select
                Throw New ArgumentException(e.Name)
            Case "o"c
                Dim a As Double = EvalReal(e.Args(0), x, v)
                If e.Name = "neg" Then Return -a
                If e.Name = "'" Then Return a
                Dim b As Double = EvalReal(e.Args(1), x, v)
                Select Case e.Name
                    Case "+" : Return a + b
                    Case "-" : Return a - b
                    Case "*", ".*" : Return a * b
                    Case "/", "./" : Return a / b
                    Case "\" : Return b / a
                    Case "^", ".^" : Return Math.Pow(a, b)
                    Case "%" : Return a - b * Math.Floor(a / b)
                End Select
            Case "f"c
                Dim args As New List(Of Double)
                For Each a As ExprNode In e.Args
                    args.Add(EvalReal(a, x, v))
                Next
                If args.Count = 2 Then
                    Select Case e.Name
                        Case "pow" : Return Math.Pow(args(0), args(1))
                        Case "atan2" : Return Math.Atan2(args(0), args(1))
                        Case "max" : Return Math.Max(args(0), args(1))
                        Case "min" : Return Math.Min(args(0), args(1))
                        Case "mod" : Return args(0) - args(1) * Math.Floor(args(0) / args(1))
                        Case "log" : Return Math.Log(args(1)) / Math.Log(args(0))
                    End Select
                ElseIf args.Count = 1 Then
                    Dim t As Double = args(0)
                    Select Case e.Name
                        Case "sin" : Return Math.Sin(t)
                        Case "cos" : Return Math.Cos(t)
                        Case "tan" : Return Math.Tan(t)
                        Case "cot" : Return 1 / Math.Tan(t)
                        Case "sec" : Return 1 / Math.Cos(t)
                        Case "csc" : Return 1 / Math.Sin(t)
                        Case "asin" : Return Math.Asin(t)
                        Case "acos" : Return Math.Acos(t)
                        Case "atan" : Return Math.Atan(t)
                        Case "sinh" : Return Math.Sinh(t)
                        Case "cosh" : Return Math.Cosh(t)
                        Case "tanh" : Return Math.Tanh(t)
                        Case "exp" : Return Math.Exp(t)
                        Case "log", "ln" : Return Math.Log(t)
                        Case "lg", "log10" : Return Math.Log10(t)
                        Case "sqrt" : Return Math.Sqrt(t)
                        Case "abs" : Return Math.Abs(t)
                        Case "sign" : Return Math.Sign(t)
                        Case "floor" : Return Math.Floor(t)
                        Case "ceil", "ceiling" : Return Math.Ceiling(t)
                        Case "round" : Return Math.Round(t, MidpointRounding.AwayFromZero)
                        Case "gamma" : Return GammaReal(t)
                        Case "factorial" : Return GammaReal(t + 1)
                    End Select
                End If
        End Select
        Throw New ArgumentException(e.Name)
    End Function

    ''' <summary>True when the text is a valid expression.</summary>
    Public Function SimpleIsOK(ByVal f As String) As Boolean
        Try
            ExprNode.Parse(f)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Shared Function ParseNum(s As String, d As Double) As Double
        Dim v As Double
        If Double.TryParse(s, v) Then Return v
        Return d
    End Function

    ''' <summary>
    ''' Root of f(x) = 0 by Newton's method from x0 (derivative taken symbolically); loopk restarts
    ''' from shifted points when an iteration diverges. Returns "root,|f(root)|", "" on failure.
    ''' </summary>
    Public Function SolveRootNewton(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal err As String, ByVal loopn As String, ByVal loopk As String) As String
        Try
            Dim t As ExprNode = ExprNode.Parse(f.ToLower)
            Dim d As ExprNode = ExprNode.Simplify(ExprNode.Derive(t, x.Trim.ToLower))
            Dim xv As Double = ParseNum(x0, 0), tol As Double = ParseNum(err, 1.0E-12)
            Dim n As Integer = CInt(ParseNum(loopn, 100)), k As Integer = Math.Max(1, CInt(ParseNum(loopk, 1)))
            Dim xn As String = x.Trim.ToLower
            Dim bestX As Double = xv, bestF As Double = Double.PositiveInfinity
            For r As Integer = 0 To k - 1
                Dim xi As Double = xv + r * (1 + Math.Abs(xv))
                For i As Integer = 1 To Math.Max(n, 1)
                    Dim fx As Double = EvalReal(t, xn, xi)
                    If Math.Abs(fx) < Math.Abs(bestF) Then bestF = fx : bestX = xi
                    If Math.Abs(fx) <= tol Then Exit For
                    Dim dx As Double = EvalReal(d, xn, xi)
                    If dx = 0 OrElse Double.IsNaN(dx) Then Exit For
                    xi -= fx / dx
                    If Double.IsNaN(xi) OrElse Double.IsInfinity(xi) Then Exit For
                Next
                If Math.Abs(bestF) <= tol Then Exit For
            Next
            If Double.IsInfinity(bestF) Then Return ""
            Return bestX.ToString("R") & "," & Math.Abs(bestF).ToString("R")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>Root of f(x) = 0 by Steffensen's method from x0. Returns "root,|f(root)|", "" on failure.</summary>
    Public Function SolveRootSteffensen(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal err As String, ByVal loopn As String) As String
        Try
            Dim t As ExprNode = ExprNode.Parse(f.ToLower)
            Dim xn As String = x.Trim.ToLower
            Dim xi As Double = ParseNum(x0, 0), tol As Double = ParseNum(err, 1.0E-12)
            Dim n As Integer = CInt(ParseNum(loopn, 100))
            For i As Integer = 1 To Math.Max(n, 1)
                Dim fx As Double = EvalReal(t, xn, xi)
                If Math.Abs(fx) <= tol Then Exit For
                Dim g As Double = (EvalReal(t, xn, xi + fx) - fx) / fx
                If g = 0 OrElse Double.IsNaN(g) Then Exit For
                xi -= fx / g
            Next
            Dim fr As Double = EvalReal(t, xn, xi)
            If Double.IsNaN(fr) Then Return ""
            Return xi.ToString("R") & "," & Math.Abs(fr).ToString("R")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Shared Sub MapRange(ByRef b(,) As Double, cells As IEnumerable(Of Point), up As Double, down As Double)
        Dim mn As Double = Double.PositiveInfinity, mx As Double = Double.NegativeInfinity
        For Each p As Point In cells
            mn = Math.Min(mn, b(p.X, p.Y)) : mx = Math.Max(mx, b(p.X, p.Y))
        Next
        For Each p As Point In cells
            b(p.X, p.Y) = If(mx = mn, (up + down) / 2, down + (b(p.X, p.Y) - mn) * (up - down) / (mx - mn))
        Next
    End Sub

    ''' <summary>Maps all values of b linearly onto [down, up].</summary>
    Public Sub Math_Matrix_ValueMapping(ByRef b(,) As Double, ByVal m As Integer, ByVal up As Double, ByVal down As Double)
        Dim cells As New List(Of Point)
        For i As Integer = 0 To b.GetLength(0) - 1
            For j As Integer = 0 To b.GetLength(1) - 1
                cells.Add(New Point(i, j))
            Next
        Next
        MapRange(b, cells, up, down)
    End Sub

    ''' <summary>Maps each column of b linearly onto [down, up].</summary>
    Public Sub Math_Matrix_ValueMappingCol(ByRef b(,) As Double, ByVal m As Integer, ByVal up As Double, ByVal down As Double)
        For j As Integer = 0 To b.GetLength(1) - 1
            Dim cells As New List(Of Point)
            For i As Integer = 0 To b.GetLength(0) - 1
                cells.Add(New Point(i, j))
            Next
            MapRange(b, cells, up, down)
        Next
    End Sub

    ''' <summary>Maps each row of b linearly onto [down, up].</summary>
    Public Sub Math_Matrix_ValueMappingRow(ByRef b(,) As Double, ByVal m As Integer, ByVal up As Double, ByVal down As Double)
        For i As Integer = 0 To b.GetLength(0) - 1
            Dim cells As New List(Of Point)
            For j As Integer = 0 To b.GetLength(1) - 1
                cells.Add(New Point(i, j))
            Next
            MapRange(b, cells, up, down)
        Next
    End Sub

    ''' <summary>count elements of m.K1 (row by row) from index start with the given step, as one row.</summary>
    Public Function GetDataByIndex(ByVal m As Matrix, ByVal start As Integer, ByVal count As Integer, ByVal stepN As Integer) As Double(,)
        Dim c As Integer = m.K1.GetLength(1)
        Dim r(0, Math.Max(count, 1) - 1) As Double
        For k As Integer = 0 To count - 1
            Dim q As Integer = start + k * stepN
            r(0, k) = m.K1(q \ c, q Mod c)
        Next
        Return r
    End Function

    ''' <summary>
    ''' Rotates the points (x, y, z) in place: by a about the z axis, b about the x axis and c about
    ''' the y axis (coordinates turn by -angle). With all angles ≤ 0 the rotations run in the
    ''' opposite order, so (-a, -b, -c) undoes (a, b, c).
    ''' </summary>
    Public Sub CoordinateTransformation(ByRef x(,) As Double, ByRef y(,) As Double, ByRef z(,) As Double, ByVal a As Double, ByVal b As Double, ByVal c As Double)
        Dim xa(,) As Double = x, ya(,) As Double = y, za(,) As Double = z
        Dim rz As Action = Sub()
                               Dim ca As Double = Math.Cos(a), sa As Double = Math.Sin(a)
                               For i As Integer = 0 To xa.GetLength(0) - 1
                                   For j As Integer = 0 To xa.GetLength(1) - 1
                                       Dim u As Double = xa(i, j), v As Double = ya(i, j)
                                       xa(i, j) = u * ca + v * sa : ya(i, j) = -u * sa + v * ca
                                   Next
                               Next
                           End Sub
        Dim rx As Action = Sub()
                               Dim cb As Double = Math.Cos(b), sb As Double = Math.Sin(b)
                               For i As Integer = 0 To xa.GetLength(0) - 1
                                   For j As Integer = 0 To xa.GetLength(1) - 1
                                       Dim u As Double = ya(i, j), v As Double = za(i, j)
                                       ya(i, j) = u * cb + v * sb : za(i, j) = -u * sb + v * cb
                                   Next
                               Next
                           End Sub
        Dim ry As Action = Sub()
                               Dim cc As Double = Math.Cos(c), sc As Double = Math.Sin(c)
                               For i As Integer = 0 To xa.GetLength(0) - 1
                                   For j As Integer = 0 To xa.GetLength(1) - 1
                                       Dim u As Double = xa(i, j), v As Double = za(i, j)
                                       xa(i, j) = u * cc + v * sc : za(i, j) = -u * sc + v * cc
                                   Next
                               Next
                           End Sub
        If a <= 0 AndAlso b <= 0 AndAlso c <= 0 Then
            If c <> 0 Then ry()
            If b <> 0 Then rx()
            If a <> 0 Then rz()
        Else
            If a <> 0 Then rz()
            If b <> 0 Then rx()
            If c <> 0 Then ry()
        End If
    End Sub

    ''' <summary>
    ''' The similarity (rotation, scale, shift) that takes the segment given by the two rows of a
    ''' onto the segment given by the rows of b, applied to the points (rows) of pts into m.
    ''' Returns 0 when a's rows coincide, 1 when b's do, 2 when done.
    ''' </summary>
    Public Function GeoSimilarTransformation(ByVal a(,) As Double, ByVal b(,) As Double, ByVal pts(,) As Double, ByRef m(,) As Double) As Byte
        Dim ax As Double = a(1, 0) - a(0, 0), ay As Double = a(1, 1) - a(0, 1)
        Dim bx As Double = b(1, 0) - b(0, 0), by As Double = b(1, 1) - b(0, 1)
        If ax = 0 AndAlso ay = 0 Then Return 0
        If bx = 0 AndAlso by = 0 Then Return 1
        ' complex ratio (b)/(a) gives scale·rotation
        Dim den As Double = ax * ax + ay * ay
        Dim cr As Double = (bx * ax + by * ay) / den, ci As Double = (by * ax - bx * ay) / den
        Dim n As Integer = pts.GetLength(0)
        Dim r(n - 1, 1) As Double
        For i As Integer = 0 To n - 1
            Dim px As Double = pts(i, 0) - a(0, 0), py As Double = pts(i, 1) - a(0, 1)
            r(i, 0) = b(0, 0) + cr * px - ci * py
            r(i, 1) = b(0, 1) + ci * px + cr * py
        Next
        m = r
        Return 2
    End Function
#End Region

#Region "图像"
    ''' <summary>Counts the values of k (rounded) into the bins 0 … n of arry(n, 0).</summary>
    Public Sub ImageHistCount(ByVal k(,) As Double, ByRef arry(,) As Double)
        Dim n As Integer = arry.GetLength(0) - 1
        For Each v As Double In k
            Dim b As Integer = CInt(Math.Round(v))
            If b >= 0 AndAlso b <= n Then arry(b, 0) += 1
        Next
    End Sub

    ''' <summary>Histogram equalization of each colour channel of src into dst with the given number of levels.</summary>
    Public Sub ImageHistEqu(ByVal src As Bitmap, ByRef dst As Bitmap, ByVal levels As Integer)
        Dim w As Integer = src.Width, h As Integer = src.Height
        Dim total As Integer = w * h
        Dim hist(2, 255) As Integer
        For y As Integer = 0 To h - 1
            For x As Integer = 0 To w - 1
                Dim c As Color = src.GetPixel(x, y)
                hist(0, c.R) += 1 : hist(1, c.G) += 1 : hist(2, c.B) += 1
            Next
        Next
        Dim map(2, 255) As Integer
        For ch As Integer = 0 To 2
            Dim cum As Integer = 0
            For v As Integer = 0 To 255
                cum += hist(ch, v)
                Dim lv As Integer = CInt(Math.Floor(cum / CDbl(total) * levels))
                If lv > levels - 1 Then lv = levels - 1
                map(ch, v) = CInt(Math.Round(lv * 255.0 / Math.Max(levels - 1, 1)))
            Next
        Next
        If dst Is Nothing OrElse dst.Width <> w OrElse dst.Height <> h Then dst = New Bitmap(w, h)
        For y As Integer = 0 To h - 1
            For x As Integer = 0 To w - 1
                Dim c As Color = src.GetPixel(x, y)
                dst.SetPixel(x, y, Color.FromArgb(c.A, map(0, c.R), map(1, c.G), map(2, c.B)))
            Next
        Next
    End Sub

    ''' <summary>Normalized size×size Gaussian kernel with standard deviation sigma.</summary>
    Public Function ImageTemplateGauss(ByVal size As Integer, ByVal sigma As Double) As Double(,)
        If sigma <= 0 Then sigma = 1
        Dim r(size - 1, size - 1) As Double
        Dim c As Double = (size - 1) / 2.0, s As Double = 0
        For i As Integer = 0 To size - 1
            For j As Integer = 0 To size - 1
                r(i, j) = Math.Exp(-((i - c) ^ 2 + (j - c) ^ 2) / (2 * sigma * sigma))
                s += r(i, j)
            Next
        Next
        For i As Integer = 0 To size - 1
            For j As Integer = 0 To size - 1
                r(i, j) /= s
            Next
        Next
        Return r
    End Function

    ''' <summary>
    ''' Hides the watermark (nonzero = 1) in the lowest bit of the image values: the watermark is
    ''' enlarged by zoom to (w+1)×(h+1) and written from (lx, ly); a key permutes the cells it uses.
    ''' Nothing when it does not fit.
    ''' </summary>
    Public Function ImageToWaterMark(ByVal img(,) As Double, ByVal water(,) As Double, ByVal lx As Integer, ByVal ly As Integer, ByVal w As Integer, ByVal h As Integer, ByVal key() As Integer, ByVal zoom As Integer) As Double(,)
        If zoom < 1 Then zoom = 1
        Dim R As Integer = img.GetLength(0), C As Integer = img.GetLength(1)
        If lx < 0 OrElse ly < 0 OrElse ly + h >= R + 1 OrElse lx + w >= C + 1 Then Return Nothing
        Dim res(,) As Double = CType(img.Clone, Double(,))
        Dim cells As Integer = (w + 1) * (h + 1)
        Dim order(cells - 1) As Integer
        For i As Integer = 0 To cells - 1
            order(i) = i
        Next
        If key IsNot Nothing AndAlso key.Length > 0 Then
            Dim seed As Integer = 17
            For Each k As Integer In key
                seed = seed * 31 + k
            Next
            Dim rnd As New Random(seed)
            For i As Integer = cells - 1 To 1 Step -1
                Dim j As Integer = rnd.Next(i + 1)
                Dim t As Integer = order(i) : order(i) = order(j) : order(j) = t
            Next
        End If
        For q As Integer = 0 To cells - 1
            Dim i As Integer = q \ (w + 1), j As Integer = q Mod (w + 1)
            Dim wi As Integer = Math.Min(i \ zoom, water.GetLength(0) - 1), wj As Integer = Math.Min(j \ zoom, water.GetLength(1) - 1)
            Dim bit As Integer = If(water(wi, wj) <> 0, 1, 0)
            Dim tgt As Integer = order(q)
            Dim ti As Integer = ly + tgt \ (w + 1), tj As Integer = lx + tgt Mod (w + 1)
            Dim v As Long = CLng(Math.Floor(res(ti, tj)))
            res(ti, tj) = (v And (Not 1L)) Or bit
        Next
        Return res
    End Function
#End Region

#Region "文件读写"
    ''' <summary>Reads a variable text file (matrix{…} symbol{…} plural{…}) into the window's variables.</summary>
    Public Sub Txt_Read(ByVal path As String)
        Dim f As FormNumber = MainForm_()
        Dim s As String = IO.File.ReadAllText(path, GetFileEncoding(path))
        f.ReadMatrixVariable(s)
    End Sub

    ''' <summary>Writes the chosen variables (indices into the stores) as a binary variable file.</summary>
    Public Function SK_Write(ByVal FilePath As String, ByVal ArrySym() As Integer, ByVal ArryMath() As Integer, ByVal ArryPlural() As Integer) As Boolean
        Dim f As FormNumber = MainForm_()
        Dim data As New ArrayList, types As New List(Of Byte)
        If ArryMath IsNot Nothing Then
            For Each i As Integer In ArryMath
                If i >= 0 AndAlso i < f.Math1.Length Then data.Add(f.Math1(i)) : types.Add(VariableType.Data_Matrix)
            Next
        End If
        If ArrySym IsNot Nothing Then
            For Each i As Integer In ArrySym
                If i >= 0 AndAlso i < f.SymValue_.Count Then data.Add(f.SymValue_(i)) : types.Add(VariableType.Data_ClassSym)
            Next
        End If
        If ArryPlural IsNot Nothing Then
            For Each i As Integer In ArryPlural
                If i >= 0 AndAlso i < f.PluralRunData.Length Then data.Add(f.PluralRunData(i)) : types.Add(VariableType.Data_Plural)
            Next
        End If
        Try
            Return SaveDataToStream(FilePath, data, types)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads a binary variable file written by SK_Write / SaveDataToStream: matrices, symbols and
    ''' complex numbers go into the window's stores (only the listed names when names is given).
    ''' False when the file is not such a file.
    ''' </summary>
    Public Function SK_Read(ByVal FilePath As String, ByVal names() As String, ByRef IsMatrix As Boolean) As Boolean
        Dim f As FormNumber = MainForm_()
        Dim want As New HashSet(Of String)
        If names IsNot Nothing Then
            For Each n As String In names
                If n IsNot Nothing AndAlso n.Trim <> "" Then want.Add(n.Trim.ToLower)
            Next
        End If
        Try
            Using fr As New IO.FileStream(FilePath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim hdr(3) As Byte
                If fr.Read(hdr, 0, 4) <> 4 OrElse hdr(0) <> 20 OrElse hdr(1) <> 20 OrElse hdr(2) <> 1 OrElse hdr(3) <> 18 Then Return False
                Dim symLen As Integer = ReadInteger(fr)
                If symLen > 0 Then fr.Seek(symLen, IO.SeekOrigin.Current)
                While fr.Position < fr.Length
                    Dim tag As Integer = fr.ReadByte
                    If tag < 0 Then Exit While
                    Select Case tag
                        Case VariableType.Data_Matrix
                            Dim m As Matrix = Nothing
                            ReadMatrixForStream(fr, m)
                            If want.Count = 0 OrElse want.Contains(m.Name) Then
                                Dim i As Integer = f.MathIndex(m.Name)
                                f.Math1(i).m = m.K1.GetLength(0)
                                f.Math1(i).K1 = m.K1
                                IsMatrix = True
                            End If
                        Case VariableType.Data_ClassSym
                            Dim s As ClassSym = Nothing
                            ReadSymVectorForStream(fr, s)
                            If want.Count = 0 OrElse want.Contains(s.Name) Then
                                Dim i As Integer = f.SymIndex(s.Name)
                                CType(f.SymValue_(i), ClassSym).ArryValue = s.ArryValue
                            End If
                        Case VariableType.Data_Plural
                            Dim p As New Plural
                            ReadPluralForStream(fr, p)
                            If want.Count = 0 OrElse want.Contains(p.Name) Then
                                Dim k As Integer = -1
                                For q As Integer = 0 To f.PluralRunData.Length - 1
                                    If f.PluralRunData(q) IsNot Nothing AndAlso f.PluralRunData(q).Name = p.Name Then k = q
                                Next
                                If k = -1 Then
                                    k = f.PluralRunData.Length
                                    ReDim Preserve f.PluralRunData(k)
                                    f.PluralRunData(k) = New Plural
                                    f.keyTipPlural_.AddKey(p.Name, False)
                                End If
                                f.PluralRunData(k).Name = p.Name
                                f.PluralRunData(k).Real = p.Real
                                f.PluralRunData(k).Imag = p.Imag
                            End If
                        Case Else
                            ' objects need their own readers; the rest of the file is left
                            Exit While
                    End Select
                End While
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Encrypts (or decrypts) a file with a key text: XOR with a keystream drawn from SHA-256 of
    ''' the key and a block counter, so the same call with IsEncry False restores the file.
    ''' dst may equal src.
    ''' </summary>
    Public Function FileEncryption(ByVal src As String, ByVal dst As String, ByVal Keys As String, ByVal IsEncry As Boolean) As Boolean
        Try
            Dim data() As Byte = IO.File.ReadAllBytes(src)
            Dim kb() As Byte = Encoding.UTF8.GetBytes(If(Keys, ""))
            Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create
                Dim block As Long = -1
                Dim ks() As Byte = Nothing
                For i As Integer = 0 To data.Length - 1
                    Dim b As Long = i \ 32
                    If b <> block Then
                        block = b
                        Dim inp(kb.Length + 7) As Byte
                        Array.Copy(kb, inp, kb.Length)
                        Array.Copy(BitConverter.GetBytes(b), 0, inp, kb.Length, 8)
                        ks = sha.ComputeHash(inp)
                    End If
                    data(i) = data(i) Xor ks(i Mod 32)
                Next
            End Using
            If Not IsEncry AndAlso dst.EndsWith(".Encryption") Then dst = dst.Substring(0, dst.Length - ".Encryption".Length)
            IO.File.WriteAllBytes(dst, data)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Writes text gzip-compressed (UTF-8) to file.</summary>
    Public Sub GZipCompress(ByVal text As String, ByVal file As String)
        Using fs As New IO.FileStream(file, IO.FileMode.Create)
            Using gz As New IO.Compression.GZipStream(fs, IO.Compression.CompressionMode.Compress)
                Dim b() As Byte = Encoding.UTF8.GetBytes(If(text, ""))
                gz.Write(b, 0, b.Length)
            End Using
        End Using
    End Sub

    ''' <summary>Reads a gzip-compressed text file (UTF-8) into text; a file that is not gzip is read as plain text.</summary>
    Public Sub GZipDeCompress(ByVal file As String, ByRef text As String)
        Try
            Using fs As New IO.FileStream(file, IO.FileMode.Open, IO.FileAccess.Read)
                Using gz As New IO.Compression.GZipStream(fs, IO.Compression.CompressionMode.Decompress)
                    Using r As New IO.StreamReader(gz, Encoding.UTF8)
                        text = r.ReadToEnd
                    End Using
                End Using
            End Using
        Catch ex As Exception
            text = IO.File.ReadAllText(file, GetFileEncoding(file))
        End Try
    End Sub

    ''' <summary>The text of an HTML file (tags removed, line breaks kept, entities decoded).</summary>
    Public Function OpenHtml(ByVal file As String) As String
        Dim s As String = IO.File.ReadAllText(file, GetFileEncoding(file))
        s = Regex.Replace(s, "(?is)<(script|style|head)[^>]*>.*?</\1>", "")
        s = Regex.Replace(s, "(?i)<br\s*/?>|</p>|</div>", vbCrLf)
        s = Regex.Replace(s, "<[^>]+>", "")
        Return Net.WebUtility.HtmlDecode(s).Replace(ChrW(160), " "c)
    End Function

    ''' <summary>A time stamp for default file names, e.g. 20240131_154500.</summary>
    Public Function GetTimeString() As String
        Return Now.ToString("yyyyMMdd_HHmmss")
    End Function

    ''' <summary>Shows the file in the file manager (its folder).</summary>
    Public Sub GotoFileAndSelectFile(ByVal path As String)
        ModuleFun.GotoFileAndSelectFile(path)
    End Sub
#End Region

#Region "数据"
    ''' <summary>dst becomes a copy of src.</summary>
    Public Sub CopyArry(ByVal src() As Double, ByRef dst() As Double)
        dst = If(src Is Nothing, Nothing, CType(src.Clone, Double()))
    End Sub

    ''' <summary>
    ''' Rows of A whose value in column ca equals the value of some row of B in column cb: the
    ''' matching rows of A go to p, those of B to p1. False when there is none.
    ''' </summary>
    Public Function IntersectionByCol(ByVal A(,) As Double, ByVal B(,) As Double, ByRef p(,) As Double, ByRef p1(,) As Double, ByVal ca As Integer, ByVal cb As Integer) As Boolean
        Dim ra As New List(Of Integer), rb As New List(Of Integer)
        For i As Integer = 0 To A.GetLength(0) - 1
            For j As Integer = 0 To B.GetLength(0) - 1
                If A(i, ca) = B(j, cb) Then ra.Add(i) : rb.Add(j) : Exit For
            Next
        Next
        If ra.Count = 0 Then Return False
        Dim ac As Integer = A.GetLength(1), bc As Integer = B.GetLength(1)
        ReDim p(ra.Count - 1, ac - 1)
        ReDim p1(ra.Count - 1, bc - 1)
        For k As Integer = 0 To ra.Count - 1
            For j As Integer = 0 To ac - 1
                p(k, j) = A(ra(k), j)
            Next
            For j As Integer = 0 To bc - 1
                p1(k, j) = B(rb(k), j)
            Next
        Next
        Return True
    End Function

    ''' <summary>A copy of obj: arrays and ICloneable through Clone, serializable objects deeply, others shallowly.</summary>
    Public Function ObjectClone(ByVal obj As Object) As Object
        If obj Is Nothing Then Return Nothing
        If TypeOf obj Is ICloneable Then Return CType(obj, ICloneable).Clone
        If obj.GetType.IsSerializable Then
            Try
                Using ms As New IO.MemoryStream
                    Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    bf.Serialize(ms, obj)
                    ms.Position = 0
                    Return bf.Deserialize(ms)
                End Using
            Catch ex As Exception
            End Try
        End If
        Dim mc As Reflection.MethodInfo = GetType(Object).GetMethod("MemberwiseClone", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Return mc.Invoke(obj, Nothing)
    End Function

    ''' <summary>Solves ZA·Zx = Zb (Gaussian elimination); Zindex receives the pivot order.</summary>
    Public Function Math_Matrix_Div_Gauss2(ByRef ZA(,) As Double, ByRef Zb() As Double, ByRef Zindex() As Integer, ByRef Zx() As Double) As Boolean
        Return MathSove_nlinFit(ZA, Zb, Zb.Length - 1, Zx, Zindex)
    End Function

    ''' <summary>Full convolution y = x * h (length n + m - 1).</summary>
    Public Sub Wavelet_Convolution(ByVal x() As Double, ByVal h() As Double, ByRef y() As Double)
        Dim n As Integer = x.Length + h.Length - 1
        Dim r(n - 1) As Double
        For i As Integer = 0 To x.Length - 1
            For j As Integer = 0 To h.Length - 1
                r(i + j) += x(i) * h(j)
            Next
        Next
        y = r
    End Sub

    ''' <summary>Downsampling by 2: every second value (indices 1, 3, 5 …).</summary>
    Public Sub Wave_GetDown(ByVal x() As Double, ByRef y() As Double)
        Dim n As Integer = Math.Max(x.Length \ 2, 1)
        Dim r(n - 1) As Double
        For i As Integer = 0 To n - 1
            r(i) = x(Math.Min(2 * i + 1, x.Length - 1))
        Next
        y = r
    End Sub

    ''' <summary>Upsampling by 2: a zero before every value.</summary>
    Public Sub Wave_GetUp(ByVal x() As Double, ByRef y() As Double)
        Dim r(2 * x.Length - 1) As Double
        For i As Integer = 0 To x.Length - 1
            r(2 * i + 1) = x(i)
        Next
        y = r
    End Sub
#End Region

#Region "伪逆与奇异值分解"
    ''' <summary>
    ''' Singular value decomposition A = U·diag(S)·Vᵀ by one-sided Jacobi rotations: U is m×k,
    ''' S has k = min(m, n) values (descending), V is n×k.
    ''' </summary>
    Public Shared Sub SvdJacobi(ByVal A(,) As Double, ByRef U(,) As Double, ByRef S() As Double, ByRef V(,) As Double)
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1)
        Dim trans As Boolean = m < n
        Dim W(,) As Double
        If trans Then
            ReDim W(n - 1, m - 1)
            For i As Integer = 0 To m - 1
                For j As Integer = 0 To n - 1
                    W(j, i) = A(i, j)
                Next
            Next
            Dim t As Integer = m : m = n : n = t
        Else
            W = CType(A.Clone, Double(,))
        End If
        ' now m >= n; columns of W are rotated until orthogonal
        Dim VV(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            VV(i, i) = 1
        Next
        For sweep As Integer = 1 To 60
            Dim off As Double = 0
            For p As Integer = 0 To n - 2
                For q As Integer = p + 1 To n - 1
                    Dim alpha As Double = 0, beta As Double = 0, gamma As Double = 0
                    For i As Integer = 0 To m - 1
                        alpha += W(i, p) * W(i, p)
                        beta += W(i, q) * W(i, q)
                        gamma += W(i, p) * W(i, q)
                    Next
                    If gamma = 0 OrElse Math.Abs(gamma) <= 1.0E-15 * Math.Sqrt(alpha * beta) Then Continue For
                    off = Math.Max(off, Math.Abs(gamma) / Math.Sqrt(alpha * beta))
                    Dim zeta As Double = (beta - alpha) / (2 * gamma)
                    Dim t As Double = Math.Sign(zeta) / (Math.Abs(zeta) + Math.Sqrt(1 + zeta * zeta))
                    If zeta = 0 Then t = 1
                    Dim cs As Double = 1 / Math.Sqrt(1 + t * t), sn As Double = cs * t
                    For i As Integer = 0 To m - 1
                        Dim wp As Double = W(i, p), wq As Double = W(i, q)
                        W(i, p) = cs * wp - sn * wq
                        W(i, q) = sn * wp + cs * wq
                    Next
                    For i As Integer = 0 To n - 1
                        Dim vp As Double = VV(i, p), vq As Double = VV(i, q)
                        VV(i, p) = cs * vp - sn * vq
                        VV(i, q) = sn * vp + cs * vq
                    Next
                Next
            Next
            If off < 1.0E-15 Then Exit For
        Next
        Dim sv(n - 1) As Double
        For j As Integer = 0 To n - 1
            Dim s2 As Double = 0
            For i As Integer = 0 To m - 1
                s2 += W(i, j) * W(i, j)
            Next
            sv(j) = Math.Sqrt(s2)
        Next
        Dim order() As Integer = Enumerable.Range(0, n).OrderByDescending(Function(j) sv(j)).ToArray
        Dim UU(m - 1, n - 1) As Double, V2(n - 1, n - 1) As Double
        ReDim S(n - 1)
        For jj As Integer = 0 To n - 1
            Dim j As Integer = order(jj)
            S(jj) = sv(j)
            For i As Integer = 0 To m - 1
                UU(i, jj) = If(sv(j) = 0, 0, W(i, j) / sv(j))
            Next
            For i As Integer = 0 To n - 1
                V2(i, jj) = VV(i, j)
            Next
        Next
        If trans Then
            U = V2 : V = UU
        Else
            U = UU : V = V2
        End If
    End Sub

    ''' <summary>Moore-Penrose pseudo-inverse of A (n×m for an m×n A), through the SVD.</summary>
    Public Function Math_Matrix_Pinv(ByVal A(,) As Double, ByRef ret(,) As Double) As Boolean
        If A Is Nothing OrElse A.Length = 0 Then Return False
        Dim U(,) As Double = Nothing, S() As Double = Nothing, V(,) As Double = Nothing
        SvdJacobi(A, U, S, V)
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1)
        Dim tol As Double = Math.Max(m, n) * If(S.Length > 0, S(0), 0) * 2.2E-16
        Dim r(n - 1, m - 1) As Double
        For k As Integer = 0 To S.Length - 1
            If S(k) <= tol Then Continue For
            Dim inv As Double = 1 / S(k)
            For i As Integer = 0 To n - 1
                Dim vik As Double = V(i, k) * inv
                If vik = 0 Then Continue For
                For j As Integer = 0 To m - 1
                    r(i, j) += vik * U(j, k)
                Next
            Next
        Next
        ret = r
        Return True
    End Function
#End Region

#Region "特殊函数"
    ''' <summary>
    ''' Mittag-Leffler function E(α,β; z) = Σ z^k / Γ(αk+β), summed until the terms no longer change
    ''' the result (at most 2000 terms); n is the number of significant digits wanted (16 default).
    ''' For |z| large and 0 &lt; α &lt; 2 with real z the asymptotic expansion is used.
    ''' </summary>
    Public Function MittagLeffler(alpha As Double, beta As Double, z As Plural, Optional n As Integer = 16) As Plural
        Dim res As New Plural(0.0, 0.0)
        If z Is Nothing Then z = New Plural(0.0, 0.0)
        Dim tol As Double = Math.Pow(10, -Math.Max(4, Math.Min(n, 17)))
        Dim zr As Double = z.Real, zi As Double = z.Imag
        Dim absz As Double = Math.Sqrt(zr * zr + zi * zi)
        If alpha <= 0 Then Return New Plural(Double.NaN, Double.NaN)
        ' large negative real argument: E(α,β;z) ≈ -Σ_{k=1}^{K} z^{-k} / Γ(β-αk)
        If zi = 0 AndAlso zr < -15 AndAlso alpha < 2 Then
            Dim s As Double = 0
            For k As Integer = 1 To 30
                Dim g As Double = GammaReal(beta - alpha * k)
                If Double.IsInfinity(g) OrElse g = 0 Then Continue For
                s -= Math.Pow(zr, -k) / g
            Next
            Return New Plural(s, 0.0)
        End If
        ' power series with log-gamma to avoid overflow
        Dim pr As Double = 1, pi_ As Double = 0  ' z^k
        For k As Integer = 0 To 2000
            Dim arg As Double = alpha * k + beta
            Dim tr, ti As Double
            Dim lg As Double = LogGammaAbs(arg)
            Dim sg As Double = GammaSign(arg)
            If sg = 0 Then
                tr = 0 : ti = 0
            Else
                Dim f As Double = sg * Math.Exp(-lg)
                tr = pr * f : ti = pi_ * f
            End If
            res.Real += tr : res.Imag += ti
            If k > 5 AndAlso Math.Sqrt(tr * tr + ti * ti) <= tol * Math.Max(1.0, Math.Sqrt(res.Real * res.Real + res.Imag * res.Imag)) Then Exit For
            Dim nr As Double = pr * zr - pi_ * zi
            Dim ni As Double = pr * zi + pi_ * zr
            pr = nr : pi_ = ni
            If Double.IsInfinity(pr) OrElse Double.IsInfinity(pi_) Then Exit For
        Next
        Return res
    End Function

    ''' <summary>Γ(x) for real x (Lanczos, with reflection for x &lt; 0.5).</summary>
    Public Shared Function GammaReal(x As Double) As Double
        If x = Math.Floor(x) AndAlso x <= 0 Then Return Double.PositiveInfinity
        If x < 0.5 Then Return Math.PI / (Math.Sin(Math.PI * x) * GammaReal(1 - x))
        If x > 171.7 Then Return Double.PositiveInfinity
        Return Math.Exp(LogGammaAbs(x))
    End Function

    Private Shared ReadOnly LanczosG As Double() = {0.99999999999980993, 676.5203681218851, -1259.1392167224028,
        771.32342877765313, -176.61502916214059, 12.507343278686905, -0.13857109526572012,
        0.0000099843695780195716, 0.00000015056327351493116}

    ''' <summary>ln|Γ(x)|.</summary>
    Public Shared Function LogGammaAbs(x As Double) As Double
        If x < 0.5 Then
            Dim s As Double = Math.Sin(Math.PI * x)
            If s = 0 Then Return Double.PositiveInfinity
            Return Math.Log(Math.PI / Math.Abs(s)) - LogGammaAbs(1 - x)
        End If
        x -= 1
        Dim a As Double = LanczosG(0)
        Dim t As Double = x + 7.5
        For i As Integer = 1 To 8
            a += LanczosG(i) / (x + i)
        Next
        Return 0.5 * Math.Log(2 * Math.PI) + (x + 0.5) * Math.Log(t) - t + Math.Log(a)
    End Function

    ''' <summary>Sign of Γ(x): 0 at the poles.</summary>
    Private Shared Function GammaSign(x As Double) As Double
        If x > 0 Then Return 1
        If x = Math.Floor(x) Then Return 0
        Return If(CInt(Math.Floor(x)) Mod 2 = 0, 1, -1)
    End Function
#End Region

#Region "符号求导"
    ''' <summary>
    ''' Symbolic derivative of the expression f with respect to the variable x, as text. Supports
    ''' + - * / ^, unary minus, and the functions sin cos tan cot sec csc asin acos atan sinh cosh
    ''' tanh exp log/ln lg/log10 sqrt abs sign. Simplify cleans up the result (0 and 1 factors,
    ''' constant folding). A parse error gives "".
    ''' </summary>
    Public Function Diff(ByVal f As String, ByVal x As String, Optional ByVal Simplify As Boolean = True) As String
        Try
            Dim t As ExprNode = ExprNode.Parse(f)
            Dim d As ExprNode = ExprNode.Derive(t, x.Trim.ToLower)
            d = ExprNode.Simplify(d)
            Return d.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' A parsed arithmetic expression: number, variable, operator (+ - * / ^ and "neg") or
    ''' function call. Parse reads the command line's syntax (a' is the transpose, a.*b and a./b
    ''' elementwise), and the tree is shared by the symbolic derivative and by the command line's
    ''' matrix evaluation.
    ''' </summary>
    Public Class ExprNode
        Public Kind As Char          ' "n" number, "v" variable, "o" operator, "f" function, "e" empty argument (a(1,), a(,2))
        Public Value As Double
        Public Name As String = ""   ' variable / function name or operator text
        Public Args As New List(Of ExprNode)

        Public Shared Function Num(v As Double) As ExprNode
            Return New ExprNode With {.Kind = "n"c, .Value = v}
        End Function
        Public Shared Function Var(n As String) As ExprNode
            Return New ExprNode With {.Kind = "v"c, .Name = n}
        End Function
        Public Shared Function Op(o As String, ParamArray a() As ExprNode) As ExprNode
            Dim e As New ExprNode With {.Kind = "o"c, .Name = o}
            e.Args.AddRange(a)
            Return e
        End Function
        Public Shared Function Fn(n As String, ParamArray a() As ExprNode) As ExprNode
            Dim e As New ExprNode With {.Kind = "f"c, .Name = n}
            e.Args.AddRange(a)
            Return e
        End Function

#Region "parser"
        Private src As String
        Private pos As Integer
        Private emptyArg As Boolean   ' the command line's indexing: an empty argument (a(1,), a(,2)) is allowed

        Public Shared Function Parse(s As String, Optional emptyArg As Boolean = False) As ExprNode
            Dim p As New ExprNode With {.src = s.Replace(" ", "").Replace(vbTab, "").Replace("**", "^"), .pos = 0, .emptyArg = emptyArg}
            Dim e As ExprNode = p.PExpr()
            If p.pos <> p.src.Length Then Throw New FormatException("表达式有误:" & s)
            Return e
        End Function

        Private Function Peek() As Char
            If pos < src.Length Then Return src(pos)
            Return ChrW(0)
        End Function

        Private Function PExpr() As ExprNode
            Dim l As ExprNode = PTerm()
            While pos < src.Length AndAlso (Peek() = "+"c OrElse Peek() = "-"c)
                Dim o As Char = Peek() : pos += 1
                l = Op(o, l, PTerm())
            End While
            Return l
        End Function

        Private Function PTerm() As ExprNode
            Dim l As ExprNode = PUnary()
            Do
                If pos + 1 < src.Length AndAlso src(pos) = "."c AndAlso (src(pos + 1) = "*"c OrElse src(pos + 1) = "/"c) Then
                    Dim o As String = src.Substring(pos, 2) : pos += 2
                    l = Op(o, l, PUnary())
                ElseIf pos < src.Length AndAlso (Peek() = "*"c OrElse Peek() = "/"c OrElse Peek() = "\"c OrElse Peek() = "%"c) Then
                    Dim o As Char = Peek() : pos += 1
                    l = Op(o, l, PUnary())
                Else
                    Exit Do
                End If
            Loop
            Return l
        End Function

        Private Function PUnary() As ExprNode
            If Peek() = "-"c Then pos += 1 : Return Op("neg", PUnary())
            If Peek() = "+"c Then pos += 1 : Return PUnary()
            Return PPow()
        End Function

        Private Function PPow() As ExprNode
            Dim b As ExprNode = PPostfix()
            If pos + 1 < src.Length AndAlso src(pos) = "."c AndAlso src(pos + 1) = "^"c Then
                pos += 2
                Return Op(".^", b, PUnary())
            End If
            If Peek() = "^"c Then
                pos += 1
                Return Op("^", b, PUnary())   ' right associative, allows 2^-1
            End If
            Return b
        End Function

        Private Function PPostfix() As ExprNode
            Dim e As ExprNode = PPrimary()
            While Peek() = "'"c OrElse Peek() = "!"c
                If Peek() = "'"c Then e = Op("'", e) Else e = Fn("factorial", e)
                pos += 1
            End While
            Return e
        End Function

        Private Function PPrimary() As ExprNode
            Dim c As Char = Peek()
            If c = "["c Then
                ' matrix literal: rows separated by ";", elements by ","
                pos += 1
                Dim m As New ExprNode With {.Kind = "m"c}
                Dim row As New ExprNode With {.Kind = "r"c}
                Do
                    If Peek() = "]"c Then pos += 1 : Exit Do
                    If Peek() = ";"c Then
                        pos += 1
                        If row.Args.Count > 0 Then m.Args.Add(row)
                        row = New ExprNode With {.Kind = "r"c}
                        Continue Do
                    End If
                    If Peek() = ","c Then pos += 1 : Continue Do
                    If pos >= src.Length Then Throw New FormatException("缺少]")
                    row.Args.Add(PExpr())
                Loop
                If row.Args.Count > 0 Then m.Args.Add(row)
                Return m
            End If
            If c = "("c Then
                pos += 1
                Dim e As ExprNode = PExpr()
                If Peek() <> ")"c Then Throw New FormatException("缺少右括号")
                pos += 1
                Return e
            End If
            If Char.IsDigit(c) OrElse c = "."c Then
                Dim m As Match = Regex.Match(src.Substring(pos), "^(\d+\.?\d*|\.\d+)([eE][+-]?\d+)?")
                If Not m.Success Then Throw New FormatException("数字有误")
                pos += m.Length
                Return Num(Double.Parse(m.Value, Globalization.CultureInfo.InvariantCulture))
            End If
            If Char.IsLetter(c) OrElse c = "_"c Then
                Dim st As Integer = pos
                While pos < src.Length AndAlso (Char.IsLetterOrDigit(src(pos)) OrElse src(pos) = "_"c)
                    pos += 1
                End While
                Dim name As String = src.Substring(st, pos - st).ToLower
                If Peek() = "("c Then
                    pos += 1
                    Dim f As ExprNode = Fn(name)
                    If Peek() <> ")"c Then
                        f.Args.Add(If(emptyArg AndAlso Peek() = ","c, New ExprNode With {.Kind = "e"c}, PExpr()))
                        While Peek() = ","c
                            pos += 1
                            f.Args.Add(If(emptyArg AndAlso (Peek() = ","c OrElse Peek() = ")"c), New ExprNode With {.Kind = "e"c}, PExpr()))
                        End While
                    End If
                    If Peek() <> ")"c Then Throw New FormatException("缺少右括号")
                    pos += 1
                    Return f
                End If
                Return Var(name)
            End If
            Throw New FormatException("表达式有误")
        End Function
#End Region

#Region "derivative"
        Private Shared Function IsNum(e As ExprNode, v As Double) As Boolean
            Return e.Kind = "n"c AndAlso e.Value = v
        End Function

        Public Shared Function DependsOn(e As ExprNode, x As String) As Boolean
            If e.Kind = "v"c Then Return e.Name = x
            For Each a As ExprNode In e.Args
                If DependsOn(a, x) Then Return True
            Next
            Return False
        End Function

        Public Shared Function Derive(e As ExprNode, x As String) As ExprNode
            If Not DependsOn(e, x) Then Return Num(0)
            Select Case e.Kind
                Case "v"c
                    Return Num(1)
                Case "o"c
                    Dim a As ExprNode = e.Args(0)
                    Dim b As ExprNode = If(e.Args.Count > 1, e.Args(1), Nothing)
                    Select Case e.Name
                        Case "neg" : Return Op("neg", Derive(a, x))
                        Case "+", "-" : Return Op(e.Name, Derive(a, x), Derive(b, x))
                        Case "*", ".*"
                            Return Op("+", Op("*", Derive(a, x), b), Op("*", a, Derive(b, x)))
                        Case "/", "./"
                            Return Op("/", Op("-", Op("*", Derive(a, x), b), Op("*", a, Derive(b, x))), Op("^", b, Num(2)))
                        Case "^", ".^"
                            If Not DependsOn(b, x) Then
                                Return Op("*", Op("*", b, Op("^", a, Op("-", b, Num(1)))), Derive(a, x))
                            End If
                            ' d(a^b) = a^b (b' ln a + b a'/a)
                            Return Op("*", e, Op("+", Op("*", Derive(b, x), Fn("log", a)), Op("/", Op("*", b, Derive(a, x)), a)))
                        Case "'"
                            Return Op("'", Derive(a, x))
                    End Select
                Case "f"c
                    If e.Args.Count <> 1 Then Throw New NotSupportedException(e.Name)
                    Dim u As ExprNode = e.Args(0)
                    Dim du As ExprNode = Derive(u, x)
                    Dim g As ExprNode
                    Select Case e.Name
                        Case "sin" : g = Fn("cos", u)
                        Case "cos" : g = Op("neg", Fn("sin", u))
                        Case "tan" : g = Op("^", Fn("sec", u), Num(2))
                        Case "cot" : g = Op("neg", Op("^", Fn("csc", u), Num(2)))
                        Case "sec" : g = Op("*", Fn("sec", u), Fn("tan", u))
                        Case "csc" : g = Op("neg", Op("*", Fn("csc", u), Fn("cot", u)))
                        Case "asin" : g = Op("/", Num(1), Fn("sqrt", Op("-", Num(1), Op("^", u, Num(2)))))
                        Case "acos" : g = Op("neg", Op("/", Num(1), Fn("sqrt", Op("-", Num(1), Op("^", u, Num(2))))))
                        Case "atan" : g = Op("/", Num(1), Op("+", Num(1), Op("^", u, Num(2))))
                        Case "sinh" : g = Fn("cosh", u)
                        Case "cosh" : g = Fn("sinh", u)
                        Case "tanh" : g = Op("-", Num(1), Op("^", Fn("tanh", u), Num(2)))
                        Case "exp" : g = Fn("exp", u)
                        Case "log", "ln" : g = Op("/", Num(1), u)
                        Case "lg", "log10" : g = Op("/", Num(1), Op("*", u, Fn("log", Num(10))))
                        Case "sqrt" : g = Op("/", Num(1), Op("*", Num(2), Fn("sqrt", u)))
                        Case "abs" : g = Fn("sign", u)
                        Case "sign" : g = Num(0)
                        Case Else : Throw New NotSupportedException(e.Name)
                    End Select
                    Return Op("*", g, du)
            End Select
            Return Num(0)
        End Function

        ''' <summary>Folds constants and drops 0 and 1 terms.</summary>
        Public Shared Function Simplify(e As ExprNode) As ExprNode
            If e.Kind = "n"c OrElse e.Kind = "v"c Then Return e
            Dim a As New List(Of ExprNode)
            For Each t As ExprNode In e.Args
                a.Add(Simplify(t))
            Next
            If e.Kind = "f"c Then
                Return Fn(e.Name, a.ToArray)
            End If
            Dim l As ExprNode = a(0)
            Dim r As ExprNode = If(a.Count > 1, a(1), Nothing)
            Select Case e.Name
                Case "neg"
                    If l.Kind = "n"c Then Return Num(-l.Value)
                    If l.Kind = "o"c AndAlso l.Name = "neg" Then Return l.Args(0)
                    Return Op("neg", l)
                Case "+"
                    If l.Kind = "n"c AndAlso r.Kind = "n"c Then Return Num(l.Value + r.Value)
                    If IsNum(l, 0) Then Return r
                    If IsNum(r, 0) Then Return l
                    If r.Kind = "o"c AndAlso r.Name = "neg" Then Return Op("-", l, r.Args(0))
                Case "-"
                    If l.Kind = "n"c AndAlso r.Kind = "n"c Then Return Num(l.Value - r.Value)
                    If IsNum(r, 0) Then Return l
                    If IsNum(l, 0) Then Return Simplify(Op("neg", r))
                    If r.Kind = "o"c AndAlso r.Name = "neg" Then Return Op("+", l, r.Args(0))
                Case "*", ".*"
                    If l.Kind = "n"c AndAlso r.Kind = "n"c Then Return Num(l.Value * r.Value)
                    If IsNum(l, 0) OrElse IsNum(r, 0) Then Return Num(0)
                    If IsNum(l, 1) Then Return r
                    If IsNum(r, 1) Then Return l
                    If IsNum(l, -1) Then Return Simplify(Op("neg", r))
                    If IsNum(r, -1) Then Return Simplify(Op("neg", l))
                    If r.Kind = "n"c Then Return Op(e.Name, r, l)
                    If l.Kind = "o"c AndAlso l.Name = "neg" Then Return Simplify(Op("neg", Op(e.Name, l.Args(0), r)))
                    If r.Kind = "o"c AndAlso r.Name = "neg" Then Return Simplify(Op("neg", Op(e.Name, l, r.Args(0))))
                Case "/", "./"
                    If l.Kind = "n"c AndAlso r.Kind = "n"c AndAlso r.Value <> 0 Then Return Num(l.Value / r.Value)
                    If IsNum(l, 0) Then Return Num(0)
                    If IsNum(r, 1) Then Return l
                Case "^", ".^"
                    If l.Kind = "n"c AndAlso r.Kind = "n"c Then Return Num(Math.Pow(l.Value, r.Value))
                    If IsNum(r, 0) Then Return Num(1)
                    If IsNum(r, 1) Then Return l
            End Select
            Dim o As ExprNode = Op(e.Name)
            o.Args.AddRange(a)
            Return o
        End Function
#End Region

#Region "printing"
        Private Shared Function Prec(e As ExprNode) As Integer
            If e.Kind <> "o"c Then Return 10
            Select Case e.Name
                Case "+", "-" : Return 1
                Case "*", "/", ".*", "./", "\", "%" : Return 2
                Case "neg" : Return 3
                Case "^", ".^" : Return 4
                Case "'" : Return 5
            End Select
            Return 10
        End Function

        Public Overrides Function ToString() As String
            Select Case Kind
                Case "n"c
                    If Value < 0 Then Return "(" & NumToText(Value) & ")"
                    Return NumToText(Value)
                Case "v"c
                    Return Name
                Case "f"c
                    Dim parts As New List(Of String)
                    For Each a As ExprNode In Args
                        parts.Add(a.ToString)
                    Next
                    Return Name & "(" & String.Join(",", parts) & ")"
            End Select
            Dim p As Integer = Prec(Me)
            If Name = "neg" Then Return "-" & Wrap(Args(0), p, False)
            If Name = "'" Then Return Wrap(Args(0), p, False) & "'"
            Dim leftStrict As Boolean = (Name = "^" OrElse Name = ".^")
            Return Wrap(Args(0), p, leftStrict) & Name & Wrap(Args(1), p, Not leftStrict)
        End Function

        Private Shared Function Wrap(e As ExprNode, p As Integer, strict As Boolean) As String
            Dim q As Integer = Prec(e)
            If q < p OrElse (strict AndAlso q = p) Then Return "(" & e.ToString & ")"
            Return e.ToString
        End Function
#End Region
    End Class
#End Region

End Class
