' Implements several console commands of the numeric form. Each command takes string arguments
' that name stored matrix or symbol variables, looks them up, checks their shapes and reports a
' problem through DispContant before doing any work. Valid input becomes camera reprojections,
' geometric distances, a two-line fit, regex-filtered file output or a sorted symbol list, and
' results go back through ShowMatrix or DispSymVector with a slot number. The tree and SLAM
' commands instead fill a Form_PlotBar, show it and register it with ShowObject. The command list
' box shares CommandLine_Row with the editor: it rewrites that line while browsing and resets the
' row to -1 once a choice is committed.
Imports System.Math
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Projects N 3-D points through a 4x4 pose and an optional 3x3 intrinsic matrix and returns an
    ''' N x 2 matrix of image coordinates; arguments are resolved in order, and a failed lookup
    ''' exits silently because GetMatrixFromVar gets the argument position for its own message.
    ''' </summary>
    Private Sub SLAMReprojection(ByRef var() As String)
        Dim r1 As Matrix = Nothing
        If GetMatrixFromVar(var(0), 1, r1) = False Then Exit Sub
        Dim p As Matrix = Nothing
        If GetMatrixFromVar(var(1), 2, p) = False Then Exit Sub

        ' The pose must have 4 rows and 16 elements, so it is 4x4; the points must have exactly 3
        ' columns because the row count times 3 has to equal the element count.
        If r1.m <> 4 Or r1.K1.Length <> 16 Then
            DispContant("第1个参数维数不正确", False) : Exit Sub
        End If
        If p.m * 3 <> p.K1.Length Then
            DispContant("第2个参数维数不正确", False) : Exit Sub
        End If

        Dim K As Matrix
        Dim KK(2, 2) As Double
        K = Nothing
        ' With only two arguments the intrinsics default to the identity (the other entries of KK
        ' are already zero), so the output is just X/Z and Y/Z of the transformed point.
        If var.Length = 3 Then
            If GetMatrixFromVar(var(2), 3, K) = False Then Exit Sub
            If K.m <> 3 Or K.K1.Length <> 9 Then
                DispContant("第3个参数维数不正确", False) : Exit Sub
            End If
            KK = K.K1
        Else
            KK(0, 0) = 1 : KK(1, 1) = 1 : KK(2, 2) = 1
        End If

        Dim out1(0, 0) As Double, X(2) As Double

        Dim j As Integer = p.m - 1
        ReDim out1(j, 1)
        Dim tmp As Double
        For i As Integer = 0 To j
            ' Each point is rotated by the upper-left 3x3 block, scaled by the pose's bottom-right
            ' entry, then shifted by the last column: X = s*R*p + t.
            X(0) = r1.K1(3, 3) * (r1.K1(0, 0) * p.K1(i, 0) + r1.K1(0, 1) * p.K1(i, 1) + r1.K1(0, 2) * p.K1(i, 2)) + r1.K1(0, 3)
            X(1) = r1.K1(3, 3) * (r1.K1(1, 0) * p.K1(i, 0) + r1.K1(1, 1) * p.K1(i, 1) + r1.K1(1, 2) * p.K1(i, 2)) + r1.K1(1, 3)
            X(2) = r1.K1(3, 3) * (r1.K1(2, 0) * p.K1(i, 0) + r1.K1(2, 1) * p.K1(i, 1) + r1.K1(2, 2) * p.K1(i, 2)) + r1.K1(2, 3)
            ' tmp is the third row of K applied to X, the homogeneous depth; a zero depth gives
            ' Infinity or NaN in Double arithmetic rather than an exception. Example with identity
            ' pose and K: p = (2,4,2) gives X = (2,4,2), tmp = 2, output (1,2).
            tmp = KK(2, 0) * X(0) + KK(2, 1) * X(1) + KK(2, 2) * X(2)
            out1(i, 0) = (KK(0, 0) * X(0) + KK(0, 1) * X(1) + KK(0, 2) * X(2)) / tmp
            out1(i, 1) = (KK(1, 0) * X(0) + KK(1, 1) * X(1) + KK(1, 2) * X(2)) / tmp
        Next
        ShowMatrix(out1, 0)
    End Sub

    ''' <summary>
    ''' Up and Down do nothing here so the list box moves its own selection, which the
    ''' SelectedIndexChanged handler previews in the editor; any other key commits the current
    ''' choice.
    ''' </summary>
    Private Sub ListBox_Command_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox_Command.KeyDown
        Select Case e.KeyData
            Case Keys.Up
            Case Keys.Down
            Case Else
                ' Both arguments are Nothing because the double-click handler never reads its
                ' sender or event args.
                ListBox_Command_DoubleClick(Nothing, Nothing)
        End Select

    End Sub

    Private Sub ListBox_Command_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_Command.DoubleClick
        ' Replaces the whole editor line at CommandLine_Row with the chosen item, but only while
        ' that row is set (not -1) and still exists in the text.
        If RichTextBox_math1.Lines.Count >= CommandLine_Row + 1 And CommandLine_Row <> -1 Then
            Dim IndexSelectionStart As Integer = RichTextBox_math1.GetFirstCharIndexFromLine(CommandLine_Row)
            RichTextBox_math1.SelectionStart = IndexSelectionStart
            RichTextBox_math1.SelectionLength = RichTextBox_math1.Lines(CommandLine_Row).Length
            Try
                ' Any exception from writing the selected item is swallowed, so the list is still
                ' hidden and the row reset.
                RichTextBox_math1.SelectedText = ListBox_Command.SelectedItem
            Catch ex As Exception

            End Try
            RichTextBox_math1.Focus()
        End If
        ListBox_Command.Hide()
        ' Resetting the row to -1 stops later selection changes from rewriting the editor line,
        ' because the SelectedIndexChanged handler checks for -1.
        CommandLine_Row = -1
        Exit Sub
    End Sub

    ''' <summary>
    ''' Live preview: every selection change overwrites the pending command line with the
    ''' highlighted item, using the same row guard as the double-click handler.
    ''' </summary>
    Private Sub ListBox_Command_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox_Command.SelectedIndexChanged
        If RichTextBox_math1.Lines.Count >= CommandLine_Row + 1 And CommandLine_Row <> -1 Then
            Dim IndexSelectionStart As Integer = RichTextBox_math1.GetFirstCharIndexFromLine(CommandLine_Row)
            RichTextBox_math1.SelectionStart = IndexSelectionStart
            RichTextBox_math1.SelectionLength = RichTextBox_math1.Lines(CommandLine_Row).Length
            RichTextBox_math1.SelectedText = ListBox_Command.SelectedItem
        End If
    End Sub
    ''' <summary>
    ''' Takes two segment matrices with 2 rows each (start and end point) and shows the value
    ''' returned by geo_calcDistLineSegmentToLineSegment.
    ''' </summary>
    Private Sub GeoDistanceLineToLine(ByRef ar() As String)
        Dim r As New List(Of Matrix)
        Dim dimension_num As Integer = 0
        Dim r1 As Matrix
        For i As Integer = 0 To 1
            r1 = Nothing
            If GetMatrixFromVar(ar(i), i + 1, r1) = False Then Exit Sub
            If r1.K1.GetLength(0) <> 2 Then
                DispContant("第" + (i + 1).ToString + "个变量行数必须为2", False)
                Exit Sub
            End If
            ' The dimension is taken from the first matrix only: 2 rows times 3 columns gives 6 /
            ' 2 = 3. The second matrix is then checked only for the same element count, which is
            ' why the column message names the first variable.
            If dimension_num = 0 Then
                dimension_num = r1.K1.Length / 2
                If dimension_num <> 2 And dimension_num <> 3 Then
                    DispContant("第1个变量列数必须为2或者3", False)
                    Exit Sub
                End If
            Else
                If r1.K1.Length <> r(0).K1.Length Then
                    DispContant("第2个变量与第1个变量维度不一致", False)
                    Exit Sub
                End If
            End If
            r.Add(r1)
        Next

        ' Each segment is passed as the first element of its array together with the dimension, 2
        ' or 3.
        ShowMatrix(ModuleFun2.geo_calcDistLineSegmentToLineSegment(r(0).K1(0, 0), r(1).K1(0, 0), dimension_num), 0)

    End Sub

    ''' <summary>
    ''' Takes a polyline matrix with one point per row and a single point, and shows the value
    ''' returned by geo_calcDistPointToLines.
    ''' </summary>
    Private Sub GeoDistancePointToLines(ByVal Line As String, ByVal p As String)
        Dim LineVar As Matrix = Nothing
        If GetMatrixFromVar(Line, 1, LineVar) = False Then Exit Sub

        If LineVar.K1.GetLength(0) < 2 Then
            DispContant("第1个参数行数必须大于等于2", False)
            Exit Sub
        End If

        ' Columns are derived as element count over row count; for example a 4x3 polyline gives 12
        ' / 4 = 3, so the point must then have exactly 3 elements, in any shape.
        Dim dimension_num As Integer = LineVar.K1.Length / LineVar.K1.GetLength(0)
        If dimension_num <> 2 And dimension_num <> 3 Then
            DispContant("第1个参数列数必须为2或者3", False)
            Exit Sub
        End If

        Dim pVar As Matrix = Nothing
        If GetMatrixFromVar(p, 2, pVar) = False Then Exit Sub

        If pVar.K1.Length <> dimension_num Then
            DispContant("第2个参数元素个数与第1个参数列数不对应", False)
            Exit Sub
        End If

        ' The polyline goes in as its first element plus its row count, and the point as its first
        ' element plus the dimension.
        ShowMatrix(ModuleFun2.geo_calcDistPointToLines(LineVar.K1(0, 0), LineVar.K1.GetLength(0), pVar.K1(0, 0), dimension_num), 0)

    End Sub


    ''' <summary>
    ''' Opens a matrix-tree chart from matrix variable a, with labels from b; b may name a symbol
    ''' variable, whose first stored value is used, or be literal comma-separated text.
    ''' </summary>
    Private Sub PlotMatrixTree(ByVal a As String, ByVal b As String, ByRef e As KeyEventArgs)
        Dim YD As Integer
        '绘图
        Dim i As Integer
        YD = GetMathIndex(a)
        i = GetSymIndex(b)
        If YD = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        Dim FC As New Form_PlotBar
        FC.BarUp_Y = CopyArry2DTo1D(Math1(YD).K1)
        ' YD is reused as the loop index once the matrix has been read; every value must be
        ' strictly positive, and the first value that is zero or negative aborts before the form
        ' is shown.
        For YD = 0 To FC.BarUp_Y.Length - 1
            If FC.BarUp_Y(YD) <= 0 Then DispContant("第1个矩阵变量里的元素必须均大于0", False) : Exit Sub
        Next

        If i <> -1 Then b = SymValue_.Item(i).ArryValue.item(0)

        ' An empty label string yields one empty label per bar. Otherwise, too few labels are
        ' padded with Nothing entries up to the bar count, and extra labels are left in place.
        If b = "" Then
            ReDim FC.YLabel(FC.BarUp_Y.Length - 1)
        Else
            FC.YLabel = b.Split(",")
            If FC.YLabel.Length < FC.BarUp_Y.Length Then
                ReDim Preserve FC.YLabel(FC.BarUp_Y.Length - 1)
            End If
        End If
        ' DrawType must be set before InitDrawMatrixTree.
        FC.DrawType = 2
        FC.InitDrawMatrixTree()
        '显示图形
        FC.Show()
        ' When typed interactively rather than run as part of a multi-command run, the Enter key
        ' is swallowed and a newline is appended with the caret at the end, so the next command
        ' starts on a fresh line.
        If IsRunMulComment = False Then
            If e IsNot Nothing Then e.SuppressKeyPress = True
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
        FC.Focus()
        ShowObject(FC, 0)
    End Sub

    ''' <summary>
    ''' Fits two lines to paired X/Y data. Arguments are X matrix, Y matrix, then optional sample
    ''' count, lower X, upper X, and two fixed parameters. The three matrices and the scalar from
    ''' Run_Function.FitTwoLines go to result slots 0 to 3.
    ''' </summary>
    Private Sub FitTwoLines(ByRef ar() As String)
        Dim i, N As Integer
        Dim IsFix As Boolean = False
        Dim M1, M2 As Matrix
        Dim MaxX, MinX, tmp As Double
        Dim X(0) As Double
        Dim Y(0) As Double
        Dim Para1, Para2 As Double
        Dim Out1(0, 1) As Double
        Dim Out2(0, 1) As Double
        Dim Out3(0, 1) As Double
        Dim OutValue As Double

        i = GetMathIndex(ar(0))
        If i = -1 Then DispContant("第1个参数必须是矩阵变量", False) : Exit Sub
        M1 = Math1(i)
        i = GetMathIndex(ar(1))
        If i = -1 Then DispContant("第2个参数必须是矩阵变量", False) : Exit Sub
        M2 = Math1(i)
        ' Only element counts are compared, so a 1x6 X pairs with a 6x1 or 2x3 Y in flattened
        ' order.
        If M1.K1.Length <> M2.K1.Length Then DispContant("第1、2个矩阵变量纬数大小不一致", False) : Exit Sub

        N = 1000
        X = CopyArry2DTo1D(M1.K1)
        Y = CopyArry2DTo1D(M2.K1)
        MaxX = X(0)
        MinX = X(0)
        ' ElseIf is enough because both bounds start at X(0), so no element can be above the
        ' maximum and below the minimum at once.
        For i = 1 To X.Length - 1
            If X(i) > MaxX Then
                MaxX = X(i)
            ElseIf X(i) < MinX Then
                MinX = X(i)
            End If
        Next

        ' Each optional argument is resolved through getSymMatrix first. An unparsable or
        ' non-positive count falls back to 1000: "abc" makes TryParse set N to 0, which is then
        ' reset. Unparsable bounds keep the range taken from the data.
        If ar.Length > 2 AndAlso ar(2) <> "" Then
            ar(2) = getSymMatrix(ar(2))
            Integer.TryParse(ar(2), N)
            If N <= 0 Then N = 1000
        End If
        If ar.Length > 3 AndAlso ar(3) <> "" Then
            ar(3) = getSymMatrix(ar(3))
            If Double.TryParse(ar(3), tmp) Then MinX = tmp
        End If
        If ar.Length > 4 AndAlso ar(4) <> "" Then
            ar(4) = getSymMatrix(ar(4))
            If Double.TryParse(ar(4), tmp) Then MaxX = tmp
        End If
        ' The fixed mode needs exactly seven arguments with both parameters non-empty and numeric;
        ' if either parse fails, IsFix stays False.
        If ar.Length = 7 AndAlso (ar(5) <> "" And ar(6) <> "") Then
            ar(5) = getSymMatrix(ar(5))
            ar(6) = getSymMatrix(ar(6))
            If Double.TryParse(ar(5), Para1) AndAlso Double.TryParse(ar(6), Para2) Then IsFix = True
        End If

        Run_Function.FitTwoLines(X, Y, IsFix, Para1, Para2, MinX, MaxX, N, Out1, Out2, Out3, OutValue)
        ShowMatrix(Out1, 0)
        ShowMatrix(Out2, 1)
        ShowMatrix(Out3, 2)
        ShowMatrix(OutValue, 3)
    End Sub
    ''' <summary>
    ''' Draws one layer per argument in a SLAM view. A 3-column matrix is a point cloud of x, y, z
    ''' rows. Columns 6, 7 and 12 hold one camera pose per row, as rotation vector plus translation,
    ''' quaternion plus translation, or a row-major 3x3 rotation plus translation.
    ''' </summary>
    Private Sub SLAMPlot(ByRef ar() As String, ByRef e As KeyEventArgs)
        Dim i As Integer
        Dim j As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim M1 As Integer
        Dim VN As Integer
        Dim index_var(0) As Integer
        Dim Norm As Double
        Dim Angle_sin As Double
        Dim Angle_cos As Double
        Dim Factor As Double
        Dim B(3) As Double
        Dim B_MT(3, 3) As Double
        Dim M1_Var As Matrix
        Dim SLAM As ClassDrawSLAM
        Dim FC As Form_PlotBar

        ' All arguments are validated before the form is created, so one bad argument shows
        ' nothing; index_var keeps each matrix's position in Math1 for the second pass.
        VN = ar.Length - 1
        ReDim index_var(VN)
        For m = 0 To VN
            i = GetMathIndex(ar(m))
            If i = -1 Then
                DispContant("第" + (m + 1).ToString + "个参数必须是矩阵变量.", False) : Exit Sub
            Else
                M1_Var = Math1(i)
                j = M1_Var.K1.Length \ M1_Var.m
                If j <> 3 And j <> 6 _
                And j <> 7 _
                And j <> 12 Then
                    DispContant("第" + (m + 1).ToString + "个参数必须是列数为3或6或7或12的矩阵变量.", False) : Exit Sub
                End If

                index_var(m) = i
            End If
        Next

        FC = New Form_PlotBar
        FC.DrawType = 4
        ' KF gets VN + 2 slots and layers are stored from index 1, so slot 0 is not assigned here.
        ReDim FC.KF(VN + 1)
        For m = 0 To VN
            SLAM = New ClassDrawSLAM
            SLAM.IsShow = True
            M1_Var = Math1(index_var(m))
            M1 = M1_Var.m - 1

            j = M1_Var.K1.Length \ M1_Var.m
            ' Any accepted width other than 3 is treated as a pose list, and the pose arrays get
            ' one entry per row.
            SLAM.IsKF = (j <> 3)

            If SLAM.IsKF = True Then
                SLAM.IsDrawKF = True           '是否显示关键帧位姿
                SLAM.IsDrawPose = True
                ReDim SLAM.R(M1, 2, 2)
                ReDim SLAM.T(M1, 2)
                ReDim SLAM.x(M1)
                ReDim SLAM.y(M1)
                ReDim SLAM.z(M1)

                ReDim SLAM.Pose_x(M1, 4)
                ReDim SLAM.Pose_y(M1, 4)
                ReDim SLAM.PoseRectangle_x(M1, 4)
                ReDim SLAM.PoseRectangle_y(M1, 4)
                ReDim SLAM.PoseRectangle_z(M1, 4)
                ReDim SLAM.PosePoint(M1, 4)
                Select Case j
                    Case 6
                        '前3列为旋转向量，后3列为平移向量
                        For i = 0 To M1
                            ' Norm first holds the squared length of the rotation vector. A zero
                            ' vector becomes the identity, and only the diagonal needs setting
                            ' because ReDim zero-fills R. This also avoids dividing by zero when
                            ' the axis is normalised.
                            Norm = M1_Var.K1(i, 0) ^ 2 + M1_Var.K1(i, 1) ^ 2 + M1_Var.K1(i, 2) ^ 2
                            If Norm = 0 Then
                                SLAM.R(i, 0, 0) = 1 : SLAM.R(i, 1, 1) = 1 : SLAM.R(i, 2, 2) = 1
                            Else
                                Norm = Sqrt(Norm)
                                Angle_cos = math_cos(Norm)
                                Angle_sin = math_sin(Norm)
                                ' With c and s the values from math_cos and math_sin of the angle
                                ' and b the unit axis, this builds c*I + (1-c)*b*bT and then adds
                                ' s times the skew matrix of b, the layout of Rodrigues' formula.
                                Factor = 1.0F - Angle_cos
                                B(0) = M1_Var.K1(i, 0) / Norm
                                B(1) = M1_Var.K1(i, 1) / Norm
                                B(2) = M1_Var.K1(i, 2) / Norm
                                SLAM.R(i, 0, 0) = Angle_cos + Factor * B(0) * B(0)
                                SLAM.R(i, 1, 1) = Angle_cos + Factor * B(1) * B(1)
                                SLAM.R(i, 2, 2) = Angle_cos + Factor * B(2) * B(2)
                                SLAM.R(i, 0, 1) = Factor * B(0) * B(1)
                                SLAM.R(i, 1, 0) = SLAM.R(i, 0, 1)
                                SLAM.R(i, 0, 2) = Factor * B(0) * B(2)
                                SLAM.R(i, 2, 0) = SLAM.R(i, 0, 2)
                                SLAM.R(i, 1, 2) = Factor * B(2) * B(1)
                                SLAM.R(i, 2, 1) = SLAM.R(i, 1, 2)

                                Factor = Angle_sin * B(2)
                                SLAM.R(i, 1, 0) += Factor : SLAM.R(i, 0, 1) -= Factor
                                Factor = Angle_sin * B(1)
                                SLAM.R(i, 0, 2) += Factor : SLAM.R(i, 2, 0) -= Factor
                                Factor = Angle_sin * B(0)
                                SLAM.R(i, 1, 2) -= Factor : SLAM.R(i, 2, 1) += Factor
                            End If

                            SLAM.T(i, 0) = M1_Var.K1(i, 3)
                            SLAM.T(i, 1) = M1_Var.K1(i, 4)
                            SLAM.T(i, 2) = M1_Var.K1(i, 5)
                        Next
                    ' Columns 0 to 3 are a quaternion with the scalar first (w, x, y, z), and
                    ' columns 4 to 6 the translation. Overwriting j here is harmless because
                    ' Select Case evaluated it once.
                    Case 7
                        For i = 0 To M1
                            For j = 0 To 3
                                B(j) = M1_Var.K1(i, j)
                            Next

                            ' Only the upper triangle of B_MT (l <= n) is filled, and the formulas
                            ' below read only those entries.
                            For l = 0 To 3
                                For n = l To 3
                                    B_MT(l, n) = B(l) * B(n)
                                Next
                            Next
                            ' Standard quaternion-to-matrix terms, a rotation only for a unit
                            ' quaternion. Example: w = z = sqrt(0.5) gives R00 = 0, R01 = -1, R10
                            ' = 1, R11 = 0, R22 = 1, a quarter turn about z.
                            SLAM.R(i, 0, 0) = 1 - 2 * (B_MT(2, 2) + B_MT(3, 3))
                            SLAM.R(i, 0, 1) = 2 * (B_MT(1, 2) - B_MT(0, 3))
                            SLAM.R(i, 0, 2) = 2 * (B_MT(1, 3) + B_MT(0, 2))
                            SLAM.R(i, 1, 0) = 2 * (B_MT(1, 2) + B_MT(0, 3))
                            SLAM.R(i, 1, 1) = 1 - 2 * (B_MT(1, 1) + B_MT(3, 3))
                            SLAM.R(i, 1, 2) = 2 * (B_MT(2, 3) - B_MT(0, 1))
                            SLAM.R(i, 2, 0) = 2 * (B_MT(1, 3) - B_MT(0, 2))
                            SLAM.R(i, 2, 1) = 2 * (B_MT(2, 3) + B_MT(0, 1))
                            SLAM.R(i, 2, 2) = 1 - 2 * (B_MT(1, 1) + B_MT(2, 2))

                            SLAM.T(i, 0) = M1_Var.K1(i, 4)
                            SLAM.T(i, 1) = M1_Var.K1(i, 5)
                            SLAM.T(i, 2) = M1_Var.K1(i, 6)
                        Next
                    ' Columns 0 to 8 fill R row by row, so column 3*l + n goes to R(l, n); for
                    ' example column 4 becomes R(1,1). Columns 9 to 11 are the translation.
                    Case 12
                        For i = 0 To M1
                            j = 0
                            For l = 0 To 2
                                For n = 0 To 2
                                    SLAM.R(i, l, n) = M1_Var.K1(i, j)
                                    j += 1
                                Next
                            Next
                            For l = 0 To 2
                                SLAM.T(i, l) = M1_Var.K1(i, j)
                                j += 1
                            Next
                        Next
                End Select
            Else
                ReDim SLAM.x(M1)
                ReDim SLAM.y(M1)
                ReDim SLAM.z(M1)

                For i = 0 To M1
                    SLAM.x(i) = M1_Var.K1(i, 0)
                    SLAM.y(i) = M1_Var.K1(i, 1)
                    SLAM.z(i) = M1_Var.K1(i, 2)
                Next
            End If

            ' These per-row arrays are sized for both point clouds and pose lists.
            ReDim SLAM.xd(M1)
            ReDim SLAM.yd(M1)
            ReDim SLAM.Point(M1)
            ReDim SLAM.PointIsShow(M1)

            FC.KF(m + 1) = SLAM
        Next

        FC.Show()
        ' Same interactive tail as the matrix-tree command: swallow the key, start a new line,
        ' then focus and register the plot form.
        If IsRunMulComment = False Then
            If e IsNot Nothing Then e.SuppressKeyPress = True
            RichTextBox_math1.AppendText(vbCrLf)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
        FC.Focus()
        ShowObject(FC, 0)
    End Sub

    ''' <summary>
    ''' Reads a job description, from a file picked by dialog, a symbol variable's first value, a
    ''' file path, or the argument text itself. It holds Reg=, TextFile= and NewFile= lines, where
    ''' the i-th entry of each kind forms group i.
    ''' </summary>
    Private Sub FileSearchLineByReg(ByVal f As String)
        '将Reg匹配的行，写在NewFile文件中；
        Dim i As Integer
        Dim out1(0, 0) As Double
        If f = "" Then
            Dim FileDia As New OpenFileDialog
            FileDia.Filter = "*.txt|*.txt|*.*|*.*"
            If FileDia.ShowDialog() <> DialogResult.OK Then Exit Sub
            f = FileDia.FileName
        Else
            i = GetSymIndex(f)
            If i <> -1 Then
                f = SymValue_(i).ArryValue.Item(0)
            End If
        End If

        ' If the resolved string names an existing file, its contents replace it; otherwise the
        ' string itself is parsed as the job text.
        If My.Computer.FileSystem.FileExists(f) Then f = My.Computer.FileSystem.ReadAllText(f, Run_Function.GetFileEncoding(f))
        ' The lookbehinds are case-insensitive and allow spaces before '='. The captured value
        ' starts right after '=', so a space after '=' becomes part of the pattern or path. '.+'
        ' stops before LF but keeps a CR, which is why values are trimmed below.
        Dim r_a As Regex = New Regex("(?i)(?<=\bReg *=).+")
        Dim r_b As Regex = New Regex("(?i)(?<=\bTextFile *=).+")
        Dim r_c As Regex = New Regex("(?i)(?<=\bNewFile *=).+")
        Dim a As MatchCollection = r_a.Matches(f)
        ' A whole-job error is reported as one value: -1 means no Reg lines, -2 means the TextFile
        ' count differs, and -3 means the NewFile count differs.
        If a.Count = 0 Then
            out1(0, 0) = -1
        Else
            Dim b As MatchCollection = r_b.Matches(f)
            If b.Count <> a.Count Then
                out1(0, 0) = -2
            Else
                Dim c As MatchCollection = r_c.Matches(f)
                If c.Count <> a.Count Then
                    out1(0, 0) = -3
                Else
                    Dim s As StreamReader
                    Dim w As StreamWriter
                    Dim res As MatchCollection
                    Dim text_one As String
                    Dim N_write As Integer
                    Dim N As Integer = b.Count - 1
                    Dim Existed As Boolean
                    s = Nothing
                    w = Nothing
                    Existed = True
                    ' On success there is one row per group: column 0 is the 1-based group number,
                    ' and column 1 is the number of lines written or -1 (bad pattern), -2 (input
                    ' missing or unopenable) or -3 (output unopenable).
                    ReDim out1(N, 1)
                    For i = 0 To N
                        out1(i, 0) = i + 1 : out1(i, 1) = 0
                        Try
                            text_one = a(i).Value
                            If text_one.EndsWith(vbCr) Then text_one = Mid(text_one, 1, text_one.Length - 1)
                            ' r_a is reused for the group's pattern; the Reg values were already
                            ' collected in a, so this does not affect later groups.
                            r_a = New Regex(text_one)
                        Catch ex As Exception
                            out1(i, 1) = -1
                        End Try
                        If out1(i, 1) <> -1 Then
                            text_one = b(i).Value
                            If text_one.EndsWith(vbCr) Then text_one = Mid(text_one, 1, text_one.Length - 1)
                            If My.Computer.FileSystem.FileExists(text_one) Then
                                Try
                                    ' The reader detects the encoding from a byte order mark.
                                    s = New StreamReader(text_one, True)
                                Catch ex As Exception
                                    out1(i, 1) = -2
                                End Try
                                If out1(i, 1) <> -2 Then
                                    text_one = c(i).Value
                                    If text_one.EndsWith(vbCr) Then text_one = Mid(text_one, 1, text_one.Length - 1)
                                    Try
                                        ' Existed is captured before the writer is opened, because
                                        ' opening in append mode creates the file.
                                        Existed = My.Computer.FileSystem.FileExists(text_one)
                                        w = New StreamWriter(text_one, True, System.Text.Encoding.UTF8)       '追加写入
                                    Catch ex As Exception
                                        out1(i, 1) = -3
                                        s.Close()
                                    End Try
                                    If out1(i, 1) <> -3 Then
                                        N_write = 0
                                        Do While Not s.EndOfStream
                                            text_one = s.ReadLine()
                                            res = r_a.Matches(text_one)
                                            ' A line with one match writes that match. Several
                                            ' matches are joined with no separator into one output
                                            ' line, and lines with no match are skipped.
                                            If res.Count = 1 Then
                                                w.WriteLine(res.Item(0).Value)      '写内容
                                                N_write += 1
                                            ElseIf res.Count > 1 Then
                                                text_one = res.Item(0).Value
                                                For j As Integer = 1 To res.Count - 1
                                                    text_one += res.Item(j).Value
                                                Next
                                                w.WriteLine(text_one)          '写内容
                                                N_write += 1
                                            End If
                                        Loop
                                        out1(i, 1) = N_write
                                        s.Close()
                                        w.Close()

                                        ' An output file that this run created but left empty is
                                        ' deleted, so groups with no hits leave no new file
                                        ' behind.
                                        If N_write = 0 And Existed = False And My.Computer.FileSystem.FileExists(c(i).Value.TrimEnd(ControlChars.Cr)) Then
                                            My.Computer.FileSystem.DeleteFile(c(i).Value.TrimEnd(ControlChars.Cr))
                                        End If
                                    End If
                                End If
                            Else
                                out1(i, 1) = -2
                            End If
                        End If
                    Next
                End If
            End If
        End If
        ShowMatrix(out1, 0)
    End Sub

    ''' <summary>
    ''' Sorts the strings of symbol variable s and shows the result in the variable named by
    ''' Names(0), which may be s itself.
    ''' </summary>
    Private Sub SymSort(ByVal s As String, ByVal isType As String)
        Dim i, j As Integer
        Dim a As Integer = GetSymIndex(s)
        If a = -1 Then DispContant("第1个参数必须是符号变量", False) : Exit Sub

        j = a
        Dim N As Integer = SymValue_(a).ArryValue.count - 1
        ' When the target differs from the source, the source items are first appended to the
        ' target, but the target is cleared and refilled below, so only the sorted copy remains.
        If Names(0) <> (SymValue_(a).Name) Then
            j = SymIndex(Names(0))
            For i = 0 To N
                SymValue_(j).ArryValue.Add(SymValue_(a).ArryValue.Item(i))
            Next
        End If

        isType = getSymMatrix(isType)

        ' The copy into sl is needed because the source and target lists are the same object when
        ' the names match, and clearing sR would otherwise erase the data. Sort uses the default,
        ' culture-sensitive string comparer.
        Dim sl As New List(Of String)
        Dim var As String
        For Each var In SymValue_(a).ArryValue
            sl.Add(var)
        Next
        sl.Sort()
        Dim sR As ArrayList
        sR = SymValue_(j).ArryValue
        sR.Clear()
        For Each var In sl
            sR.Add(var)
        Next
        DispSymVector(j)
    End Sub
End Class
