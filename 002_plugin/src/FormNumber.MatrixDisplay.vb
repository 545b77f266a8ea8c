' Stores values that calling code hands in into the form's matrix, symbol and object slots, and
' prints matrices as fixed-width text in RichTextBox_math1. The ShowMatrix, ShowMatrixByCol/ByRow,
' ShowSym and ShowObject overloads find a slot from Names (or from an explicit name), store the
' value and then call 显示矩阵 or the symbol and object display routines. AddMatrix stores a value
' without displaying it. 获得矩阵 parses a typed "name = [ ... ]" line into Names and passes the
' bracket body to GetMatrix. Numeric helpers compute powers, sums, norms, distances, rounding and
' tolerant equality on 2-D Double arrays. FormNumber_Load creates slot 0 as a 1×1 "ans", lays out
' the controls and sends the command line to a hidden optimizer call, an embedded code run or a
' script file.
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Lists square matrices when n1 is 1 and non-square ones when n1 is -1; any other value
    ''' returns before the box is cleared. Symbol values are redisplayed first, from the last index
    ''' down to index 1, so the placeholder text only appears when nothing at all was written.
    ''' </summary>
    Private Sub disp1(ByVal n1 As Integer)
        If n1 <> 1 And n1 <> -1 Then Exit Sub
        Dim i, ii As Integer
        Dim s(0, 0) As Double
        RichTextBox_math1.Clear()

        ii = SymValue_.Count
        Do While ii > 1
            ii -= 1
            DispSyms(ii)
        Loop

        i = 0
        ii = Math1.Length
        If n1 = 1 Then
            Do While i < ii
                Math1(i).GetK(s)
                ' The element count divided by the row count gives the column count, and the
                ' matrix is square when that equals the row count. For example, 6 elements in 2
                ' rows give 3 columns, so the matrix goes only to the n1 = -1 listing.
                If s.Length / Math1(i).m = Math1(i).m Then
                    显示矩阵(s, Math1(i).m, i)
                End If
                i += 1
            Loop
            If RichTextBox_math1.Text = "" Then
                RichTextBox_math1.Text = "系统还没有方阵变量"
            End If
        Else
            Do While i < ii
                Math1(i).GetK(s)
                If s.Length / Math1(i).m <> Math1(i).m Then
                    显示矩阵(s, Math1(i).m, i)
                End If
                i += 1
            Loop
            If RichTextBox_math1.Text = "" Then
                RichTextBox_math1.Text = "系统还没有非方阵变量"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rounds every element to a whole number with CLng, which rounds halves to even (2.5 becomes 2
    ''' and 3.5 becomes 4), and stores the results as Double in ret. If any conversion throws, such
    ''' as for NaN or a value beyond the Long range, ret is set to Nothing.
    ''' </summary>
    Public Sub Int1(ByVal K1(,) As Double, ByVal m1 As Integer, ByRef ret(,) As Double)
        Dim i, j As Integer
        Dim n1 As Integer
        ' The column count is the total length divided by the row count m1; both values then
        ' become upper bounds for ReDim and the loops.
        n1 = K1.Length / m1 - 1
        m1 -= 1
        ReDim ret(m1, n1)
        Try
            For i = 0 To m1
                For j = 0 To n1
                    ret(i, j) = CLng(K1(i, j))
                Next
            Next
        Catch ex As Exception
            ret = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Raises an m×m matrix to the integer power n. It returns False when n &lt; 1 or when the
    ''' element count is not m*m. For n = 1 the result is a clone, and Pow1_Call returns at once.
    ''' </summary>
    Private Function Pow1(ByVal k1(,) As Double, ByVal m As Integer, ByVal n As Integer, ByRef ret(,) As Double) As Boolean
        If n < 1 Or m * m <> k1.Length Then Return False
        m -= 1
        ReDim ret(m, m)
        If n = 1 Then ret = CType(k1.Clone(), Double(,))
        Pow1_Call(k1, n, m, ret)
        Return True
    End Function

    ''' <summary>
    ''' Computes k^n by repeated squaring through Run_Function.Math_Matrix_Mul, where m is the upper
    ''' index and m + 1 the size. For n = 5: 5 is odd, n becomes 2, t = k², the recursion squares t
    ''' into ret giving k⁴, and one more multiply by k gives k⁵. For n = 3 the n = 1 case gives k²·k
    ''' directly.
    ''' </summary>
    Private Sub Pow1_Call(ByVal k(,) As Double, ByVal n As Integer, ByVal m As Integer, ByRef ret(,) As Double)
        If n <= 1 Then Exit Sub
        Dim i, j As Integer
        Dim t(0, 0) As Double
        If n Mod 2 = 1 Then
            n -= 1
            n \= 2
            ' Odd n: after n = (n - 1) / 2, the result is (k²)^n · k.
            Me.Run_Function.Math_Matrix_Mul(k, k, m + 1, t)
            If n = 1 Then
                Me.Run_Function.Math_Matrix_Mul(t, k, m + 1, ret)
            Else
                Me.Pow1_Call(t, n, m, ret)
                ' The final product goes into the scratch array t and is then copied into ret
                ' element by element, because ret is also the first input of this multiply.
                Me.Run_Function.Math_Matrix_Mul(ret, k, m + 1, t)
                For i = 0 To m
                    For j = 0 To m
                        ret(i, j) = t(i, j)
                    Next
                Next
            End If
        Else
            ' Even n: ret becomes k², and when the halved n is still above 1, k² is raised to that
            ' power in t and copied back. For n = 6 this gives (k²)³.
            Me.Run_Function.Math_Matrix_Mul(k, k, m + 1, ret)
            n \= 2
            If n > 1 Then
                Me.Pow1_Call(ret, n, m, t)
                For i = 0 To m
                    For j = 0 To m
                        ret(i, j) = t(i, j)
                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sums each element raised to the power number over all m1 rows and their columns. When number
    ''' = 1 it adds the elements directly without calling MyPow. For [[1,2],[3,4]] with number = 2
    ''' the result is 1+4+9+16 = 30.
    ''' </summary>
    Private Function PowerSum(ByRef K(,) As Double, ByVal m1 As Integer, ByVal number As Double) As Double
        Dim ai, i As Integer
        ai = K.Length / m1
        Dim j As Integer
        Dim kk As Double

        kk = 0
        If number = 1 Then
            For i = 0 To m1 - 1
                For j = 0 To ai - 1
                    kk += K(i, j)
                Next j
            Next i
        Else
            For i = 0 To m1 - 1
                For j = 0 To ai - 1
                    kk += MyPow(K(i, j), number)
                Next j
            Next i
        End If
        Return kk
    End Function

    ''' <summary>
    ''' Computes the entrywise p-norm (Σ MyPow(x, Type))^(1/Type) over all elements. Because 1 /
    ''' Type uses "/", the exponent is a Double. For the row [3,4] with Type = 2 the result is
    ''' 25^0.5 = 5.
    ''' </summary>
    Private Function norm(ByVal arry(,) As Double, ByVal m1 As Integer, ByVal Type As Integer) As Double
        Dim ai As Integer = arry.Length / m1 - 1
        m1 -= 1
        Dim i As Integer = 0
        Dim t As Integer = 0, kk As Double = 0

        For i = 0 To m1
            For t = 0 To ai
                kk += MyPow(arry(i, t), Type)
            Next
        Next
        Return MyPow(kk, 1 / Type)
    End Function


    ''' <summary>
    ''' Puts the Euclidean distance between a and b, taken element by element, into erro. It returns
    ''' False when the total lengths or the column counts differ, and in that case erro is not
    ''' changed. For a = [1,2] and b = [4,6]: √(9+16) = 5.
    ''' </summary>
    Private Function norm2(ByVal a(,) As Double, ByVal b(,) As Double, ByRef erro As Double) As Boolean
        If a.Length <> b.Length Then Return False

        Dim i, j As Integer
        ' The column count is the total length divided by the length of dimension 0. Equal lengths
        ' and equal column counts also give equal row counts.
        Dim ai As Integer = a.Length \ a.GetLength(0)
        Dim bi As Integer = b.Length \ b.GetLength(0)
        If bi <> ai Then Return False
        erro = 0

        Dim ii As Integer = a.Length / ai - 1
        ai -= 1
        For i = 0 To ii
            For j = 0 To ai
                erro = erro + (a(i, j) - b(i, j)) * (a(i, j) - b(i, j))
            Next
        Next
        erro = System.Math.Sqrt(erro)
        Return True
    End Function

    ''' <summary>
    ''' Stores obj in the object slot named by Names(i) and redisplays it. It does nothing if Names
    ''' is missing, too short or holds an empty name at i.
    ''' </summary>
    Public Sub ShowObject(ByRef obj As Object, Optional ByVal i As Integer = 0)
        Dim ii As Integer
        If Names Is Nothing OrElse Names.Length <= i OrElse Names(i) = "" Then Exit Sub

        ii = ObjIndex(Names(i))
        ObjVar_(ii).Value = obj

        DispObj(ii, False)
    End Sub

    Public Sub ShowMatrix(ByRef k(,) As Double, Optional ByVal i As Integer = 0)
        Dim m1 As Integer
        If k Is Nothing OrElse Names.Length <= i Then Exit Sub

        ' The slot index replaces i, and the row count is read from dimension 0 of k.
        i = MathIndex(Names(i))
        m1 = k.GetLength(0)
        Math1(i).m = m1
        ' K1 now refers to the caller's own array, because arrays are reference types, so later
        ' changes made by the caller show up in the slot.
        Math1(i).K1 = k
        显示矩阵(Math1(i).K1, m1, i)
    End Sub

    Public Function AddMatrix(ByRef k(,) As Double, ByVal name As String) As Integer
        ' Registers a matrix under the lowercased name without displaying it, and returns the slot
        ' index.
        Dim i As Integer = MathIndex(name.ToLower)
        Math1(i).m = k.GetLength(0)
        Math1(i).K1 = k
        Return i
    End Function

    Public Function AddMatrix(ByRef k() As Double, ByVal name As String) As Integer
        Dim i As Integer = MathIndex(name.ToLower)
        Math1(i).m = 1
        ' A 1-D array is stored as a single-row matrix through Copy1DTo2D.
        Copy1DTo2D(k, 1, Math1(i).K1)
        Return i
    End Function

    Public Function AddMatrix(ByRef k As Double, ByVal name As String) As Integer
        Dim i As Integer = MathIndex(name.ToLower)
        Math1(i).m = 1
        ' The scalar is written into the slot's existing K1 array at (0,0); K1 is not reallocated.
        Math1(i).K1(0, 0) = k
        Return i
    End Function

    ''' <summary>
    ''' Converts an Integer matrix into a new Double array before storing it, so the slot does not
    ''' share the caller's array.
    ''' </summary>
    Public Sub ShowMatrix(ByRef k(,) As Integer, ByVal p As Integer)
        If Names.Length <= p Then Exit Sub
        Dim ii, j, row, col As Integer
        row = k.GetLength(0)
        ' col is the upper column index: total length integer-divided by the row count, minus one.
        col = k.Length \ row - 1


        row -= 1
        Dim s(0, 0) As Double
        ReDim s(row, col)
        For ii = 0 To row
            For j = 0 To col
                s(ii, j) = k(ii, j)
            Next
        Next

        ii = MathIndex(Names(p))
        row += 1
        Math1(ii).m = row
        Math1(ii).K1 = s
        显示矩阵(Math1(ii).K1, row, ii)
    End Sub
    ''' <summary>
    ''' Stores a 1-D Double array as an n×1 column matrix in the slot named by Names(i1).
    ''' </summary>
    Public Sub ShowMatrix(ByRef y() As Double, Optional ByVal i1 As Integer = 0)
        If y Is Nothing OrElse Names.Length <= i1 Then Exit Sub
        Dim n As Integer = y.Length - 1
        Dim s(n, 0) As Double
        Dim i, m1 As Integer
        For i = 0 To n
            s(i, 0) = y(i)
        Next
        m1 = MathIndex(Names(i1))
        n += 1
        Math1(m1).m = n
        Math1(m1).K1 = s
        显示矩阵(Math1(m1).K1, n, m1)
    End Sub

    ''' <summary>
    ''' Same as the Double version: the Integer vector becomes an n×1 column of Doubles.
    ''' </summary>
    Public Sub ShowMatrix(ByRef y() As Integer, ByVal i1 As Integer)
        If Names.Length <= i1 Then Exit Sub
        Dim n As Integer = y.Length - 1
        Dim s(n, 0) As Double
        Dim i, m1 As Integer
        For i = 0 To n
            s(i, 0) = y(i)
        Next
        m1 = MathIndex(Names(i1))
        n += 1
        Math1(m1).m = n
        Math1(m1).K1 = s
        显示矩阵(Math1(m1).K1, n, m1)
    End Sub

    ''' <summary>
    ''' Uses the name s directly instead of an index into Names, so there is no bounds check on
    ''' Names.
    ''' </summary>
    Public Sub ShowMatrix(ByRef k(,) As Double, ByRef s As String)
        Dim m1, i As Integer
        i = MathIndex(s)
        m1 = k.GetLength(0)
        Math1(i).m = m1
        Math1(i).K1 = k
        显示矩阵(Math1(i).K1, m1, i)
    End Sub

    ''' <summary>
    ''' Shows a scalar as a 1×1 matrix by writing into the slot's existing K1 at (0,0).
    ''' </summary>
    Public Sub ShowMatrix(ByVal v As Double, Optional ByVal i As Integer = 0)
        If Names.Length <= i Then Exit Sub
        Dim ii As Integer = MathIndex(Names(i))
        Math1(ii).m = 1
        Math1(ii).K1(0, 0) = v
        显示矩阵(Math1(ii).K1, 1, ii)
    End Sub

    ''' <summary>
    ''' A Boolean is stored as 1 or 0 in a 1×1 matrix.
    ''' </summary>
    Public Sub ShowMatrix(ByVal v As Boolean, Optional ByVal i As Integer = 0)
        If Names.Length <= i Then Exit Sub
        Dim ii As Integer = MathIndex(Names(i))
        Math1(ii).m = 1
        If v Then
            Math1(ii).K1(0, 0) = 1
        Else
            Math1(ii).K1(0, 0) = 0
        End If
        显示矩阵(Math1(ii).K1, 1, ii)
    End Sub

    Public Sub ShowSym(ByRef s As String, Optional ByVal i As Integer = 0)
        If i >= Names.Length Then Exit Sub
        Dim ii As Integer = SymIndex(Names(i))
        ' Appends s to the symbol's existing list instead of replacing the list, then redisplays
        ' the symbol.
        SymValue_(ii).ArryValue.Add(s)
        DispSyms(ii)
    End Sub

    Public Sub ShowSym(ByRef s As ArrayList, Optional ByVal i As Integer = 0)
        If i >= Names.Length Then Exit Sub
        Dim ii As Integer = SymIndex(Names(i))
        ' The slot takes the caller's ArrayList itself. The List(Of String) overload below copies
        ' its input into a new ArrayList instead.
        SymValue_(ii).ArryValue = s
        DispSymVector(ii)
    End Sub

    Public Sub ShowSym(ByRef s As System.Collections.Generic.List(Of String), ByVal i As Integer)
        If i >= Names.Length Then Exit Sub
        Dim ii As Integer = SymIndex(Names(i))
        SymValue_(ii).ArryValue = New ArrayList(s)
        DispSymVector(ii)
    End Sub

    Public Sub ShowSym(ByRef s() As String, ByVal i As Integer)
        If i >= Names.Length Then Exit Sub
        Dim ii As Integer = SymIndex(Names(i))
        ' Each string is appended to the existing list, so earlier entries stay in place.
        For Each item As String In s
            SymValue_(ii).ArryValue.Add(item)
        Next
        DispSymVector(ii)
    End Sub

    ''' <summary>
    ''' Reallocates the slot's K1 as an n×1 column. After the slot index j is found, the parameter i
    ''' is reused as the loop counter.
    ''' </summary>
    Public Sub ShowMatrixByCol(ByRef v As Double(), ByVal i As Integer)
        If Names.Length <= i Then Exit Sub
        Dim n As Integer = v.Length - 1
        Dim j As Integer = MathIndex(Names(i))
        With Me.Math1(j)
            .m = n + 1
            ReDim .K1(n, 0)
            For i = 0 To n
                .K1(i, 0) = v(i)
            Next
            显示矩阵(.K1, .m, j)
        End With
    End Sub

    Public Sub ShowMatrixByCol(ByRef v() As Integer, ByVal i As Integer)
        If Names.Length <= i Then Exit Sub
        Dim n As Integer = v.Length - 1
        Dim j As Integer = MathIndex(Names(i))
        With Me.Math1(j)
            .m = n + 1
            ReDim .K1(n, 0)
            For i = 0 To n
                .K1(i, 0) = v(i)
            Next
            显示矩阵(.K1, .m, j)
        End With
    End Sub

    ''' <summary>
    ''' Builds a 1×n row matrix instead of a column.
    ''' </summary>
    Public Sub ShowMatrixByRow(ByRef v As Double(), ByVal i As Integer)
        If Names.Length <= i Then Exit Sub
        Dim n As Integer = v.Length - 1
        Dim j As Integer = MathIndex(Names(i))
        With Me.Math1(j)
            .m = 1
            ReDim .K1(0, n)
            For i = 0 To n
                .K1(0, i) = v(i)
            Next
            显示矩阵(.K1, .m, j)
        End With
    End Sub

    Public Sub ShowMatrixByRow(ByRef v() As Integer, ByVal i As Integer)
        If Names.Length <= i Then Exit Sub
        Dim n As Integer = v.Length - 1
        Dim j As Integer = MathIndex(Names(i))
        With Me.Math1(j)
            .m = 1
            ReDim .K1(0, n)
            For i = 0 To n
                .K1(0, i) = v(i)
            Next
            显示矩阵(.K1, .m, j)
        End With
    End Sub
    Public Sub ShowMatrix(ByVal v As Double, ByRef s As String)
        Dim ii As Integer = MathIndex(s)
        Math1(ii).m = 1
        Math1(ii).K1(0, 0) = v
        显示矩阵(Math1(ii).K1, 1, ii)
    End Sub

    ''' <summary>
    ''' Stores K with m rows in slot number (-1 means slot 0) and, when IsDispConstant is set,
    ''' appends a text listing of the slot's name and values. Arrays with more than 100000 elements
    ''' are rejected with a notice before anything is stored.
    ''' </summary>
    Public Sub 显示矩阵(ByRef K(,) As Double, ByVal m As Integer, ByVal number As Integer)
        If K.Length > 100000 Then
            DispContant("矩阵太大,不方便显示", False)
            Exit Sub
        End If

        Dim ai As Integer
        ai = K.Length \ m
        Dim i, j As Integer

        If number = -1 Then number = 0
        IsNoteOK = False
        Math1(number).m = m
        Math1(number).SetK(K)

        If Me.IsDispConstant = True Then
            Dim s1 As String
            Dim s2 As String
            Dim s As String
            Dim ii, jj As Integer
            ' IsHighlightF, IsShowNote and PopIsTrue are saved, overridden while the listing is
            ' written, and restored at the end.
            Dim isHigh As Boolean = IsHighlightF
            Dim IsNote As Boolean = IsShowNote
            Dim isPop As Boolean = PopIsTrue
            PopIsTrue = True
            IsHighlightF = False
            IsShowNote = False

            m -= 1
            ai -= 1
            ' The name, " =" and the values go in with the following appends only, without
            ' selection changes in between (Mono shows text appended after a colour change of the
            ' selection on a new line).
            s = vbCrLf & Math1(number).Name & " =" & vbCrLf & "["
            ' Recording the text length before any append lets the whole new block, header
            ' included, be recoloured afterwards.
            Dim appendStart As Integer = RichTextBox_math1.TextLength
            ii = 0
            For i = 0 To m
                For j = 0 To ai
                    If Double.IsNaN(K(i, j)) Then
                        If j > 0 Then
                            s1 = "    NaN             "
                        Else
                            s1 = "NaN"
                        End If
                    ElseIf Double.PositiveInfinity = K(i, j) Then
                        If j > 0 Then
                            s1 = "    inf             "
                        Else
                            s1 = "inf"
                        End If
                    ElseIf Double.NegativeInfinity = K(i, j) Then
                        If j > 0 Then
                            s1 = "   -inf             "
                        Else
                            s1 = "-inf"
                        End If
                    Else
                        ' The absolute value is padded or cut to 16 characters so that columns
                        ' line up. "5" becomes "5." plus 14 zeros, "0.5" gets 13 trailing zeros,
                        ' and longer plain numbers are cut to 16 characters.
                        s1 = Math.Abs(K(i, j)).ToString
                        If s1.Length <> 16 Then
                            jj = s1.IndexOf("E")
                            If jj = -1 Then
                                jj = s1.IndexOf(".")
                                If jj = -1 Then
                                    s1 = s1 & "." & StrDup(15 - s1.Length, "0")
                                ElseIf s1.Length > 16 Then
                                    s1 = Mid(s1, 1, 16)
                                Else
                                    s1 = s1 & StrDup(16 - s1.Length, "0")
                                End If
                            Else
                                ' s2 holds the exponent from "E" to the end. The mantissa is
                                ' padded or cut so that mantissa plus exponent is 16 characters.
                                ' For example, "1.2345E-20" becomes "1.2345" + 6 zeros + "E-20",
                                ' and "1E+20" becomes "1." + 10 zeros + "E+20".
                                s2 = Mid(s1, jj + 1, s1.Length - jj)
                                If s1.Length > 16 Then
                                    s1 = Mid(s1, 1, 16 - s2.Length)
                                Else
                                    If jj = 1 Then
                                        s1 = Mid(s1, 1, 1) & "." & StrDup(14 - s2.Length, "0")
                                    Else
                                        s1 = Mid(s1, 1, jj)
                                        s1 = s1 & StrDup(16 - s1.Length - s2.Length, "0")
                                    End If

                                End If
                                s1 = s1 & s2
                            End If

                        End If
                        ' Columns after the first get a four-character lead, "   -" or "    ", and
                        ' the first column gets one sign character. Numeric fields are therefore
                        ' 20 or 17 characters wide.
                        If j > 0 Then
                            If K(i, j) < 0 Then
                                s1 = "   -" & s1
                            Else
                                s1 = "    " & s1
                            End If
                        Else
                            If K(i, j) < 0 Then
                                s1 = "-" & s1
                            Else
                                s1 = " " & s1
                            End If
                        End If
                    End If


                    s = s & s1
                    ' After every 4097 elements the text built so far is appended and DoEvents is
                    ' called, so large matrices do not pile up in one string and the window keeps
                    ' handling messages.
                    If ii > 4096 Then
                        ii = 0
                        RichTextBox_math1.AppendText(s)
                        Application.DoEvents()
                        s = ""
                    Else
                        ii += 1
                    End If

                Next j
                If i < m Then
                    s = s & vbCrLf & " "
                Else
                    s = s & " ]"
                End If

            Next i

            RichTextBox_math1.AppendText(s)
            ' The listing takes the box's colour, not that of the run before it.
            RichTextBox_math1.SelectionStart = appendStart
            RichTextBox_math1.SelectionLength = RichTextBox_math1.TextLength - appendStart
            RichTextBox_math1.SelectionColor = RichTextBox_math1.ForeColor
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            RichTextBox_math1.SelectionLength = 0
            IsHighlightF = isHigh
            IsShowNote = IsNote
            PopIsTrue = isPop
        End If
    End Sub

    ''' <summary>
    ''' Parses an input line whose last "[" opens a matrix literal. The text before the bracket
    ''' names the target variable or variables, and the body goes to GetMatrix. For "a = [1 2]" the
    ''' body is "1 2" (the last character is dropped) and Names becomes {"a"}.
    ''' </summary>
    Private Sub 获得矩阵(ByVal Str1 As String, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim Line1 As Integer
        Str1 = StrConvSK(Str1)
        Str1 = Str1.ToLower

        ' InStrRev gives the 1-based position of the last "[", or 0 when there is none, in which
        ' case nothing is done.
        Line1 = InStrRev(Str1, "[")
        Dim Matrix11 As String
        If Line1 > 0 Then
            '得到[ ]部分
            Matrix11 = Mid(Str1, Line1 + 1, Str1.Length - Line1 - 1)
            Str1 = Mid(Str1, 1, Line1 - 1)

            '定义变量,把e替换成2.7182818
            Matrix11 = RegReplace(Matrix11, "\be\b", Math.E.ToString)
            '定义变量,把pi替换成3.1415926
            Matrix11 = RegReplace(Matrix11, "\bpi\b", Math.PI.ToString)

            Str1 = Str1.Replace(" ", "")
            If Str1.EndsWith("=") Then
                ''如果构建矩阵
                Str1 = Mid(Str1, 1, Str1.Length - 1)
                If Str1 = "" Then
                    DispContant("=前面没有给变量赋值", False)
                    Exit Sub
                End If
                ' InStrRev returns 0 when there is no line feed, and then Mid keeps the whole
                ' string. Otherwise only the text after the last line feed is used as the target.
                Line1 = InStrRev(Str1, vbLf)
                If Line1 >= 0 Then
                    If Line1 = Str1.Length Then
                        DispContant("=前面没有给变量赋值", False)
                        Exit Sub
                    End If
                    Str1 = Mid(Str1, Line1 + 1, Str1.Length - Line1)
                End If

                ' A bracketed target such as "[a,b]" is split on commas into several names. A lone
                ' "[]" is rejected.
                If Str1.StartsWith("[") And Str1.EndsWith("]") Then
                    If Str1.Length = 2 Then
                        DispContant("=前面没有给变量赋值", False)
                        Exit Sub
                    End If
                    Str1 = Mid(Str1, 2, Str1.Length - 2)
                    Names = Str1.Split(","c)
                Else
                    ReDim Names(0)
                    Names(0) = Str1
                End If

                Line1 = Names.Length
                ' Each name is checked with NameIsApply from the last to the first, and parsing
                ' stops at the first one that fails.
                Do While Line1 > 0
                    Line1 -= 1
                    If NameIsApply(Names(Line1)) = False Then Exit Sub
                Loop
            Else
                ' Without "=", the literal goes to "ans", but only when it starts a line or stands
                ' alone.
                If Str1 = "" Or Str1.EndsWith(vbLf) Then
                    Str1 = "ans"
                    ReDim Names(0)
                    Names(0) = "ans"
                Else
                    DispContant("构建矩阵不规范", False)
                    Exit Sub
                End If
            End If
            ' Whitespace-only lines are removed from the body so that GetMatrix does not see them
            ' as empty rows.
            Dim reg As New System.Text.RegularExpressions.Regex("(?m)^\s*$")
            Matrix11 = reg.Replace(Matrix11, "")
            Dim reg2 As New System.Text.RegularExpressions.Regex("(?m)^\s*$\n")
            Matrix11 = reg2.Replace(Matrix11, "")
            GetMatrix(Matrix11, Str1)


        End If
    End Sub

    ''' <summary>
    ''' Deletes the whole TempFile folder once it holds at least TempFileNumber files. A
    ''' TempFileNumber of zero or less turns this off.
    ''' </summary>
    Private Sub DeleteTempFile()
        If TempFileNumber <= 0 Then Exit Sub
        Dim directory As String = ApplicationDirectoryName & "TempFile\"
        If My.Computer.FileSystem.DirectoryExists(directory) Then
            If My.Computer.FileSystem.GetFiles(directory).Count >= TempFileNumber Then
                My.Computer.FileSystem.DeleteDirectory(directory, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs a command carrying the "_vbCode:" or "_cmdCode:" prefix, hides the form and returns
    ''' True; any other text returns False. For "_vbCode:abc", Mid from position 9 yields "abc",
    ''' which is run with "sk_fun()" as the entry call.
    ''' </summary>
    Public Function RunExe(ByRef cmd As String) As Boolean
        If cmd.StartsWith("_vbCode:") Then
            Dim runCode As String = Mid(cmd, 9, cmd.Length - 8)
            Me.Hide()
            isRunExe_ = True
            RunVBNetCode(runCode, "sk_fun()", Nothing)
            Return True
        ElseIf cmd.StartsWith("_cmdCode:") Then
            Dim runCode As String = Mid(cmd, 10, cmd.Length - 9)
            Me.Hide()
            isRunExe_ = True
            RunProgromCode(runCode, Nothing)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Setting isInit_ before calling the Load handler directly keeps the handler from showing or
    ''' focusing the window.
    ''' </summary>
    Public Sub Init()
        isInit_ = True
        FormNumber_Load(Nothing, Nothing)
    End Sub
    Private Sub FormNumber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStripMenuItem16.Visible = False
        SetObjForm(Me)
        InitLatexLink()
        Dim Str1 As String = ""
        Try
            ' Records in IsUseCov whether StrConv with VbStrConv.Narrow works in the current
            ' environment, since it can throw.
            Str1 = StrConv("1", VbStrConv.Narrow)
            IsUseCov = True
        Catch ex As Exception
            IsUseCov = False
        End Try

        Dim line1 As String
        Dim k1(,) As Double
        line1 = Command()
        ' A command line starting with "@" marks a hidden run whose remaining text is later passed
        ' to ExternalProgramCallOptimizer.
        If line1.StartsWith("@") Then
            NoShow = True
        End If

        ToolStripButton_FEM.Visible = False
        ToolStripButton_优化.Visible = False

        Label_Jiantou.Left = (RichTextBox3.Width - Label_Jiantou.Width) / 2

        ' The path ends in a backslash so folder names can be appended directly.
        ' The program's own folder (also when a host program loads plugin.exe).
        ApplicationDirectoryName = My.Computer.FileSystem.GetFileInfo(GetType(FormNumber).Assembly.Location).DirectoryName & "\Calculator\"


        Dim opti As Boolean = False
        LoadInformation(opti)

        ' Slot 0 always exists as the 1×1 matrix "ans", and the 显示矩阵 path falls back to it when
        ' given index -1.
        Math1(0) = New Matrix
        Math1(0).m = 1
        Math1(0).Name = "ans"
        ReDim k1(0, 0)
        Math1(0).SetK(k1)

        PluralRunData(0) = New Plural
        PluralRunData(0).Name = "ans"

        Load_Main()

        RichTextBox_express.Top = RichTextBox_math1.Top
        RichTextBox_express.Left = RichTextBox_math1.Left
        RichTextBox_express.Width = RichTextBox_math1.Width
        RichTextBox_express.Height = RichTextBox_math1.Height
        Label_Jiantou.Top = RichTextBox3.Top

        ' In a hidden run the form shrinks to 1×1 pixel with no border, just off the left edge.
        ' Otherwise it is clamped to the screen's working area.
        If NoShow Then
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            Me.Width = 1
            Me.Height = 1
            Me.Left = -2
        Else
            If Me.Left < 0 Then Me.Left = 0
            If Me.Width > My.Computer.Screen.WorkingArea.Width Then
                Me.Width = My.Computer.Screen.WorkingArea.Width - 10
            End If
            If Me.Top < 0 Then Me.Top = 0
            If Me.Height > My.Computer.Screen.WorkingArea.Height Then
                Me.Height = My.Computer.Screen.WorkingArea.Height - 10
            End If
        End If

        Dim r As RichTextBox
        Dim height1 As Integer
        Me.CreateGraphics.MeasureString("N", RichTextBox_math1.Font)
        ' A throwaway RichTextBox with the same font measures one line height as the Y difference
        ' between two lines of "N". The arrow label is centred on that height next to the last
        ' line of RichTextBox_math1.
        r = New RichTextBox
        r.Font = RichTextBox_math1.Font
        r.Text = "N"
        height1 = r.GetPositionFromCharIndex(1).Y
        With r
            r.Text = .Text & vbCrLf & "N"
            height1 = r.GetPositionFromCharIndex(r.TextLength).Y - height1
            ArrowTop = RichTextBox3.Top + (height1 - Label_Jiantou.Height) \ 2
            Label_Jiantou.Top = RichTextBox_math1.GetPositionFromCharIndex(RichTextBox_math1.TextLength).Y + ArrowTop
            If Label_Jiantou.Top < RichTextBox3.Top Then
                Label_Jiantou.Top = RichTextBox3.Top
            End If
        End With
        DirectoryNoteMatrix = ApplicationDirectoryName & "Help\矩阵运算\"
        DirectoryNotePlural = ApplicationDirectoryName & "Help\算式解析\"
        If line1 = "" Then
            If isInit_ = False Then
                Me.Visible = True
                Me.Focus()
            End If

            Me.RichTextBox_math1.Focus()
        End If
        If isInit_ = False And NoShow = False Then
            Me.Opacity = 1
            Me.Visible = True
        End If
        RichTextBox_Note.Hide()
        ListBox2.Hide()
        ListBox1.Hide()
        RichTextBox_express.Hide()
        ToolStripComboBox_Type.SelectedIndex = 0

        If NoShow Then
            Me.Hide()
            ' The "@" is stripped, and the load ends after the optimizer call, so none of the
            ' later startup steps run.
            line1 = Mid(line1, 2, line1.Length - 1)
            ExternalProgramCallOptimizer(line1)
            Exit Sub
        Else
            '显示上次记录
            Try
                LoadCommandLine()
            Catch ex As Exception

            End Try

            ' When the command line is an embedded-code command, the form is disposed after it
            ' runs.
            If RunExe(line1) Then
                MyBase.Dispose()
                Exit Sub
            Else
                RichTextBox_math1.Show()
            End If
        End If

        Str1 = line1

        If Str1 <> "" Then
            ' Any other argument is run as a script: directly if it names an existing file,
            ' otherwise after its text is written to a temporary file.
            If My.Computer.FileSystem.FileExists(Str1) Then
                Try
                    RunMyCode_(Str1, False, Nothing)
                Catch ex As Exception
                End Try
            ElseIf Str1 <> "" Then
                Dim path As String = Run_Function.GetTempFilePath()
                My.Computer.FileSystem.WriteAllText(path, Str1, False, System.Text.Encoding.Default)

                RunMyCode_(path, False, Nothing)
            End If
            RichTextBox_math1.AppendText(vbCrLf)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when A and B have the same shape and every pair of elements differs by at most
    ''' |abs_Error|. For example, with abs_Error = -0.01 the tolerance is 0.01, and 1.005 against 1
    ''' passes.
    ''' </summary>
    Private Function Isequ(ByRef A(,) As Double, ByRef B(,) As Double, ByVal abs_Error As Double) As Boolean
        Dim i, j As Integer
        Dim r As Integer
        abs_Error = Math.Abs(abs_Error)
        If A.Length <> B.Length Then Return False
        r = A.GetLength(0)
        If r <> B.GetLength(0) Then Return False
        Dim c As Integer = A.Length \ r - 1
        r -= 1

        For i = 0 To r
            For j = 0 To c
                If Math.Abs(A(i, j) - B(i, j)) > abs_Error Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

End Class
