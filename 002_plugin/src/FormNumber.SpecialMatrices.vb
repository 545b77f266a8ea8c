' Builds special matrices and runs numeric routines for the calculator form, writing results into
' the form's matrix store or message area. The matrix generators fill a two-dimensional Double
' array sized from their inputs, and several take that array ByRef and ReDim it themselves. The
' numeric routines (polynomial fitting, root searches and differentiation) resolve symbol names
' and matrix values into text. They then assemble VB source, either inline or from a .sym template
' with @-placeholders, and pass it to RunCode, treating an empty returned string as failure. Magic
' chooses by n Mod 4 among three constructions, and the singly even one is built from four
' odd-order squares.
Imports System.Text
Imports System.Math
Imports MathSwordDraw.myDraw.Draw

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '表达式部分
    Private Sub Fit(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal n_ As String, ByVal name_ As String)
        ' Expands f, a, b and n_ from stored symbols and matrices, then maps f's variable from
        ' [-1,1] onto [a,b]. It generates code that samples the mapped f at four fixed points with
        ' paired weights, multiplies by the polynomials from GetPoly, and scales the pos-th sum by
        ' pos+0.5. The returned coefficients weight the polynomials from LegendrePoly, and their
        ' summed power coefficients become a one-row matrix stored under name_.
        Dim pos As Integer = GetSymIndex(f)
        If pos > -1 Then
            f = SymValue_(pos).ArryValue.Item(0)
        End If
        a = getSymMatrix(a)
        b = getSymMatrix(b)
        n_ = getSymMatrix(n_)
        Dim n As Integer
        ' a, b and n_ are strings, so assigning them to the Integer n converts them. A non-numeric
        ' value throws, and pos records which one was being converted so the catch can name it. A
        ' fractional value such as 2.5 is rounded rather than rejected.
        Try
            pos = 0
            n = a
            pos = 1
            n = b
            pos = 3
            n = n_
            If n < 1 Then
                DispContant("逼近多项式系数必须大于0", False)
                Exit Sub
            End If
        Catch ex As Exception
            Dim errstring As String
            If pos = 0 Then
                errstring = a
            ElseIf pos = 1 Then
                errstring = b
            Else
                errstring = n_
            End If
            DispContant("错误的数字参数:" + errstring, False)
            Exit Sub
        End Try

        '替换
        Dim newx As String = "(((" + b + "-" + a + ")*x+" + b + "+" + a + ")/2)"
        ' Substituting ((b-a)*x+b+a)/2 for x sends -1 to a and 1 to b. With a=-1 and b=1 the text
        ' is (((1--1)*x+1+-1)/2), and this cleanup turns it into (((1--1)*x+1-1)/2).
        newx = newx.Replace("+-", "-")
        f = RegReplace(f, "\b" + x + "\b", newx)
        ' ff(pos) holds the source text of the pos-th polynomial in x from GetPoly, and ff(0) is
        ' the constant 1, so every generated product below is a plain expression.
        Dim ff(n) As String
        For pos = n To 1 Step -1
            ff(pos) = Run_Function.GetPoly(pos, 1, "2", 0, False)
        Next
        ff(0) = "1"
        ' The generated Main repeats one block per sample point: set x, evaluate f into tempf_,
        ' and add ff(pos)*tempf_*weight into a_(pos) for every pos. The first point assigns with =
        ' and the other three add with +=, so a_ needs no zeroing.
        newx = "public function Main() as string"
        newx = newx + vbCrLf + "dim x as double"
        newx = newx + vbCrLf + "dim tempf_ as double"
        newx = newx + vbCrLf + "dim tempf2_ as double"
        newx = newx + vbCrLf + "dim atemp_(" + n.ToString + ") as double"
        newx = newx + vbCrLf + "dim a_(" + n.ToString + ") as double"
        newx = newx + vbCrLf + "x=-0.861136311594054"
        newx = newx + vbCrLf + "tempf_=" + f
        For pos = 0 To n
            newx = newx + vbCrLf + "tempf2_=" + ff(pos)
            newx = newx + vbCrLf + "tempf2_*=tempf_"
            newx = newx + vbCrLf + "a_(" + pos.ToString + ")=tempf2_*0.347854845137452"
        Next
        newx = newx + vbCrLf + "x=0.861136311594054"
        newx = newx + vbCrLf + "tempf_=" + f
        For pos = 0 To n
            newx = newx + vbCrLf + "tempf2_=" + ff(pos)
            newx = newx + vbCrLf + "tempf2_*=tempf_"
            newx = newx + vbCrLf + "a_(" + pos.ToString + ")+=tempf2_*0.347854845137452"
        Next
        newx = newx + vbCrLf + "x=-0.339981043584857"
        newx = newx + vbCrLf + "tempf_=" + f
        For pos = 0 To n
            newx = newx + vbCrLf + "tempf2_=" + ff(pos)
            newx = newx + vbCrLf + "tempf2_*=tempf_"
            newx = newx + vbCrLf + "a_(" + pos.ToString + ")+=tempf2_*0.652145154862546"
        Next
        newx = newx + vbCrLf + "x=0.339981043584857"
        newx = newx + vbCrLf + "tempf_=" + f
        For pos = 0 To n
            newx = newx + vbCrLf + "tempf2_=" + ff(pos)
            newx = newx + vbCrLf + "tempf2_*=tempf_"
            newx = newx + vbCrLf + "a_(" + pos.ToString + ")+=tempf2_*0.652145154862546"
            ' Scaling happens only in the last point's loop, after all four contributions are in
            ' a_(pos); for pos=2 the multiplier is 2.5.
            newx = newx + vbCrLf + "a_(" + pos.ToString + ")*=" + (pos + 0.5).ToString
        Next
        newx = newx + vbCrLf + "dim ret_ as string"
        ' Each coefficient is followed by a comma, which leaves a trailing comma that the Mid call
        ' below removes before splitting.
        For pos = 0 To n
            newx = newx + vbCrLf + "ret_+=a_(" + pos.ToString + ").tostring+"","""
        Next
        newx = newx + vbCrLf + "return ret_"
        newx = newx + vbCrLf + "end function"
        Dim ret_value As String = RunCode(newx, False)
        If ret_value = "" Then
            DispContant("输入的表达式有误", False)
            Exit Sub
        End If
        ret_value = Mid(ret_value, 1, ret_value.Length - 1)
        Dim coeff_() As String = ret_value.Split(",")
        Dim coeff(n) As Double
        Dim coeff2(0) As Double
        Dim coeff1(n) As Double
        ' coeff1 sums the power coefficients of each returned polynomial, weighted by its
        ' coefficient. Index 0 starts from coeff(0) alone, with no LegendrePoly call for pos 0,
        ' and coeff1(u) ends as the coefficient of x^u.
        coeff(0) = CDbl(coeff_(0))
        coeff1(0) = coeff(0)
        For pos = 1 To n
            coeff(pos) = CDbl(coeff_(pos))
            ReDim coeff2(pos)
            coeff2 = Run_Function.LegendrePoly(pos)
            For u As Integer = 0 To coeff2.Length - 1
                coeff1(u) += coeff2(u) * coeff(pos)
            Next
        Next
        pos = MathIndex(name_)
        Math1(pos).m = 1
        If n >= 0 Then
            ' Column u of the single row holds coeff1(u), filled while n counts down to 0.
            ReDim Math1(pos).K1(0, n)
            While n >= 0
                Math1(pos).K1(0, n) = coeff1(n)
                n -= 1
            End While
        End If
        显示矩阵(Math1(pos).K1, 1, pos)
    End Sub
    ''' <summary>
    ''' Fills the SolveRootSearchx.sym template from the application directory with the resolved
    ''' arguments, runs it, and shows the first two comma-separated numbers in result slots 0 and 1.
    ''' If f or x names a stored symbol, its first value replaces it; a, b, n and Er are expanded
    ''' with getSymMatrix.
    ''' </summary>
    Private Sub Searchx(ByVal f As String, ByVal a As String, ByVal b As String, ByVal n As String, ByVal Er As String, ByVal x As String)
        Dim fileName As String = ApplicationDirectoryName + "SolveRootSearchx.sym"
        If Not My.Computer.FileSystem.FileExists(fileName) Then
            DispContant("文件丢失", False)
            Exit Sub
        End If
        Dim pos As Integer = GetSymIndex(f)
        If pos <> -1 Then
            f = SymValue_(pos).ArryValue.Item(0)
        End If
        pos = GetSymIndex(x)
        If pos <> -1 Then
            x = SymValue_(pos).ArryValue.Item(0)
        End If
        a = getSymMatrix(a)
        b = getSymMatrix(b)
        n = getSymMatrix(n)
        Er = getSymMatrix(Er)
        f = GetShortFunctionExpress(f)
        fileName = My.Computer.FileSystem.ReadAllText(fileName, System.Text.Encoding.UTF8)
        ' Matching ignores case, and @f is substituted last, so placeholder-like text inside the
        ' expression is left untouched by the earlier replacements.
        fileName = RegReplace(fileName, "(?i)@n", n)
        fileName = RegReplace(fileName, "(?i)@x", x)
        fileName = RegReplace(fileName, "(?i)@a", a)
        fileName = RegReplace(fileName, "(?i)@b", b)
        fileName = RegReplace(fileName, "(?i)@Er", Er)
        fileName = RegReplace(fileName, "(?i)@f", f)
        Dim ret_value As String = RunCode(fileName, False)
        If ret_value = "" Then
            DispContant("计算出错,请检查输入参数是否有误", False)
            Exit Sub
        End If
        Dim value_() As String = ret_value.Split(",")
        ShowMatrix(CDbl(value_(0)), 0)
        ShowMatrix(CDbl(value_(1)), 1)
    End Sub
    ''' <summary>
    ''' Follows the same template flow as Searchx, using SolveRootDichotomy.sym. Here x is used as
    ''' given, not looked up, and the returned text goes to DispError rather than into matrices.
    ''' </summary>
    Private Sub Dichotomy(ByVal f As String, ByVal x As String, ByVal starts As String, ByVal ends As String, ByVal erro_ As String, ByVal Loopn As String, ByVal name_ As String)
        Dim fileName As String = ApplicationDirectoryName + "SolveRootDichotomy.sym"
        If Not My.Computer.FileSystem.FileExists(fileName) Then
            DispContant("文件丢失:" + fileName, False)
            Exit Sub
        End If
        Dim pos As Integer = GetSymIndex(f)
        If pos > -1 Then
            f = SymValue_(pos).ArryValue.Item(0)
        End If
        starts = getSymMatrix(starts)
        ends = getSymMatrix(ends)
        erro_ = getSymMatrix(erro_)
        Loopn = getSymMatrix(Loopn)
        f = GetShortFunctionExpress(f)
        fileName = My.Computer.FileSystem.ReadAllText(fileName, System.Text.Encoding.UTF8)
        fileName = RegReplace(fileName, "(?i)@x", x)
        fileName = RegReplace(fileName, "(?i)@Loopn", Loopn)
        fileName = RegReplace(fileName, "(?i)@starts", starts)
        fileName = RegReplace(fileName, "(?i)@ends", ends)
        fileName = RegReplace(fileName, "(?i)@erro_", erro_)
        fileName = RegReplace(fileName, "(?i)@f", f)
        Dim ret_value As String = RunCode(fileName, False)
        If ret_value = "" Then
            DispContant("函数执行出错", False)
            Exit Sub
        End If
        DispError(ret_value)
    End Sub
    '矩阵部分
    Private Sub Hilbert(ByVal n As Integer, ByRef k(,) As Double)

        ' Builds the n-by-n matrix with k(a,b)=1/(a+b+1). It fills the diagonal and the part to
        ' its right, mirroring each value into the lower triangle; c starts at 2a+1 on the
        ' diagonal and grows by one per column. For n=3 the first row is 1, 1/2, 1/3 and the last
        ' is 1/3, 1/4, 1/5.
        n -= 1
        ReDim k(n, n)
        Dim a, b, c As Integer
        For a = 0 To n
            c = a * 2 + 1
            k(a, a) = 1 / c
            b = a
            While b < n
                b += 1
                c += 1
                k(a, b) = 1 / c
                k(b, a) = k(a, b)
            End While
        Next
    End Sub
    Private Sub Pascal(ByVal n As Integer, ByRef k(,) As Double)

        ' The first row and column are ones, and each other entry is the sum of its left and upper
        ' neighbours, which row-major filling has already set. For n=3 the result is 1 1 1 / 1 2 3
        ' / 1 3 6.
        n -= 1
        ReDim k(n, n)
        Dim a, b As Integer
        For a = 0 To n
            k(0, a) = 1
            k(a, 0) = 1
        Next
        For a = 1 To n
            For b = 1 To n
                k(a, b) = k(a, b - 1) + k(a - 1, b)
            Next
        Next
    End Sub
    '!xy轴的比例
    Public Function GetPlotXY(ByVal f As Double) As String
        ' Shortens a value to an axis label of about four characters, keeping the sign apart.
        ' Magnitudes between 0.01 and 1 are cut, so 0.123456 gives 0.12. Below 10000 they are cut
        ' and a trailing dot is dropped, so 123.45 gives 123. Zero gives 0, and the rest use a
        ' mantissa and power of ten.
        Dim ret2 As Double
        Dim ss As String
        Dim retstring As String
        If f < 0 Then
            ss = "-"
            ret2 = Abs(f)
        Else
            ret2 = f : ss = ""
        End If
        If ret2 < 1 Then
            If ret2 <= 0.01 Then
                If ret2 = 0 Then Return "0"
                GoTo Label2 '大于等于两位数的小数
            End If
            retstring = ret2.ToString
            If retstring.Length > 4 Then retstring = Mid(retstring, 1, 4)
            GoTo Label1
        End If
        If ret2 < 10000 Then
            retstring = ret2.ToString
            If retstring.Length > 4 Then
                retstring = Mid(retstring, 1, 4)
                If retstring.EndsWith(".") Then retstring = Mid(retstring, 1, 3)
            End If
            GoTo Label1
        End If
Label2: '四位数以上
        ' CInt rounds Log10, so the mantissa can fall below 1: 12345 gives exponent 4 and label
        ' 1.23E4, while 0.005 gives exponent -2 and label 0.5E-2.
        Dim temp_ As Integer = CInt(Math.Log10(ret2))
        retstring = (ret2 / 10 ^ temp_).ToString
        If retstring.Length > 4 And retstring.IndexOf(".") <> -1 Then retstring = Mid(retstring, 1, 4)
        retstring = retstring + "E" + temp_.ToString
Label1:
        GetPlotXY = ss + retstring
    End Function
    ''' <summary>
    ''' Returns the text RunCode produces for a numeric derivative of f at x0 with step h, after
    ''' renaming the variable to x. Any Type_ other than "0" uses the central form
    ''' (f(x0-2h)-8f(x0-h)+8f(x0+h)-f(x0+2h))/(12h). Type_ "0" uses a forward form from f at x0,
    ''' x0+h, x0+2h and x0+3h over 6h. The generated code returns an empty string when h is 0.
    ''' </summary>
    Private Function Diff_Call(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal h As String, ByVal Type_ As String) As String
        '替换
        If x <> "x" Then f = RegReplace(f, "\b" + x + "\b", "x")
        ' The body is cut into pieces of at most 80 characters between tokens, each cut ending in
        ' a " _" line continuation.
        Dim length As Integer = f.Length
        ' length tracks the characters still in subs; if SafeCut returns 0 the remainder is kept
        ' whole.
        Dim subs As String = f : f = ""
        While length > 80
            Dim cut As Integer = SafeCut(subs)
            If cut = 0 Then Exit While
            length -= cut
            f = f + Mid(subs, 1, cut) + " _" + vbCrLf
            subs = Mid(subs, cut + 1, length)
        End While
        h = getSymMatrix(h)
        f = f + subs
        subs = "Public Function Main() As String"
        subs += vbCrLf + "dim x as double"
        subs += vbCrLf + "dim h as double=" + h
        subs += vbCrLf + "dim f(3) as double"
        subs += vbCrLf + "If h=0 then"
        subs += vbCrLf + "Return """""
        subs += vbCrLf + "End If"
        If Type_ <> "0" Then
            ' x0 is pasted as text, so with x0 = 2 the generated line is x=2-h-h.
            subs = subs + vbCrLf + "x=" + x0 + "-h-h"
            subs = subs + vbCrLf + "f(0)=" + f
            subs = subs + vbCrLf + "x=" + x0 + "-h"
            subs = subs + vbCrLf + "f(1)=" + f
            subs = subs + vbCrLf + "x=" + x0 + "+h"
            subs = subs + vbCrLf + "f(2)=" + f
            subs = subs + vbCrLf + "x=" + x0 + "+h+h"
            subs = subs + vbCrLf + "f(3)=" + f
            subs += vbCrLf + "f(0)=f(0)-8*f(1)+8*f(2)-f(3)"
            subs += vbCrLf + "f(0)=f(0)/(12*h)"
        Else
            subs = subs + vbCrLf + "x=" + x0
            subs = subs + vbCrLf + "f(0)=" + f
            subs = subs + vbCrLf + "x=" + x0 + "+h"
            subs = subs + vbCrLf + "f(1)=" + f
            subs = subs + vbCrLf + "x=" + x0 + "+h+h"
            subs = subs + vbCrLf + "f(2)=" + f
            subs = subs + vbCrLf + "x=" + x0 + "+h+h+h"
            subs = subs + vbCrLf + "f(3)=" + f
            ' f(3) is added twice, giving it the coefficient 2 in the forward form.
            subs += vbCrLf + "f(0)=-11*f(0)+18*f(1)-9*f(2)+f(3)+f(3)"
            subs += vbCrLf + "f(0)=f(0)/(6*h)"
        End If
        subs += vbCrLf + "Return f(0).ToString"
        subs += vbCrLf + "End Function"
        Return RunCode(subs, False)
    End Function
    ''' <summary>
    ''' Reads matrices x and y and flattens each row by row. x becomes the first column and y the
    ''' first row, with y's first element ignored because the corner comes from x. Each other entry
    ''' copies its upper-left neighbour, so diagonals are constant: x=[1,2,3] and y=[9,4] give 1 4 /
    ''' 2 1 / 3 2.
    ''' </summary>
    Private Sub Toeplitz(ByVal x As String, ByVal y As String, ByVal name_ As String)
        Dim k1(0, 0) As Double
        Dim pos As Integer = GetMathIndex(x)
        If pos = -1 Then
            DispContant("非矩阵变量:" + x, False)
            Exit Sub
        End If
        Math1(pos).GetK(k1)
        Dim k2(k1.Length - 1) As Double

        ' The column count is the total element count divided by the stored row count m, minus one
        ' for the upper bound.
        Dim n As Integer = CInt(k1.Length / Math1(pos).m - 1)
        Dim m As Integer = Math1(pos).m - 1
        Dim c As Integer = 0
        Dim a, b As Integer

        For a = 0 To m
            For b = 0 To n
                k2(c) = k1(a, b)
                c += 1
            Next
        Next
        Dim k3() As Double '取第一个
        b = GetMathIndex(y)
        If b = -1 Then
            DispContant("非矩阵变量:" + y, False)
            Exit Sub
        End If
        Math1(b).GetK(k1)
        ReDim k3(k1.Length - 1)

        n = CInt(k1.Length / Math1(b).m - 1)
        m = Math1(b).m - 1
        c = 0
        For a = 0 To m
            For b = 0 To n
                k3(c) = k1(a, b)
                c += 1
            Next
        Next

        n = k2.Length - 1
        m = k3.Length - 1
        ReDim k1(n, m)
        For a = 0 To n
            k1(a, 0) = k2(a)
        Next
        For b = 1 To m
            k1(0, b) = k3(b)
        Next
        For a = 1 To n
            For b = 1 To m
                k1(a, b) = k1(a - 1, b - 1)
            Next
        Next
        ShowMatrix(k1, name_)
    End Sub
    ''' <summary>
    ''' Evaluates a fixed three-term sum of exponentials element by element over x and y, which must
    ''' share x's shape. x has m rows, and its column count comes from x.Length \ m.
    ''' </summary>
    Private Function Peaks(ByVal x(,) As Double, ByVal y(,) As Double, ByVal m As Integer) As Double(,)
        Dim n As Integer = x.Length \ m - 1
        Dim a, b As Integer
        m -= 1
        Dim z(m, n) As Double
        For a = 0 To m
            For b = 0 To n
                z(a, b) = 3 * (1 - x(a, b)) ^ 2 * Exp(-(x(a, b) ^ 2) - (y(a, b) + 1) ^ 2)
                z(a, b) = z(a, b) - 10 * (x(a, b) / 5 - x(a, b) ^ 3 - y(a, b) ^ 5) * Exp(-x(a, b) ^ 2 - y(a, b) ^ 2)
                z(a, b) = z(a, b) - Exp(-(x(a, b) + 1) ^ 2 - y(a, b) ^ 2) / 3
            Next
        Next
        Peaks = z
    End Function
    ''' <summary>
    ''' comment is empty for the default -5:5 with step 1, start:end for ten equal steps, or
    ''' start:step:end, with each part expanded by getSymMatrix. A step whose sign differs from
    ''' end-start is rejected. The result is square with n+1 rows and columns, and every entry of
    ''' column pos equals start plus pos steps, so -5:5 gives an 11-by-11 matrix whose columns run
    ''' from -5 to 5.
    ''' </summary>
    Private Sub Meshgrid(ByVal comment As String, ByVal name_ As String)
        Dim start As Double, ends As Double, spaces As Double
        If comment = "" Then
            start = -5 : ends = 5 : spaces = 1
        Else
            Dim poss_() As String = comment.Split(":")
            Try
                If poss_.Length = 2 Then
                    start = CDbl(getSymMatrix(poss_(0)))
                    ends = CDbl(getSymMatrix(poss_(1)))
                    spaces = (ends - start) / 10
                ElseIf poss_.Length = 3 Then
                    start = CDbl(getSymMatrix(poss_(0)))
                    spaces = CDbl(getSymMatrix(poss_(1)))
                    ends = CDbl(getSymMatrix(poss_(2)))
                    If Sign(spaces) <> Sign(ends - start) Then
                        DispContant("错误的数字参数", False)
                        Exit Sub
                    End If
                Else
                    DispContant("错误的参数", False)
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("错误的非数字参数", False)
                Exit Sub
            End Try
        End If
        If spaces = 0 Then
            DispContant("步长不能为0", False)
            Exit Sub
        End If
        ' The count is floored, so 0:0.3:1 gives 3.33, which becomes 3, and the last value is 0.9. Values
        ' come from repeated addition, so rounding error accumulates.
        Dim n As Integer = CInt(Decimal.Floor(CDec(ends - start) / CDec(spaces)))
        Dim k(n, n) As Double

        For pos As Integer = 0 To n
            For x As Integer = 0 To n
                k(x, pos) = start
            Next
            start += spaces
        Next
        ShowMatrix(k, name_)
    End Sub
    ''' <summary>
    ''' Chooses the construction by n Mod 4: multiples of 4, other even orders, and odd orders. In
    ''' each case the entries run from start to start+n*n-1.
    ''' </summary>
    Private Sub Magic(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        ReDim k(n - 1, n - 1)
        If n Mod 4 = 0 Then
            Magic_4(n, start, k)
        ElseIf n Mod 2 = 0 Then
            Magic_2(n, start, k)
        Else
            Magic_1(n, start, k)
        End If
    End Sub
    ''' <summary>
    ''' Builds an odd-order square. start goes in the middle of the top row, and each next value
    ''' moves one row up and one column right, wrapping around. If that cell already holds a value
    ''' above zero, the value goes directly below the previous cell instead. For n=3 and start=1: 1
    ''' is at (0,1), 2 at (2,2), 3 at (1,0), and then (0,1) is taken, so 4 goes to (2,0).
    ''' </summary>
    Private Sub Magic_1(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        n -= 1
        Dim a, b, c As Integer
        b = n \ 2         '1的位置
        k(0, b) = start
        c = 0
        For a = 1 To k.Length - 1
            b += 1 : c -= 1
            If c < 0 Then c = n    '在上面
            If b > n Then b = 0    '在右边
            If k(c, b) > 0 Then '已经有值
                If c = n Then c = 1 Else c += 2
                If c > n Then c = 0
                If b = 0 Then b = n Else b -= 1
                If b < 0 Then b = n
            End If
            k(c, b) = a + start
        Next

    End Sub
    ''' <summary>
    ''' For orders that are 2 Mod 4, this builds four odd squares of half order with consecutive
    ''' value ranges. They are placed top-left, top-right, bottom-left and bottom-right as bk1, bk3,
    ''' bk4 and bk2. Column blocks are then swapped between bk1 and bk4 and between bk2 and bk3.
    ''' </summary>
    Private Sub Magic_2(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        n = n \ 2 - 1
        Dim bk1(n, n) As Double
        Dim bk2(n, n) As Double
        Dim bk3(n, n) As Double
        Dim bk4(n, n) As Double
        Dim a, b As Integer
        Dim c As Double = (n + 1) * (n + 1)
        Magic_1(n + 1, start, bk1)
        start += c
        Magic_1(n + 1, start, bk2)
        start += c
        Magic_1(n + 1, start, bk3)
        start += c
        Magic_1(n + 1, start, bk4)
        start += c

        ' With half order h, c=(h-1)/2. Every row except the middle one swaps its first c columns,
        ' while the middle row swaps c columns starting at the diagonal. For order 10, h=5 and
        ' c=2, so most rows swap columns 0-1 and row 2 swaps columns 2-3.
        c = CInt(n / 2)     '对换行
        For a = 0 To n
            If a <> c Then
                For b = 0 To c - 1
                    Dim temp As Double
                    temp = bk1(a, b)
                    bk1(a, b) = bk4(a, b)
                    bk4(a, b) = temp
                Next
            Else
                b = a
                While b < a + c
                    Dim temp As Double
                    temp = bk1(a, b)
                    bk1(a, b) = bk4(a, b)
                    bk4(a, b) = temp  '互换
                    b += 1
                End While
            End If
        Next
        ' Swaps the right columns from index n-c+2 onward: for order 10 that is column 4 only, and
        ' for order 6 (c=1, starting at 3) none.
        c = n - c + 2
        For a = 0 To n
            For b = c To n
                Dim temp As Double
                temp = bk2(a, b)
                bk2(a, b) = bk3(a, b)
                bk3(a, b) = temp
            Next
        Next  '对换列
        For a = 0 To n
            For b = 0 To n
                k(a, b) = bk1(a, b)
                k(a, b + n + 1) = bk3(a, b)
                k(a + n + 1, b) = bk4(a, b)
                k(a + n + 1, b + n + 1) = bk2(a, b)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Fills start, start+1 and onward row by row, then swaps cells in the top half with their
    ''' reflection through the centre. It picks left-half cells with even a+b and right-half cells
    ''' with odd a+b. For n=4 the swapped pairs are (0,0)-(3,3), (1,1)-(2,2), (0,3)-(3,0) and
    ''' (1,2)-(2,1).
    ''' </summary>
    Private Sub Magic_4(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        n -= 1
        Dim a, b, c As Integer
        Dim d As Double
        For a = 0 To n
            c = a * (n + 1)
            For b = 0 To n
                k(a, b) = c + b + start
            Next
        Next
        c = n \ 2
        For a = 0 To c   '!左边区域
            For b = 0 To c
                If (a + b) Mod 2 = 0 Then d = k(a, b) : k(a, b) = k(n - a, n - b) : k(n - a, n - b) = d
            Next
        Next
        For a = 0 To c   '!右边区域
            For b = c + 1 To n
                If (a + b) Mod 2 = 1 Then d = k(a, b) : k(a, b) = k(n - a, n - b) : k(n - a, n - b) = d
            Next
        Next
    End Sub
    ''' <summary>
    ''' Flattens k (m rows) row by row into a vector of length d+1 and returns a square matrix whose
    ''' row r holds each element to the power r. Row 0 is ones, row 1 is the vector itself, and
    ''' later rows come from MyPow. For the vector [2,3] the result is 1 1 / 2 3.
    ''' </summary>
    Private Sub Vandermonde(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        Dim n As Integer = CInt(k.Length / m - 1)
        m -= 1
        Dim a, b, c As Integer
        Dim d As Integer = k.Length - 1
        ReDim ret(d, d)
        Dim temp_k(d) As Double
        For b = 0 To d
            ret(0, b) = 1
        Next
        a = 0
        For b = 0 To m
            For c = 0 To n
                temp_k(a) = k(b, c) : a += 1
            Next
        Next
        a -= 1
        For b = 0 To a
            ret(1, b) = temp_k(b)
        Next
        b = 2 : c = 1
        While b <= a
            c += 1
            For x As Integer = 0 To a
                ret(b, x) = MyPow(temp_k(x), c)
            Next
            b += 1
        End While
    End Sub
    ''' <summary>
    ''' x_m and y_m are overwritten with the actual row counts. Both matrices are flattened row by
    ''' row, and ret(i,j)=1/(xx(i)-yy(j)). On any equal pair it returns 0 at once; otherwise it
    ''' returns the length of xx. x=[1,2] with y=[3] gives -0.5 / -1.
    ''' </summary>
    Public Function Cauchy(ByVal x(,) As Double, ByVal y(,) As Double, ByVal x_m As Integer, ByVal y_m As Integer, ByRef ret(,) As Double) As Integer
        x_m = x.GetLength(0)
        y_m = y.GetLength(0)
        Dim a, b, c As Integer
        Dim n As Integer = x.Length \ x_m - 1
        Dim m As Integer = y.Length \ y_m - 1
        Dim xx(x.Length - 1) As Double
        Dim yy(y.Length - 1) As Double
        x_m -= 1 : y_m -= 1
        a = 0
        For b = 0 To x_m
            For c = 0 To n
                xx(a) = x(b, c) : a += 1
            Next
        Next
        a = 0
        For b = 0 To y_m
            For c = 0 To m
                yy(a) = y(b, c) : a += 1
            Next
        Next
        x_m = x.Length - 1
        y_m = y.Length - 1
        ReDim ret(x_m, y_m)
        For b = 0 To x_m
            For c = 0 To y_m
                ret(b, c) = xx(b) - yy(c)
                If ret(b, c) = 0 Then Return 0
                ret(b, c) = 1 / ret(b, c)
            Next
        Next
        Return x_m + 1
    End Function
    ''' <summary>
    ''' Accepts n that is a power of two, or 12 or 20 times one. After dividing out 12 or 20, the
    ''' quotient is halved down to 1, and any odd value above 1 returns 0. n=24 passes and n=6
    ''' returns 0. On success k is sized n by n and filled by Hadamard_Call, and n is returned.
    ''' </summary>
    Private Function Hadamard(ByVal n As Integer, ByRef k(,) As Double) As Integer
        Dim b As Integer
        If n Mod 12 = 0 Then
            b = n \ 12
        ElseIf n Mod 20 = 0 Then
            b = n \ 20
        Else
            b = n
        End If
        While b > 1
            If b Mod 2 = 1 Then Return 0
            b \= 2
        End While
        ReDim k(n - 1, n - 1)
        Hadamard_Call(n, k)
        Return n
    End Function
End Class
