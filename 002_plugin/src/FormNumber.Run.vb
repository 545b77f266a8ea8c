' Script commands that look up named matrix (Math1), string (SymValue_) and object (ObjVar_)
' variables, compute a result and hand it back through ShowMatrix, ShowSym or ShowObject with an
' output slot index, or report an error text through DispContant. Arguments arrive as strings that
' may be literals or variable names, and are resolved through getSymMatrix or GetSymIndex before
' parsing. The wavelet commands work on a ClassWavelet1D chain linked by nextLayer and upLayer.
' Wavelet1D_DataClean builds the chain, decomposes it downward, thresholds it and rebuilds it
' upward, while Wavelet1DSetParameter edits the filters or data of an existing chain. The
' remaining commands cover convolution, trend removal and restoration, atan2, column intersection,
' parsing text into a matrix, range mapping, and PDF export and page counting, which first require
' itextsharp.dll in the plugin folder.
Partial Public Class FormNumber
    Inherits Form

#Region "******************声明变量和函数******************"

#End Region

#Region "*************************小波函数*****************************"

    ''' <summary>
    ''' 设置一维离散小波的参数
    ''' </summary>
    ''' <param name="wave">一维小波对象</param>
    ''' <param name="filter">滤波器参数</param>
    ''' <param name="deep">指定层数(可选,若不指定,则设置所有层数)</param>
    ''' <param name="type">
    ''' 指定小波参数的类型(可选,默认为低通分解滤波器组)
    ''' 0:低通分解滤波器组
    ''' 1:高通分解滤波器组
    ''' 2:低通重构滤波器组
    ''' 3:高通重构滤波器组
    ''' </param>
    ''' 2017.12.20
    Private Sub Wavelet1DSetParameter(ByVal wave As String, ByVal filter As String, _
                                      ByVal deep As String, ByVal type As Byte)
        ' objflag starts at 0 and becomes 1 only when a layer was written, or found for types 8
        ' and 16. It is reported through ObjSetFlag at the end even when the object lookup, the
        ' deep conversion or the filter lookup fails.
        Dim objflag As Integer = 0
        Dim ws As ClassWavelet1D
        Dim ix As Integer = GetObjIndex(wave)
        If ix <> -1 Then
            Try
                Dim ideep As Integer = -1
                ' ws starts at the head of the layer chain, and the loops below advance only this
                ' local reference.
                ws = ObjVar_(ix).Value
                '小波滤波器
                deep = getSymMatrix(deep)
                ' An empty deep leaves ideep at -1, and in cases 0 to 3 that value selects the
                ' branch that writes to every layer instead of one.
                If deep <> "" Then
                    ' A non-numeric deep reports failure and changes no layer; only an empty
                    ' deep keeps -1.
                    If Integer.TryParse(deep, ideep) = False Then
                        Exit Try
                    End If
                End If
                ' filter must name a matrix variable. Otherwise nothing is changed and the flag
                ' stays 0. The matrix is flattened into y whatever its shape.
                Dim ixMath As Integer = GetMathIndex(filter)
                If ixMath <> -1 Then
                    Dim y() As Double = CopyArry2DTo1D(Math1(ixMath).K1)
                    ' Types 0 to 3 choose which filter array receives y. Any other value falls
                    ' into Case Else, where 8 targets lowData and 16 targets highData of a single
                    ' layer.
                    Select Case type
                        Case 0
                            ' With no layer given, every layer from the head to the tail gets a
                            ' copy of y. For example, a chain with deep 0, 1 and 2 has all three
                            ' updated.
                            If -1 = ideep Then
                                objflag = 1
                                Do While ws IsNot Nothing
                                    Run_Function.CopyArry(y, ws.decParameterLow)
                                    ws = ws.nextLayer
                                Loop
                            Else
                                ' With a layer given, the chain is walked until deep matches, and
                                ' only that first match is written. If no layer has that deep,
                                ' objflag stays 0.
                                Do While ws IsNot Nothing
                                    If ws.deep = ideep Then
                                        objflag = 1
                                        Run_Function.CopyArry(y, ws.decParameterLow)
                                        Exit Do
                                    Else
                                        ws = ws.nextLayer
                                    End If
                                Loop
                            End If
                        Case 1
                            If -1 = ideep Then
                                objflag = 1
                                Do While ws IsNot Nothing
                                    Run_Function.CopyArry(y, ws.decParameterHigh)
                                    ws = ws.nextLayer
                                Loop
                            Else
                                Do While ws IsNot Nothing
                                    If ws.deep = ideep Then
                                        objflag = 1
                                        Run_Function.CopyArry(y, ws.decParameterHigh)
                                        Exit Do
                                    Else
                                        ws = ws.nextLayer
                                    End If
                                Loop
                            End If
                        Case 2
                            If -1 = ideep Then
                                objflag = 1
                                Do While ws IsNot Nothing
                                    Run_Function.CopyArry(y, ws.rebuildParameterLow)
                                    ws = ws.nextLayer
                                Loop
                            Else
                                Do While ws IsNot Nothing
                                    If ws.deep = ideep Then
                                        objflag = 1
                                        Run_Function.CopyArry(y, ws.rebuildParameterLow)
                                        Exit Do
                                    Else
                                        ws = ws.nextLayer
                                    End If
                                Loop
                            End If
                        Case 3
                            If -1 = ideep Then
                                objflag = 1
                                Do While ws IsNot Nothing
                                    Run_Function.CopyArry(y, ws.rebuildParameterHigh)
                                    ws = ws.nextLayer
                                Loop
                            Else
                                Do While ws IsNot Nothing
                                    If ws.deep = ideep Then
                                        objflag = 1
                                        Run_Function.CopyArry(y, ws.rebuildParameterHigh)
                                        Exit Do
                                    Else
                                        ws = ws.nextLayer
                                    End If
                                Loop
                            End If
                        ' No all-layers branch exists here, so an empty deep (ideep -1) can only
                        ' match a layer whose deep is -1.
                        Case Else
                            Do While ws IsNot Nothing
                                If ws.deep = ideep Then
                                    objflag = 1
                                    Exit Do
                                Else
                                    ws = ws.nextLayer
                                End If
                            Loop
                            ' After the loop, ws still points at the matched layer. Data is
                            ' replaced only when y has the same length as the existing array. For
                            ' example, lowData of 128 with y of 128 is copied, while y of 64
                            ' resets the flag to 0.
                            If objflag = 1 Then
                                If 8 = type Then
                                    If ws.lowData.Length <> y.Length Then
                                        objflag = 0
                                    Else
                                        Run_Function.CopyArry(y, ws.lowData)
                                    End If
                                ElseIf 16 = type Then
                                    If ws.highData.Length <> y.Length Then
                                        objflag = 0
                                    Else
                                        Run_Function.CopyArry(y, ws.highData)
                                    End If
                                End If
                            End If
                    End Select
                End If
            Catch ex As Exception
            End Try
        End If
        ' Slot 0 receives 1 or 0 on every path, including when the wave name does not resolve to
        ' an object.
        ObjSetFlag(objflag, 0)
    End Sub

    ''' <summary>
    ''' 两个矩阵求卷积
    ''' </summary>
    ''' <remarks>2017.12.20</remarks>
    Private Function convolution1D(ByRef a(,) As Double, ByRef b(,) As Double) As Double(,)
        ' Both inputs are flattened, so a row or a column matrix gives the same vector.
        Dim x() As Double = CopyArry2DTo1D(a)
        Dim h() As Double = CopyArry2DTo1D(b)
        ' y starts with one element and is handed to Wavelet_Convolution to fill. Its final length
        ' sets the width of the result.
        Dim y(0) As Double
        Run_Function.Wavelet_Convolution(x, h, y)
        Dim n As Integer = y.Length - 1
        Dim Y1(0, 0) As Double
        ' The result is always a single row. For example, a y of 5 values gives a 1-by-5 matrix.
        ReDim Y1(0, n)
        For i As Integer = 0 To n
            Y1(0, i) = y(i)
        Next
        Return Y1
    End Function

    ''' <summary>
    ''' 根据小波名称，返回小波滤波器系数矩阵
    ''' </summary>
    ''' <param name="fun">参数可以是字符串或字符串变量符号</param>
    ''' 2017.12.16
    Private Sub WaveFilter(ByVal fun As String)
        ' fun may name a string variable, in which case the first element of its array value is
        ' used as the wavelet name.
        Dim ix As Integer = GetSymIndex(fun)
        If ix <> -1 Then
            fun = SymValue_(ix).ArryValue.Item(0)
        End If
        Dim f(,) As Double = Wavelet_FilterFun(fun)
        ' Wavelet_FilterFun reports an unknown name by returning a one-element array.
        If f.Length = 1 Then
            DispContant("函数名称有误", False)
            Exit Sub
        End If
        Dim DL_(0, 0) As Double
        Dim RH_(0, 0) As Double
        Dim DH_(0, 0) As Double
        Dim RL_(0, 0) As Double
        ' f has four columns, so its row count is Length\4. For example, 48 elements give 12 rows
        ' and L = 11.
        Dim L As Integer = f.Length \ 4 - 1
        ReDim DL_(L, 0)
        ReDim RH_(L, 0)
        ReDim DH_(L, 0)
        ReDim RL_(L, 0)
        For ix = 0 To L
            DL_(ix, 0) = f(ix, 0)
            RH_(ix, 0) = f(ix, 1)
            DH_(ix, 0) = f(ix, 2)
            RL_(ix, 0) = f(ix, 3)
        Next
        ' Output slot i receives column i of f as an (L+1)-by-1 column vector.
        ShowMatrix(DL_, 0)
        ShowMatrix(RH_, 1)
        ShowMatrix(DH_, 2)
        ShowMatrix(RL_, 3)
    End Sub

    ''' <summary>
    ''' 去除数据的趋势项
    ''' 返回:去除趋势项后的数据 趋势项斜率 趋势项常数项
    ''' </summary>
    ''' <param name="a">数据向量变量</param>
    ''' 2017.10.12
    Private Sub Wavelet1D_RemoveTrend(ByVal a As String)
        ' a must be a matrix variable. Strings and numbers are rejected.
        Dim ix As Integer = GetMathIndex(a)
        If ix = -1 Then
            DispContant("参数必须为矩阵变量", False)
            Exit Sub
        End If
        ' Because And does not short-circuit and both tests must fail to reject, the check accepts
        ' a single row (m = 1) or a single column (Length = m). For example, 1x10 and 10x1 pass,
        ' while 3x4 is rejected.
        If Math1(ix).m <> 1 And Math1(ix).K1.Length <> Math1(ix).m Then
            DispContant("矩阵变量维度有误", False)
            Exit Sub
        End If
        Dim x() As Double = CopyArry2DTo1D(Math1(ix).K1)
        Dim c2(0, 1) As Double
        Dim y(0) As Double
        ' The two trend coefficients are written straight into the 1x2 matrix c2, which becomes
        ' output slot 1.
        Wavelet_RemoveTrend(x, y, c2(0, 0), c2(0, 1))
        Dim y1(0, 0) As Double
        ' The source row count m is passed so that the result is laid out with as many rows as the
        ' input.
        Copy1DTo2D(y, Math1(ix).m, y1)
        ShowMatrix(y1, 0)
        ShowMatrix(c2, 1)
    End Sub

    ''' <summary>
    ''' Applies the shape check of Wavelet1D_RemoveTrend, then takes the two coefficients in the
    ''' same order as that command's slot-1 output, so that output can be passed directly as c.
    ''' </summary>
    Private Sub Wavelet1D_AddTrend(ByVal x As String, ByVal c As String)
        Dim ix As Integer = GetMathIndex(x)
        If ix = -1 Then
            DispContant("参数必须为矩阵变量", False)
            Exit Sub
        End If
        If Math1(ix).m <> 1 And Math1(ix).K1.Length <> Math1(ix).m Then
            DispContant("矩阵变量维度有误", False)
            Exit Sub
        End If
        Dim ic As Integer = GetMathIndex(c)
        ' OrElse keeps Math1(ic) from being read when c is not a matrix variable.
        If ic = -1 OrElse Math1(ic).K1.Length <> 2 Then
            DispContant("第2个参数必须为包含2个元素的矩阵变量", False)
            Exit Sub
        End If
        Dim x1() As Double = CopyArry2DTo1D(Math1(ix).K1)
        Dim x2() As Double = CopyArry2DTo1D(Math1(ic).K1)
        Dim y(0) As Double
        Wavelet_AddTrend(x1, y, x2(0), x2(1))
        Dim y1(0, 0) As Double
        Copy1DTo2D(y, Math1(ix).m, y1)
        ShowMatrix(y1, 0)
    End Sub

#End Region

#Region "************************数据处理*******************************"

    ''' <summary>
    ''' 小波数据清洗
    ''' 输入参数:基础数据 处理层数 小波类型 阈值系数
    ''' </summary>
    Private Sub Wavelet1D_DataClean(ByVal baseData As String, _
                                    ByVal numLayer As String, _
                                    ByVal filter As String, _
                                    ByVal noiseParameter As String)
        ' These defaults apply when the layer-count or threshold argument resolves to an empty
        ' string.
        Dim threshold As Double = 0.1
        Dim Layer As Integer = 3
        Dim ixM As Integer = GetMathIndex(baseData)
        If ixM = -1 Then
            DispContant("第1个参数有误", False)
            Exit Sub
        End If
        With Math1(ixM)
            'numLayer 
            numLayer = getSymMatrix(numLayer)
            If numLayer <> "" Then
                ' The layer count must be at least 1 and must keep 2^Layer within the data length,
                ' which is tighter than the log bound. For example, with 100 samples log2 gives
                ' 7.64, but 2^7 = 128 > 100, so 6 is the largest accepted value.
                If Integer.TryParse(numLayer, Layer) = False _
                OrElse (Layer < 1 Or Layer > Math.Log(.K1.Length) / Math.Log(2) + 1) OrElse
                    2 ^ Layer > .K1.Length Then
                    DispContant("第2个参数有误", False)
                    Exit Sub
                End If
            End If
            ' threshold is a multiplier applied to every noise threshold computed below.
            noiseParameter = getSymMatrix(noiseParameter)
            If noiseParameter <> "" Then
                If Double.TryParse(noiseParameter, threshold) = False Then
                    DispContant("第4个参数有误", False)
                    Exit Sub
                End If
            End If
            ' If filter names a matrix, that matrix is used directly and must have exactly four
            ' columns. Otherwise the name, or a string variable's first element, goes to
            ' Wavelet_FilterFun, and an empty name falls back to db6.
            Dim f(, ) As Double = _
                New Double(0, 0) {}
            ixM = GetMathIndex(filter)
            If ixM = -1 Then
                Dim iso As Integer = GetSymIndex(filter)
                If iso <> -1 Then
                    filter = SymValue_(iso).ArryValue.Item(0)
                End If
                If filter = "" Then
                    f = Wavelet_FilterFun("db6")
                Else
                    f = Wavelet_FilterFun(filter)
                    If f.Length = 1 Then
                        DispContant("第3个参数有误", False)
                        Exit Sub
                    End If
                End If
            Else
                f = Math1(ixM).K1
                If f.Length <> f.GetLength(0) * 4 Then
                    DispContant("第3个参数有误", False)
                    Exit Sub
                End If
            End If

            '转换为一维数组
            Dim d() As Double = CopyArry2DTo1D(.K1)
            ' The median of the data is subtracted so the decomposition runs on centred values,
            ' and it is added back to the result at the end. The median call takes the first
            ' element and a count.
            Dim pdMe As Double = data_calcDataMedian(d(0), d.Length)
            For ixM = 0 To d.Length - 1
                d(ixM) -= pdMe
            Next
            Dim DL_(0) As Double
            Dim DH_(0) As Double
            Dim RL_(0) As Double
            Dim RH_(0) As Double
            ' Columns 0 to 3 of f are read as decomposition low, decomposition high,
            ' reconstruction low and reconstruction high.
            Dim L As Integer = f.Length \ 4 - 1
            ReDim DL_(L)
            ReDim DH_(L)
            ReDim RL_(L)
            ReDim RH_(L)
            For ixM = 0 To L
                DL_(ixM) = f(ixM, 0)
                DH_(ixM) = f(ixM, 1)
                RL_(ixM) = f(ixM, 2)
                RH_(ixM) = f(ixM, 3)
            Next
            ' wave1D is the head layer holding the centred data. It is kept so the rebuilt signal
            ' can be read from it after the upward pass.
            Dim wave1D As New ClassWavelet1D
            wave1D.lowData = d
            Dim ws As ClassWavelet1D = wave1D
            ' Each pass gives the current layer the four filters, links a new child with deep =
            ' ixM and a back link, then calls Decomposition and moves to the child. After the
            ' loop, ws is the deepest layer.
            For ixM = 1 To Layer
                ws.decParameterLow = DL_
                ws.decParameterHigh = DH_
                ws.rebuildParameterLow = RL_
                ws.rebuildParameterHigh = RH_
                ws.nextLayer = New ClassWavelet1D
                ws.nextLayer.deep = ixM
                ws.nextLayer.upLayer = ws
                ws.Decomposition()
                ws = ws.nextLayer
                ' The threshold is the detail median divided by 0.6745, times sqrt(2*length),
                ' times threshold. For example, a median of 0.6745, 64 coefficients and 0.1 give 1
                ' x sqrt(128) x 0.1, about 1.13.
                ws.noiseHighThreshold = data_calcDataMedian(ws.highData(0), ws.highData.Length) / 0.6745 _
                                        * Math.Sqrt(2 * ws.highData.Length) * threshold
            Next
            ' Only the deepest layer gets a low-band threshold, and its square-root factor uses
            ' that layer's highData length.
            ws.noiseLowThreshold = data_calcDataMedian(ws.lowData(0), ws.lowData.Length) / 0.6745 _
                                        * Math.Sqrt(2 * ws.highData.Length) * threshold
            ' The deepest layer is thresholded with both True and False before rebuilding, while
            ' the layers above use only True.
            ws.NoiseReduction_Hard(0, True)
            ws.NoiseReduction_Hard(0, False)
            ws.Rebuild()
            ws = ws.upLayer
            ' The climb stops at the head, whose deep is 0, so the head itself is not thresholded.
            ' With Layer = 3, the layers at deep 3, 2 and 1 are rebuilt in that order.
            Do While ws.deep <> 0
                ws.NoiseReduction_Hard(0, True)
                ws.Rebuild()
                ws = ws.upLayer
            Loop
            Dim res(0, 0) As Double
            ' The head's lowData is read as a column, and the median removed earlier is added back
            ' element by element.
            wave1D.GetLowData(res)
            For ixM = 0 To res.Length - 1
                res(ixM, 0) += pdMe
            Next
            ShowMatrix(res, 0)
        End With
    End Sub

    ''' <summary>
    ''' v is tried as an object, a matrix, a string variable and a number, in that order, and
    ''' otherwise output as literal text. The first match decides the output.
    ''' </summary>
    Private Sub ObjectClone(ByVal v As String)
        Dim ix As Integer = GetObjIndex(v)
        If ix <> -1 Then
            ' When v is the same as Names(0), nothing is copied and the existing variable is only
            ' displayed.
            If v = Names(0) Then
                DispObj(ix, False)
                Exit Sub
            End If
            Dim obj As Object = Run_Function.ObjectClone(ObjVar_(ix).Value)
            ShowObject(obj, 0)
            Exit Sub
        End If
        ix = GetMathIndex(v)
        If ix <> -1 Then
            If v = Names(0) Then
                显示矩阵(Math1(ix).K1, Math1(ix).m, ix)
                Exit Sub
            End If
            ShowMatrix(Math1(ix).K1, 0)
            Exit Sub
        End If
        ix = GetSymIndex(v)
        If ix <> -1 Then
            If Names(0) = v Then
                DispSymVector(ix)
                Exit Sub
            End If
            ' The array value is cloned here, so the output is not the same list object as the
            ' source.
            ShowSym(SymValue_(ix).ArryValue.Clone, 0)
            Exit Sub
        End If
        Dim a As Double
        If Double.TryParse(v, a) Then
            ShowMatrix(a, 0)
            Exit Sub
        End If
        ShowSym(v, 0)
    End Sub

    ''' <summary>
    ''' Each argument is a matrix variable or a numeric literal. The first argument goes to
    ''' Math.Atan2 as its y and the second as its x, so a = 1 and b = 0 give pi/2.
    ''' </summary>
    Private Sub atan2Fun(ByVal a As String, ByVal b As String)
        Dim dx(0, 0), dy(0, 0) As Double
        Dim ix As Integer = GetMathIndex(a)
        If ix = -1 Then
            If Double.TryParse(a, dx(0, 0)) = False Then
                DispContant("第1个变量有误", False)
                Exit Sub
            End If
        Else
            dx = Math1(ix).K1
        End If

        ix = GetMathIndex(b)
        If ix = -1 Then
            If Double.TryParse(b, dy(0, 0)) = False Then
                DispContant("第2个变量有误", False)
                Exit Sub
            End If
        Else
            dy = Math1(ix).K1
        End If
        Dim v As Double
        Dim z(0, 0) As Double
        Dim j, m, n As Integer
        ' A scalar operand is broadcast over the other operand. When both are scalars, the first
        ' branch yields a 1x1 result.
        If dy.Length = 1 Then
            m = dx.GetLength(0)
            ' Columns are derived from the element count and the row count. For example, 12
            ' elements in 3 rows give 4 columns, so n = 3.
            n = dx.Length \ m - 1
            m -= 1
            ReDim z(m, n)
            v = dy(0, 0)
            For ix = 0 To m
                For j = 0 To n
                    z(ix, j) = Math.Atan2(dx(ix, j), v)
                Next
            Next
        ElseIf dx.Length = 1 Then
            m = dy.GetLength(0)
            n = dy.Length \ m - 1
            m -= 1
            ReDim z(m, n)
            v = dx(0, 0)
            For ix = 0 To m
                For j = 0 To n
                    z(ix, j) = Math.Atan2(v, dy(ix, j))
                Next
            Next
        Else
            ' A matching element count together with a matching row count means both matrices have
            ' the same shape.
            If Not (dy.Length = dx.Length) Or Not dy.GetLength(0) = dx.GetLength(0) Then
                DispContant("两个参数维度不一致", False)
                Exit Sub
            End If
            m = dy.GetLength(0)
            n = dy.Length \ m - 1
            m -= 1
            ReDim z(m, n)
            For ix = 0 To m
                For j = 0 To n
                    z(ix, j) = Math.Atan2(dx(ix, j), dy(ix, j))
                Next
            Next
        End If
        ShowMatrix(z, 0)
    End Sub

    ''' <summary>
    ''' 指定两个矩阵每列的第k个元素值求交点
    ''' </summary>
    ''' <remarks>2018.3.20</remarks>
    Private Sub IntersectionByCol(ByVal a As String, ByVal aIndex As String, ByVal b As String, ByVal bIndex As String)
        ' flag stays 0 unless both matrices exist, both 1-based column indices are valid, and
        ' Run_Function.IntersectionByCol returns True. Results are shown only in that case, and
        ' the flag goes to slot 2.
        Dim ix As Integer = GetMathIndex(a)
        Dim flag As Integer = 0
        Dim p, p1 As Double(,)
        ReDim p(0, 0)
        ReDim p1(0, 0)
        If ix <> -1 Then
            With Math1(ix)
                ix = GetMathIndex(b)
                If ix <> -1 Then
                    ' The second matrix is held in p2 because ix is reused next for the parsed
                    ' column index.
                    Dim p2 As Matrix = Math1(ix)
                    aIndex = getSymMatrix(aIndex)
                    If Integer.TryParse(aIndex, ix) Then
                        ' A column index k is valid when k >= 1 and k*m <= Length. For example,
                        ' with 3 rows and 12 elements (4 columns), k = 5 gives 15 > 12 and is
                        ' rejected.
                        If Not (ix < 1 Or ix * .m > .K1.Length) Then
                            bIndex = getSymMatrix(bIndex)
                            Dim n As Integer = 0
                            If Integer.TryParse(bIndex, n) Then
                                If Not (n < 1 Or n * p2.m > p2.K1.Length) Then
                                    ' The indices are made zero-based before the call.
                                    ix -= 1
                                    n -= 1
                                    If Run_Function.IntersectionByCol(.K1, p2.K1, p, p1, ix, n) Then
                                        flag = 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        End If
        If flag <> 0 Then
            ShowMatrix(p, 0)
            ShowMatrix(p1, 1)
        End If
        ObjSetFlag(flag, 2)
    End Sub


    ''' <summary>
    ''' 根据向量字符创建矩阵
    ''' </summary>
    ''' <param name="a">字符变量名称</param>
    ''' 2018.4.14
    Private Sub MatrixFromSymVector(ByVal a As String)
        Dim ix As Integer = GetSymIndex(a)
        If ix = -1 Then
            DispContant("参数有误", False)
            Exit Sub
        End If
        Dim m As ClassSym = SymValue_(ix)
        Dim a1 As New ArrayList
        ' The three patterns normalise separators: runs of spaces or commas become one comma,
        ' comma and semicolon pairs become a semicolon, and repeated semicolons collapse to one.
        Dim regex_1 As New System.Text.RegularExpressions.Regex("[ ,]+")
        Dim regex_2 As New System.Text.RegularExpressions.Regex(",;,|,;|;,")
        Dim regex_3 As New System.Text.RegularExpressions.Regex(";{2,}")
        Dim cols As Integer = 0
        For Each s As String In m.ArryValue
            ' Line feeds become row breaks before carriage returns become commas, so CRLF first
            ' becomes ",;" and regex_2 then folds it. For example, "1 2, 3" CRLF "4 5 6" ends as
            ' "1,2,3;4,5,6".
            s = s.Replace(vbLf, ";")
            s = s.Replace(vbCr, ",")
            s = regex_1.Replace(s, ",")
            s = regex_2.Replace(s, ";")
            s = regex_3.Replace(s, ";")
            ' Only one separator is trimmed at each end, after the collapsing above.
            If s.EndsWith(";") Then
                s = Mid(s, 1, s.Length - 1)
            End If
            If s.StartsWith(";") Then
                s = Mid(s, 2, s.Length - 1)
            End If
            Dim strRow() As String = s.Split(";")
            For Each sRow As String In strRow
                s = sRow
                Dim strCol() As String = s.Split(",")
                ' The column count of the first row fixes the width for every row in every string
                ' of the variable, and any differing row aborts with no output.
                If cols <> 0 AndAlso strCol.Length <> cols Then
                    DispContant("参数维度有误", False)
                    Exit Sub
                Else
                    cols = strCol.Length
                End If
                Dim x(0) As Double
                ReDim x(cols - 1)
                For ix = 0 To cols - 1
                    ' An empty piece, such as the one produced by an empty string, fails the
                    ' number parse and aborts.
                    If Not Double.TryParse(strCol(ix), x(ix)) Then
                        DispContant("参数有非数据", False)
                        Exit Sub
                    End If
                Next
                a1.Add(x)
            Next
        Next
        ' The rows from all strings are stacked in order into a single matrix.
        Dim row As Integer = a1.Count - 1
        cols -= 1
        Dim y(0, 0) As Double
        ReDim y(row, cols)
        For ix = 0 To row
            For n As Integer = 0 To cols
                y(ix, n) = CDbl(a1(ix)(n))
            Next
        Next
        ShowMatrix(y, 0)
    End Sub

#End Region

#Region "*******************************数据映射*******************"
    Private Sub DataMap(ByVal x As String, ByVal min As String, ByVal max As String)
        Dim mini As Double
        Dim maxi As Double
        Dim ix As Integer = GetMathIndex(x)
        If ix = -1 Then
            DispContant("第1个参数有误", False)
            Exit Sub
        End If
        ' An empty min means 0 and an empty max means min + 1. For example, min "5" gives the
        ' range 5 to 6.
        If min = "" Then
            mini = 0
        Else
            min = getSymMatrix(min)
            If Double.TryParse(min, mini) = False Then
                DispContant("第2个参数有误", False)
                Exit Sub
            End If
        End If
        If max = "" Then
            maxi = mini + 1
        Else
            max = getSymMatrix(max)
            If Double.TryParse(max, maxi) = False Then
                DispContant("第3个参数有误", False)
                Exit Sub
            End If
            ' A reversed pair is swapped, so min 3 and max 1 become the range 1 to 3.
            If maxi < mini Then
                Dim tmp As Double = mini
                mini = maxi
                maxi = tmp
            End If
        End If
        With Math1(ix)
            Dim m, n As Integer
            Dim d(0, 0) As Double
            Dim p(0, 0) As Double
            ' d has the input's shape and p has four rows with one column per input column. Both
            ' are filled by ModuleFun.DataMap and sent to slots 0 and 1.
            m = .m - 1
            n = .K1.Length \ .m - 1
            ReDim d(m, n)
            ReDim p(3, n)
            ModuleFun.DataMap(.K1, d, p, mini, maxi)
            ShowMatrix(d, 0)
            ShowMatrix(p, 1)
        End With
    End Sub

    ''' <summary>
    ''' Returns True and sets obj only when an object variable with that name exists and its runtime
    ''' type's full name ends with type. For example, "ArrayList" matches
    ''' System.Collections.ArrayList. Any exception while assigning gives False.
    ''' </summary>
    Public Function GetObjFromVar(ByVal name As String, ByRef obj As Object, ByVal type As String) As Boolean
        Dim ix As Integer = GetObjIndex(name)
        If ix = -1 Then
            GetObjFromVar = False
        ElseIf ObjVar_(ix).Value.GetType.ToString.EndsWith(type) = False Then
            GetObjFromVar = False
        Else
            Try
                obj = ObjVar_(ix).Value
                GetObjFromVar = True
            Catch ex As Exception
                GetObjFromVar = False
            End Try
        End If
    End Function


    ''' <summary>
    ''' Nothing is output when obj is Nothing or i is past the end of Names.
    ''' </summary>
    Private Sub AddObjToSystem(ByRef obj As Object, ByVal i As Integer)
        If obj Is Nothing Or Names.Length <= i Then
            Exit Sub
        Else
            ' Type codes below 20 are grouped by remainder mod 3. Remainder 0 is shown as it is, 1
            ' is a one-dimensional array turned into a column, and 2 is a two-dimensional array
            ' copied into a Double matrix. Codes 20 and 21 are shown as strings, and all other
            ' codes as objects. For example, code 4 gives remainder 1, so a column.
            Dim it As Byte = GetObjectType(obj)
            If it Mod 3 = 0 And it < 20 Then
                ShowMatrix(obj, i)
            ElseIf it Mod 3 = 1 And it < 20 Then
                ' obj is accessed late-bound here, and each element is converted to Double as it
                ' is stored.
                Dim n As Integer = obj.Length - 1
                Dim p((n), 0) As Double
                For k As Integer = 0 To n
                    p(k, 0) = obj(k)
                Next
                ShowMatrix(p, i)
            ElseIf it Mod 3 = 2 And it < 20 Then
                Dim n As Integer = obj.GetLength(0) - 1
                ' Columns are derived from the element count divided by the row count.
                Dim m As Integer = obj.Length \ (n + 1) - 1
                Dim p(n, m) As Double
                For k As Integer = 0 To n
                    For j As Integer = 0 To m
                        p(k, j) = obj(k, j)
                    Next
                Next
                ShowMatrix(p, i)
            ElseIf it = 20 Or it = 21 Then
                ShowSym(obj, i)
            Else
                ShowObject(obj, i)
            End If
        End If
    End Sub

    Private Sub SaveImageToPDF(ByVal imgs As String, ByVal f As String)
        ' A missing itextsharp.dll gives only a message, and no result value is output.
        If My.Computer.FileSystem.FileExists(ApplicationDirectoryName & "plugin\itextsharp.dll") = False Then
            DispContant("plugin中缺少itextsharp.dll插件", False)
            Exit Sub
        End If
        '获取绘图
        Dim img As ArrayList = Nothing
        ' imgs must name an object variable holding an ArrayList. Slot 0 receives 1 on success, or
        ' 0 on failure, a missing list or a cancelled dialog.
        If GetObjFromVar(imgs, img, "ArrayList") = False Then
            ShowMatrix(0, 0)
            Exit Sub
        End If
        '获取文件路径
        If f = "" Then
            ' An empty f opens a save dialog whose default name comes from GetTimeString.
            Dim sf As New SaveFileDialog
            sf.Filter = "*.pdf|*.pdf"
            sf.FileName = GetTimeString()
            If sf.ShowDialog() = DialogResult.OK Then
                f = sf.FileName
            Else
                ShowMatrix(0, 0)
                Exit Sub
            End If
        Else
            ' A non-empty f is taken as a string variable's first element if such a variable
            ' exists, and otherwise as a literal path.
            Dim ix As Integer = GetSymIndex(f)
            If ix <> -1 Then
                f = SymValue_(ix).ArryValue.Item(0)
            End If
        End If
        If ModuleFun.SaveImageToPDF(img, f) Then
            ShowMatrix(1, 0)
        Else
            ShowMatrix(0, 0)
        End If
    End Sub

    Private Sub GetPDFPageNum(ByVal f As String)
        If My.Computer.FileSystem.FileExists(ApplicationDirectoryName & "plugin\itextsharp.dll") = False Then
            DispContant("plugin中缺少itextsharp.dll插件", False)
            Exit Sub
        End If
        '获取文件路径
        If f = "" Then
            Dim sf As New OpenFileDialog
            sf.Filter = "*.pdf|*.pdf"
            If sf.ShowDialog() = DialogResult.OK Then
                f = sf.FileName
            Else
                ' A cancelled dialog gives -1, which keeps it apart from any page count.
                ShowMatrix(-1, 0)
                Exit Sub
            End If
        Else
            Dim ix As Integer = GetSymIndex(f)
            If ix <> -1 Then
                f = SymValue_(ix).ArryValue.Item(0)
            End If
        End If
        ShowMatrix(ModuleFun.GetPDFPageNum(f), 0)
    End Sub

#End Region

End Class
