' Holds the setup and helper logic for a fitting form: it lists the matrices in ObjForm.Math1 in
' two combo boxes, checks the chosen dependent and independent matrices, and stores them in the
' shared fields Py and Px. GetIndex must succeed before code that reads Py or Px. callOtherCall
' builds a design matrix from Px-style data and hands it to FormExpress.Run, then clears IsRun.
' SolveCholeskyLDL solves a symmetric system by LDL^T factorization in place. WndProc and the
' close and minimize buttons let the borderless window be dragged and controlled.
Partial Public Class FormFun
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Overwrites the lower triangle of L with a unit lower factor and its diagonal with D, then
    ''' overwrites b with y and writes x. n is the last index, so arrays need n+1 entries. Example:
    ''' A=[[4,2],[2,3]], b=[2,3], n=1 gives L(1,0)=0.5, D=[4,2], y=[2,2], x=[0,1].
    ''' </summary>
    Private Function SolveCholeskyLDL(L As Double(,), b As Double(), ByRef x As Double(), n As Integer) As Boolean
        '求n元线性方程LX=b,其中L为Cholesky分解的下三角矩阵' x为解
        '返回false则表示矩阵非法,即第L(i, i)=0,第i方程的右边不全为0时或有解不是有限数
        If L(0, 0) = 0 Then
            '原矩阵非cholesky矩阵
            Return False
        End If
        Dim i, j As Integer
        Dim sum As Double
        'cholesky分解,这个方法比教材中的LL^T分解要快
        For i = 1 To n
            For j = 0 To i - 1
                sum = L(i, j)
                For k = 0 To j - 1
                    sum = sum - L(k, k) * L(i, k) * L(j, k)
                Next
                ' L(i,j) = (A(i,j) − Σ D(k)·L(i,k)·L(j,k)) / D(j). Only entries with j<i are read,
                ' so the upper triangle is ignored.
                L(i, j) = sum / L(j, j)
            Next
            sum = L(i, i)
            For k = 0 To i - 1
                sum = sum - L(k, k) * L(i, k) ^ 2 '当矩阵A非正定时此处得到的sum可能为负,则后面的计算会返回最大值(MaxVaule)_
                '而不会报self-cholesky矩阵非法的错,需将MaxVaule返回false
            Next
            If sum = 0 Then
                '说明矩阵降秩可能是非法矩阵
                Return False
            End If
            ' The diagonal now holds D(i). Only an exact zero is rejected; a negative pivot is
            ' kept.
            L(i, i) = sum
        Next
        '解Ly=b
        For i = 0 To n
            sum = b(i)
            For k = 0 To i - 1
                sum = sum - L(i, k) * b(k)
            Next
            ' L has an implied unit diagonal, so no division is needed here.
            b(i) = sum
        Next
        '解L^Tx=y
        For i = n To 0 Step -1
            ' Dividing by D(i) first and then subtracting L^T terms solves D·L^T·x = y in one
            ' backward pass.
            sum = b(i) / L(i, i)
            For k = i + 1 To n
                sum = sum - L(k, i) * x(k)
            Next
            ' A tiny pivot can make the result infinite or NaN. That shows up here rather than at
            ' the zero test above.
            If Double.IsInfinity(sum) Or Double.IsNaN(sum) Then
                '当LDL^ty=b中y为0,此时矩阵D为奇异矩阵
                Return False
            End If
            x(i) = sum
        Next
        Return True
    End Function
    ''' <summary>
    ''' Shows a message and returns False at the first failed check.
    ''' </summary>
    Private Function GetIndex() As Boolean
        '设定X,Y的矩阵
        Dim index As Integer
        index = ObjForm.GetMathIndex(ComboBox_y.Text)
        If index = -1 Then
            MessageBox.Show("因变量有误", "出错")
            Return False
        End If
        Py = ObjForm.Math1(index)
        ' K1.Length equals m only when K1 has exactly one column.
        If Py.K1.Length <> Py.m Then
            MessageBox.Show("因变量列数必须为1", "出错")
            Return False
        End If
        ' Fit type index 4 accepts only targets that are exactly 0 or 1.
        If ComboBox_FitType.SelectedIndex = 4 Then
            '检测因变量范围
            For index = 0 To Py.m - 1
                If Py.K1(index, 0) <> 0 And Py.K1(index, 0) <> 1 Then
                    MessageBox.Show("在阈值匹配模式下因变量的值只能是0或1", "出错")
                    Return False
                End If
            Next
        End If
        index = ObjForm.GetMathIndex(ComboBox_x.Text)
        If index = -1 Then
            MessageBox.Show("自变量有误", "出错")
            Return False
        End If
        Px = ObjForm.Math1(index)
        If Px.m <> Py.m Then
            MessageBox.Show("自变量与因变量行数不一致", "出错")
            Return False
        End If
        Return True
    End Function

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        '去掉标题栏,就无法移动窗口了,此代码再加上原窗口风格,重新可以移动窗口
        If m.Msg = &H84 And m.Result = 1 Then
            m.Result = 2
        End If
    End Sub
    Private Sub FormAutoFit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Button_Close.BackgroundImage = ObjForm.Button_Close.BackgroundImage
        Button_Min.BackgroundImage = ObjForm.Button_Min.BackgroundImage
        Me.TopMost = ObjForm.TopMost
        Me.TopLevel = True
        ComboBox_R2.Text = "0.8"
        LoadInfo()
        NumericUpDown_CloseN.Visible = False
        '设定默认的拟合方式
        ComboBox_FitType.SelectedIndex = 0

        '设定默认的复数模式
        ComboBox_ReDo_X.SelectedIndex = 0
        '设定默认的XY轴设置
        ComboBox_MaxX.SelectedIndex = 0
        ComboBox_MinX.SelectedIndex = 0
        ComboBox_Max_X.SelectedIndex = 0
        ComboBox_Min_X.SelectedIndex = 0
    End Sub
    Private Sub LoadInfo()
        Dim len As Integer = ObjForm.Math1.Length - 1
        Dim i As Integer
        For i = 0 To len
            ComboBox_x.Items.Add(ObjForm.Math1(i).Name)
            ComboBox_y.Items.Add(ObjForm.Math1(i).Name)
        Next
        ' The last matrix defaults to y and the one before it to x. With a single matrix, both
        ' default to index 0.
        ComboBox_y.SelectedIndex = len
        If len > 0 Then
            ComboBox_x.SelectedIndex = len - 1
        Else
            ComboBox_x.SelectedIndex = 0
        End If
    End Sub

    Private Sub Button_Close_Click(sender As Object, e As EventArgs) Handles Button_Close.Click
        Me.Dispose()
    End Sub

    Private Sub Button_Min_Click(sender As Object, e As EventArgs) Handles Button_Min.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Scans column j over every row. The ElseIf is enough because both bounds start at the first
    ''' value.
    ''' </summary>
    Private Sub GetMinMax(ByRef x As Double(,), ByRef Minx As Double, ByRef Maxx As Double, ByRef j As Integer)
        '获取X的最大最小值
        Dim len As Integer = x.GetUpperBound(0)
        Dim i As Integer
        Minx = x(0, j)
        Maxx = Minx
        For i = 1 To len
            If x(i, j) > Maxx Then
                Maxx = x(i, j)
            ElseIf x(i, j) < Minx Then
                Minx = x(i, j)
            End If
        Next
    End Sub
    Private Sub GetMinMax(ByRef x As Double(), ByRef Minx As Double, ByRef Maxx As Double)
        '获取X的最大最小值
        Dim len As Integer = x.Length - 1
        Dim i As Integer
        Minx = x(0)
        Maxx = Minx
        For i = 1 To len
            If x(i) > Maxx Then
                Maxx = x(i)
            ElseIf x(i) < Minx Then
                Minx = x(i)
            End If
        Next
    End Sub
    Private Sub callOtherCall(minNum As Integer, maxNum As Integer, threadNum As Integer, maxError As Double, minR2 As Double, ByRef ef As String(), ByRef x As Double(,), ByRef y As Double(,))
        If minNum > maxNum Then
            Dim tmp = minNum
            minNum = maxNum
            maxNum = tmp
        End If
        Dim f As New FormExpress
        ' Enables all eleven function flags. In currentMethod only indices 1 to 5 are set, so
        ' index 0 keeps its default False.
        f.currentFun = New Boolean(10) {}
        For i As Integer = 0 To 10
            f.currentFun(i) = True
        Next
        f.currentMethod = New Boolean(5) {}
        For i As Integer = 1 To 5
            f.currentMethod(i) = True
        Next
        Dim m, n As Integer
        Dim mx As Matrix
        Dim expressList As ArrayList
        m = Py.m - 1
        ' For x with 10 rows and 3 columns, Length is 30 and n = 30 \ 10 = 3. mx is then 10×4:
        ' column 0 holds ones, and columns 1 to 3 take x columns 0 to 2. The integer division
        ' assumes x has Py.m rows.
        n = x.Length \ Py.m
        mx = New Matrix
        mx.K1 = New Double(m, n) {}
        For i As Integer = 0 To m
            ' Column 0 is the all-ones intercept column, paired with the "1" expression below.
            mx.K1(i, 0) = 1
        Next
        expressList = New ArrayList
        expressList.Add("1")
        For j = 1 To n
            Dim y_id As Integer = j - 1
            ' An empty expression leaves that design column at zero and labels it "None", which
            ' keeps column positions aligned with expressList.
            If ef(y_id) = "" Then
                expressList.Add("None")
            Else
                For i = 0 To m
                    mx.K1(i, j) = x(i, y_id)
                Next
                expressList.Add(ef(y_id))
            End If
        Next
        mx.m = Py.m
        f.Run(mx, Py, expressList, True, maxError, minR2, minNum, maxNum,
              threadNum, 9999, 0, 16)
        ' IsRun is cleared only after f.Run returns.
        IsRun = False
    End Sub
End Class
