' Implements form commands for interpolation, big-number arithmetic, element and row/column
' extraction from stored matrices, random band and triangular matrices, and polynomial factoring.
' Inputs arrive as strings that name a stored matrix (looked up through GetMathIndex into Math1),
' a symbol (GetSymIndex into SymValue_), an object (ObjVar_) or a literal number. Most of the
' computing is delegated to Run_Function. Results are written back into a named symbol or matrix
' slot and then displayed with DispSyms, ShowMatrix or 显示矩阵. Every error is reported through
' DispContant(..., False), and the routine then exits early without storing anything.
Imports System
Imports System.Text
Imports System.Net.NetworkInformation
Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports CThreadAndControlTrans

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves x and y as stored matrices, and z as either a stored matrix or a single number. It
    ''' then runs the interpolation chosen by Type1 (1 through 6) and shows the result under name_.
    ''' Type 5 is the exception: it writes generated code to a file instead.
    ''' </summary>
    Private Sub LagrangeInterp(ByVal x As String, ByVal y As String, ByVal z As String, ByVal n0 As String, ByRef Type1 As Integer, ByRef name_ As String)
        Dim xMatrix(0, 0) As Double, xIndex As Integer
        Dim yMatrix(0, 0) As Double, yIndex As Integer
        Dim zMatrix(0, 0) As Double, zIndex As Integer
        Dim Ret(,) As Double
        Dim n0_Int As Integer
        xIndex = GetMathIndex(x)
        If xIndex = -1 Then
            DispContant("无法识别的矩阵变量:" & x, False)
            Exit Sub
        Else
            Math1(xIndex).GetK(xMatrix)
            ' After the lookup, the slot index variable is reused to hold the matrix row count m.
            ' The later calls and the dimension check all use this row count.
            xIndex = Math1(xIndex).m '行数
        End If
        yIndex = GetMathIndex(y)
        If yIndex = -1 Then
            DispContant("无法识别的矩阵变量:" & y, False)
            Exit Sub
        Else
            Math1(yIndex).GetK(yMatrix)
            yIndex = Math1(yIndex).m '行数
        End If
        zIndex = GetMathIndex(z)
        If zIndex = -1 Then
            Try
                ' z is converted implicitly from String to Double. Text that is not numeric throws
                ' here and is reported as neither a matrix nor a number. zIndex = 1 then marks a
                ' single-row query.
                zMatrix(0, 0) = z
                zIndex = 1
            Catch ex As Exception
                DispContant("非矩阵和非数字变量:" & z, False)
                Exit Sub
            End Try
        Else
            Math1(zIndex).GetK(zMatrix)
            zIndex = Math1(zIndex).m '行数
        End If
        Try
            ' Empty, non-numeric or values below 1 all fall back to 2. The value is only passed to
            ' the piecewise method (type 2) and the code generator (type 5).
            n0_Int = n0
            If n0_Int < 1 Then n0_Int = 2
        Catch ex As Exception
            n0_Int = 2
        End Try
        ' x and y must agree both in row count and in total element count. A 2x3 matrix paired
        ' with a 3x2 matrix fails the row test even though both hold 6 values.
        If xIndex <> yIndex Or xMatrix.Length <> yMatrix.Length Then
            DispContant("前2个矩阵参数的维数不一致", False)
            Exit Sub
        End If
        ReDim Ret(0, 0)
        If Type1 = 1 Then
            ' The Lagrange routine returns a count in zIndex, and 0 signals failure. Types 1 and 3
            ' test for 0, while type 4 signals failure by returning Nothing.
            zIndex = Run_Function.Math_Matrix_LagrangeInterplation(xMatrix, yMatrix, xIndex, yIndex, zMatrix, zIndex, Ret)
            If zIndex = 0 Then
                DispContant("插值失败<请仔细检查矩阵维数是否对应和矩阵数据必须不小于2个", False)
                Exit Sub
            End If
        ElseIf Type1 = 2 Then
            zIndex = Run_Function.Math_Matrix_PiecewiseInterpolation(xMatrix, yMatrix, xIndex, zMatrix, zIndex, Ret, 0.0000000001, n0_Int)
        ElseIf Type1 = 3 Then
            zIndex = Run_Function.Math_Matrix_BezierInterpolation(xMatrix, yMatrix, xIndex, zMatrix, zIndex, Ret, 0.0000000001)
            If zIndex = 0 Then
                DispContant("插值失败<请仔细检查你提供的插值数据是否有意义>", False)
                Exit Sub
            End If
        ElseIf Type1 = 4 Then
            Ret = Run_Function.Math_Matrix_HermiteInterpolation(xMatrix, yMatrix, xIndex, zMatrix, zIndex)
            If Ret Is Nothing Then
                DispContant("插值失败<请仔细检查你提供的插值数据是否有意义>", False)
                Exit Sub
            End If
        ElseIf Type1 = 5 Then
            ' Type 5 produces source text rather than numbers. The text is saved to a user-chosen
            ' .vb or .txt file, and the method exits before ShowMatrix.
            Dim mystr As String = Run_Function.Math_Matrix_InterpolationFunctionCode(xMatrix, yMatrix, xIndex, 0.0000000001, n0_Int)
            Dim saf As New SaveFileDialog : saf.Filter = "*.vb|*.vb|*.txt|*.txt"
            ' The default file name joins the current year, month and day with underscores and no
            ' zero padding.
            saf.FileName = Date.Now.Year.ToString & "_" & Date.Now.Month.ToString & "_" & Date.Now.Day.ToString
            If saf.ShowDialog = Windows.Forms.DialogResult.OK Then
                xIndex = SymIndex(name_)
                ' The saved path, not the generated text, is appended to the value list of symbol
                ' name_.
                SymValue_.Item(xIndex).ArryValue.Add(saf.FileName)
                My.Computer.FileSystem.WriteAllText(saf.FileName, mystr, False)
                DispSyms(xIndex)
            End If
            Exit Sub
        ElseIf Type1 = 6 Then
            Ret = Run_Function.InterpolationLine(xMatrix, yMatrix, zMatrix)
        End If
        ' If Type1 matches no branch, Ret is still the 1x1 zero array from the ReDim above, so a
        ' single 0 is shown.
        ShowMatrix(Ret, name_)
    End Sub
    ''' <summary>
    ''' Evaluates a big-number operation on string operands, with IsTyp selecting the operation and
    ''' np giving an integer parameter. The result string is appended to the symbol named Names(0),
    ''' not to name_.
    ''' </summary>
    Private Sub BigNumberFunction(ByVal comment1 As String, ByVal comment2 As String, ByVal np As String, ByVal IsTyp As Integer, ByVal name_ As String)
        '如果comment1是矩阵变量的话,这需要进行替换处理.
        Dim ex As Exception
        comment1 = getSymMatrix(comment1)
        comment2 = getSymMatrix(comment2)
        ' np may name a matrix, in which case its first element is used. Assigning that Double to
        ' an Integer rounds to nearest with ties to even, so 2.5 becomes 2.
        Dim n As Integer = GetMathIndex(np)
        If n > -1 Then
            Dim Ret(0, 0) As Double
            Math1(n).GetK(Ret)
            n = Ret(0, 0)
        Else
            Try
                n = np
            Catch ex
                ' Only random generation (IsTyp 21) accepts an empty np, and it then defaults n to
                ' 100. Any other unconvertible np aborts.
                If IsTyp = 21 And np = "" Then
                    n = 100
                Else
                    DispContant("错误的数据:" & np, False)
                    Exit Sub
                End If
            End Try
        End If
        ' The branch order sets the code ranges. Codes below 9 (including 0 and negatives) go to
        ' BigNumberRun. Codes 9 to 14 go to Cov_2_10_16 with mode IsTyp-8, so 11 gives mode 3. Any
        ' unlisted code, such as 15 to 19, reaches BigNumberTriCal with IsTyp-15.
        If IsTyp < 9 Then
            comment1 = Run_Function.BigNumberRun(comment1, comment2, n, IsTyp)
        ElseIf IsTyp < 15 Then
            comment1 = Run_Function.Cov_2_10_16(comment1, n, IsTyp - 8)
        ElseIf IsTyp = 20 Then
            comment1 = NumberRoot(comment1)
        ElseIf IsTyp = 21 Then
            comment1 = BgRand(n)
        ElseIf IsTyp = 30 Then
            comment1 = Run_Function.BigNumberArctan(comment1)
        ElseIf IsTyp = 31 Then
            comment1 = Run_Function.BigNumberArccot(comment1)
        ElseIf IsTyp = 32 Then
            comment1 = Run_Function.BigNumberArcsin(comment1)
        ElseIf IsTyp = 33 Then
            comment1 = Run_Function.BigNumberArccos(comment1)
        ElseIf IsTyp = 40 Then '求自然对数.
            comment1 = Run_Function.BigNumberLog(comment1)
        ElseIf IsTyp = 41 Then
            ' Base-10 log is derived from the natural log: ln(x) and ln(10) go to BigNumberRun
            ' with operation code 4 and a precision argument of 300.
            comment1 = Run_Function.BigNumberLog(comment1)
            If comment1 <> "" Then
                ' Run_Function.MyLog10 caches ln(10) across calls, and an empty value means it is
                ' not loaded yet. The first call reads MyLog10.sym from the application directory
                ' using the system default encoding. If that file is absent, the value is computed
                ' instead.
                If Run_Function.MyLog10 = "" Then
                    comment2 = ApplicationDirectoryName & "MyLog10.sym"
                    If My.Computer.FileSystem.FileExists(comment2) Then
                        Run_Function.MyLog10 = My.Computer.FileSystem.ReadAllText(comment2, Encoding.Default)
                        comment1 = Run_Function.BigNumberRun(comment1, Run_Function.MyLog10, 300, 4)
                    Else
                        ' Without the file, ln(10) is computed to the same working precision.
                        Run_Function.MyLog10 = Run_Function.BigNumberLog("10")
                        comment1 = Run_Function.BigNumberRun(comment1, Run_Function.MyLog10, 300, 4)
                    End If
                Else
                    comment1 = Run_Function.BigNumberRun(comment1, Run_Function.MyLog10, 300, 4)
                End If
            End If
        ElseIf IsTyp = 34 Then

            Dim L As Long
            Try
                ' comment2 must convert to a Long, and n must be at least 0, before the continued
                ' multiplication runs.
                L = comment2
            Catch ex
                DispContant("第二个参数必须是一个整数，而[" & comment2 & "]数据有误", False)
                Exit Sub
            End Try
            If n < 0 Then
                DispContant("第三个参数必须是一个不小于0整数，而[" & np & "]数据有误", False)
                Exit Sub
            End If
            comment1 = Run_Function.BigNumberContinueMul(comment1, L, n)
        ElseIf IsTyp = 50 Then
            Dim n1, n2 As Long
            Try
                n1 = CLng(comment1)
                ' The check is n1 <= 0, so 0 is rejected as well as negatives. The same holds for
                ' n2 below.
                If n1 <= 0 Then DispContant("第一个参数不能小于0:" & comment1, False) : Exit Sub
            Catch ex
                DispContant("第一个参数不能识别:" & comment1, False)
                Exit Sub
            End Try
            Try
                n2 = CLng(comment2)
                If n2 <= 0 Then DispContant("第二个参数不能小于0:" & comment2, False) : Exit Sub
            Catch ex
                DispContant("第二个参数不能识别:" & comment2, False)
                Exit Sub
            End Try
            ' The smaller value is always passed first. For example, inputs 10 and 3 call
            ' Factorials_(3, 10).
            If n1 < n2 Then
                comment1 = Run_Function.Factorials_(n1, n2)
            Else
                comment1 = Run_Function.Factorials_(n2, n1)
            End If
        ElseIf IsTyp = 60 Then '求反双曲正弦 (bgasinh)
            ' The hyperbolic codes 1, 2, 4 and 8 select sinh, cosh, tanh and coth. The same code
            ' negated selects the inverse function.
            comment1 = Run_Function.BigNumberHyperbolic(comment1, -1)
        ElseIf IsTyp = 61 Then '求反双曲余弦 (bgacosh)
            comment1 = Run_Function.BigNumberHyperbolic(comment1, -2)
        ElseIf IsTyp = 62 Then '求反双曲正切 (bgatanh)
            comment1 = Run_Function.BigNumberHyperbolic(comment1, -4)
        ElseIf IsTyp = 63 Then '求反双曲余切 (bgacoth)
            comment1 = Run_Function.BigNumberHyperbolic(comment1, -8)
        ElseIf IsTyp = 70 Then '求双曲正弦 (bgsinh)
            comment1 = Run_Function.BigNumberHyperbolic(comment1, 1)
        ElseIf IsTyp = 71 Then '求双曲余弦 (bgcosh)
            comment1 = Run_Function.BigNumberHyperbolic(comment1, 2)
        ElseIf IsTyp = 72 Then '求双曲正切 (bgtanh)
            comment1 = Run_Function.BigNumberHyperbolic(comment1, 4)
        ElseIf IsTyp = 73 Then '求双曲余切 (bgcoth)
            comment1 = Run_Function.BigNumberHyperbolic(comment1, 8)
        ElseIf IsTyp = 100 Then
            comment1 = Run_Function.BigNumberExp(comment1)
        ElseIf IsTyp = 101 Then '因式分解
            comment1 = Run_Function.FactorialSpeed_(comment1, comment2)
        ElseIf IsTyp = 102 Then '阶乘
            comment1 = Run_Function.BigNumberGamma(comment1)
        ElseIf IsTyp = 103 Then
            comment1 = Run_Function.BigNumberGetPi(n)
        ElseIf IsTyp = 104 Then
            comment1 = Run_Function.BigNumberGetE(n)
        ElseIf IsTyp = 520 Then
            comment1 = Run_Function.BigNumberToFraction(comment1)
        Else
            comment1 = Run_Function.BigNumberTriCal(comment1, IsTyp - 15).ToString
        End If
        ' Every branch signals failure with an empty string, so nothing is stored on an empty
        ' result.
        If comment1 = "" Then DispContant("数据有误.", False) : Exit Sub
        ' n is reused here to hold the symbol slot that receives the result.
        n = SymIndex(Names(0))
        SymValue_.Item(n).ArryValue.Add(comment1)
        DispSyms(n)
    End Sub
    ''' <summary>
    ''' Extracts data from a named matrix, symbol or symbolic matrix, with 1-based indexes parsed
    ''' from data. It returns False only when comment matches none of these three, or when a
    ''' symbolic-matrix index is rejected. After other index errors it shows a message and still
    ''' returns True.
    ''' </summary>
    Private Function GetArryData(ByVal comment As String, ByVal data As String, ByVal name_ As String) As Boolean
        'data被分解成3个维度,行列平面.
        '1  比如x的数据被定义成2行4列的,data="1,3"表达的意思是:
        '   第一行与第三列交叉的数据
        '2  比如x的数据被定义成长度为10的数据,则data="5"代表第5个元素.
        '   data若为数字,则默认结果到向量
        Dim i As Integer = GetMathIndex(comment)
        Dim sr(0) As String
        If i = -1 Then
            i = GetSymIndex(comment)
            If i = -1 Then
                i = GetObjIndex(comment)
                If i <> -1 Then
                    ' The object is recognised as a symbolic matrix by the suffix of its runtime
                    ' type name.
                    If ObjVar_.Item(i).Value.GetType.ToString.EndsWith("ClassSymMatrix") Then
                        Dim KSS As ClassSymMatrix = ObjVar_.Item(i).Value
                        sr = data.Split(",")
                        If sr.Length > 2 Then
                            DispContant("符号矩阵:" & comment & "是二维变量.", False)
                            Return False
                        End If
                        Dim rowNo As Integer, colNo As Integer
                        ' Exactly two integer parts are required. They are 1-based and converted
                        ' to 0-based before the range check against rowNum and colNum.
                        If sr.Length = 2 AndAlso Integer.TryParse(sr(0), rowNo) AndAlso Integer.TryParse(sr(1), colNo) Then
                            rowNo -= 1 : colNo -= 1
                            Dim R As Integer = KSS.rowNum - 1, C As Integer = KSS.colNum - 1
                            If rowNo >= 0 And rowNo <= R AndAlso colNo >= 0 And colNo <= C Then '参数符合要求.
                                ' The row index is applied with flag 1 and the column index with
                                ' flag 0 on the object returned, narrowing it to one cell.
                                Dim obj = KSS.GetRowCol(rowNo, 1).GetRowCol(colNo, 0)
                                ShowObject(obj, 0)
                                Return True
                            End If
                        End If

                    End If
                End If
                Return False
            End If
            data = getSymMatrix(data)
            Dim index As Integer
            ' For a symbol, data must resolve to an integer between 1 and the number of stored
            ' values. That value is copied, not moved, into symbol Names(0).
            If Integer.TryParse(data, index) Then
                If index < 1 Or index > SymValue_.Item(i).ArryValue.count Then
                    DispContant("参数索引范围有误", False)
                Else
                    '把第index个元素赋予到符号单元,如果comment是符号变量的话.
                    Dim s As String = SymValue_.Item(i).ArryValue.Item(index - 1)
                    i = SymIndex(Names(0))
                    SymValue_.Item(i).ArryValue.Add(s)
                    DispSyms(i)
                End If
            Else
                DispContant("参数有误", False)
            End If
            Return True
        Else
            ' For a matrix, the data forms are: empty (flatten), ",c" (column c), a single number
            ' or index matrix (linear indexes), "r," (row r), and "r,c" (one element).
            sr = data.Split(",")
            If sr.Length > 2 Then
                DispContant("矩阵变量:" & comment & "是二维变量.", False)
                Return True
            End If
            Dim MM(,) As Double
            Dim RR, CC, ii2, ii1, jj2, z As Integer
            Dim R As Matrix
            ReDim MM(0, 0)
            Math1(i).GetK(MM)
            ' CC starts as the row count m, and MM.Length \ CC then gives the column count.
            CC = Math1(i).m
            If sr(0) = "" Then
                If sr.Length = 1 Then
                    ' Empty data flattens the matrix row by row into a column vector in slot
                    ' name_. A 2x3 matrix becomes 6x1 in the order (0,0), (0,1), (0,2), (1,0) and
                    ' so on.
                    i = MathIndex(name_)
                    RR = MM.Length \ CC - 1
                    CC -= 1
                    ReDim Math1(i).K1(MM.Length - 1, 0)
                    ii1 = 0
                    For ii2 = 0 To CC
                        For jj2 = 0 To RR
                            Math1(i).K1(ii1, 0) = MM(ii2, jj2)
                            ii1 += 1
                        Next
                    Next
                    Math1(i).m = MM.Length
                    显示矩阵(Math1(i).K1, MM.Length, i)
                    Return True
                End If
                sr(1) = getSymMatrix(sr(1))
                Try
                    z = sr(1)
                Catch ex As Exception
                    DispContant("错误的数字索引:" & sr(1), False) : Return True
                End Try
                ' The column count is recovered as total length divided by GetLength(0). Column z
                ' is accepted only in the range 1 to that count.
                If z < 1 Or z > MM.Length \ MM.GetLength(0) Then
                    DispContant("列索引超出范围", False) : Return True
                Else
                    CC = MM.GetLength(0) '行数
                    ii1 = MathIndex(name_)
                    Math1(ii1).m = CC
                    ReDim Math1(ii1).K1(CC - 1, 0)
                    z -= 1
                    For ii2 = 0 To CC - 1
                        Math1(ii1).K1(ii2, 0) = MM(ii2, z)
                    Next
                    显示矩阵(Math1(ii1).K1, CC, ii1)
                End If
                Return True
            End If


            ' A single index, or every element of an index matrix, is a 1-based row-major position
            ' in MM. The output has the shape of the index matrix.
            If sr.Length = 1 Then
                i = GetMathIndex(sr(0))
                Dim db(,) As Double
                If i = -1 Then
                    Try
                        z = CDbl(sr(0))
                    Catch ex As Exception
                        DispContant("错误的数字索引:" & sr(0), False) : Return True
                    End Try
                    R = New Matrix
                    R.m = 1
                    R.K1(0, 0) = z
                Else
                    R = Math1(i)
                End If
                ReDim db(R.m - 1, R.K1.Length \ R.m - 1)
                RR = MM.GetLength(0)
                CC = MM.Length \ RR
                For ii2 = 0 To R.m - 1
                    For jj2 = 0 To R.K1.Length \ R.m - 1
                        i = R.K1(ii2, jj2)
                        If i < 1 Or i > MM.Length Then DispContant("索引有误", False) : Return True
                        ' Row and column are derived from the linear index. Assigning i / CC to an
                        ' Integer rounds, and the next line turns that into a floor. For CC=3 and
                        ' i=5, z becomes 2, then 1, and the column is 5 Mod 3 - 1 = 1, giving
                        ' MM(1,1). For i=6, the exact-multiple branch gives row 1 and column 2.
                        z = i / CC
                        If z * CC > i Then z -= 1
                        If z * CC = i Then
                            z -= 1 : i = CC - 1
                        Else
                            i = (i Mod CC) - 1
                        End If
                        db(ii2, jj2) = MM(z, i)
                    Next
                Next
                Me.ShowMatrix(db, 0)
                Return True
            End If
            '指定n个行与n个列的交叉点的数据
            If sr(1) = "" Then  '获取特定R的行->存放到一个行矩阵中
                sr(0) = getSymMatrix(sr(0)) '设定行索引
                Try
                    i = sr(0)
                Catch ex As Exception
                    DispContant("错误的数字索引:" & sr(0), False) : Return True
                End Try
                RR = MM.GetLength(0)
                CC = MM.Length \ RR

                If i < 1 Or i > RR Then DispContant("索引有误", False) : Return True
                ii1 = MathIndex(Names(0))
                CC -= 1
                Math1(ii1).m = 1
                ReDim Math1(ii1).K1(0, CC)
                i -= 1
                For ii2 = 0 To CC
                    Math1(ii1).K1(0, ii2) = MM(i, ii2)
                Next
                显示矩阵(Math1(ii1).K1, 1, ii1)
                Return True
            End If
            sr(0) = getSymMatrix(sr(0)) '设定行索引
            Try
                i = sr(0)
            Catch ex As Exception
                DispContant("错误的数字索引:" & sr(0), False) : Return True
            End Try
            RR = MM.GetLength(0)
            CC = MM.Length \ RR
            ' The "r,c" form checks both indexes against the row and column counts and shows the
            ' single element MM(r-1, c-1).
            If i <= 0 Or i > RR Then DispContant("索引有误", False) : Return True
            sr(1) = getSymMatrix(sr(1)) '设定列索引
            Try
                z = sr(1)
                If z < 1 Or z > CC Then DispContant("索引有误", False) : Return True
            Catch ex As Exception
                DispContant("索引有误", False) : Return True
            End Try
            Me.ShowMatrix(MM(i - 1, z - 1), 0)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Has the signature of a Regex MatchEvaluator and returns the fixed text x(i) for any match.
    ''' </summary>
    Private Function regf(ByVal temp As Match) As String
        Return "x(i)"
    End Function
    ''' <summary>
    ''' Fills an n x n symmetric matrix whose diagonal and h bands on each side hold random values
    ''' in [0, MaxNumber), leaving zeros elsewhere. It returns False without touching Ret unless
    ''' 2h+1 &lt;= n. For example, n=5 accepts h=2 but rejects h=3.
    ''' </summary>
    Private Function BandSymMatrix(ByVal n As Integer, ByVal h As Integer, ByVal MaxNumber As Double, ByRef Ret(,) As Double) As Boolean
        If n < 1 Or h < 0 Or (2 * h + 1) > n Then Return False
        n -= 1
        ReDim Ret(n, n)
        Dim RndC As New Random(Environment.TickCount), jj As Integer
        For ii As Integer = 0 To n
            Ret(ii, ii) = RndC.NextDouble * MaxNumber
            For ij As Integer = 1 To h
                jj = ij + ii
                ' Near the bottom-right corner the band runs past the last column, so the inner
                ' loop stops early.
                If jj > n Then Exit For
                Ret(ii, jj) = RndC.NextDouble * MaxNumber : Ret(jj, ii) = Ret(ii, jj)
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Fills the upper or lower triangle, including the diagonal, with random values in [0,
    ''' MaxNumber). The opposite triangle keeps the zeros from ReDim.
    ''' </summary>
    Private Sub RandTriangular(ByVal n As Integer, ByVal MaxNumber As Double, ByVal isupper As Boolean, ByRef Ret(,) As Double)
        Dim ii, jj As Integer
        n -= 1
        ReDim Ret(n, n)
        Dim RndC As New Random(Environment.TickCount)
        If isupper Then
            For ii = 0 To n
                For jj = ii To n
                    Ret(ii, jj) = RndC.NextDouble * MaxNumber
                Next
            Next
        Else
            For ii = 0 To n
                For jj = ii To 0 Step -1
                    Ret(ii, jj) = RndC.NextDouble * MaxNumber
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads polynomial coefficients from a 1-row matrix, or from the first value of a symbol
    ''' parsed in variable x. It then hands them to PolyRoots_1 when IsType2 is set, otherwise to
    ''' PolyRoots_2.
    ''' </summary>
    Private Sub PolyRoots(ByVal comment As String, ByVal x As String, ByVal IsType2 As Boolean, ByVal name_ As String)
        Dim i As Integer, ret(0, 0) As Double, i1 As Integer
        i = GetSymIndex(comment)
        If i = -1 Then
            i = GetMathIndex(comment)
            If i = -1 Then
                DispContant("无法识别的变量:" & comment, False)
                Exit Sub
            End If
            If Math1(i).m <> 1 Then
                DispContant("本函数支持的多项式系数矩阵必须是行数为1的矩阵.", False)
                Exit Sub
            End If
            Math1(i).GetK(ret)
            ' Coefficients run from highest degree down, so leading zeros are stripped first. For
            ' example, [0,0,1,2] becomes [1,2]. An all-zero row stops at the single element [0].
            If ret(0, 0) = 0 Then
                i = ret.Length - 1
                Dim ret1(i) As Double
                For i1 = 0 To ret1.Length - 1
                    ret1(i1) = ret(0, i1)
                Next
                Do While ret1(0) = 0
                    If ret1.Length = 1 Then Exit Do
                    For i1 = 0 To ret1.Length - 1 - 1
                        ret1(i1) = ret1(i1 + 1)
                    Next
                    i1 = ret1.Length - 1 - 1
                    ReDim Preserve ret1(i1)
                Loop
                i1 = ret1.Length - 1
                ReDim ret(0, i1)
                Do While i1 >= 0
                    ret(0, i1) = ret1(i1) : i1 -= 1
                Loop
            End If
        Else
            ' Only the first stored value of the symbol is used, with spaces removed before
            ' parsing.
            comment = SymValue_.Item(i).ArryValue.Item(0).Replace(" ", "")
            If PolyGetMatrixFromSym(comment, x, ret) = False Then
                DispContant("错误的多项式", False)
                Exit Sub
            End If
        End If
        If IsType2 Then
            PolyRoots_1(ret, name_)
        Else
            PolyRoots_2(ret, name_)
        End If
    End Sub
    ''' <summary>
    ''' Builds a factored text form of the polynomial and appends it to symbol name_. A constant is
    ''' written as is. A linear polynomial becomes "(a*x+b)", so [2,-3] gives "(2*x-3)".
    ''' </summary>
    Private Sub PolyRoots_1(ByVal A(,) As Double, ByVal name_ As String)
        '求多项式的根,只能是有理数根
        Dim i As Integer = A.Length, ss As String = "", leadCoef As Double
        Dim addret(,) As Double, addret1(,) As Double
        Dim K As Short
        If i = 1 Then
            ss = A(0, 0).ToString : GoTo L2
        End If
        If i = 2 Then
            ss = "(" & A(0, 0).ToString & "*x"
            If A(0, 1) < 0 Then ss &= A(0, 1).ToString Else If A(0, 1) > 0 Then ss &= "+" & A(0, 1).ToString
            ss &= ")" : GoTo L2
        End If
L1:
        ' This loop runs i from the last index down to 1 and divides each coefficient by A(0,0).
        ' The leading coefficient is kept in leadCoef and put in front of the result unless it is 1.
        i -= 1 : A(0, i) /= A(0, 0)
        If i > 1 Then GoTo L1
        ' After the loop A(0,0) still holds the original leading coefficient. It is saved and set
        ' to 1, so [2,4,-6] becomes the monic [1,2,-3] with leadCoef 2.
        leadCoef = A(0, 0) : A(0, 0) = 1
        ReDim addret(0, 0), addret1(0, 0)
        K = Run_Function.Math_Matrix_PolyRoots(A, addret, addret1)
        ' By the branches below, K = 1 means only linear factors, K = -1 only quadratic factors,
        ' and K = 0 both. In addret, row 0 holds a for the factor (x+a) and row 1 holds its
        ' multiplicity. In addret1, rows 0 to 2 hold b, c and the multiplicity of (x^2+b*x+c).
        If K = 1 Or K = 0 Then
            '增加单根
            i = addret.Length \ 2
            Do While i > 0 : i -= 1
                ss = "(x+" & addret(0, i).ToString & ")^" & addret(1, i).ToString & "*" & ss
            Loop
        End If
        If K = -1 Or K = 0 Then
            i = addret1.Length \ 3
            Do While i > 0
                i -= 1
                ss = "(x^2+" & addret1(0, i).ToString & "*x+" & addret1(1, i).ToString & ")^" & addret1(2, i).ToString & "*" & ss
            Loop
        End If
        ' An empty result means K was outside -1, 0 and 1, or no factors were returned.
        If ss = "" Then DispContant("运算出错,请采用polyroots2函数进行求解.", False) : Exit Sub
        ' These replacements tidy signs, unit powers, unit coefficients and zero terms, and Mid
        ' drops the trailing "*". For example, "(x+-2)^1*" becomes "(x-2)", and "(x^2+0*x+1)"
        ' becomes "(x^2+1)".
        ss = ss.Replace("+-", "-") : ss = ss.Replace("^1*", "*") : ss = ss.Replace("+1*", "+")
        ss = ss.Replace("-1*", "-") : ss = ss.Replace("-0)", ")") : ss = ss.Replace("+0)", ")")
        ss = ss.Replace("-0*x", "") : ss = ss.Replace("+0*x", "") : ss = Mid(ss, 1, ss.Length - 1)
        If leadCoef <> 1 Then ss = leadCoef.ToString & "*" & ss
        i = addret.Length - 1
L2:
        ' All three paths (constant, linear and factored) meet here and append the text to symbol
        ' name_.
        i = SymIndex(name_)
        SymValue_.Item(i).ArryValue.Add(ss)
        DispSyms(i)
    End Sub

End Class
