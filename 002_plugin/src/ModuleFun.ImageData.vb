' Groups general helpers used across the plugin: string frequency ranking, batch file renaming,
' small vector and matrix routines, and image-to-number conversion for training data. Two fitters
' hand callbacks to ClassNonOptimizer: LineProgByOpt pairs a ClassLineProgByOpt_c model with
' LineProgByOpt_Fun, LineProgByOpt_Diff and LineProgByOpt_Target, and RationalMulFit pairs a
' normalized data table with RationalMul_Fun and RationalMul_Diff. On the image side,
' NetReadTrainImage calls ImageTo1D for each listed picture, and ImageTo1D first runs ImageToGray
' on the same bitmap. NetReadImage instead reads raw bytes at fixed strides into a ClassData2d.
Imports System.Text

Partial Public Module ModuleFun

    ''' <summary>
    ''' Ranks the distinct strings of x by how often they occur, most frequent first; ret receives
    ''' the strings and n an N-by-1 column of their counts in the same order. Example: x =
    ''' {a,b,a,c,a,b} gives ret = {a,b,c} and n = {3;2;1}.
    ''' </summary>
    Public Sub SymVectorCount(ByRef x As ArrayList, ByRef ret As ArrayList, ByRef n As Double(,))
        ' First pass: occurrence count per distinct string.
        Dim myDic As New Dictionary(Of String, UInteger)
        For Each it As String In x
            If myDic.ContainsKey(it) Then
                myDic(it) = myDic(it) + 1
            Else
                myDic.Add(it, 1)
            End If
        Next
        ' Second pass inverts the counts so every string sharing a count sits in one list, keyed
        ' by that count.
        Dim dic2 As New Dictionary(Of UInteger, List(Of String))
        For Each it In myDic
            If dic2.ContainsKey(it.Value) Then
                dic2(it.Value).Add(it.Key)
            Else
                Dim li As New List(Of String)
                li.Add(it.Key)
                dic2.Add(it.Value, li)
            End If
        Next
        Dim listdic2 = New List(Of KeyValuePair(Of UInteger, List(Of String)))(dic2)
        ' Each key in dic2 is a distinct count, so the sort only orders whole groups; strings
        ' inside one group keep their list order.
        listdic2.Sort(AddressOf SymVectorCount_Compare)
        ' ret is reused when the caller supplies one, so any previous contents are discarded.
        If ret Is Nothing Then
            ret = New ArrayList
        Else
            ret.Clear()
        End If
        ' n gets one row per distinct string, which equals the number of entries written by the
        ' loop below.
        Dim index = myDic.Count - 1
        ReDim n(index, 0)
        index = 0
        For Each it In listdic2
            For Each it2 In it.Value
                ret.Add(it2)
                n(index, 0) = it.Key
                index = index + 1
            Next
        Next

    End Sub
    ''' <summary>
    ''' Renames each existing file in ar in place, numbering from startIndex and keeping the
    ''' original extension. A newName of "^" keeps each file's own base name. Otherwise newName
    ''' replaces the base name. isLeft puts the text before the number, so "img", start 5, isLeft =
    ''' True turns a.jpg into img5.jpg.
    ''' </summary>
    Public Sub FileBatchName(ByRef ar As ArrayList, ByVal startIndex As Integer, ByVal newName As String,
                             ByVal isLeft As Boolean)
        Dim bName As Boolean = ("^" <> newName)
        Dim index = startIndex
        Dim s As String
        For Each it As String In ar
            ' Paths that do not exist are skipped and do not use up a number.
            If My.Computer.FileSystem.FileExists(it) Then
                If bName Then
                    If isLeft Then
                        s = newName & index.ToString()
                    Else
                        s = index.ToString() & newName
                    End If
                Else
                    s = IO.Path.GetFileNameWithoutExtension(My.Computer.FileSystem.GetFileInfo(it).Name)
                    If isLeft Then
                        s = s & index.ToString()
                    Else
                        s = index.ToString() & s
                    End If
                End If
                s = s & My.Computer.FileSystem.GetFileInfo(it).Extension
                ' RenameFile takes only the new file name, so the file stays in its directory.
                My.Computer.FileSystem.RenameFile(it, s)
                index = index + 1
            End If

        Next
    End Sub
    ''' <summary>
    ''' Writes the 3-D cross product x × y into z. A z that is not length 3 is reallocated, and
    ''' because it is ByRef the caller receives the new array. x and y must have at least 3
    ''' elements.
    ''' </summary>
    Public Sub VectorCross(ByRef x As Double(), ByRef y As Double(), ByRef z As Double())
        If z.Length <> 3 Then
            ReDim z(2)
        End If
        z(0) = x(1) * y(2) - x(2) * y(1)
        z(1) = x(2) * y(0) - x(0) * y(2)
        z(2) = x(0) * y(1) - x(1) * y(0)
    End Sub
    ''' <summary>
    ''' Sums x(i)*y(i) over the length of x, so y must be at least as long as x.
    ''' </summary>
    Public Function VectorDot(ByRef x As Double(), ByRef y As Double()) As Double
        Dim ret As Double = 0
        For i = 0 To x.Length - 1
            ret += x(i) * y(i)
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Angle between x and y in radians, in the range 0 to π, from acos(x·y / (|x||y|)).
    ''' </summary>
    Public Function VectorAngle(ByRef x As Double(), ByRef y As Double()) As Double
        Dim ret As Double

        Dim index As Integer = x.Length - 1
        Dim xy As Double = 0
        Dim xx As Double = 0
        Dim yy As Double = 0
        For i = 0 To index
            xy += x(i) * y(i)
            xx += x(i) * x(i)
            yy += y(i) * y(i)
        Next
        ' A vector whose squared length is nearly zero has no direction, so the angle is reported
        ' as 0 rather than dividing by zero.
        If (xx < 0.000000000001 Or yy < 0.000000000001) Then
            ret = 0.0
        Else
            ' Rounding can push the cosine slightly past ±1; clamping keeps Math.Acos from
            ' returning NaN.
            ret = Math.Acos(Math.Max(-1.0, Math.Min(xy / Math.Sqrt(xx * yy), 1.0)))
        End If
        Return ret
    End Function
    ''<summary> 线性规划类的具体运算函数
    ''<para><paramref name="x"/>变量</para>
    ''<para><paramref name="data"/>各种系数矩阵,由   LineProgByOpt_c 类完成设置</para>
    ''<para><paramref name="obj"/> 线性规划信息</para>
    Private Sub LineProgByOpt_Fun(ByRef x As Double(), ByRef data As Double(), ByRef obj As ClassLineProgByOpt_c, ByRef f As Double())
        ' Residual vector for the penalty method. f(0) is the objective value, and f(k+1) is the
        ' penalty for constraint k, whose sparse row A_(k) pairs a variable index (Key) with its
        ' coefficient (Value).
        Dim temp1 As Double = obj.CalExpress(x)
        f(0) = temp1
        '惩罚系数
        temp1 = Math.Max(Math.Abs(temp1) * 100.0, 100.0)
        Dim index = 0
        For k = 0 To obj.b_.Count - 1
            Dim myValue = 0.0
            index = index + 1
            For Each it In obj.A_(k)
                myValue += x(it.Key) * it.Value
            Next
            ' An equality row is penalized by its squared deviation on either side. An inequality
            ' row is penalized only when A·x exceeds b, so satisfied rows contribute 0.
            If obj.equ_(k) Then
                f(index) = Math.Pow(myValue - obj.b_(k), 2) * temp1
            Else
                If (myValue <= obj.b_(k)) Then
                    f(index) = 0.0
                Else
                    f(index) = Math.Pow(myValue - obj.b_(k), 2) * temp1
                End If
            End If
        Next
    End Sub
    ''<summary> 线性规划类的上级函数的导数
    ''<para><paramref name="x"/>变量</para>
    ''<para><paramref name="data"/>各种系数矩阵,由   LineProgByOpt_c 类完成设置</para>
    ''<para><paramref name="obj"/> 线性规划信息</para>
    Private Sub LineProgByOpt_Diff(ByRef x As Double(), ByRef data As Double(), ByRef obj As ClassLineProgByOpt_c, ByRef jacob As Double(,))
        ' Clears rows 0 to b_.Count and columns 0 to varSize_, matching one objective row plus one
        ' row per constraint.
        For i = 0 To obj.b_.Count
            For j = 0 To obj.varSize_
                jacob(i, j) = 0.0
            Next
        Next
        ' Recomputes the same weight as LineProgByOpt_Fun and folds in the factor 2 from
        ' differentiating the square. The weight itself is held fixed when differentiating.
        Dim temp1 As Double = obj.CalExpress(x)
        temp1 = Math.Max(Math.Abs(temp1) * 100.0, 100.0) * 2.0

        ' The objective is linear, so row 0 is just its coefficients, keyed by variable index.
        For Each it In obj.minExpress_
            jacob(0, it.Key) = it.Value

        Next

        Dim index = 0
        For k = 0 To obj.b_.Count - 1
            Dim myValue = 0.0
            index = index + 1
            For Each it In obj.A_(k)
                myValue += x(it.Key) * it.Value
            Next
            If obj.equ_(k) Then
                ' The derivative of w·(A·x − b)² with respect to x_j is 2w·(A·x − b)·a_j. That
                ' factor is computed once per row and then multiplied by each coefficient.
                myValue = (temp1 * (myValue - obj.b_(k)))
                For Each it In obj.A_(k)
                    jacob(index, it.Key) = it.Value * myValue
                Next
            Else
                ' A satisfied inequality has zero penalty, so its Jacobian row stays at the zeros
                ' set above.
                If (myValue <= obj.b_(k)) Then

                Else
                    myValue = (temp1 * (myValue - obj.b_(k)))
                    For Each it In obj.A_(k)
                        jacob(index, it.Key) = it.Value * myValue
                    Next
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Identity mapping handed to the optimizer: the value passes through unchanged with derivative
    ''' 1.
    ''' </summary>
    Private Sub LineProgByOpt_Target(ByRef a As Double, ByRef r As Double, ByRef da As Double)
        r = a
        da = 1.0
    End Sub
    ''<summary>线性规划,计算目标函数 f=C1x1+C2x2+C3x3,要求 A*x=b 或者 Aless*x<=bless,Aequ*x=bequ</summary>
    ''<para><paramref name="minf"/>位置向量的系数,minf=C1x1+C2x2+C3x3 </para>
    ''<para><paramref name="ALess"/>小于等于的系数矩阵</para>
    ''<para><paramref name="bLess"/>小于等于的结果向量</para>
    ''<para><paramref name="Aequ"/>等于的系数矩阵</para>
    ''<para><paramref name="bEqu"/>等于的结果向量</para>
    ''<para><paramref name="varType"/>变量类型,如果为 0 就不优化其值,为1则表示整数,2表示连续</para>
    ''<para><paramref name="varMax"/>变量最大值</para>
    ''<para><paramref name="varMin"/>变量最小值</para>
    ''<para><paramref name="x"/>输出结果</para>
    ''<para><paramref name="retf"/>输出目标函数结果值</para>
    Public Function LineProgByOpt(ByRef minf As Double(),
                                  ByRef ALess As Double(,), ByRef bLess As Double(),
                                  ByRef Aequ As Double(,), ByRef bEqu As Double(),
                                  ByRef varType As Double(),
                                  ByRef varMax As Double(), ByRef varMin As Double(),
                                  ByRef x As Double(), ByRef retf As Double) As Boolean
        ' The variable count comes from varMax, so x, varMin and varType are expected to share
        ' that length.
        Dim LP As New ClassLineProgByOpt_c(varMax.Length)
        If x.Length <> varMax.Length Then
            Return False
        End If
        ' The Boolean argument becomes the constraint's equ_ flag: False for the ≤ rows and True
        ' for the equality rows, which the callbacks use to choose the penalty rule.
        If LP.AddExpress(ALess, bLess, False) = False Then
            Return False
        End If
        If LP.AddExpress(Aequ, bEqu, True) = False Then
            Return False
        End If
        If LP.AddExpress(minf) = False Then
            Return False
        End If
        Dim temp_temp As Double(,) = New Double(0, 0) {}
        Dim solve As New ClassNonOptimizer()
        ' The residual count LP.b_.Count + 1 matches f and the Jacobian rows: the objective plus
        ' one per constraint. x supplies the starting point, and LP is passed back to the
        ' callbacks as their obj argument.
        solve.Init(0,
                   temp_temp, LP.varSize_ + 1, LP.b_.Count + 1,
                   16, 256, 8, 32, 6,
                   20200618,
                   0.0000000000000001, Double.MinValue, varMax, varMin, varType, False, True, False, 0.9, 0.99, 6.9,
                   x,
                   LP,
                   AddressOf LineProgByOpt_Fun, AddressOf LineProgByOpt_Diff,
                   Nothing, Nothing, AddressOf LineProgByOpt_Target)
        solve.Solve()
        ' x is overwritten with the optimizer's variables, and retf is the pure objective at that
        ' point with no penalties. True is returned once the solver has run; its outcome is not
        ' inspected here.
        solve.GetVar(x)
        retf = LP.CalExpress(x)
        Return True
    End Function
    ''' <summary> LDLT分解</summary>
    ''' <example> 分解给定的对称方阵
    ''' <code >
    ''' Dim  L(,) as double={}
    ''' dim  D(,) as double ={}
    ''' dim A(,) as double ={}
    ''' dim ret as double=MatrixDecByLDLT(A,L,D)
    ''' </code>
    ''' </example>
    ''' <param name="A">方阵</param>
    ''' <param name="L">下三角矩阵,单位下三角矩阵</param>
    ''' <param name="D">对角矩阵</param>
    ''' <returns>分解成功返回 -1,否则返回 0</returns>    
    Public Function MatrixDecByLDLT(ByRef A As Double(,), ByRef L As Double(,), ByRef D As Double(,)) As Double
        ' Factors a symmetric A as L·D·Lᵀ without square roots, so the diagonal of D may hold
        ' negative values. Returns 0 if A is not square, not symmetric within 1e-12, or if a pivot
        ' falls below 1e-12.
        Dim index As Integer = A.GetLength(0)
        ' For a 2-D array, Length is rows × columns, so this holds only when the column count
        ' equals the row count.
        If index * index <> A.Length Then
            Return 0
        End If
        index = index - 1
        '检查是否能分解
        Dim temp1 As Double
        Dim temp2 As Double
        Dim temp3 As Integer
        For i = 0 To index
            temp3 = i + 1
            For j = temp3 To index
                If Math.Abs(A(i, j) - A(j, i)) > 0.000000000001 Then
                    Return 0
                End If
            Next

        Next
        ' L and D are reused when already sized N-by-N and reallocated otherwise. ByRef lets a
        ' reallocation reach the caller.
        If Not ((L.Length = A.Length) And (L.GetLength(0) = index + 1)) Then
            ReDim L(index, index)
        End If
        If Not ((D.Length = A.Length) And (D.GetLength(0) = index + 1)) Then
            ReDim D(index, index)
        End If
        ' Row by row: L(i,j) = (A(i,j) − Σ_{k<j} D(k)L(i,k)L(j,k)) / D(j), then D(i) = A(i,i) −
        ' Σ_{j<i} L(i,j)²D(j). Example: A = [[4,2],[2,3]] gives D = diag(4,2) and L(1,0) = 0.5.
        For i = 0 To index
            temp1 = 0.0
            For j = 0 To i - 1
                temp2 = 0.0
                For k = 0 To j - 1
                    temp2 += D(k, k) * L(i, k) * L(j, k)
                Next
                temp2 = (A(i, j) - temp2) / D(j, j)
                L(i, j) = temp2
                temp1 += temp2 * temp2 * D(j, j)
            Next
            L(i, i) = 1.0
            D(i, i) = A(i, i) - temp1
            ' A near-zero pivot would make later divisions by D(j,j) blow up, so the decomposition
            ' stops here.
            If Math.Abs(D(i, i)) < 0.000000000001 Then
                Return 0
            End If
        Next
        Return -1
    End Function
    ''<summary> 有理函数拟合
    ''求解系数P(i) * x^i 这里的i=0 to M-1的和 和 Q(i)*x^i 这里的i=0 to M的和的和 ,这里设置 Q 的第0位置反向设置为1
    '''<para>(P(i)*x^i)/(1+Q(i)*x^i) </para>
    '''<para>Y(i)=(A0+A1*La(1,m+1)+A2*La(2,m+1)+...A(m+1)*La(m+1,m+1))/(B0+B1*La(1,m+1)+B2*La(2,m+1)+...B(m+1)*La(m+1,m+1))</para>
    '''<para>其中La(1,m+1) (1...n) 是方向的说明值带入，也就是返回</para>
    '''<para>Y(i)=(A0+A1*x1+A2*x2+...An*xn)/(B0+B1*x1+B2*x2+...Bn*xn)</para>
    '''<para>使得Sig((y(x)-y(i))^2)最小的 A B的具体值</para>
    '''<para>mul的组数</para>
    '''<para>其中 y(i) (1...n) 是每个变量数组对应的返回值例如 y(i)= x01*x02*x03*x04..*xi4</para>
    '''<para>令x0=0,则有</para>
    '''<para>然后解方程 y(i)=x1 ..n</para>
    ''' </summary>
    ''' <param name="Y">(y1,y2,y3...yn),n对应的系数类型</param>
    ''' <param name="x">Y(i)=(A0+A1*La(1,m+1)+A2*La(2,m+1)+...Am*La(m,m+1))/(B0+B1*La(1,m+1)+B2*La(2,m+1)+...Bm*La(m,m+1))</param>
    ''' <param name="num">mul的个数</param>
    ''' <param name="Var">mul的变量出参(a1,a2,...am,b1,b2,...,bm),A=c0+c1*La(1,m+1),B=1+d1*La(1,m+1)+...dm*La(m,m+1)</param>
    ''' <param name="er">均方差,未开方误差</param>
    ''' <param name="f">计算的表达式</param>
    ''' <returns>True 计算成功</returns>
    Public Function RationalMulFit(ByRef Y As Double(,), ByRef x As Double(,),
            ByVal num As Integer,
            ByRef Var As Double(), ByRef er As Double, ByRef f As String) As Boolean
        ' Y is read as one target per row. xWidth is the number of inputs per row, that is, x's
        ' column count when x has as many rows as Y.
        Dim yWidth = Y.Length - 1
        Dim xWidth = x.Length \ Y.Length
        Dim temp_temp As Double(,) = New Double(0, 0) {}

        ReDim temp_temp(yWidth, xWidth)
        '归一化
        Dim maxx As Double = 0.0
        ' The scale starts at 0, so only positive maxima count. If no input exceeds about 1e-16
        ' the data cannot be normalized and the fit is refused.
        For Each it In x
            maxx = Math.Max(maxx, it)
        Next
        If maxx < 0.0000000000000001 Then
            Return False
        End If
        maxx = 1.0 / maxx
        ' Builds the optimizer's table. Column 0 is the target, and columns 1 to xWidth are the
        ' inputs multiplied by 1/max, so they are at most 1.
        For i = 0 To yWidth
            temp_temp(i, 0) = Y(i, 0)
            For j = 1 To xWidth
                temp_temp(i, j) = x(i, j - 1) * maxx
            Next
        Next
        ' Each factor has 2·xWidth + 1 parameters: a constant, xWidth numerator weights and xWidth
        ' denominator weights, with the denominator's constant fixed at 1. With num = 1 and xWidth
        ' = 2 there are 5 parameters.
        yWidth = (num * (xWidth + xWidth + 1))
        Dim optType As New ClassNonOptimizer
        optType.Init(0, temp_temp, yWidth, 1, 1024, 128, 16, 64, 6, 20200716,
                     0.0000000000000001, 0.0000000000000001, 6.0, -6.0, 0.0, False, False, False, 0.95, 0.99, 6.8,
                     1.0, Nothing,
                     AddressOf ModuleFun.RationalMul_Fun, AddressOf ModuleFun.RationalMul_Diff,
                     Nothing, Nothing, Nothing)
        optType.Solve()
        ReDim Var(yWidth - 1)
        optType.GetVar(Var)
        yWidth = 0
        Dim sb As New StringBuilder
        ' Walks the parameters in the order RationalMul_Fun uses and builds the formula string.
        ' Labels are 1-based, so a(k) names Var(k−1).
        While yWidth < num * (xWidth + xWidth + 1)
            If yWidth <> 0 Then
                sb.Append(" * ")
            End If
            yWidth = yWidth + 1
            sb.Append("(a(" & yWidth.ToString & ") + ")
            For j = 1 To xWidth
                ' The fit ran on inputs scaled by 1/max. Multiplying each input weight by that
                ' same factor makes it apply to raw x, while the constants stay as they are.
                Var(yWidth) *= maxx
                yWidth = yWidth + 1
                sb.Append("a(" & yWidth.ToString & ")*x(," & j.ToString & ")")
                If j <> xWidth Then
                    sb.Append(" + ")
                End If
            Next
            sb.Append(")/(1 + ")
            For j = 1 To xWidth
                Var(yWidth) *= maxx
                yWidth = yWidth + 1
                sb.Append("a(" & yWidth.ToString & ")*x(," & j.ToString & ")")
                If j <> xWidth Then
                    sb.Append(" + ")
                End If
            Next
            sb.Append(")")
        End While
        er = optType.GetBestError
        f = sb.ToString
        Return True
    End Function
    ''' <summary>
    ''' Evaluates the product of factors (c + Σ a_j x_j)/(1 + Σ b_j x_j) over the parameter vector
    ''' a. Here x(0) is the target and x(1..) are the inputs, and f(0) receives the model value
    ''' minus the target.
    ''' </summary>
    Private Sub RationalMul_Fun(ByRef a As Double(), ByRef x As Double(), ByRef other As Object, ByRef f As Double())
        Dim varNum = x.Length - 1
        Dim index = a.Length - 1
        Dim i = 0
        Dim va = 1.0
        Dim vb As Double
        ' Each pass consumes one factor's 2·varNum + 1 parameters, so a's length must be a
        ' multiple of that.
        While i < index
            vb = a(i)
            i = i + 1
            For j = 1 To varNum
                vb += a(i) * x(j)
                i = i + 1
            Next
            va = va * vb
            vb = 1.0
            For j = 1 To varNum
                vb += a(i) * x(j)
                i = i + 1
            Next
            va = va / vb
        End While
        f(0) = va - x(0)
    End Sub
    ''' <summary>
    ''' Single-row Jacobian of RationalMul_Fun. It first recomputes every factor's numerator N and
    ''' denominator D, then differentiates the product.
    ''' </summary>
    Private Sub RationalMul_Diff(ByRef a As Double(), ByRef x As Double(), ByRef other As Object, ByRef jacob As Double(,))
        Dim varNum = x.Length - 1
        Dim index = a.Length - 1
        Dim i = 0
        Dim va = 1.0
        Dim vb As Double
        Dim LA As New List(Of Double)
        Dim LB As New List(Of Double)
        While i < index
            vb = a(i)
            i = i + 1
            For j = 1 To varNum
                vb += a(i) * x(j)
                i = i + 1
            Next
            va = va * vb
            LA.Add(vb)
            vb = 1.0
            For j = 1 To varNum
                vb += a(i) * x(j)
                i = i + 1
            Next
            va = va / vb
            LB.Add(vb)
        End While

        ' Because the model is a product of N/D terms, its derivative is model/N for the constant,
        ' model·x_k/N for a numerator weight, and −model·x_k/D for a denominator weight.
        index = LA.Count - 1
        i = 0
        For j = 0 To index
            vb = va / LA(j)
            jacob(0, i) = vb
            i = i + 1
            For k = 1 To varNum
                jacob(0, i) = vb * x(k)
                i = i + 1
            Next
            vb = -va / LB(j)
            For k = 1 To varNum
                jacob(0, i) = vb * x(k)
                i = i + 1
            Next
        Next

    End Sub
    ''' <summary> YUV值   y = R *0.299000 + G * 0.587000 + B *0.114000</summary>
    ''' <example>获取图片的亮度矩阵
    ''' <code>
    ''' dim B as bitmap=new bitmap()
    ''' </code>
    ''' </example>
    ''' <param name="img">原始图片</param>
    ''' <param name="R">红色的系数</param>
    ''' <param name="G">绿色的系数</param>
    ''' <param name="B">蓝色的系数</param>
    ''' <param name="grayImg">黑白图片</param>
    Public Sub ImageToGray(ByRef img As Drawing.Bitmap, ByVal R As Single, ByVal G As Single, ByVal B As Single, ByRef grayImg As Drawing.Bitmap)
        Dim i, j, height As Integer
        ' Weights become 16.16 fixed-point integers. With the standard 0.299/0.587/0.114 they
        ' round to 19595, 38470 and 7471, which sum to exactly 65536, so white (255,255,255) stays
        ' 255.
        Dim qq As UInteger = R * 65536
        Dim pp As UInteger = G * 65536
        Dim ee As UInteger = B * 65536
        Dim kk = img.Width - 1
        height = img.Height - 1
        For i = 0 To kk
            For j = 0 To height
                Dim v As Drawing.Color = img.GetPixel(i, j)
                Dim hh As UInteger
                hh = (v.R * qq + v.G * pp + v.B * ee) / 65536
                ' The clamp keeps the result a valid channel value when the supplied weights sum
                ' above 1.
                If hh > 255 Then
                    hh = 255
                End If
                ' Alpha is kept and R = G = B = gray. Each pixel is read before it is written and
                ' never read again, so img and grayImg can be the same bitmap, as ImageTo1D uses
                ' it.
                grayImg.SetPixel(i, j, Drawing.Color.FromArgb(v.A, hh, hh, hh))
            Next
        Next
    End Sub
    ''' <summary>读取图片的第一个信道的值,然后返回图片的结果</summary>
    '''  <example>将 img.jpg图片转换为0到1之间的值,并且左右对换
    ''' <code>   
    ''' Dim img As Bitmap = New Bitmap("img.jpg")
    ''' '转化
    ''' dim t=ImageTo1D(img,true,false)
    ''' </code>
    ''' </example>
    ''' <param name="img">需要转化的图片</param>
    ''' <param name="reverse">是否翻转,因为我们取最大值,所以翻转的意思是图片黑白反转,一般用false</param>
    ''' <param name="row">True则按行排序计算,否则按列排序计算</param>
    Public Function ImageTo1D(ByRef img As Drawing.Bitmap, reverse As Boolean, row As Boolean) As Double()
        Dim ret(0) As Double
        Dim length = img.Width * img.Height
        ReDim ret(length - 1)
        ' The gray conversion is written back into img itself, so the caller's bitmap is changed.
        ' Afterwards any one channel holds the luminance, which is why only R is read.
        ImageToGray(img, 0.299!, 0.587!, 0.114!, img)
        Dim width = img.Width - 1
        Dim height = img.Height - 1
        Dim i, j As Integer
        Dim index As Integer = 0
        ' With row = True, x is the outer loop, so consecutive entries walk down one pixel column.
        ' With row = False, y is outer and entries run along each pixel row.
        If row Then
            If reverse Then
                '按行
                'reverse是颜色反转
                For i = 0 To width
                    For j = 0 To height
                        ' reverse gives 1 − v, so R = 51 becomes 0.8 instead of 0.2.
                        ret(index) = (255 - img.GetPixel(i, j).R) / 255.0
                        index += 1
                    Next
                Next
            Else
                '按行
                For i = 0 To width
                    For j = 0 To height
                        ret(index) = (img.GetPixel(i, j).R) / 255.0
                        index += 1
                    Next
                Next
            End If
        Else
            If reverse Then
                '按列
                For j = 0 To height
                    For i = 0 To width
                        ret(index) = (255 - img.GetPixel(i, j).R) / 255.0
                        index += 1
                    Next
                Next
            Else
                '按列
                For j = 0 To height
                    For i = 0 To width
                        ret(index) = (img.GetPixel(i, j).R) / 255.0
                        index += 1
                    Next
                Next
            End If
        End If
        Return ret
    End Function
    ''' <summary>将数组转化为 ClassData2d 类型变量</summary>
    ''' <example>将列表 array={array_1,array_2,array_3}转 化为 ClassData2d 类型的二维数组
    ''' <code>   
    ''' dim array= new list(of double())
    ''' dim B as class_2d=ListDoubleToData2d(array) 
    ''' </code>
    ''' </example>
    ''' <param name="x">列表的位置向量</param>
    Public Function ListDoubleToData2d(ByRef x As List(Of Double())) As ClassData2d
        ' Sizes the result from the list's count and the first array's length. Each row is then
        ' filled through api_Data2D_SetRowValue.
        Dim index As Integer = x.Count - 1
        Dim ret As New ClassData2d(x.Count, x(0).Count)
        For i = 0 To index
            api_Data2D_SetRowValue(ret.ptr, i, x(i)(0))
        Next
        Return ret
    End Function
    ''' <summary>照片文件最前面注明照片的数据地址，然后使用:与顺序数组用,隔开</summary>
    ''' <example>读取文件 imag_data.txt 中存储的图片地址和 标签数据
    ''' <code>   
    ''' dim img,label as new list(of double())
    ''' dim f as string=NetReadTrainImage("imag_data.txt",false,true, img,label )
    ''' </code>
    ''' </example>
    ''' <param name="f">图片所在文件地址</param>
    ''' <param name="reverse">是否黑白颠倒，一般为 false</param>
    ''' <param name="row">True 则按行排序存储，False则按列排序存储</param>
    ''' <param name="img">成功时候 返回读取到的所有图像，每个图像数据是按行存储的一列double数组中</param>
    ''' <param name="label">成功时候 返回的图像对应的标签信息,每个标签数据是按行存储的一列double数组中</param>
    ''' <returns>发生错误时候，返回错误信息，否则返回空</returns>
    Public Function NetReadTrainImage(ByRef f As String,
            ByVal reverse As Boolean, ByVal row As Boolean,
            ByRef img As List(Of Double()),
            ByRef label As List(Of Double())) As String
        ' Each non-empty line has the form "imagepath:v1,v2,...". Returns "" on success or a
        ' message naming the file and line on the first problem. The reader is closed on every
        ' exit after the file opens.
        Dim filern As IO.FileStream = Nothing
        Try
            filern = New IO.FileStream(f, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        Catch ex As Exception
            Return "文件" & f & "打开失败"
        End Try
        Dim reader As New IO.StreamReader(filern)
        ' The output lists are replaced only after the file has opened, so a failed open leaves
        ' the caller's lists untouched.
        label = New List(Of Double())
        img = New List(Of Double())

        Dim lineindex = 0
        Dim labelLength = 0
        Dim imgLength = 0
        Dim imgWidth As Integer = 0
        Dim imgHeight As Integer = 0
        Dim fImg As String
        Dim str, ss() As String
        Dim temp1 As Integer
        While reader.EndOfStream = False
            lineindex = lineindex + 1
            str = reader.ReadLine()
            ' Lines shorter than 3 characters are treated as blank and skipped, though they still
            ' advance the line number used in messages.
            If str.Length < 3 Then
                Continue While
            End If
            ' The last colon is used, so a drive letter such as "C:\d\1.png:0,1" still splits
            ' correctly. There the colon is at position 11, temp1 = 10 gives the path, and "0,1"
            ' remains.
            temp1 = InStrRev(str, ":") - 1
            ' Rejects a line with no colon, a colon as the first character (empty path), or a
            ' colon as the last character (no labels).
            If (temp1 = -1) Or (temp1 = 0) Or (temp1 = str.Length - 1) Then
                reader.Close()
                Return "文件" & f & "第" & lineindex.ToString & "行数据有误:"
            End If
            fImg = Mid(str, 1, temp1)
            Dim temp_img As Drawing.Bitmap = Nothing
            Try
                temp_img = CType(Drawing.Image.FromFile(fImg), Drawing.Bitmap)
                ' The first image fixes the expected size, and every later image must match it.
                If imgWidth = 0 Then
                    imgWidth = temp_img.Width
                    imgHeight = temp_img.Height
                Else
                    If (imgWidth <> temp_img.Width) Or (imgHeight <> temp_img.Height) Then
                        temp_img.Dispose()
                        reader.Close()
                        Return "文件" & f & "第" & lineindex.ToString & "行图片尺寸和其它图片不一致"
                    End If
                End If
                img.Add(ImageTo1D(temp_img, reverse, row))
                ' ImageTo1D has already grayed this bitmap in place; disposing it releases the
                ' file lock taken by Image.FromFile.
                temp_img.Dispose()
            Catch ex As Exception
                If temp_img IsNot Nothing Then temp_img.Dispose()
                reader.Close()
                Return "文件" & f & "第" & lineindex.ToString & "行数据有误:"
            End Try
            ' Takes everything after the colon. Every later line must have the same number of
            ' values as the first one read.
            ss = Mid(str, temp1 + 2, str.Length - (temp1 + 1)).Split(","c)
            If labelLength = 0 Then
                labelLength = ss.Length
                imgLength = labelLength - 1
            Else
                If labelLength <> ss.Length Then
                    reader.Close()
                    Return "文件" & f & "第" & lineindex.ToString & "行标签数据个数和其它行不一致"
                End If
            End If
            Dim line(0) As Double
            ReDim line(imgLength)
            For i = 0 To imgLength
                ' Parsing uses Double.TryParse with the current culture's number format.
                If Double.TryParse(ss(i), line(i)) = False Then
                    reader.Close()
                    Return "文件" & f & "第" & lineindex.ToString & "行标签数据有误"
                End If
            Next
            label.Add(line)
        End While
        reader.Close()
        Return ""
    End Function
    ''' <summary>读取图片数据</summary>
    ''' <example>读取data文件夹下每个文件的第 10001个字节开始,每隔 1000个字节读取 128个字节
    ''' <code>   
    ''' For Each Foundfile As String In My.Computer.FileSystem.GetFiles(
    ''' My.Application.Info.DirectoryPath & "\data\")
    ''' dim datal=NetReadImage(Foundfile,0,false,1,10000,1000,128,256)
    ''' next
    ''' </code>
    ''' </example>
    ''' <param name="f">文件地址</param>
    ''' <param name="channel">需要读取的信道,例如: 0=R,1=G,2=B,3=RGB</param>
    ''' <param name="isGray">如果只读取 RGB通道,那么是否计算为灰色值</param>
    ''' <param name="mul">读取的每个变量都乘以的系数</param>
    ''' <param name="startIndex">开始读取的位置,从 0 开始算第一个起始位置</param>
    ''' <param name="stepN">第一次读取完 N个数据后,中间间隔 StepN 个字节,再去读取后一个 N个数据</param>
    ''' <param name="sizeN">每次读取的数据大小,为信道*N</param>
    ''' <param name="mCount">读取的次数M</param>
    ''' <returns>读取的数组, M 行 信道*N 列 </returns>
    Public Function NetReadImage(ByRef f As String, channel As Integer, isGray As Boolean, mul As Double,
                                 startIndex As Integer, stepN As Integer, sizeN As Integer, mCount As Integer) As ClassData2d
        ' Returns Nothing if the file is missing or any size or count is out of range.
        If My.Computer.FileSystem.FileExists(f) = False Or sizeN < 1 Or mCount < 1 Or stepN < 0 Or startIndex < 0 Then
            Return Nothing
        End If
        Dim filern As New IO.FileStream(f, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        ' Bytes needed are start + M blocks + (M−1) gaps. Example: start 10000, gap 1000, 128
        ' samples, 1 channel, 256 blocks gives 10000 − 1000 + 1128·256 = 297768.
        Dim fLen As Long = startIndex - stepN + CLng(stepN + sizeN * channel) * mCount
        If fLen > filern.Length Or fLen < 1 Then
            filern.Close()
            Return Nothing
        End If

        ' A block holds sizeN·channel bytes. Only channel = 3 with isGray collapses each block to
        ' sizeN gray values.
        Dim tempSize As Integer = sizeN * channel
        If channel = 3 And isGray = True Then
            tempSize = sizeN
        End If
        Dim klas As New ClassData2d(mCount, tempSize)
        Dim temp_data(0) As Double
        ReDim temp_data(tempSize - 1)

        filern.Seek(startIndex, IO.SeekOrigin.Begin)
        mCount = mCount - 1
        tempSize = tempSize - 1

        ' In gray mode each block is read as three consecutive planes (sizeN red, then green, then
        ' blue bytes) and combined with the luminance weights premultiplied by mul.
        If channel = 3 And isGray = True Then
            Dim imgr(0) As Byte
            Dim imgg(0) As Byte
            Dim imgb(0) As Byte
            ReDim imgr(sizeN - 1)
            ReDim imgg(sizeN - 1)
            ReDim imgb(sizeN - 1)
            Dim irate = 0.299 * mul
            Dim grate = 0.587 * mul
            Dim brate = 0.114 * mul

            filern.Read(imgr, 0, sizeN)
            filern.Read(imgg, 0, sizeN)
            filern.Read(imgb, 0, sizeN)
            For i = 0 To tempSize
                temp_data(i) = imgr(i) * irate + imgg(i) * grate + imgb(i) * brate
            Next
            klas.SetRowData(temp_data, 0)
            For k = 1 To mCount
                ' The gap is skipped only between blocks, which matches the −stepN in the length
                ' check above.
                filern.Seek(stepN, IO.SeekOrigin.Current)
                filern.Read(imgr, 0, sizeN)
                filern.Read(imgg, 0, sizeN)
                filern.Read(imgb, 0, sizeN)
                For i = 0 To tempSize
                    temp_data(i) = imgr(i) * irate + imgg(i) * grate + imgb(i) * brate
                Next
                klas.SetRowData(temp_data, k)
            Next
        Else
            Dim img_temp(0) As Byte
            ReDim img_temp(temp_data.Length - 1)
            filern.Read(img_temp, 0, img_temp.Length)
            For i = 0 To tempSize
                temp_data(i) = img_temp(i) * mul
            Next
            klas.SetRowData(temp_data, 0)
            For k = 1 To mCount
                filern.Seek(stepN, IO.SeekOrigin.Current)
                filern.Read(img_temp, 0, img_temp.Length)
                For i = 0 To tempSize
                    temp_data(i) = img_temp(i) * mul
                Next
                klas.SetRowData(temp_data, k)
            Next
        End If
        filern.Close()
        Return klas
    End Function
    ''' <summary>计算返回按行最大数值的列</summary>
    ''' <example>返回按行最大数值的列
    ''' <code>   
    ''' dim a(,) as double=...
    ''' dim maxNum=GetMaxIndexInRow(a)
    ''' </code>
    ''' </example>
    ''' <param name="a">需要计算的原始矩阵</param>
    ''' <returns>n行1列,每行的值最大的列</returns>
    Public Function GetMaxIndexInRow(ByRef a As Double(,)) As Double(,)
        ' Returns an N-by-1 column holding, for each row, the 1-based column of its largest value.
        ' Ties keep the first, so the row (3,7,7) yields 2.
        Dim w = a.GetLength(0)
        Dim h = (a.Length \ w) - 1
        w = w - 1
        Dim temp1 As Double(,) = New Double(0, 0) {}
        ReDim temp1(w, 0)
        For i = 0 To w
            Dim index = 0
            For j = 1 To h
                If a(i, j) > a(i, index) Then
                    index = j
                End If
            Next
            temp1(i, 0) = index + 1
        Next
        GetMaxIndexInRow = temp1
    End Function

    ''' <summary>Orders the count groups of SymVectorCount: larger counts first.</summary>
    Private Function SymVectorCount_Compare(ByVal x As KeyValuePair(Of UInteger, List(Of String)), ByVal y As KeyValuePair(Of UInteger, List(Of String))) As Integer
        ' Swapping the operands turns CompareTo's ascending order into a descending one.
        Return y.Key.CompareTo(x.Key)
    End Function


End Module
