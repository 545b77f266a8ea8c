' Fits four parameters a, b, c and d to the rows of a matrix named "data" on the shared form
' objForm_, then writes the fitted values into a matrix named "var". startFunction sets the solver
' settings, builds one four-value Vertex holding a starting guess, and builds one Edge per data
' row that keeps that row's x, y and z. Every Edge points at the same vertex and supplies three
' residuals and their analytic Jacobian to the base classes. endFunction runs after solving and
' copies the vertex values out. objForm_ must be assigned before either function is called, since
' every matrix read and write goes through it.
Imports MathSword.MathSwordDraw
Module ModuleOpt
    Public objForm_ As FormNumber
    Sub endFunction(ByRef vecVertex() As Object, ByRef vecEdge() As Object,
                              ByVal iterCount As Integer, ByVal loopCount As Integer,
                              ByVal minError As Double)
        For Each vec In vecEdge
            Dim a As Double = vec.chi2()
        Next
        ' Copies the fitted a to d into a 1x4 row vector. saveDataToMatrix returns False without
        ' writing if the form rejects the name "var".
        Dim t(3) As Double
        For i = 0 To 3
            t(i) = vecVertex(0).value_(i)
        Next
        saveDataToMatrix(t, "var")
    End Sub
    Function startFunction(ByRef vecVertex() As Object, ByRef vecEdge() As Object,
                           ByRef seedCount As Integer, ByRef solveType As Byte, ByRef iterCount As Integer,
                           ByRef loopCount As Integer, ByRef stopMinError As Double, ByRef stopInfError As Double, ByRef stopRealError As Double) As Boolean
        seedCount = 32 '设定使用的随机数的个数
        solveType = 1
        iterCount = 64
        loopCount = 256
        stopMinError = 1.0E-16
        stopInfError = 1.0E-12
        stopRealError = 1.0E-08
        ' If there is no matrix named "data", the function returns False and builds no vertices or
        ' edges. Each row needs at least three columns, because columns 0, 1 and 2 become x, y and
        ' z.
        Dim data(0, 0) As Double, isGetDataOk As Boolean = getData("data", data)
        If isGetDataOk = False Then Return False
        Dim dataLength As Integer = data.GetLength(0) '读取数据的行数
        Dim kVertexCount As Integer = 1 '设定顶点的个数
        ' Every edge is given the same vertex, so any update to a to d is seen by all residuals.
        ReDim vecVertex(kVertexCount - 1), vecEdge(dataLength - 1)
        vecVertex(0) = New Vertex
        ' Starting guess: a=1, b=2, c=3, d=4.5.
        vecVertex(0).value_(0) = 1.0
        vecVertex(0).value_(1) = 2.0
        vecVertex(0).value_(2) = 3.0
        vecVertex(0).value_(3) = 4.5
        For i = 0 To dataLength - 1
            Dim t As New Edge
            t.addVertex(0, vecVertex(0))
            t.x = data(i, 0)
            t.y = data(i, 1)
            t.z = data(i, 2)
            vecEdge(i) = t
        Next
        Return True
    End Function


    ''' <summary>
    ''' Stores a 1D array as a single-row matrix. For example, 4 values end up in K1(0,0) through
    ''' K1(0,3).
    ''' </summary>
    Private Function saveDataToMatrix(ByRef a() As Double, name As String) As Boolean
        If (objForm_.NameIsApply(name) = False) Then Return False
        Dim i As Integer = objForm_.MathIndex(name)
        Dim m1 As Integer = a.Length - 1
        ReDim objForm_.Math1(i).K1(0, m1)
        For j = 0 To m1
            objForm_.Math1(i).K1(0, j) = a(j)
        Next
        Return True
    End Function
    Private Function saveDataToMatrix(ByRef a(,) As Double, name As String) As Boolean
        If (objForm_.NameIsApply(name) = False) Then Return False
        Dim i As Integer = objForm_.MathIndex(name)
        Dim m1 As Integer = a.GetLength(0)
        ' Derives the last column index from the total length. For example, a 3x4 array has Length
        ' 12, 12\3=4, so m2=3.
        Dim m2 As Integer = a.Length \ m1 - 1
        m1 = m1 - 1
        ReDim objForm_.Math1(i).K1(m1, m2)
        For l1 = 0 To m1
            For l2 = 0 To m2
                objForm_.Math1(i).K1(l1, l2) = a(l1, l2)
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' The name is lowercased before lookup, and -1 means no matrix was found. Values are flattened
    ''' row by row: in a 2x3 matrix, K1(1,0) lands at data(3).
    ''' </summary>
    Private Function getData(ByVal name As String, ByRef data() As Double) As Boolean
        Dim i As Integer = objForm_.GetMathIndex(name.ToLower)
        If (i = -1) Then Return False
        Dim t As Matrix = objForm_.Math1(i)
        Dim m1 As Integer = t.m - 1, m2 As Integer = t.K1.Length \ t.m - 1, j As Integer
        ReDim data(t.K1.Length - 1)
        Dim ii As Integer = 0
        For i = 0 To m1
            For j = 0 To m2
                data(ii) = t.K1(i, j)
                ii += 1
            Next
        Next
        Return True
    End Function
    Private Function getData(ByVal name As String, ByRef data(,) As Double) As Boolean
        Dim i As Integer = objForm_.GetMathIndex(name.ToLower)
        If (i = -1) Then Return False
        Dim t As Matrix = objForm_.Math1(i)
        ' The column count is K1.Length divided by the row count t.m.
        Dim m1 As Integer = t.m - 1, m2 As Integer = t.K1.Length \ t.m - 1, j As Integer
        ReDim data(m1, m2)
        For i = 0 To m1
            For j = 0 To m2
                data(i, j) = t.K1(i, j)
            Next
        Next
        Return True
    End Function
    Class Vertex
        Inherits BaseVertex_c
        Sub New()
            MyBase.New(4)
        End Sub
        ''' <summary>
        ''' Adds the solver step to each parameter. dx must hold at least size_ entries.
        ''' </summary>
        Public Overrides Sub update(ByRef dx() As Double)
            For i = 0 To size_ - 1
                value_(i) += dx(i)
            Next
        End Sub
        Public Overrides Sub setValue(ByRef v() As Double)
            For i = 0 To size_ - 1
                value_(i) = v(i)
            Next
        End Sub
    End Class
    Class Edge
        Inherits BaseEdge_c
        Public x, y, z As Double
        Sub New()
            MyBase.New(3, 1)
            ' Every residual starts with unit weight.
            For i = 0 To errorCount_ - 1
                weight_(i) = 1
            Next
        End Sub
        Public Overrides Sub calculateError()
            Dim v0 As Vertex = vertex_(0)
            Dim a As Double = v0.value_(0), b As Double = v0.value_(1)
            Dim c As Double = v0.value_(2), d As Double = v0.value_(3)

            ' All three residuals are zero when the row satisfies y=ax+bz, bc(x+y)=dz and
            ' cz²+ay-bx+d=0.
            error_(0) = a * x + b * z - y
            error_(1) = b * c * (x + y) - d * z
            error_(2) = c * z ^ 2 + a * y - b * x + d
        End Sub
        Public Overrides Sub calculateJacobian()
            Dim v0 As Vertex = vertex_(0)
            Dim a As Double = v0.value_(0), b As Double = v0.value_(1)
            Dim c As Double = v0.value_(2), d As Double = v0.value_(3)

            ' Entry (k,j) is the derivative of error_(k) with respect to parameter j, in the order
            ' a, b, c, d. For example, the derivative of bc(x+y)-dz with respect to b is c(x+y).
            ' Any change to calculateError must be mirrored here.
            jacobian_(0)(0, 0) = x
            jacobian_(0)(0, 1) = z
            jacobian_(0)(0, 2) = 0
            jacobian_(0)(0, 3) = 0

            jacobian_(0)(1, 0) = 0
            jacobian_(0)(1, 1) = c * (x + y)
            jacobian_(0)(1, 2) = b * (x + y)
            jacobian_(0)(1, 3) = -z

            jacobian_(0)(2, 0) = y
            jacobian_(0)(2, 1) = -x
            jacobian_(0)(2, 2) = z ^ 2
            jacobian_(0)(2, 3) = 1
        End Sub
        ''' <summary>
        ''' Returning a constant 1 leaves the squared errors unscaled, whatever r is.
        ''' </summary>
        Public Overrides Function calWeightByLossFun(r As Double) As Double
            Return 1
        End Function
    End Class
End Module
