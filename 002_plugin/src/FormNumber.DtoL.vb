''' <summary>
''' Command helpers for the commands starting with d to l (Case_d to Case_l).
''' </summary>
Partial Public Class FormNumber


#Region "Case_d: data"
    ''' <summary>
    ''' 0 mean, 1 standard deviation, 2 variance, 3 skewness, 4 kurtosis, 5 median, 6 mean angle.
    ''' </summary>
    Private Sub DataCalcFun(ByVal s As String, ByVal mode As Integer)
        Dim x() As Double = Nothing
        If G2Vec(s, 1, x) = False Then Exit Sub
        Dim n As Integer = x.Length, v As Double
        Select Case mode
            Case 0 : v = data_calcDataMean(x(0), n)
            Case 1 : v = data_calcDataStd(x(0), n)
            Case 2 : v = data_calcDataStd(x(0), n) : v *= v
            Case 3 : v = data_calcDataSkewness(x(0), n)
            Case 4 : v = data_calcDataKurtosis(x(0), n)
            Case 5 : v = data_calcDataMedian(x(0), n)
            Case Else : v = data_calcMeanAngle(x(0), n)
        End Select
        ShowMatrix(v, 0)
    End Sub
    ''' <summary>
    ''' Derivative of the data y: unit spacing when x is empty, else over the abscissae x.
    ''' </summary>
    Private Sub DataDiff(ByVal sy As String, ByVal sx As String)
        Dim y() As Double = Nothing, x() As Double = Nothing
        If G2Vec(sy, 1, y) = False Then Exit Sub
        If y.Length < 3 Then DispContant("数据至少需要3个点", False) : Exit Sub
        Dim dy(y.Length - 1) As Double
        If sx = "" Then
            data_calcDataDiffBySameDh(y(0), 1.0, dy(0), y.Length)
        Else
            If G2Vec(sx, 2, x) = False Then Exit Sub
            If x.Length <> y.Length Then DispContant("第1,2个参数维度不一致", False) : Exit Sub
            data_calcDataDiffByUnSameDh(x(0), y(0), dy(0), y.Length)
        End If
        ShowMatrix(dy, 0)
    End Sub
    ''' <summary>
    ''' Whittaker smoothing of a 1-D series with smoothing weight alpha (default 1).
    ''' </summary>
    Private Sub SmoothWhittaker1D(ByVal sx As String, ByVal sa As String)
        Dim x() As Double = Nothing, a As Double = 1
        If G2Vec(sx, 1, x) = False Then Exit Sub
        If sa <> "" AndAlso G2Dbl(sa, 2, a) = False Then Exit Sub
        If a < 0 Then DispContant("第2个参数不能小于0", False) : Exit Sub
        Dim y(x.Length - 1) As Double
        data_SmoothWhittaker1D(x(0), x.Length, a, y(0))
        ShowMatrix(y, 0)
    End Sub
    ''' <summary>
    ''' Adds Gaussian noise: data, standard deviation (default 1% of the largest |value|), mean
    ''' (default 0), random seed (default clock).
    ''' </summary>
    Private Sub DataAddNoise(ByVal sx As String, ByVal ss As String, ByVal sm As String, ByVal sd As String)
        Dim a(,) As Double = Nothing
        If G2Mat(sx, 1, a) = False Then Exit Sub
        Dim sigma As Double = 0, mu As Double = 0, seed As Double
        For Each v As Double In a : sigma = Math.Max(sigma, Math.Abs(v)) : Next
        sigma *= 0.01
        If ss <> "" AndAlso G2Dbl(ss, 2, sigma) = False Then Exit Sub
        If sm <> "" AndAlso G2Dbl(sm, 3, mu) = False Then Exit Sub
        If sigma < 0 Then DispContant("第2个参数不能小于0", False) : Exit Sub
        Dim rnd As Random
        If sd <> "" Then
            If G2Dbl(sd, 4, seed) = False Then Exit Sub
            rnd = New Random(CInt(seed))
        Else
            rnd = New Random
        End If
        Dim r(a.GetLength(0) - 1, a.GetLength(1) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1
                Dim u1 As Double = 1 - rnd.NextDouble, u2 As Double = rnd.NextDouble
                r(i, j) = a(i, j) + mu + sigma * Math.Sqrt(-2 * Math.Log(u1)) * Math.Cos(2 * Math.PI * u2)
            Next
        Next
        ShowMatrix(r, 0)
    End Sub
    ''' <summary>
    ''' Similarity of the given vectors: 0 Pearson r, 1 Spearman, 2 cosine. Two vectors give a
    ''' number, more give the matrix of all pairs.
    ''' </summary>
    Private Sub DataSimilarity(ByVal arry() As String, ByVal mode As Integer, ByVal name As String)
        Dim n As Integer = arry.Length
        Dim v(n - 1)() As Double
        For i As Integer = 0 To n - 1
            If G2Vec(arry(i), i + 1, v(i)) = False Then Exit Sub
            If v(i).Length <> v(0).Length Then DispContant("第" & (i + 1).ToString & "个参数维度不一致", False) : Exit Sub
            If mode = 1 Then v(i) = G2Rank(v(i))
        Next
        Dim r(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                r(i, j) = G2Sim(v(i), v(j), mode = 2)
            Next
        Next
        If n = 2 Then ShowMatrix(r(0, 1), 0) Else ShowMatrix(r, name)
    End Sub
    Private Function G2Rank(ByVal x() As Double) As Double()
        Dim idx() As Integer = Enumerable.Range(0, x.Length).OrderBy(Function(k) x(k)).ToArray
        Dim r(x.Length - 1) As Double
        Dim i As Integer = 0
        While i < idx.Length
            Dim j As Integer = i
            While j + 1 < idx.Length AndAlso x(idx(j + 1)) = x(idx(i)) : j += 1 : End While
            For k As Integer = i To j : r(idx(k)) = (i + j) / 2.0 + 1 : Next
            i = j + 1
        End While
        Return r
    End Function
    Private Function G2Sim(ByVal a() As Double, ByVal b() As Double, ByVal cosine As Boolean) As Double
        Dim ma As Double = 0, mb As Double = 0
        If Not cosine Then ma = a.Average : mb = b.Average
        Dim sab As Double = 0, saa As Double = 0, sbb As Double = 0
        For i As Integer = 0 To a.Length - 1
            sab += (a(i) - ma) * (b(i) - mb) : saa += (a(i) - ma) ^ 2 : sbb += (b(i) - mb) ^ 2
        Next
        Return sab / Math.Sqrt(saa * sbb)
    End Function
    ''' <summary>
    ''' Principal components of x (one sample per row): scores on the first k components (default
    ''' all) in name, eigenvalues in Names(1), components (one per column) in Names(2).
    ''' </summary>
    Private Sub PCA(ByVal sx As String, ByVal sk As String, ByVal name As String)
        Dim a(,) As Double = Nothing
        If G2Mat(sx, 1, a) = False Then Exit Sub
        Dim m As Integer = a.GetLength(0), p As Integer = a.GetLength(1), k As Integer = p
        If m < 2 Then DispContant("第1个参数至少需要2行数据", False) : Exit Sub
        If sk <> "" AndAlso GetIntFromVar(sk, k, 2, 1, p) = False Then Exit Sub
        Dim c(m - 1, p - 1) As Double
        For j As Integer = 0 To p - 1
            Dim mean As Double = 0
            For i As Integer = 0 To m - 1 : mean += a(i, j) : Next
            mean /= m
            For i As Integer = 0 To m - 1 : c(i, j) = a(i, j) - mean : Next
        Next
        Dim cov(,) As Double = ClassMatrix.MulM(ClassMatrix.TransM(c), c)
        For i As Integer = 0 To p - 1
            For j As Integer = 0 To p - 1 : cov(i, j) /= (m - 1) : Next
        Next
        Dim vec(,) As Double = Nothing
        Dim ev() As Double = G2SymEig(cov, vec)
        Dim order() As Integer = Enumerable.Range(0, p).OrderByDescending(Function(i) ev(i)).ToArray
        Dim w(p - 1, k - 1) As Double, lam(k - 1) As Double
        For j As Integer = 0 To k - 1
            lam(j) = ev(order(j))
            For i As Integer = 0 To p - 1 : w(i, j) = vec(i, order(j)) : Next
        Next
        ShowMatrix(ClassMatrix.MulM(c, w), name)
        ShowMatrix(lam, 1)
        ShowMatrix(w, 2)
    End Sub
    ''' <summary>
    ''' Copies the variable a into a new variable named b.
    ''' </summary>
    Private Sub Duplicate(ByVal a As String, ByVal b As String)
        b = b.ToLower
        Dim i As Integer = GetMathIndex(a)
        If i <> -1 Then
            ShowMatrix(CType(Math1(i).K1.Clone, Double(,)), b)
            Exit Sub
        End If
        i = GetSymIndex(a)
        If i <> -1 Then
            Dim j As Integer = SymIndex(b)
            SymValue_.Item(j).ArryValue = New ArrayList(CType(SymValue_.Item(i).ArryValue, ICollection))
            DispSymVector(j)
            Exit Sub
        End If
        i = GetObjIndex(a)
        If i <> -1 Then
            Dim j As Integer = ObjIndex(b)
            ObjVar_(j).Value = ObjVar_(i).Value
            DispObj(j, False)
            Exit Sub
        End If
        DispContant("变量" & a & "不存在", False)
    End Sub
    ''' <summary>
    ''' Shows the value of each named variable.
    ''' </summary>
    Private Sub DisplayVariable(ByVal arry() As String)
        For Each s As String In arry
            Dim i As Integer = GetMathIndex(s)
            If i <> -1 Then
                显示矩阵(Math1(i).K1, Math1(i).K1.GetLength(0), i)
            ElseIf GetSymIndex(s) <> -1 Then
                DispSymVector(GetSymIndex(s))
            ElseIf GetObjIndex(s) <> -1 Then
                DispObj(GetObjIndex(s), False)
            Else
                DispContant("变量" & s & "不存在", False)
            End If
        Next
    End Sub
#End Region

#Region "Case_d / Case_f: files, directories and times"
    ''' <summary>
    ''' Sub-files (isFile) or sub-directories of a directory, optionally filtered by a pattern.
    ''' </summary>
    Private Sub DirectoryFun(ByVal dir As String, ByVal pattern As String, ByVal isFile As Boolean)
        dir = GetStringFromVar(dir) : pattern = GetStringFromVar(pattern)
        If pattern = "" Then pattern = "*"
        If Not IO.Directory.Exists(dir) Then DispContant("目录不存在:" & dir, False) : Exit Sub
        Dim r() As String = If(isFile, IO.Directory.GetFiles(dir, pattern), IO.Directory.GetDirectories(dir, pattern))
        Array.Sort(r)
        ShowSym(r, 0)
    End Sub
    ''' <summary>
    ''' Files under dir (pattern, default all; "1" in the last place includes subdirectories)
    ''' whose text contains the given text.
    ''' </summary>
    Private Sub DirectorySearchText(ByVal dir As String, ByVal text As String, ByVal pattern As String, ByVal subDir As String)
        dir = GetStringFromVar(dir) : text = GetStringFromVar(text) : pattern = GetStringFromVar(pattern)
        If pattern = "" Then pattern = "*"
        If Not IO.Directory.Exists(dir) Then DispContant("目录不存在:" & dir, False) : Exit Sub
        Dim opt As IO.SearchOption = If(getSymMatrix(subDir) = "1", IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly)
        Dim r As New List(Of String)
        For Each f As String In IO.Directory.GetFiles(dir, pattern, opt)
            Try
                If IO.File.ReadAllText(f).Contains(text) Then r.Add(f)
            Catch ex As Exception
            End Try
        Next
        r.Sort()
        ShowSym(r, 0)
    End Sub
    ''' <summary>
    ''' Files under dir whose name matches the pattern; then optional: "1" to search subdirectories,
    ''' minimum and maximum size in bytes.
    ''' </summary>
    Private Sub FileSearch(ByVal dir As String, ByVal pattern As String, ByVal subDir As String, ByVal minS As String, ByVal maxS As String)
        dir = GetStringFromVar(dir) : pattern = GetStringFromVar(pattern)
        If pattern = "" Then pattern = "*"
        If Not IO.Directory.Exists(dir) Then DispContant("目录不存在:" & dir, False) : Exit Sub
        Dim lo As Double = 0, hi As Double = Double.MaxValue
        If minS <> "" AndAlso G2Dbl(minS, 4, lo) = False Then Exit Sub
        If maxS <> "" AndAlso G2Dbl(maxS, 5, hi) = False Then Exit Sub
        Dim opt As IO.SearchOption = If(getSymMatrix(subDir) = "1", IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly)
        Dim r As New List(Of String)
        For Each f As String In IO.Directory.GetFiles(dir, pattern, opt)
            Dim l As Long = New IO.FileInfo(f).Length
            If l >= lo AndAlso l <= hi Then r.Add(f)
        Next
        r.Sort()
        ShowSym(r, 0)
    End Sub
    ''' <summary>
    ''' Time of a file or directory: type 1 (default) creation, 2 last write, 3 last access.
    ''' </summary>
    Private Sub GetTimeFun(ByVal path As String, ByVal tp As String, ByVal isFile As Boolean)
        path = GetStringFromVar(path)
        If If(isFile, Not IO.File.Exists(path), Not IO.Directory.Exists(path)) Then DispContant("不存在:" & path, False) : Exit Sub
        Dim t As Integer = 1
        If tp <> "" AndAlso GetIntFromVar(tp, t, 2, 1, 3) = False Then Exit Sub
        Dim d As Date
        Select Case t
            Case 1 : d = If(isFile, IO.File.GetCreationTime(path), IO.Directory.GetCreationTime(path))
            Case 2 : d = If(isFile, IO.File.GetLastWriteTime(path), IO.Directory.GetLastWriteTime(path))
            Case Else : d = If(isFile, IO.File.GetLastAccessTime(path), IO.Directory.GetLastAccessTime(path))
        End Select
        G2ShowStr(d.ToString("yyyy-MM-dd HH:mm:ss"), Names(0))
    End Sub
    Private Sub SetTimeFun(ByVal path As String, ByVal time As String, ByVal tp As String, ByVal isFile As Boolean)
        path = GetStringFromVar(path)
        If If(isFile, Not IO.File.Exists(path), Not IO.Directory.Exists(path)) Then DispContant("不存在:" & path, False) : Exit Sub
        Dim d As Date
        If Not Date.TryParse(GetStringFromVar(time), d) Then DispContant("第2个参数不是时间", False) : Exit Sub
        Dim t As Integer = 1
        If tp <> "" AndAlso GetIntFromVar(tp, t, 3, 1, 3) = False Then Exit Sub
        Select Case t
            Case 1 : If isFile Then IO.File.SetCreationTime(path, d) Else IO.Directory.SetCreationTime(path, d)
            Case 2 : If isFile Then IO.File.SetLastWriteTime(path, d) Else IO.Directory.SetLastWriteTime(path, d)
            Case Else : If isFile Then IO.File.SetLastAccessTime(path, d) Else IO.Directory.SetLastAccessTime(path, d)
        End Select
    End Sub
    ''' <summary>
    ''' Two-path operations: 0 move/rename file, 1 copy file, 2 move/rename directory, 4 copy
    ''' directory, 5 compare two files (1 when equal).
    ''' </summary>
    Private Sub API_Fun(ByVal a As String, ByVal b As String, ByVal code As Integer)
        a = GetStringFromVar(a) : b = GetStringFromVar(b)
        Try
            Select Case code
                Case 0 : IO.File.Move(a, b)
                Case 1 : IO.File.Copy(a, b, True)
                Case 2 : IO.Directory.Move(a, b)
                Case 4 : My.Computer.FileSystem.CopyDirectory(a, b, True)
                Case 5 : ShowMatrix(IO.File.ReadAllBytes(a).SequenceEqual(IO.File.ReadAllBytes(b)), 0)
            End Select
        Catch ex As Exception
            DispContant("操作失败:" & ex.Message, False)
        End Try
    End Sub
    Private Sub FileIsExit(ByVal f As String)
        ShowMatrix(IO.File.Exists(GetStringFromVar(f)), 0)
    End Sub
    ''' <summary>
    ''' Reads a text file into a symbol variable, one item per line.
    ''' </summary>
    Private Sub FileRead(ByVal f As String, ByVal name As String)
        f = GetStringFromVar(f)
        If Not IO.File.Exists(f) Then DispContant("文件不存在:" & f, False) : Exit Sub
        Dim i As Integer = SymIndex(name)
        SymValue_.Item(i).ArryValue = New ArrayList(IO.File.ReadAllLines(f))
        DispSymVector(i)
    End Sub
    ''' <summary>
    ''' Writes a variable to a file: a matrix as tab-separated rows, a symbol variable one item per
    ''' line. Without a file name the variable's name with .txt is used.
    ''' </summary>
    Private Sub FileWrite(ByVal v As String, ByVal f As String, ByVal name As String)
        f = GetStringFromVar(f)
        If f = "" Then f = v & ".txt"
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer = GetMathIndex(v)
        If i <> -1 Then
            Dim k(,) As Double = Math1(i).K1
            For r As Integer = 0 To k.GetLength(0) - 1
                Dim row(k.GetLength(1) - 1) As String
                For c As Integer = 0 To k.GetLength(1) - 1 : row(c) = k(r, c).ToString("R") : Next
                sb.AppendLine(String.Join(vbTab, row))
            Next
        ElseIf GetSymIndex(v) <> -1 Then
            For Each s As Object In SymValue_.Item(GetSymIndex(v)).ArryValue : sb.AppendLine(s.ToString) : Next
        Else
            DispContant("变量" & v & "不存在", False) : Exit Sub
        End If
        Try
            IO.File.WriteAllText(f, sb.ToString)
            G2ShowStr(IO.Path.GetFullPath(f), name)
        Catch ex As Exception
            DispContant("写出失败:" & ex.Message, False)
        End Try
    End Sub
    ''' <summary>
    ''' Appends the text of every file in the list (symbol vector or ';'-separated) into one file.
    ''' </summary>
    Private Sub FileTxtMerge(ByVal files As String, ByVal outF As String)
        Dim lst As New List(Of String)
        Dim i As Integer = GetSymIndex(files)
        If i <> -1 Then
            For Each s As Object In SymValue_.Item(i).ArryValue : lst.Add(s.ToString) : Next
        Else
            lst.AddRange(files.Split(";"c))
        End If
        outF = GetStringFromVar(outF)
        Dim sb As New System.Text.StringBuilder
        For Each f As String In lst
            If Not IO.File.Exists(f) Then DispContant("文件不存在:" & f, False) : Exit Sub
            Dim t As String = IO.File.ReadAllText(f)
            sb.Append(t)
            If Not t.EndsWith(vbLf) Then sb.AppendLine()
        Next
        IO.File.WriteAllText(outF, sb.ToString)
        ShowMatrix(CDbl(lst.Count), 0)
    End Sub
    ''' <summary>
    ''' Hash of a file: 1 MD5, 2 SHA1, 3 SHA256, 4 SHA384, 5 SHA512, as lowercase hex.
    ''' </summary>
    Private Sub Hash(ByVal f As String, ByVal tp As String, ByVal name As String)
        f = GetStringFromVar(f)
        If Not IO.File.Exists(f) Then DispContant("文件不存在:" & f, False) : Exit Sub
        Dim t As Integer
        If GetIntFromVar(tp, t, 2, 1, 5) = False Then Exit Sub
        Dim h As Security.Cryptography.HashAlgorithm
        Select Case t
            Case 1 : h = Security.Cryptography.MD5.Create
            Case 2 : h = Security.Cryptography.SHA1.Create
            Case 3 : h = Security.Cryptography.SHA256.Create
            Case 4 : h = Security.Cryptography.SHA384.Create
            Case Else : h = Security.Cryptography.SHA512.Create
        End Select
        Dim b() As Byte = h.ComputeHash(IO.File.ReadAllBytes(f))
        G2ShowStr(BitConverter.ToString(b).Replace("-", "").ToLower, name)
    End Sub
#End Region

#Region "Case_f: fractions and fuzzy sets"
    Private Function G2Frac(ByVal s As String, ByVal k As Integer, ByRef f As ClassFraction) As Boolean
        Dim obj As Object = Nothing
        If GetObjFromVar(s, obj, "ClassFraction") Then f = obj : Return True
        Dim v As Long
        If Long.TryParse(getSymMatrix(s), v) Then f = New ClassFraction(v) : Return True
        DispContant("第" & k.ToString & "个参数不是分数", False)
        Return False
    End Function
    ''' <summary>
    ''' A fraction from a numerator and denominator (integer texts); one argument may be "a/b" or
    ''' an integer.
    ''' </summary>
    Private Sub FractionCreate(ByVal a As String, ByVal b As String)
        a = getSymMatrix(a).Trim : b = getSymMatrix(b).Trim
        If b = "" Then
            If a.Contains("/") Then b = a.Substring(a.IndexOf("/") + 1) : a = a.Substring(0, a.IndexOf("/")) Else b = "1"
        End If
        Dim t As System.Numerics.BigInteger
        If Not System.Numerics.BigInteger.TryParse(a, t) Then DispContant("第1个参数有误", False) : Exit Sub
        If Not System.Numerics.BigInteger.TryParse(b, t) OrElse t.IsZero Then DispContant("第2个参数有误", False) : Exit Sub
        ShowObject(New ClassFraction(a, b), 0)
    End Sub
    Private Sub FractionToString(ByVal s As String)
        Dim f As ClassFraction = Nothing
        If G2Frac(s, 1, f) = False Then Exit Sub
        G2ShowStr(f.ToString, Names(0))
    End Sub
    Private Sub FractionToFloat(ByVal s As String, ByVal np As String)
        Dim f As ClassFraction = Nothing, n As Integer = 100
        If G2Frac(s, 1, f) = False Then Exit Sub
        If np <> "" AndAlso GetIntFromVar(np, n, 2, 1, 100000) = False Then Exit Sub
        G2ShowStr(ModuleHighPrecision.FractionToFloat(f, n), Names(0))
    End Sub
    Private Sub FractionInvSum(ByVal s As String)
        Dim x() As Double = Nothing
        If G2Vec(s, 1, x) = False Then Exit Sub
        ShowObject(ModuleHighPrecision.FractionInvSum(x), 0)
    End Sub
    Private Sub FractionFun1(ByVal s As String, ByVal t As FractionFun_E)
        Dim f As ClassFraction = Nothing
        If G2Frac(s, 1, f) = False Then Exit Sub
        Dim num, den As Long
        Select Case t
            Case FractionFun_E.Abs_E : ShowObject(ModuleHighPrecision.FractionAbs(f), 0)
            Case FractionFun_E.Inverse_E : ShowObject(ModuleHighPrecision.FractionInverse(f), 0)
            Case FractionFun_E.Not_E : ShowObject(-f, 0)
            Case FractionFun_E.Copy_E : ShowObject(f + New ClassFraction(0L), 0)
            Case FractionFun_E.Numerator_E, FractionFun_E.Denominator_E
                fraction_data(f.Ptr, num, den)
                ShowMatrix(CDbl(If(t = FractionFun_E.Numerator_E, num, den)), 0)
        End Select
    End Sub
    Private Sub FractionFun2(ByVal a As String, ByVal b As String, ByVal t As FractionFun_E)
        Dim x As ClassFraction = Nothing, y As ClassFraction = Nothing
        If G2Frac(a, 1, x) = False OrElse G2Frac(b, 2, y) = False Then Exit Sub
        Select Case t
            Case FractionFun_E.Add_E : ShowObject(x + y, 0)
            Case FractionFun_E.Sub_E : ShowObject(x - y, 0)
            Case FractionFun_E.Mul_E : ShowObject(x * y, 0)
            Case FractionFun_E.Div_E : ShowObject(x / y, 0)
            Case FractionFun_E.Mod_E : ShowObject(ModuleHighPrecision.FractionMod(x, y), 0)
            Case FractionFun_E.GCD_E : ShowObject(ModuleHighPrecision.FractionGCD(x, y), 0)
            Case FractionFun_E.LCM_E : ShowObject(ModuleHighPrecision.FractionLCM(x, y), 0)
            Case FractionFun_E.Quotient_E : ShowObject(ModuleHighPrecision.FractionQuotient(x, y), 0)
            Case FractionFun_E.Compare_E : ShowMatrix(CDbl(fraction_compare(x.Ptr, y.Ptr)), 0)
        End Select
    End Sub
    ''' <summary>
    ''' Fraction with an integer: power, adding the integer in place, and the factorial quotient
    ''' of the two integers.
    ''' </summary>
    Private Sub FractionFun3(ByVal a As String, ByVal b As String, ByVal t As FractionFun_E)
        Dim v As Double
        If G2Dbl(b, 2, v) = False Then Exit Sub
        Dim k As Long = CLng(v)
        If t = FractionFun_E.Factorial_E Then
            Dim x As Double
            If G2Dbl(a, 1, x) = False Then Exit Sub
            ShowObject(ModuleHighPrecision.FractionFactorial(CLng(x), k), 0)
            Exit Sub
        End If
        Dim f As ClassFraction = Nothing
        If G2Frac(a, 1, f) = False Then Exit Sub
        If t = FractionFun_E.Pow_E Then
            ShowObject(f ^ k, 0)
        Else
            ModuleHighPrecision.FractionSelfAdd(f, k)
            ShowObject(f, 0)
        End If
    End Sub
    ''' <summary>
    ''' One fuzzy set (membership vector): 0 height (is normal: max = 1 gives 1), 1 support
    ''' (membership > 0 as 0/1), 2 complement 1 - a.
    ''' </summary>
    Private Sub FzFunction1(ByVal s As String, ByVal code As Integer)
        Dim a(,) As Double = Nothing
        If G2Mat(s, 1, a) = False Then Exit Sub
        If Not G2FzOk(a, 1) Then Exit Sub
        Dim r(,) As Double = a.Clone
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1
                Select Case code
                    Case 1 : r(i, j) = If(a(i, j) > 0, 1, 0)
                    Case 2 : r(i, j) = 1 - a(i, j)
                End Select
            Next
        Next
        If code = 0 Then ShowMatrix(a.Cast(Of Double).Max = 1, 0) Else ShowMatrix(r, 0)
    End Sub
    Private Function G2FzOk(ByVal a(,) As Double, ByVal k As Integer) As Boolean
        For Each v As Double In a
            If v < 0 Or v > 1 Then DispContant("第" & k.ToString & "个参数的隶属度必须在[0,1]之间", False) : Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Two fuzzy matrices: 2 intersection (min), 3 union (max), 4 max-min composition,
    ''' 6 solve the fuzzy relation equation x o a = b for its greatest solution.
    ''' </summary>
    Private Sub FzFunction2(ByVal sa As String, ByVal sb As String, ByVal code As Integer)
        Dim a(,) As Double = Nothing, b(,) As Double = Nothing
        If G2Mat(sa, 1, a) = False OrElse G2Mat(sb, 2, b) = False Then Exit Sub
        If Not G2FzOk(a, 1) OrElse Not G2FzOk(b, 2) Then Exit Sub
        Dim m As Integer = a.GetLength(0), n As Integer = a.GetLength(1)
        Select Case code
            Case 2, 3
                If m <> b.GetLength(0) Or n <> b.GetLength(1) Then DispContant("第1,2个参数维度不一致", False) : Exit Sub
                Dim r(m - 1, n - 1) As Double
                For i As Integer = 0 To m - 1
                    For j As Integer = 0 To n - 1 : r(i, j) = If(code = 2, Math.Min(a(i, j), b(i, j)), Math.Max(a(i, j), b(i, j))) : Next
                Next
                ShowMatrix(r, 0)
            Case 4
                If n <> b.GetLength(0) Then DispContant("第1个参数的列数与第2个参数的行数不一致", False) : Exit Sub
                Dim p As Integer = b.GetLength(1)
                Dim r(m - 1, p - 1) As Double
                For i As Integer = 0 To m - 1
                    For j As Integer = 0 To p - 1
                        For k As Integer = 0 To n - 1 : r(i, j) = Math.Max(r(i, j), Math.Min(a(i, k), b(k, j))) : Next
                    Next
                Next
                ShowMatrix(r, 0)
            Case 6
                ' x (1 x m) o a (m x n) = b (1 x n): greatest solution x_i = min_j (a_ij alpha b_j).
                If b.Length <> n Then DispContant("第2个参数的元素个数应与第1个参数的列数一致", False) : Exit Sub
                Dim bv() As Double = CopyArry2DTo1D(b)
                Dim x(0, m - 1) As Double
                For i As Integer = 0 To m - 1
                    x(0, i) = 1
                    For j As Integer = 0 To n - 1
                        If a(i, j) > bv(j) Then x(0, i) = Math.Min(x(0, i), bv(j))
                    Next
                Next
                ' Check that the greatest candidate really solves the equation.
                For j As Integer = 0 To n - 1
                    Dim v As Double = 0
                    For i As Integer = 0 To m - 1 : v = Math.Max(v, Math.Min(x(0, i), a(i, j))) : Next
                    If Math.Abs(v - bv(j)) > 1.0E-12 Then DispContant("方程无解", False) : Exit Sub
                Next
                ShowMatrix(x, 0)
        End Select
    End Sub
    ''' <summary>
    ''' Lambda cut: 1 where the membership is at least lambda, else 0.
    ''' </summary>
    Private Sub FzCut(ByVal s As String, ByVal sl As String)
        Dim a(,) As Double = Nothing, l As Double
        If G2Mat(s, 1, a) = False OrElse G2Dbl(sl, 2, l) = False Then Exit Sub
        If l < 0 Or l > 1 Then DispContant("第2个参数必须在[0,1]之间", False) : Exit Sub
        Dim r(a.GetLength(0) - 1, a.GetLength(1) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1 : r(i, j) = If(a(i, j) >= l, 1, 0) : Next
        Next
        ShowMatrix(r, 0)
    End Sub
    ''' <summary>
    ''' Grey forecast GM(1,1) of a positive series: fitted values plus the next value in name, the
    ''' parameters a, b in Names(1).
    ''' </summary>
    Private Sub GrayForecast(ByVal s As String, ByVal name As String)
        Dim x() As Double = Nothing
        If G2Vec(s, 1, x) = False Then Exit Sub
        Dim n As Integer = x.Length
        If n < 4 Then DispContant("数据至少需要4个点", False) : Exit Sub
        Dim x1(n - 1) As Double
        x1(0) = x(0)
        For i As Integer = 1 To n - 1 : x1(i) = x1(i - 1) + x(i) : Next
        ' Least squares of x(k) = -a z(k) + b with z the mean of neighbouring accumulations.
        Dim szz, sz, sy, szy As Double
        For k As Integer = 1 To n - 1
            Dim z As Double = (x1(k) + x1(k - 1)) / 2
            szz += z * z : sz += z : sy += x(k) : szy += z * x(k)
        Next
        Dim m As Integer = n - 1
        Dim det As Double = m * szz - sz * sz
        Dim a As Double = -(m * szy - sz * sy) / det
        Dim b As Double = (szz * sy - sz * szy) / det
        Dim f(n) As Double
        f(0) = x(0)
        For k As Integer = 1 To n
            f(k) = (x(0) - b / a) * Math.Exp(-a * k) * (1 - Math.Exp(a))
        Next
        ShowMatrix(f, 0)
        ShowMatrix(New Double() {a, b}, 1)
    End Sub
#End Region

#Region "Case_g / Case_l"
    ''' <summary>
    ''' Vertices of a regular polygon with n sides, circumradius r (default 10), centre (x0, y0):
    ''' x in Names(0), y in Names(1).
    ''' </summary>
    Private Sub GetRegularPolygonXY(ByVal sn As String, ByVal sr As String, ByVal sx As String, ByVal sy As String)
        Dim n As Integer, r, x0, y0 As Double
        If GetIntFromVar(sn, n, 1, 3, 1000000) = False Then Exit Sub
        If G2Dbl(sr, 2, r) = False OrElse G2Dbl(sx, 3, x0) = False OrElse G2Dbl(sy, 4, y0) = False Then Exit Sub
        Dim x(n - 1), y(n - 1) As Double
        For i As Integer = 0 To n - 1
            x(i) = x0 + r * Math.Cos(2 * Math.PI * i / n)
            y(i) = y0 + r * Math.Sin(2 * Math.PI * i / n)
        Next
        ShowMatrix(x, 0)
        ShowMatrix(y, 1)
    End Sub
    ''' <summary>
    ''' Element (i, j) of a matrix, 1-based.
    ''' </summary>
    Private Sub GetValue(ByVal s As String, ByVal si As String, ByVal sj As String)
        Dim a(,) As Double = Nothing, i, j As Integer
        If G2Mat(s, 1, a) = False Then Exit Sub
        If GetIntFromVar(si, i, 2, 1, a.GetLength(0)) = False OrElse GetIntFromVar(sj, j, 3, 1, a.GetLength(1)) = False Then Exit Sub
        ShowMatrix(a(i - 1, j - 1), 0)
    End Sub
    ''' <summary>
    ''' Column (or row) idx of a matrix, 1-based.
    ''' </summary>
    Private Sub GetDataByCol(ByVal s As String, ByVal si As String)
        Dim a(,) As Double = Nothing, i As Integer
        If G2Mat(s, 1, a) = False OrElse GetIntFromVar(si, i, 2, 1, a.GetLength(1)) = False Then Exit Sub
        Dim r(a.GetLength(0) - 1, 0) As Double
        For k As Integer = 0 To a.GetLength(0) - 1 : r(k, 0) = a(k, i - 1) : Next
        ShowMatrix(r, 0)
    End Sub
    Private Sub GetDataByRow(ByVal s As String, ByVal si As String)
        Dim a(,) As Double = Nothing, i As Integer
        If G2Mat(s, 1, a) = False OrElse GetIntFromVar(si, i, 2, 1, a.GetLength(0)) = False Then Exit Sub
        Dim r(0, a.GetLength(1) - 1) As Double
        For k As Integer = 0 To a.GetLength(1) - 1 : r(0, k) = a(i - 1, k) : Next
        ShowMatrix(r, 0)
    End Sub
    ''' <summary>
    ''' getrow/getcol: from row (column) start, count rows (columns), taking every step-th one.
    ''' </summary>
    Private Sub GetRowCol(ByVal s As String, ByVal sStart As String, ByVal sCount As String, ByVal sStep As String, ByVal name As String, ByVal isRow As Boolean)
        Dim a(,) As Double = Nothing, st, cnt, stp As Integer
        If G2Mat(s, 1, a) = False Then Exit Sub
        Dim lim As Integer = If(isRow, a.GetLength(0), a.GetLength(1))
        If GetIntFromVar(sStart, st, 2, 1, lim) = False OrElse GetIntFromVar(sCount, cnt, 3, 1, lim) = False OrElse GetIntFromVar(sStep, stp, 4, 1, lim) = False Then Exit Sub
        Dim idx As New List(Of Integer)
        For k As Integer = st - 1 To lim - 1 Step stp
            If idx.Count = cnt Then Exit For
            idx.Add(k)
        Next
        Dim other As Integer = If(isRow, a.GetLength(1), a.GetLength(0))
        Dim r(,) As Double
        If isRow Then ReDim r(idx.Count - 1, other - 1) Else ReDim r(other - 1, idx.Count - 1)
        For p As Integer = 0 To idx.Count - 1
            For q As Integer = 0 To other - 1
                If isRow Then r(p, q) = a(idx(p), q) Else r(q, p) = a(q, idx(p))
            Next
        Next
        ShowMatrix(r, name)
    End Sub
    ''' <summary>
    ''' LDL^T of a symmetric matrix: L (unit lower) in Names(0), D (diagonal) in Names(1).
    ''' </summary>
    Private Sub LDLT(ByVal s As String)
        Dim a(,) As Double = Nothing
        If G2Mat(s, 1, a) = False Then Exit Sub
        Dim n As Integer = a.GetLength(0)
        If n <> a.GetLength(1) Then DispContant("LDLT只接受方阵", False) : Exit Sub
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To i - 1
                If Math.Abs(a(i, j) - a(j, i)) > 1.0E-12 * (1 + Math.Abs(a(i, j))) Then DispContant("LDLT只接受对称矩阵", False) : Exit Sub
            Next
        Next
        Dim L(n - 1, n - 1), D(n - 1, n - 1) As Double
        For j As Integer = 0 To n - 1
            Dim dj As Double = a(j, j)
            For k As Integer = 0 To j - 1 : dj -= L(j, k) * L(j, k) * D(k, k) : Next
            If dj = 0 Then DispContant("矩阵不能进行LDLT分解", False) : Exit Sub
            D(j, j) = dj : L(j, j) = 1
            For i As Integer = j + 1 To n - 1
                Dim v As Double = a(i, j)
                For k As Integer = 0 To j - 1 : v -= L(i, k) * L(j, k) * D(k, k) : Next
                L(i, j) = v / dj
            Next
        Next
        ShowMatrix(L, 0)
        ShowMatrix(D, 1)
    End Sub
    ''' <summary>
    ''' Linear regression y = a + b x: [a b] in Names(0), r^2 in Names(1).
    ''' </summary>
    Private Sub linreg(ByVal sx As String, ByVal sy As String)
        Dim x() As Double = Nothing, y() As Double = Nothing
        If G2Vec(sx, 1, x) = False OrElse G2Vec(sy, 2, y) = False Then Exit Sub
        If x.Length <> y.Length Or x.Length < 2 Then DispContant("第1,2个参数维度不一致或数据太少", False) : Exit Sub
        Dim mx As Double = x.Average, my As Double = y.Average, sxx, sxy, syy As Double
        For i As Integer = 0 To x.Length - 1
            sxx += (x(i) - mx) ^ 2 : sxy += (x(i) - mx) * (y(i) - my) : syy += (y(i) - my) ^ 2
        Next
        If sxx = 0 Then DispContant("x数据不能全部相同", False) : Exit Sub
        Dim b As Double = sxy / sxx
        ShowMatrix(New Double() {my - b * mx, b}, 0)
        ShowMatrix(If(syy = 0, 1.0, sxy * sxy / (sxx * syy)), 1)
    End Sub
    ''' <summary>
    ''' Loan of money at the monthly rate over n months: equal instalments (True) or equal
    ''' principal (False). Monthly payments in Names(0), total interest in Names(1).
    ''' </summary>
    Private Sub LendingLoan(ByVal sm As String, ByVal sr As String, ByVal sn As String, ByVal equalPay As Boolean)
        Dim p, r As Double, n As Integer
        If G2Dbl(sm, 1, p) = False OrElse G2Dbl(sr, 2, r) = False Then Exit Sub
        If GetIntFromVar(sn, n, 3, 1, 100000) = False Then Exit Sub
        If p <= 0 Or r < 0 Then DispContant("本金必须大于0,利率不能小于0", False) : Exit Sub
        Dim pay(n - 1) As Double
        For k As Integer = 0 To n - 1
            If equalPay Then
                pay(k) = If(r = 0, p / n, p * r * (1 + r) ^ n / ((1 + r) ^ n - 1))
            Else
                pay(k) = p / n + (p - k * p / n) * r
            End If
        Next
        ShowMatrix(pay, 0)
        ShowMatrix(pay.Sum - p, 1)
    End Sub
#End Region

#Region "Case_d / Case_f / Case_g: drawing, maxima, times"
    ''' <summary>
    ''' A bitmap: an image file, or width, height (default = width) and background colour name.
    ''' </summary>
    Private Sub DrawCreateBit(ByVal sw As String, ByVal sh As String, ByVal sc As String)
        Dim f As String = GetStringFromVar(sw)
        If IO.File.Exists(f) Then ShowObject(New Bitmap(f), 0) : Exit Sub
        Dim w, h As Integer
        If GetIntFromVar(sw, w, 1, 1, 20000) = False Then Exit Sub
        h = w
        If sh <> "" AndAlso GetIntFromVar(sh, h, 2, 1, 20000) = False Then Exit Sub
        Dim b As New Bitmap(w, h)
        If sc <> "" Then
            Dim c As Color = Color.FromName(GetStringFromVar(sc))
            If Not c.IsKnownColor Then DispContant("无法识别的颜色:" & sc, False) : Exit Sub
            Using g As Graphics = Graphics.FromImage(b)
                g.Clear(c)
            End Using
        End If
        ShowObject(b, 0)
    End Sub
    ''' <summary>
    ''' A pen of the named colour (default black) and width (default 1).
    ''' </summary>
    Private Sub DrawCreatePen(ByVal sc As String, ByVal sw As String)
        Dim c As Color = Color.Black, w As Double = 1
        If sc <> "" Then
            c = Color.FromName(GetStringFromVar(sc))
            If Not c.IsKnownColor Then DispContant("无法识别的颜色:" & sc, False) : Exit Sub
        End If
        If sw <> "" AndAlso G2Dbl(sw, 2, w) = False Then Exit Sub
        If w <= 0 Then DispContant("画笔宽度必须大于0", False) : Exit Sub
        ShowObject(New Pen(c, CSng(w)), 0)
    End Sub
    ''' <summary>
    ''' Draws text on a bitmap or graphics object: object, text, x, then y (default 0), font size
    ''' (default 12), colour name (default black), font name (default the window's font).
    ''' </summary>
    Private Sub DrawString(ByVal so As String, ByVal st As String, ByVal sx As String, ByVal sy As String, ByVal ss As String, ByVal sc As String, ByVal sf As String)
        Dim i As Integer = GetObjIndex(so)
        If i = -1 Then DispContant("第1个参数不是图像对象", False) : Exit Sub
        Dim g As Graphics
        If TypeOf ObjVar_(i).Value Is Image Then
            g = Graphics.FromImage(ObjVar_(i).Value)
        ElseIf TypeOf ObjVar_(i).Value Is Graphics Then
            g = ObjVar_(i).Value
        Else
            DispContant("第1个参数不是图像对象", False) : Exit Sub
        End If
        Dim x, y As Double, size As Double = 12
        If G2Dbl(sx, 3, x) = False Then Exit Sub
        If sy <> "" AndAlso G2Dbl(sy, 4, y) = False Then Exit Sub
        If ss <> "" AndAlso G2Dbl(ss, 5, size) = False Then Exit Sub
        Dim c As Color = Color.Black
        If sc <> "" Then c = Color.FromName(GetStringFromVar(sc))
        Dim fn As String = If(sf = "", Me.Font.FontFamily.Name, GetStringFromVar(sf))
        Using ft As New Font(fn, CSng(size)), br As New SolidBrush(c)
            g.DrawString(GetStringFromVar(st), ft, br, CSng(x), CSng(y))
        End Using
        If TypeOf ObjVar_(i).Value Is Image Then g.Dispose()
        DispObj(i, False)
    End Sub
    ''' <summary>
    ''' 1-based column of the largest element of each row.
    ''' </summary>
    Private Sub FindMaxIndexByRow(ByVal s As String)
        Dim a(,) As Double = Nothing
        If G2Mat(s, 1, a) = False Then Exit Sub
        Dim r(a.GetLength(0) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            Dim best As Integer = 0
            For j As Integer = 1 To a.GetLength(1) - 1
                If a(i, j) > a(i, best) Then best = j
            Next
            r(i) = best + 1
        Next
        ShowMatrix(r, 0)
    End Sub
    ''' <summary>
    ''' The time given by second, minute, hour, day, month and year, written with the format fmt
    ''' (a .NET date format, default "yyyy-MM-dd HH:mm:ss").
    ''' </summary>
    Private Sub GetTimeStr(ByVal fmt As String, ByVal ss As String, ByVal smi As String, ByVal sh As String, ByVal sd As String, ByVal smo As String, ByVal sy As String)
        Dim v(5) As Integer, s() As String = {ss, smi, sh, sd, smo, sy}
        For k As Integer = 0 To 5
            If GetIntFromVar(s(k), v(k), k + 2, 0, 9999) = False Then Exit Sub
        Next
        fmt = GetStringFromVar(fmt)
        If fmt = "" Then fmt = "yyyy-MM-dd HH:mm:ss"
        Try
            Dim d As New Date(v(5), v(4), v(3), v(2), v(1), v(0))
            G2ShowStr(d.ToString(fmt), Names(0))
        Catch ex As Exception
            DispContant("时间有误:" & ex.Message, False)
        End Try
    End Sub
#End Region

End Class
