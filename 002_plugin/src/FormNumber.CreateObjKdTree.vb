' Runs one group of script commands on this form: creating objects, building and querying
' kd-trees, compressing files, vector operations and splitting an essential matrix into rotation
' and translation. Each command takes its arguments as text and resolves them through the shared
' symbol, matrix and object tables (SymValue_, Math1, ObjVar_) with GetSymIndex, GetMathIndex,
' GetObjIndex and getSymMatrix. It then checks ranges and calls a worker such as Class_kdTree or
' Run_Function. Results go back through ShowObject, ShowMatrix, DispObj or DispSyms into numbered
' output slots, with Names(0) as the first target. Any invalid argument reports through
' DispContant and ends the command early.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports plugin.ModuleFun

Partial Public Class FormNumber
    Inherits Form

#Region "创建对象"
    ''' <summary>
    ''' Takes one of three forms of argument: the name of a string variable holding an assembly
    ''' path, a .NET type name, or a numeric code that picks a built-in object, which is stored in
    ''' object variable Names(0).
    ''' </summary>
    Private Sub CreateObj(ByVal type_ As String)
        Dim index1 As Integer = GetSymIndex(type_)
        If index1 <> -1 Then
            type_ = SymValue_(index1).ArryValue.Item(0)
            ' The path is read from the first element of the string variable, so a variable with
            ' several strings uses only the first.
            Dim assem As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(type_) '加载程序集
            If assem Is Nothing Then
                DispContant("参数有误", False)
                Exit Sub
            End If
            ShowObject(assem, 0)
        Else
            type_ = getSymMatrix(type_)
            Dim intType As Byte
            ' Byte.TryParse accepts only 0–255, so text such as "256" or "-1" is not a code and is
            ' treated as a type name instead.
            If Not Byte.TryParse(type_, intType) Then
                ' With throwOnError False an unknown name yields Nothing, and ignoreCase False
                ' makes the lookup case-sensitive; unqualified names resolve only in the calling
                ' assembly or mscorlib.
                Dim Type1 As Type = Type.GetType(type_, False, False)
                If Type1 Is Nothing Then
                    DispContant("参数有误", False)
                    Exit Sub
                End If
                '实例化并传递给ShowObject过程
                ShowObject(Type1, 0)
                Exit Sub
            End If

            '0	窗体
            '1	RichTextBox控件
            '2	TextBox控件
            '3	Label控件
            '4	ComboBox控件
            '5	ListBox控件
            '6	TreeView控件
            '7	Button控件
            '8	RadioButton控件
            '9	ListView控件
            '10	TabControl控件
            '11	ProgressBar控件
            '12	PictureBox控件
            '13	菜单项
            '14	ListViewItem
            '15	TreeNode
            '16	WebBrowser浏览器
            '17	GroupBox
            '18	面板
            '19	上下文菜单
            '30	OpenFileDialog 打开文件对话框
            '31	SaveFileDialog 保存文件对话框
            '32	FolderBrowserDialog 文件夹浏览对话框
            '33	ColorDialog  颜色对话框
            '34	FontDialog  字体对话框

            '40 申请集合
            '60 插件
            '61 单位换算
            '62 无量纲
            '63 游戏
            '64 程序设计
            '65 非线性拟合
            '70 绘图
            '71 回归
            '72 帮助

            Dim obj As Object = Nothing
            ' Codes in the 0–255 range with no Case here, such as 20–29 or 35–39, reach Case Else
            ' and return without a message, leaving Names(0) untouched.
            Select Case intType
                Case 0
                    obj = New Form
                    obj.Width = 600
                    obj.Height = 400
                    obj.Icon = Me.Icon
                    obj.Font = Me.Font
                Case 1
                    obj = New RichTextBox()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 2
                    obj = New TextBox()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 3
                    obj = New Label()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 4
                    obj = New ComboBox()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 5
                    obj = New ListBox()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 6
                    obj = New TreeView()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 7
                    obj = New Button()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 8
                    obj = New RadioButton()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 9
                    obj = New ListView()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 10
                    obj = New TabControl()
                    obj.Font = Me.Font
                Case 11
                    obj = New ProgressBar()
                    obj.ForeColor = Color.Black
                Case 12
                    obj = New PictureBox()
                Case 13
                    obj = New ToolStripMenuItem()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 14
                    obj = New ListViewItem()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 15
                    obj = New TreeNode()
                    obj.NodeFont = Me.Font
                    obj.ForeColor = Color.Black
                Case 16
                    obj = New WebBrowser()
                Case 17
                    obj = New GroupBox()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 18
                    obj = New Panel()
                Case 19
                    obj = New ContextMenuStrip()
                    obj.Font = Me.Font
                    obj.ForeColor = Color.Black
                Case 30
                    obj = New OpenFileDialog()
                Case 31
                    obj = New SaveFileDialog()
                Case 32
                    obj = New FolderBrowserDialog()
                Case 33
                    obj = New ColorDialog()
                Case 34
                    obj = New FontDialog()

                Case 40
                    obj = New ArrayList()
                Case 60
                    obj = New FormPS
                Case 61
                    obj = New FormUnitConversion
                Case 62
                    obj = New FormDimensionless
                Case 63
                    obj = New FormGame
                Case 64
                    obj = New FormProgram
                Case 65
                    obj = New FormGAnlinfit
                Case 66
                    obj = New FormSpecialFit
                Case 70
                    obj = New FormPlotData
                Case 71
                    obj = New Form_Reg
                Case 72
                    obj = New FormHelp
                Case 255
                    obj = Me
                ' Code 67 creates nothing, so obj stays Nothing and that Nothing is still stored
                ' into the target variable and displayed.
                Case 67

                Case Else
                    Exit Sub
            End Select
            Dim index As Integer = ObjIndex(Names(0))
            Try
                ' And binds tighter than Or, so this reads intType <= 13 Or (intType >= 60 And
                ' intType <> 255): codes 0–13 and 60–254 get a name, while 14–40 and 255 keep
                ' theirs. For example, 15 (TreeNode) is skipped and 61 is named. The name is the
                ' millisecond tick count as text.
                If intType <= 13 Or intType >= 60 And intType <> 255 Then
                    ' The late-bound Name assignment sits in a Try with an empty Catch, so a
                    ' failure here never stops the object from being stored.
                    obj.Name = Environment.TickCount.ToString()
                End If
            Catch ex As Exception
            End Try

            ObjVar_(index).Value = obj

            DispObj(index, False)

        End If


    End Sub
#End Region

#Region "KdTree"
    ''' <summary>
    ''' Builds a kd-tree from the matrix named by a. Each other argument may be empty to take its
    ''' default: depth 16, branch count 32, median scan 128, start dimension 1 and max dimension
    ''' equal to the column count. The tree is shown as an object result.
    ''' </summary>
    Private Sub KdTreeCreate(ByVal a As String, ByVal maxDepth As String, ByVal maxCount As String, ByVal medianCount As String, ByVal startDimension As String, ByVal maxDimension As String)
        Dim n1 As Integer = GetMathIndex(a)
        Dim i1, i2, i3 As Integer
        If n1 = -1 Then
            DispContant("第1个参数必须为矩阵变量", False)
            Exit Sub
        End If
        '第2个参数  最大深度
        maxDepth = getSymMatrix(maxDepth)
        Dim intMaxDepth As Byte
        If maxDepth = "" Then
            intMaxDepth = 16
        Else
            ' The depth is kept in a Byte, so only 0–255 is allowed.
            If Not Integer.TryParse(maxDepth, i1) OrElse i1 > &HFF OrElse i1 < 0 Then
                DispContant("第" & 2.ToString() & "参数有误", False)
                Exit Sub
            End If
            intMaxDepth = i1
        End If

        '第3个参数  分支保留的最大个数
        maxCount = getSymMatrix(maxCount)
        If maxCount = "" Then
            i1 = 32
        Else
            If Not Integer.TryParse(maxCount, i1) Then
                DispContant("第" & 3.ToString() & "参数有误", False)
                Exit Sub
            ElseIf i1 < 1 Then
                DispContant("第" & 3.ToString() & "参数有误", False)
                Exit Sub
            End If
        End If
        '第4个参数  划分左右子树时  最大遍历  
        medianCount = getSymMatrix(medianCount)
        If medianCount = "" Then
            i2 = 128
        Else
            If Not Integer.TryParse(medianCount, i2) Then
                DispContant("第" & 4.ToString() & "参数有误", False)
                Exit Sub
            ElseIf i2 <= 0 Then
                DispContant("第" & 4.ToString() & "参数有误", False)
                Exit Sub
            End If
        End If
        '第5个参数   起始维数
        startDimension = getSymMatrix(startDimension)

        If startDimension = "" Then
            i3 = 1
        Else
            If Not Integer.TryParse(startDimension, i3) Then
                DispContant("第" & 5.ToString() & "参数有误", False)
                Exit Sub
            ElseIf i3 < 1 Or i3 * Math1(n1).m > Math1(n1).K1.Length Then
                DispContant("第" & 5.ToString() & "参数有误", False)
                Exit Sub
            End If
        End If
        '第6个参数   最大维数
        maxDimension = getSymMatrix(maxDimension)
        Dim intMaxDimension As Integer
        If maxDimension = "" Then
            ' Integer division of the element count by the row count gives the columns, for
            ' example 300 \ 100 = 3.
            intMaxDimension = Math1(n1).K1.Length \ Math1(n1).m
        Else
            If Not Integer.TryParse(maxDimension, intMaxDimension) Then
                DispContant("第" & 6.ToString() & "参数有误", False)
                Exit Sub
            ElseIf intMaxDimension < i3 Or intMaxDimension * Math1(n1).m > Math1(n1).K1.Length Then
                DispContant("第" & 6.ToString() & "参数有误", False)
                Exit Sub
            End If
        End If


        Dim x = Math1(n1)
        Dim kdTree1_ = New Class_kdTree()
        '构造数据

        Dim rows As Integer = x.m - 1
        ' rows and columns are upper bounds (last index), so ReDim and the loops cover the whole
        ' matrix, including columns outside the start–max range.
        Dim columns As Integer = x.K1.Length \ x.m - 1


        ReDim kdTree1_.data(rows, columns)
        Dim i As Integer
        Dim j As Integer

        For j = 0 To rows
            For i = 0 To columns
                kdTree1_.data(j, i) = x.K1(j, i)
            Next
        Next
        kdTree1_.maxCount = i1
        kdTree1_.maxDepth = intMaxDepth
        ' The user gives 1-based dimensions and the tree stores 0-based column indexes: start 2
        ' and max 3 become 1 and 2.
        kdTree1_.maxDimension = intMaxDimension - 1
        kdTree1_.startDimension = i3 - 1
        kdTree1_.maxCount = i1
        kdTree1_.medianCount = i2

        ' Init is called only after data and every parameter have been assigned.
        kdTree1_.Init()

        ShowObject(kdTree1_, 0)

    End Sub

    'Class_kdTree
    Private Sub KdtreeSearchNN(ByVal kd As String, x As String)


        ' A missing name and a stored value that cannot convert to Class_kdTree both jump to label
        ' 10, which reports that the first argument is not a kd-tree.
        Dim n0 As Integer = GetObjIndex(kd)
        Dim kdTree_ As Class_kdTree = Nothing
        If n0 = -1 Then
            GoTo 10
        End If
        Try
            kdTree_ = ObjVar_(n0).Value
        Catch ex As Exception
            GoTo 10
        End Try

        Dim n1 As Integer = GetMathIndex(x)

        If n1 = -1 Then
            DispContant("第2个参数非矩阵变量", False)
            Exit Sub
        ElseIf Math1(n1).K1.Length \ Math1(n1).m < kdTree_.maxDimension + 1 Then
            DispContant("第2个参数维度有误", False)
            Exit Sub
        End If
        Dim tx = Math1(n1)
        ' Both outputs start as 1×1 placeholders, and whatever arrays they hold after the search
        ' are what gets shown.
        Dim pNodes = New Double(0, 0) {}
        Dim pResults = New Double(0, 0) {}


        kdTree_.SearchNearestNeighbor(tx.K1, pResults, pNodes)
        Dim len As Integer = pResults.Length
        ' Nodes go to output slot 0 and results to slot 1.
        ShowMatrix(pNodes, 0)
        ShowMatrix(pResults, 1)

        Exit Sub
10:     DispContant("第1个参数非有效kdTree对象", False)

    End Sub

    ''' <summary>
    ''' Radius search: the query must be a single-row matrix with at least maxDimension + 1 columns,
    ''' and the radius must parse as a non-negative Double. Outputs are the returned integer, then
    ''' nodes, then results.
    ''' </summary>
    Private Sub KdTreeSearchRadius(ByVal kd As String, ByVal x As String, ByVal r As String)
        Dim n0 As Integer = GetObjIndex(kd)
        Dim kdTree_ As Class_kdTree = Nothing
        If n0 = -1 Then
            GoTo 60
        End If
        Try
            kdTree_ = ObjVar_(n0).Value
        Catch ex As Exception
            GoTo 60
        End Try

        Dim n1 As Integer = GetMathIndex(x)

        If n1 = -1 Then
            GoTo 30
        ElseIf Math1(n1).m <> 1 Or Math1(n1).K1.Length < kdTree_.maxDimension + 1 Then
            GoTo 30  '输入参数维度与KDTREE不匹配
        End If
        r = getSymMatrix(r)
        Dim dr As Double
        If Not Double.TryParse(r, dr) OrElse dr < 0.0 Then
            DispContant("第3个参数有误", False)
            Exit Sub
        End If
        ' SearchByRadius takes a 1D vector, so row 0 of the matrix is copied element by element
        ' into tx_.
        Dim tx_ = New Double(Math1(n1).K1.Length - 1) {}
        Dim pNodes = New Double(0, 0) {}
        Dim pResults = New Double(0, 0) {}

        Dim ti As Integer
        For ti = 0 To tx_.Length - 1
            tx_(ti) = Math1(n1).K1(0, ti)
        Next
        ' ti is reused to hold the integer SearchByRadius returns, which is shown in slot 0.
        ti = kdTree_.SearchByRadius(tx_, dr, pNodes, pResults)

        ShowMatrix(ti, 0)
        ShowMatrix(pNodes, 1)
        ShowMatrix(pResults, 2)
        Exit Sub

60:     DispContant("第1个参数非有效kdTree对象", False)
        ' This Exit Sub keeps the label-60 path from falling through into the label-30 message.
        Exit Sub
30:     DispContant("第2个参数有误", False)
    End Sub
#End Region

#Region "文件压缩"
    '文件压缩
    Private Sub FileCompress(ByVal src As String, ByVal dst As String, ByVal method As String, ByRef IsCompress As Boolean, ByVal isOnlyFile As String)
        ' src and dst may name string variables, in which case their first string is the path;
        ' otherwise the text is used literally as a path. Unlike method, they are not passed
        ' through getSymMatrix.
        Dim n As Integer = GetSymIndex(src)
        If n <> -1 Then
            src = SymValue_(n).ArryValue.Item(0)
        End If
        n = GetSymIndex(dst)
        If n <> -1 Then
            dst = SymValue_(n).ArryValue.Item(0)
        End If
        Dim mode As Byte = 0

        ' With no method given, mode 1 is chosen when the compressed side ends in ".deflate": the
        ' destination when compressing and the source when decompressing. For example, compressing
        ' a.txt to a.deflate gives mode 1, and to a.zip gives mode 0.
        If method = "" Then
            mode = 0
            If IsCompress Then
                If dst.ToLower.EndsWith(".deflate") Then
                    mode = 1
                End If
            Else
                If src.ToLower.EndsWith(".deflate") Then
                    mode = 1
                End If
            End If
        Else
            method = getSymMatrix(method)
            n = 0
            ' The TryParse result is ignored: non-numeric text leaves n at 0, and only exactly 1
            ' selects mode 1.
            Integer.TryParse(method, n)
            If n <> 1 Then
                mode = 0
            Else
                mode = 1
            End If
        End If
        Dim isRar As Boolean = True
        isOnlyFile = getSymMatrix(isOnlyFile)
        n = 0
        ' Only isOnlyFile = 1 changes anything. It switches compression to CompressFileOld, while
        ' decompression calls DeCompressFile either way.
        Integer.TryParse(isOnlyFile, n)
        If n = 1 Then
            isRar = False
        End If
        Try
            If isRar Then
                If IsCompress Then
                    ' isRar is reused from here on as the success flag, and any exception also
                    ' counts as failure.
                    isRar = Run_Function.CompressFile(src, dst, mode)
                Else
                    isRar = Run_Function.DeCompressFile(src, dst, mode)
                End If


            Else
                If IsCompress Then
                    isRar = Run_Function.CompressFileOld(src, dst, mode)
                Else
                    isRar = Run_Function.DeCompressFile(src, dst, mode)
                End If

            End If
        Catch ex As Exception
            isRar = False
        End Try
        ' The result matrix is forced to one row, and only success writes 1 into its first
        ' element; on failure that element is left as it was.
        n = MathIndex(Names(0))  '设置当前矩阵
        Math1(n).m = 1
        If isRar Then
            Math1(n).K1(0, 0) = 1
        End If
        显示矩阵(Math1(n).K1, 1, n)

    End Sub

    ''' <summary>
    ''' Searches for a compressed form of a file through Run_Function.FileBestCompress. An empty
    ''' path opens a file dialog, and cancelling it ends the command silently. The returned text is
    ''' appended to string variable Names(0).
    ''' </summary>
    Private Sub FileBestCompress(ByRef oldf As String, ByVal savef As String, ByVal depth As String, ByVal tryKeyMaxCount As String, ByVal limitSize As String, ByVal limitKeyLength As String)
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim DegreeOfCompress As Double


        oldf = getSymMatrix(oldf)
        savef = getSymMatrix(savef)
        depth = getSymMatrix(depth)
        tryKeyMaxCount = getSymMatrix(tryKeyMaxCount)
        limitKeyLength = getSymMatrix(limitKeyLength)
        limitSize = getSymMatrix(limitSize)

        If oldf = "" Then
            Dim ofd1 As New OpenFileDialog()
            ofd1.Filter = "*.*|*.*"
            If ofd1.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
            oldf = ofd1.FileName
        End If
        If savef = "" Then
            Dim sfd1 As New SaveFileDialog
            sfd1.Filter = "*.*|*.*"
            If sfd1.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
            savef = sfd1.FileName
        End If
        '参数正确性检测
        If Not My.Computer.FileSystem.FileExists(oldf) Then
            DispContant("第1个参数有误", False)
            Exit Sub
        End If
        ' A destination that does not yet exist is probed by writing an empty file and deleting it
        ' again, so an unwritable path fails here. An existing file is not probed.
        If Not My.Computer.FileSystem.FileExists(savef) Then
            Try
                My.Computer.FileSystem.WriteAllText(savef, "", True)
                My.Computer.FileSystem.DeleteFile(savef)
            Catch ex As Exception
                DispContant("第2个参数有误", False)
                Exit Sub
            End Try
        End If
        If depth = "" Then
            i1 = 16
        Else
            ' Integer.TryParse sets i1 to 0 on failure, so non-numeric depth becomes 0, as do
            ' negatives.
            Integer.TryParse(depth, i1)
            If i1 < 0 Then
                i1 = 0
            End If
        End If
        If tryKeyMaxCount = "" Then
            i2 = 256
        Else
            Integer.TryParse(tryKeyMaxCount, i2)
            ' Values below 1, and non-numeric text, end up as 0.
            If i2 < 1 Then
                i2 = 0
            End If
        End If
        If limitKeyLength = "" Then
            i3 = 9
        Else
            ' No range check is applied, and non-numeric text gives 0.
            Integer.TryParse(limitKeyLength, i3)
        End If
        If limitSize = "" Then
            DegreeOfCompress = 0.9
        Else
            ' Non-numeric text yields 0.0, which is kept; only negative values fall back to 0.9.
            Double.TryParse(limitSize, DegreeOfCompress)
            If DegreeOfCompress < 0 Then
                DegreeOfCompress = 0.9
            End If
        End If

        ' The limit size is passed before the key length, the reverse of this method's parameter
        ' order.
        Dim resStr As String = Run_Function.FileBestCompress(oldf, savef, i1, i2, DegreeOfCompress, i3)
        i1 = SymIndex(Names(0))
        ' Add appends, so earlier strings in the target variable are kept and the new result goes
        ' at the end.
        SymValue_(i1).ArryValue.Add(resStr)
        DispSyms(i1)
        ' A second output name receives DegreeOfCompress as it stands after the call.
        If Names.Length > 1 Then
            ShowMatrix(DegreeOfCompress, 1)
        End If
    End Sub
#End Region


#Region "向量函数"
    'type  叉乘  点乘  向量夹角   
    Private Sub VectorFun(ByVal a As String, ByVal b As String, ByRef type As Byte)
        ' type 0 is the cross product, 1 the dot product and 2 the angle, except that type 0 with
        ' no second argument rotates a 2-element vector treated as a complex number. Other type
        ' values pass the checks but show nothing.
        Dim Math2 As Matrix = Nothing


        If GetMatrixFromVar(a, 1, Math2) Then
            Dim Math3 As Matrix
            Dim k1(), k2() As Double
            If type = 0 And b = "" Then
                '复数乘法
                If Math2.K1.Length <> 2 Then
                    DispContant("变量维度必须为2", False)
                    Exit Sub
                End If
                Dim Temp1() As Double = CopyArry2DTo1D(Math2.K1)
                Dim f1 As Double = Temp1(0)
                Dim f2 As Double = Temp1(1)
                ' Multiplying a + bi by i gives -b + ai, so (3, 4) becomes (-4, 3).
                Temp1(0) = -f2
                Temp1(1) = f1
                ShowMatrix(Temp1, 0)

            Else
                Math3 = Nothing
                If GetMatrixFromVar(b, 2, Math3) Then
                    ' Only the first vector's length is checked here, but the equal-length test
                    ' that follows forces the second to be 3 as well.
                    If type = 0 AndAlso Math2.K1.Length <> 3 Then
                        DispContant("第1个变量大小只能为3", False)
                        Exit Sub
                    End If
                    If Math2.K1.Length <> Math3.K1.Length Then
                        DispContant("两个参数长度不一致", False)
                        Exit Sub
                    End If

                    k1 = CopyArry2DTo1D(Math2.K1)
                    k2 = CopyArry2DTo1D(Math3.K1)
                    Select Case type
                        Case 0  '叉乘
                            Dim k3(2) As Double
                            VectorCross(k1, k2, k3)
                            ShowMatrix(k3, 0)
                        Case 1 '点乘
                            ShowMatrix(VectorDot(k1, k2), 0)
                        Case 2 '向量夹角
                            ShowMatrix(VectorAngle(k1, k2), 0)
                    End Select
                End If
            End If

        End If

    End Sub

#End Region

#Region "计算机视觉中的相机标定SLAM_TrackLocalMap"
    ''' <summary>
    ''' Checks the essential matrix, the optional point sets and the camera matrices, setting ret to
    ''' -1 and jumping to label 30 on any bad argument; otherwise it calls
    ''' Run_Function.SLAM_GetRTFromEssentialMatrix. The outputs are ret, then R and T when ret &gt;
    ''' 0, then R1 and T1 only when ret = 2.
    ''' </summary>
    Private Sub SLAM_EssentialMatrixToRt(eMat As String, p0 As String, p1 As String, k0 As String, k1 As String, isSvd0 As String)
        'eMat  本质矩阵
        'p0    第1个图中的 二维或三维，适用于单应矩阵和本质矩阵
        'p1    第2个图中的 二维或三维，适用于单应矩阵和本质矩阵

        'n0    结果    返回整数
        'R     旋转矩阵 3*3
        'T     平移矩阵  3*1

        'R1     旋转矩阵 3*3   选解2时
        'T1     平移矩阵 3*1     选解2时
        '返回整数，0分解失败，1 选解1，分解， 2  选解2
        Dim ret As Int32
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer

        Dim kk0(0, 0) As Double
        Dim kk1(0, 0) As Double

        Dim K_0(2, 2) As Double
        Dim K_1(2, 2) As Double
        Dim R(2, 2) As Double
        Dim T(2, 0) As Double
        Dim R1(2, 2) As Double
        Dim T1(2, 0) As Double

        i1 = GetMathIndex(eMat)
        If i1 = -1 Then
            ret = -1
            GoTo 30
        End If
        ' The essential matrix must be exactly 3×3.
        If Math1(i1).K1.Length <> 9 OrElse Math1(i1).m <> 3 Then
            ret = -1
            GoTo 30
        End If
        '必要性检测
        If p0 = "" Or p1 = "" Then
            ' When either point set is missing, kk1 stays a 1×1 array and the identity default for
            ' K_0 below is never applied, because that default lives only in the branch where both
            ' sets are given.
            kk0 = Nothing
        Else
            i2 = GetMathIndex(p0)
            If i2 = -1 Then
                ret = -1
                GoTo 30
            End If

            ' m equal to the element count means a single column, so a 5×1 point matrix is
            ' rejected and a 5×2 matrix is accepted.
            If Math1(i2).m = Math1(i2).K1.Length Then
                ret = -1
                GoTo 30
            End If
            i3 = GetMathIndex(p1)
            If i3 = -1 Then
                ret = -1
                GoTo 30
            End If

            If Math1(i3).m = Math1(i3).K1.Length Then
                ret = -1
                GoTo 30
            End If

            ' Both point sets must have the same row count; their column counts are not compared.
            If Math1(i3).m <> Math1(i2).m Then
                ret = -1
                GoTo 30
            End If
            kk0 = Math1(i2).K1 : kk1 = Math1(i3).K1

            If k0 = "" Then
                K_0(0, 0) = 1.0
                K_0(1, 1) = 1.0
                K_0(2, 2) = 1.0

            Else
                ' i3 can be reused for the camera matrix because kk1 has already captured the
                ' second point set.
                i3 = GetMathIndex(k0)
                If i3 = -1 Then
                    ret = -1
                    GoTo 30
                End If
                If Math1(i3).m <> 3 OrElse Math1(i3).K1.Length <> 9 Then
                    ret = -1
                    GoTo 30
                End If
                K_0 = Math1(i3).K1
            End If
            If k1 = "" Then
                ' Array assignment copies the reference, so K_1 and K_0 are the same array when no
                ' second camera matrix is given.
                K_1 = K_0
            Else
                i4 = GetMathIndex(k1)
                If i4 = -1 Then
                    ret = -1
                    GoTo 30
                End If
                If Math1(i4).m <> 3 OrElse Math1(i4).K1.Length <> 9 Then
                    ret = -1
                    GoTo 30
                End If
                K_1 = Math1(i4).K1
            End If
        End If

        Dim b = False
        If isSvd0 <> "" Then
            ' ret briefly holds the parsed flag: any non-zero integer sets b, non-numeric text
            ' gives False, and the call below overwrites ret.
            isSvd0 = getSymMatrix(isSvd0)
            ret = 0
            Integer.TryParse(isSvd0, ret)
            b = ret <> 0
        End If
        ' R, T, R1 and T1 are preallocated as 3×3 and 3×1 arrays, and those arrays are what gets
        ' shown afterwards.
        ret = Run_Function.SLAM_GetRTFromEssentialMatrix(Math1(i1).K1, R, T, R1, T1, kk0, kk1, K_0, K_1, b)


30:

        ' On a validation failure only -1 is shown, since the matrix outputs require ret > 0.
        ShowMatrix(ret, 0)
        If ret > 0 Then
            ShowMatrix(R, 1)
            ShowMatrix(T, 2)
            If ret = 2 Then
                ShowMatrix(R1, 3)
                ShowMatrix(T1, 4)
            End If
        End If

    End Sub
#End Region

End Class
