' Wraps a native symbolic matrix handle held in ptr, with rowNum and colNum cached from it by
' UpdateData (or set directly by Init). Most operations leave this object untouched and return a
' new ClassSymMatrix around the handle the native call produced; Dispose releases the handle held
' here. Init turns an expression string into a 1x1 matrix in two passes: expressIsOK first reduces
' the text to the token s to check syntax and argument counts, then InitExpress builds native
' nodes bottom-up. During building, exponent-form numbers, innermost bracket groups and powers are
' each replaced in the string by a placeholder #k mapped to its node in mapVar_, and
' getNormExpress with getNormExpress2 combines the flat sums, products and quotients left over.
' The parse helpers share state_ as an error flag and resPtr_ as the last node built, and each
' step checks state_ before going on.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class ClassSymMatrix
    ''' <summary>
    ''' IntPtr.Zero means no matrix is held; CalcExpress and Dispose check for it before using the
    ''' handle.
    ''' </summary>
    Public ptr As IntPtr = IntPtr.Zero 'sym_matrix*
    ''' <summary>
    ''' rowNum and colNum mirror the native dimensions only after UpdateData or Init has run;
    ''' Length, Integral1D and the formatting methods read these cached values.
    ''' </summary>
    Public rowNum As Integer
    Public colNum As Integer


    ''' <summary>
    ''' Function-name tables keyed by lowercase name and chosen by argument count; a name can sit in
    ''' more than one, so gamma(x) maps to the Gamma node while gamma(a,x) maps to the upper
    ''' incomplete gamma node.
    ''' </summary>
    Private map2Param_ As Dictionary(Of String, SymExpressType_E)
    Private map1Param_ As Dictionary(Of String, SymExpressType_E)
    Private map3Param_ As Dictionary(Of String, SymExpressType_E)
    Private map4Param_ As Dictionary(Of String, SymExpressType_E)

    ''' <summary>
    ''' Placeholder table for parsing: keys #0, #1, ... each stand for a native node already built,
    ''' and it is cleared at the start of every InitExpress.
    ''' </summary>
    Private mapVar_ As New Dictionary(Of String, IntPtr)
    Private resPtr_ As IntPtr = IntPtr.Zero
    Private regPower_ As Regex
    ''' <summary>
    ''' Set True at the start of validation and of building, set False by any helper that meets bad
    ''' input; it is checked after every replace step because Regex.Replace cannot stop early.
    ''' </summary>
    Private state_ As Boolean
    Private regVar_ As Regex
    Private regNumber_ As Regex
    Private regBracket_ As Regex
    Private regCheck_ As Regex
    Private regCheck2_ As Regex
    Sub New()
        map2Param_ = New Dictionary(Of String, SymExpressType_E) From
        {{"pow", SymExpressType_E.Pow_E},
         {"beta", SymExpressType_E.beta_E},
         {"digamma", SymExpressType_E.digamma_E},
         {"struveh", SymExpressType_E.struveh_E},
         {"struvel", SymExpressType_E.struvel_E},
         {"angerj", SymExpressType_E.angerj_E},
         {"webere", SymExpressType_E.webere_E},
         {"elliptice", SymExpressType_E.elliptice_E},
         {"ellipticf", SymExpressType_E.ellipticf_E},
         {"besseli", SymExpressType_E.besseli_E},
         {"besselj", SymExpressType_E.besselj_E},
         {"besselk", SymExpressType_E.besselk_E},
         {"bessely", SymExpressType_E.bessely_E},
         {"polygamma", SymExpressType_E.polygamma_E},
         {"agm", SymExpressType_E.agm_E},
         {"clausenc", SymExpressType_E.clausenc_E},
         {"clausens", SymExpressType_E.clausens_E},
         {"gamma", SymExpressType_E.incompletegammaupper_E},
         {"incompletegammaupper", SymExpressType_E.incompletegammaupper_E},
        {"expintegral", SymExpressType_E.ExpIntegral_E},
         {"jacobizeta", SymExpressType_E.jacobiZeta_E},
         {"paraboliccylinderd", SymExpressType_E.paraboliccylinderd_E},
         {"paraboliccylinderu", SymExpressType_E.paraboliccylinderu_E},
         {"paraboliccylinderv", SymExpressType_E.paraboliccylinderv_E}}
        map1Param_ = New Dictionary(Of String, SymExpressType_E) From
        {{"abs", SymExpressType_E.Abs_E},
         {"sign", SymExpressType_E.Sign_E},
         {"sqrt", SymExpressType_E.Sqrt_E},
         {"log", SymExpressType_E.Log_E},
         {"ln", SymExpressType_E.Log_E},
         {"exp", SymExpressType_E.Exp_E},
         {"erf", SymExpressType_E.Erf_E},
         {"gamma", SymExpressType_E.Gamma_E},
         {"lngamma", SymExpressType_E.lnGamma_E},
         {"sin", SymExpressType_E.Sin_E},
         {"cos", SymExpressType_E.Cos_E},
         {"tan", SymExpressType_E.Tan_E},
         {"cot", SymExpressType_E.Cot_E},
         {"arcsin", SymExpressType_E.ArcSin_E},
         {"arccos", SymExpressType_E.ArcCos_E},
         {"arctan", SymExpressType_E.ArcTan_E},
         {"arccot", SymExpressType_E.ArcCot_E},
         {"asin", SymExpressType_E.ArcSin_E},
         {"acos", SymExpressType_E.ArcCos_E},
         {"atan", SymExpressType_E.ArcTan_E},
         {"acot", SymExpressType_E.ArcCot_E},
         {"sinh", SymExpressType_E.Sinh_E},
         {"cosh", SymExpressType_E.Cosh_E},
         {"tanh", SymExpressType_E.Tanh_E},
         {"coth", SymExpressType_E.Coth_E},
         {"arcsinh", SymExpressType_E.ArcSinh_E},
         {"arccosh", SymExpressType_E.ArcCosh_E},
         {"arctanh", SymExpressType_E.ArcTanh_E},
         {"arccoth", SymExpressType_E.ArcCoth_E},
         {"asinh", SymExpressType_E.ArcSinh_E},
         {"acosh", SymExpressType_E.ArcCosh_E},
         {"atanh", SymExpressType_E.ArcTanh_E},
         {"acoth", SymExpressType_E.ArcCoth_E},
         {"digamma", SymExpressType_E.digamma_E},
         {"sinintegral", SymExpressType_E.sinIntegral_E},
         {"sinhintegral", SymExpressType_E.sinhIntegral_E},
         {"cosintegral", SymExpressType_E.cosIntegral_E},
         {"coshintegral", SymExpressType_E.coshIntegral_E},
         {"elliptice", SymExpressType_E.elliptice_E},
         {"elliptick", SymExpressType_E.elliptick_E},
         {"lambertw", SymExpressType_E.lambertw_E},
         {"wrightomega", SymExpressType_E.wrightOmega_E},
         {"barnesg", SymExpressType_E.barnesg_E},
         {"erfi", SymExpressType_E.erfi_E},
         {"erfc", SymExpressType_E.erfc_E},
         {"dawson", SymExpressType_E.dawson_E},
         {"polylogarithm2", SymExpressType_E.polylogarithm2_E},
         {"logsign", SymExpressType_E.logsign_E},
         {"expsign", SymExpressType_E.expsign_E},
         {"fresnels", SymExpressType_E.FresnelS_E},
         {"fresnelc", SymExpressType_E.FresnelC_E},
         {"expintegral", SymExpressType_E.ExpIntegral_E},
         {"logintegral", SymExpressType_E.logIntegral_E},
         {"stepfun", SymExpressType_E.stepfun_E},
         {"inverseerf", SymExpressType_E.inverseErf_E},
         {"inverseerfc", SymExpressType_E.inverseErfc_E},
         {"inverseerfi", SymExpressType_E.InverseErfi_E},
         {"inverselambertw", SymExpressType_E.InverseLambertW_E},
         {"hyperfactorial", SymExpressType_E.hyperFactorial_E}}
        map3Param_ = New Dictionary(Of String, SymExpressType_E) From
        {{"wrightbessel", SymExpressType_E.wrightBessel_E},
         {"whittakerm", SymExpressType_E.whittakerm_E},
         {"whittakerw", SymExpressType_E.whittakerw_E}}
        map4Param_ = New Dictionary(Of String, SymExpressType_E)

        ' Matches only numbers written with an exponent, such as 1.5e-3 or 2e+4; these become
        ' placeholders before the +/- split, otherwise the sign inside 1.5e-3 would be read as
        ' subtraction. Plain numbers such as 2.5 are left for GetSymParam.
        regNumber_ = New Regex("\b\d+\.\d+e\-\d+\b|\b\d+\.\d+e\d+\b|\b\d+\.\d+e\+\d+\b|\b\d+e\d+\b|\b\d+e\-\d+\b|\b\d+e\+\d+\b", RegexOptions.IgnoreCase)
        regVar_ = New Regex("[A-Za-z][A-Za-z\d_]*")
        ' Base^exponent where each side is a run of lowercase letters, digits, dots, underscores
        ' or the placeholder mark #; input is lowercased before this runs.
        regPower_ = New Regex("[a-z\d\._#]+\^[a-z\d\._#]+")
        ' An optional function name followed by one parenthesised group containing no other
        ' parentheses, so each replace pass handles only innermost groups; an empty () never
        ' matches.
        regBracket_ = New Regex("[a-z\d_]*\([^)\(]+\)")
        ' Used only in validation: collapses operand, operator, operand (each operand already
        ' turned into s) into one s.
        regCheck_ = New Regex("s[-/\*\+\^\%]s")
        regCheck2_ = New Regex("\b[a-z][a-z\d_]*\b|\b\d+\.\d+\b|\b\d+\b")

    End Sub
    Public Function Length() As Integer
        Return rowNum * colNum
    End Function
    Public Function ToLaTeX(ByVal i As Integer, ByVal j As Integer) As String

        Return "0"

    End Function
    Public Function GetID() As Integer
        Return sym_getMatrixID(Me.ptr)
    End Function
    Public Sub InitByID(ByVal id As Integer)
        ptr = sym_getMatrixByID(id)
        UpdateData()
    End Sub
    Sub Dispose()
        ' Zeroing ptr after freeing makes a second Dispose do nothing and lets CalcExpress see
        ' that no matrix is held.
        If ptr <> IntPtr.Zero Then
            sym_freeMatrix2d(Me.ptr)
            ptr = IntPtr.Zero
        End If
    End Sub
    Public Sub UpdateData()

        ' colNum is read from d(1), so the native call is expected to fill two consecutive
        ' integers starting at d(0), rows first.
        Dim d(1) As Integer
        sym_getDataDim(ptr, d(0))
        rowNum = d(0) : colNum = d(1)
    End Sub
    ''' <summary>
    ''' The copy is built as the product of this matrix with a constant node 1, which yields a
    ''' separate native matrix.
    ''' </summary>
    Function Clone() As ClassSymMatrix
        Dim output As New ClassSymMatrix
        output.ptr = sym_funTwoParam(ptr, sym_createDouble(1), SymExpressType_E.SumMul_E)
        output.UpdateData()
        Return output
    End Function
    ''' <summary>
    ''' Returns Nothing when n is below 1; the variable name goes over as an ANSI copy freed right
    ''' after the native call.
    ''' </summary>
    Function Diff(ByRef s As String, n As Integer) As ClassSymMatrix
        If n < 1 Then Return Nothing
        Dim s1 = Marshal.StringToHGlobalAnsi(s)
        Dim output As New ClassSymMatrix
        output.ptr = sym_diff(Me.ptr, n, s1)
        Marshal.FreeHGlobal(s1)
        output.UpdateData()
        Return output
    End Function
    ''' <summary>
    ''' Does not use this object's handle. n must be 1 to 3, and the name, after removing spaces and
    ''' lowercasing, must start with a letter: " Theta" becomes "theta" and is accepted, while "1a"
    ''' returns Nothing.
    ''' </summary>
    Function CreateSO3ByAxis(ByVal name As String, ByVal n As Byte) As ClassSymMatrix
        If n < 1 Or n > 3 Then Return Nothing
        name = name.Replace(" ", "").ToLower
        If name = "" Then Return Nothing
        Dim reg As New Regex("[a-z]")
        If reg.IsMatch(Mid(name, 1, 1)) = False Then Return Nothing
        Dim s1 = Marshal.StringToHGlobalAnsi(name)
        Dim output As New ClassSymMatrix
        output.ptr = sym_createSO3ByAxis(s1, n)
        Marshal.FreeHGlobal(s1)
        output.UpdateData()
        Return output
    End Function

    ''' <summary>
    ''' src, dst and isSym are parallel arrays paired by index, and the native call gets the first
    ''' element of each plus the count from src; src must be non-empty and dst and isSym at least as
    ''' long, or indexing throws before the call.
    ''' </summary>
    Function ReplaceSym(ByRef src() As String, ByRef dst() As String, ByRef isSym() As Byte) As ClassSymMatrix
        Dim p As IntPtr() = {}
        Dim p1 As IntPtr() = {}
        Dim n = src.Length - 1
        ReDim p(n), p1(n)
        For i = 0 To n
            p(i) = Marshal.StringToHGlobalAnsi(src(i))
            p1(i) = Marshal.StringToHGlobalAnsi(dst(i))
        Next
        Dim output As New ClassSymMatrix
        output.ptr = sym_replaceSym(Me.ptr, p(0), p1(0), isSym(0), p.Length)
        output.UpdateData()
        ' The ANSI copies are freed only after the native call has returned, since it reads them.
        For i = 0 To n
            Marshal.FreeHGlobal(p(i))
            Marshal.FreeHGlobal(p1(i))
        Next
        Return output
    End Function
    ''' <summary>
    ''' Works on a clone, so this matrix stays unchanged and the caller gets a new one with element
    ''' (i, j) set from p's handle.
    ''' </summary>
    Function SetSymMatrixData(ByVal i As Integer, ByVal j As Integer, ByVal p As ClassSymMatrix) As ClassSymMatrix
        Dim output As New ClassSymMatrix
        output.ptr = sym_cloneMatrix2d(Me.ptr)
        sym_setSymMatrixData2(output.ptr, i, j, p.ptr)
        output.UpdateData()
        Return output
    End Function
    Function Taylor(ByRef x As String, x0 As Double, n As Integer) As ClassSymMatrix
        Dim s = Marshal.StringToHGlobalAnsi(x)
        Dim output As New ClassSymMatrix
        output.ptr = sym_taylor(Me.ptr, s, x0, n)
        output.UpdateData()
        Marshal.FreeHGlobal(s)
        Return output
    End Function
    Function SetSymMatrixData(ByVal i As Integer, ByVal j As Integer, ByVal p As Double) As ClassSymMatrix
        Dim output As New ClassSymMatrix
        output.ptr = sym_cloneMatrix2d(Me.ptr)
        sym_setSymMatrixData3(output.ptr, i, j, p)
        output.UpdateData()
        Return output
    End Function
    Function GetRowCol(ByVal index As Integer, ByVal isRow As Byte) As ClassSymMatrix
        Dim output As New ClassSymMatrix
        output.ptr = sym_getRowCol(Me.ptr, index, isRow)
        output.UpdateData()
        Return output
    End Function

    ''' <summary>
    ''' Two-call pattern: the first call with a null buffer and size 0 returns the needed length n,
    ''' then a buffer of n+1 spaces is allocated and filled; Trim removes padding the native side
    ''' did not overwrite.
    ''' </summary>
    Function GetExpress(ByVal rowIndex As Integer, ByVal colIndex As Integer) As String
        Dim n = sym_getSymStr(Me.ptr, rowIndex, colIndex, IntPtr.Zero, 0)
        Dim p = Marshal.StringToHGlobalAnsi(StrDup(n + 1, " "))
        sym_getSymStr(Me.ptr, rowIndex, colIndex, p, n)
        Dim s = Marshal.PtrToStringAnsi(p)
        Marshal.FreeHGlobal(p)
        Return Trim(s)
    End Function

    ''' <summary>
    ''' A 1x1 matrix comes back as its bare element; otherwise cells are joined by " &amp; " and
    ''' each row but the last ends with \\ and a line break, so a 2x2 of a, b, c, d gives
    ''' \begin{bmatrix}a &amp; b\\, a new line, then c &amp; d\end{bmatrix}.
    ''' </summary>
    Public Function GetLatex() As String
        Dim output As New System.Text.StringBuilder
        If rowNum = 1 And colNum = 1 Then
            Return GetLatex(0, 0)
        End If
        output.Append("\begin{bmatrix}")
        For i = 1 To rowNum
            For j = 1 To Me.colNum
                If j <> 1 Then
                    output.Append(" & ")
                End If
                output.Append(GetLatex(i - 1, j - 1))
            Next
            If i < rowNum Then output.AppendLine("\\")
        Next
        output.Append("\end{bmatrix}")
        Return output.ToString
    End Function

    ''' <summary>
    ''' Starts with a 1000-character buffer; the native call returns the length it needs, and only
    ''' when that exceeds 1000 is the buffer freed, reallocated at that size and filled again.
    ''' </summary>
    Private Function GetLatex(ByVal i As Integer, ByVal j As Integer) As String
        Dim m As Integer = 1000
        Dim s As String
        s = StrDup(m, " ")
        Dim p = Marshal.StringToHGlobalAnsi(s)
        Dim m1 As Integer = sym_getLatexStr(Me.ptr, i, j, p, m)
        If m1 > m Then
            Marshal.FreeHGlobal(p)
            s = StrDup(m1, " ")
            p = Marshal.StringToHGlobalAnsi(s)
            sym_getLatexStr(Me.ptr, i, j, p, m1)
        End If
        s = Marshal.PtrToStringAnsi(p)
        Marshal.FreeHGlobal(p)
        s = s.TrimEnd
        ' Digits ending a word right after a letter become subscripts: x1 gives x_1 and x12 gives
        ' x_{12}, while x1y is left alone because \b needs the digits to end the word.
        Dim reg As New Regex("(?<=[a-zA-Z])\d+\b")
        Return reg.Replace(s, AddressOf RepLatex)
    End Function
    ''' <summary>
    ''' A single digit needs no braces; longer runs are braced so every digit stays in the
    ''' subscript.
    ''' </summary>
    Private Function RepLatex(ByVal tmp As Match) As String
        Dim s = tmp.Value
        If s.Length = 1 Then
            Return "_" & s
        End If
        Return "_{" + s + "}"
    End Function
    ''' <summary>
    ''' Evaluates element (0, 0) only, and returns 0 when no handle is held, which the caller cannot
    ''' tell apart from a real zero.
    ''' </summary>
    Public Function CalcExpress() As Double
        If ptr <> IntPtr.Zero Then
            Return sym_calcExpressValue(ptr, 0, 0)
        End If
        Return 0.0R
    End Function
    ''' <summary>
    ''' Reads every cell with the same two-call pattern as GetExpress(row, col) and tracks the
    ''' longest string across the whole matrix for padding.
    ''' </summary>
    Public Function GetExpress(Optional simple As Boolean = False) As String
        Dim n = Me.rowNum - 1, m = Me.colNum - 1
        Dim s1 = New List(Of List(Of String))
        Dim maxlen As Integer = 0
        For i = 0 To n
            Dim s1i = New List(Of String)
            For j = 0 To m
                Dim l1 = sym_getSymStr(Me.ptr, i, j, IntPtr.Zero, 0)
                Dim s As String = StrDup(l1 + 1, " ")
                Dim p = Marshal.StringToHGlobalAnsi(s)
                sym_getSymStr(Me.ptr, i, j, p, l1)
                s = Marshal.PtrToStringAnsi(p)
                Marshal.FreeHGlobal(p)
                If s.Length > maxlen Then
                    maxlen = s.Length
                End If
                s1i.Add(s)
            Next
            s1.Add(s1i)
        Next
        Dim output As New System.Text.StringBuilder
        ' A single row is printed inline, for example {a, b, c}, or a, b, c when simple is True.
        If n = 0 Then
            Dim s1i = s1(0)
            If simple = False Then output.Append("{")
            For j = 0 To m
                If j <> 0 Then output.Append(", ")
                output.Append(s1i(j))
            Next
            If simple = False Then output.Append("}")
            Return output.ToString
        End If

        ' Rows are separated by CRLF and indented two spaces unless simple; every cell but the
        ' last in a row is padded to maxlen before the next comma, so with maxlen 3 cells a and
        ' bcd give "a  , bcd".
        If simple = False Then output.Append("{ ")
        For i = 0 To n
            If i <> 0 Then
                output.Append(vbCrLf)
                If simple = False Then output.Append("  ")
            End If
            If m = 0 Then
                output.Append(s1(i)(0))
            Else
                For j = 0 To m
                    If j <> 0 Then output.Append(", ")
                    output.Append(s1(i)(j))
                    If j <> m Then
                        Dim l = maxlen - s1(i)(j).Length
                        If l > 0 Then
                            output.Append(StrDup(l, " "))
                        End If
                    End If
                Next

            End If
        Next
        If simple = False Then output.Append(" }")
        Return output.ToString
    End Function

    ''' <summary>
    ''' Returns an empty string on success, else the error text plus the expression. InitExpress
    ''' rewrites s in place through ByRef, so after that step the caller's variable holds the
    ''' lowercased placeholder form.
    ''' </summary>
    Public Function Init(ByRef s As String) As String
        If Not expressIsOK(s) Then Return "表达式有误" & s
        ' A fresh 1x1 native matrix is created first so the built expression has a cell to go
        ' into.
        ptr = sym_createSymMatrix(1, 1)
        rowNum = 1 : colNum = 1

        Dim p1 = InitExpress(s)
        If state_ = False Then
            ' sym_clearTempVar is called on both paths, on success only after the node has been
            ' stored in the cell.
            sym_clearTempVar()
            Dispose()
            Return "表达式有误" & s
        End If
        sym_setSymMatrixData(ptr, 0, 0, p1)
        sym_clearTempVar()
        Return ""
    End Function
    Private Function InitExpress(ByRef s As String) As IntPtr
        ' Order matters: exponent numbers first, then innermost brackets repeatedly until no (
        ' remains, then the flat rest. Example: 2*sin(x+1e-3) becomes 2*sin(x+#0), the sum x+#0 is
        ' registered as #1 and sin of it as #2, leaving 2*#2 for getNormExpress to multiply.
        Me.mapVar_.Clear()
        resPtr_ = IntPtr.Zero
        state_ = True
        s = regNumber_.Replace(s.ToLower.Replace(" ", ""), AddressOf repNumber)
        If state_ = False Then
            Return resPtr_
        End If
        While True
            s = regBracket_.Replace(s, AddressOf repBracket)
            If state_ = False Then
                Return resPtr_
            End If
            If s.IndexOf("(") < 0 Then
                Exit While
            End If
        End While
        getNormExpress(s)
        Return resPtr_
    End Function

    Public Function Integral1D(ByRef x As String, a As Double, b As Double) As Double(,)
        Dim p = Marshal.StringToHGlobalAnsi(x)
        Dim output(0, 0) As Double
        ' Sized from the cached rowNum and colNum; the native call fills it starting at output(0,
        ' 0).
        ReDim output(Me.rowNum - 1, Me.colNum - 1)
        sym_integral1D(Me.ptr, p, a, b, output(0, 0))
        Marshal.FreeHGlobal(p)
        Return output
    End Function
    Sub SolveODE(ByVal x0 As Double, ByRef y0() As Double, ByRef x() As Double, ByRef y(,) As Double, ByRef var() As String, Optional ByVal minStep As Double = 0.0R)
        Dim str = New System.Text.StringBuilder
        ' Each name is lowercased, trimmed and followed by a comma, so {"Y1", " y2"} is sent as
        ' y1,y2,. y0, x and y go over by their first element with y0.Length and x.Length, so all
        ' must be non-empty.
        For Each s In var
            str.Append(s.ToLower.Trim & ",")
        Next
        Dim p = Marshal.StringToHGlobalAnsi(str.ToString)
        sym_solveODE(Me.ptr, p, x0, y0(0), y0.Length, x(0), y(0, 0), x.Length, 0, minStep)
        Marshal.FreeHGlobal(p)
    End Sub

    '替换到表达式里的数字
    Private Function repNumber(ByVal m As Match) As String
        Dim v As Double
        ' The invariant culture keeps the dot as the decimal separator whatever the machine
        ' settings; on failure state_ is cleared and the match removed.
        If Double.TryParse(m.Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, v) Then
            Return AddParam(sym_createDouble(v))
        End If
        state_ = False : Return ""
    End Function
    '替换到表达式里的固定元素（括号里的固定参数表达式）
    Private Function repBracket(ByVal m As Match) As String

        ' m.Value is an optional name plus one innermost group, for example sin(a,b) gives f = sin
        ' and sz = a,b; the resulting node is stored as a new placeholder.
        Dim sz = m.Value
        Dim f = ""
        Dim i = sz.IndexOf("(")
        If i > 0 Then f = Mid(sz, 1, i)
        ' Mid is 1-based: after i += 2 it starts at the character after (, and the length m.Length
        ' - i stops before ).
        i += 2 : sz = Mid(sz, i, m.Length - i)
        Dim vs = sz.Split(",")
        If vs.Length = 1 Then
            resPtr_ = repOneParamFun_Call(f, sz)
        Else
            resPtr_ = repMulParamFun_Call(f, vs)
        End If
        If state_ = False Then Return ""
        Return AddParam(resPtr_)
    End Function

    '单个参数的函数调用
    Private Function repOneParamFun_Call(ByVal f As String, ByRef s As String) As IntPtr
        ' An empty name means a plain grouping such as (a+b), so the parsed inside is returned as
        ' it is; a named call looks the name up in map1Param_, which throws for unknown names, so
        ' Init relies on expressIsOK having rejected them.
        resPtr_ = getNormExpress(s)
        If state_ = False Then Return IntPtr.Zero
        If f = "" Then Return resPtr_
        resPtr_ = sym_funOneParam(resPtr_, Me.map1Param_(f))
        Return resPtr_
    End Function

    '多个参数的函数调用
    Private Function repMulParamFun_Call(ByVal f As String, ByRef s() As String) As IntPtr
        ' Each argument is parsed separately, then the count picks the table: two use map2Param_
        ' with sym_funTwoParam, three or four use their tables with sym_funMulParam given p(0) and
        ' the count; any other count clears state_.
        Dim p() As IntPtr = {}
        Dim n = s.Length - 1
        ReDim p(n)
        For i = 0 To n
            p(i) = getNormExpress(s(i))
            If Not state_ Then Return IntPtr.Zero
        Next
        If p.Length = 2 Then
            resPtr_ = sym_funTwoParam(p(0), p(1), map2Param_(f))
            Return resPtr_
        End If
        If p.Length = 3 Then
            resPtr_ = sym_funMulParam(p(0), p.Length, map3Param_(f))
            Return resPtr_
        End If
        If p.Length = 4 Then
            resPtr_ = sym_funMulParam(p(0), p.Length, map4Param_(f))
            Return resPtr_
        End If
        state_ = False
        Return IntPtr.Zero
    End Function

    '替换到表达式里的乘方元素（替换括号和函数之后）
    Private Function repPow(ByVal m As Match) As String
        ' Splits at the first ^, and each side must be a placeholder, a number or one identifier.
        ' Repeated passes make chains left-associative: a^b^c first becomes #k^c, then one node,
        ' meaning (a^b)^c.
        Dim sz = m.Value
        Dim i = sz.IndexOf("^")
        Dim s = Mid(sz, 1, i)
        Dim p1 = GetSymParam(s)
        If state_ = False Then Return ""
        s = Mid(sz, i + 2, m.Length - (i + 1))
        Dim p2 = GetSymParam(s)
        If state_ = False Then Return ""
        Return AddParam(sym_funTwoParam(p1, p2, SymExpressType_E.Pow_E))
    End Function
    '获取表达式里的一个元素
    Private Function GetSymParam(ByRef s As String) As IntPtr
        ' Resolves one operand: a known #k placeholder, else a plain number such as 2.5, else an
        ' identifier as a new base symbolic variable. Anything else fails; 2x fails because the
        ' identifier match covers only x.
        If s.StartsWith("#") Then
            If mapVar_.ContainsKey(s) Then
                Return mapVar_(s)
            End If
            state_ = False : Return IntPtr.Zero
        End If
        Dim v As Double
        If Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, v) Then
            Return sym_createDouble(v)
        End If
        If regVar_.Match(s).Value.Length = s.Length Then
            Dim p = Marshal.StringToHGlobalAnsi(s)
            resPtr_ = sym_createBaseSymVar(p)
            Marshal.FreeHGlobal(p)
            Return resPtr_
        End If
        state_ = False
        Return IntPtr.Zero
    End Function
    Private Function AddParam(ByVal t As IntPtr) As String
        ' Keys come from the current count, so they run #0, #1, ... without gaps while mapVar_ is
        ' only cleared at the start of a parse; setting resPtr_ here lets callers that ignore the
        ' key still read the node.
        Me.resPtr_ = t
        Dim s = "#" & mapVar_.Count.ToString
        Me.mapVar_.Add(s, t)
        Return s
    End Function
    '不带括号和()的表达式
    Private Function getNormExpress(ByRef s As String) As IntPtr
        ' Powers are reduced first because they bind tighter than the operators split below. Each
        ' - then becomes +- so a split on + keeps the sign with its term: a-b+c gives a, -b and c.
        ' A leading - is removed before the replace and put back on the first term, so -a-b gives
        ' -a and -b instead of an empty first term.
        While s.IndexOf("^") <> -1
            s = regPower_.Replace(s, AddressOf repPow)
            If state_ = False Then Return IntPtr.Zero
        End While
        Dim s1() As String = {}
        If s.StartsWith("-") Then
            If s.Length = 1 Then state_ = False : resPtr_ = IntPtr.Zero : Return resPtr_
            s1 = Mid(s, 2, s.Length - 1).Replace("-", "+-").Split("+")
            s1(0) = "-" & s1(0)
        Else
            s1 = s.Replace("-", "+-").Split("+")
        End If
        ' An empty term means two operators in a row or one at an end, such as a++b or a+, and is
        ' an error.
        For i = 0 To s1.Length - 1 Step 1
            If s1(i).Length = 0 Then
                state_ = False : Return IntPtr.Zero
            End If
        Next

        Dim palist As New List(Of IntPtr)
        For Each s In s1
            palist.Add(getNormExpress2(s))
            If state_ = False Then Return IntPtr.Zero
        Next
        ' A single term is returned as its node without a placeholder; several terms become one
        ' sum node registered through AddParam, which also sets resPtr_.
        If palist.Count = 1 Then
            resPtr_ = palist(0)
        Else
            Dim pa = palist.ToArray
            AddParam(sym_funMulParam(pa(0), pa.Length, SymExpressType_E.SumAdd_E))
        End If
        Return resPtr_
    End Function
    '相加的单项 带-
    Private Function getNormExpress2(ByRef s As String) As IntPtr
        Dim isFush = False
        If s.StartsWith("-") Then
            isFush = True
            If s.Length = 1 Then
                state_ = False : Return IntPtr.Zero
            End If
            s = Mid(s, 2, s.Length - 1)
        End If
        Dim s1 As String() = s.Replace("/", "*/").Split("*")
        For i = 0 To s1.Length - 1 Step 1
            If s1(i).Length = 0 Then
                state_ = False
                Return IntPtr.Zero
            End If
        Next
        Dim numer, denom As New List(Of IntPtr)
        For Each s In s1
            If s.StartsWith("/") Then
                If s.Length = 1 Then
                    state_ = False : Return IntPtr.Zero
                End If
                resPtr_ = GetSymParam(Mid(s, 2, s.Length - 1))
                If state_ = False Then Return IntPtr.Zero
                denom.Add(resPtr_)
            Else
                resPtr_ = GetSymParam(s)
                If state_ = False Then Return IntPtr.Zero
                numer.Add(resPtr_)
            End If
        Next
        ' Several factors on one side are merged into one product node so that at most one
        ' numerator and one denominator remain.
        If numer.Count > 1 Then
            Dim v = numer.ToArray
            resPtr_ = sym_funMulParam(v(0), v.Length, SymExpressType_E.SumMul_E)
            numer.Clear() : numer.Add(resPtr_)
        End If
        If denom.Count > 1 Then
            Dim v = denom.ToArray
            resPtr_ = sym_funMulParam(v(0), v.Length, SymExpressType_E.SumMul_E)
            denom.Clear() : denom.Add(resPtr_)
        End If
        ' With a denominator the result is numerator divided by denominator, or the denominator to
        ' the power -1 when no numerator exists.
        If denom.Count = 1 Then
            If numer.Count = 1 Then
                resPtr_ = sym_funTwoParam(numer(0), denom(0), SymExpressType_E.Div_E)
            Else
                resPtr_ = sym_funTwoParam(denom(0), sym_createDouble(-1), SymExpressType_E.Pow_E)
            End If
        Else
            resPtr_ = numer(0)
        End If
        If isFush Then
            resPtr_ = sym_funTwoParam(sym_createDouble(-1), resPtr_, SymExpressType_E.SumMul_E)
        End If
        Return resPtr_
    End Function

    Private Function expressIsOK(ByRef src As String) As Boolean
        ' Checks syntax without building anything and leaves src unchanged: exponent numbers
        ' become s, spaces go, and a - right after ( or , is dropped so a unary minus is allowed
        ' there. # is rejected because it is the placeholder mark the builder adds.
        Dim s = regNumber_.Replace(src.ToLower, "s").Replace(" ", "").Replace("(-", "(").Replace(",-", ",")
        If s.StartsWith("-") Then
            If s.Length = 1 Then Return False
            s = Mid(s, 2, s.Length - 1)
        End If
        If s.IndexOf("#") <> -1 Then Return False
        Dim s1 = s.Length : If s1 = 0 Then Return False
        state_ = True
        ' Each pass reduces innermost groups to s through regBracketCall; a pass that does not
        ' shorten the text, as with unbalanced or empty parentheses, or that clears state_,
        ' rejects the expression.
        While s1 <> 0
            If (s.IndexOf("(") <> -1) Or (s.IndexOf(")") <> -1) Then
                s = regBracket_.Replace(s, AddressOf regBracketCall)
                If s.Length < s1 And state_ = True Then
                    s1 = s.Length
                Else
                    Return False
                End If
            Else
                Return normExpressIsOK(s)
            End If
        End While
        Return state_
    End Function
    Private Function normExpressIsOK(ByRef s As String) As Boolean
        ' Operands become s, one leading - is dropped and s+ is prefixed; s op s is then collapsed
        ' until the text stops shrinking, and only a lone s passes. Example: s+s*s becomes
        ' s+s+s*s, then s+s, then s.
        s = regCheck2_.Replace(s, "s")
        Dim s1 = s.Length
        If s.StartsWith("-") Then
            s1 -= 1
            If s1 = 0 Then Return False
            s = Mid(s, 2, s.Length - 1)
        ElseIf s1 = 0 Then
            Return False
        End If
        s = "s+" & s
        ' s1 tracks the current length, so adding 2 matches the s+ prefix.
        s1 += 2
        While s1 <> 0
            s = regCheck_.Replace(s, "s")
            If s.Length < s1 Then
                s1 = s.Length
            ElseIf s = "s" Then
                Return True
            Else
                Return False
            End If
        End While
        Return True
    End Function

    '替换到表达式里的固定元素（括号里的固定参数表达式） regBracket_
    Private Function regBracketCall(ByVal m As Match) As String
        ' Extracts the name and arguments the same way repBracket does, then requires the argument
        ' count to match a table holding the name; one argument with no name is allowed as a plain
        ' grouping. Each argument must pass normExpressIsOK, and a valid group is replaced by a
        ' single s.
        Dim i = m.Value.IndexOf("(")
        Dim f As String = ""
        If i <> 0 Then
            f = Mid(m.Value, 1, i)
        Else
            f = ""
        End If
        i += 2 : Dim vs = Mid(m.Value, i, m.Value.Length - i).Split(",")

        If vs.Length = 1 Then
            If f = "" Or Me.map1Param_.ContainsKey(f) Then

            Else
                state_ = False : Return ""
            End If
        ElseIf vs.Length = 2 Then
            If map2Param_.ContainsKey(f) Then

            Else
                state_ = False : Return ""
            End If
        ElseIf vs.Length = 3 Then
            If map3Param_.ContainsKey(f) Then

            Else
                state_ = False : Return ""
            End If
        ElseIf vs.Length = 4 Then
            ' map4Param_ is built empty in New, so no four-argument call passes.
            If map4Param_.ContainsKey(f) Then

            Else
                state_ = False : Return ""
            End If
        Else
            ' More than four arguments is always rejected.
            state_ = False : Return ""
        End If
        For Each s In vs
            If normExpressIsOK(s) = False Then state_ = False : Return ""
        Next
        Return "s"
    End Function

End Class
