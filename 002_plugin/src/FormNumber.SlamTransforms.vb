' Turns matrix variables typed by the user into SLAM geometry results: rotation and pose
' conversions, pose transforms, location from distances, interpolation, and a two-view 2D-to-2D
' object. Each routine looks up its operands with GetMathIndex or GetMatrixFromVar, which give
' entries from the shared Math1 matrix table. It checks shapes using the element count K1.Length
' and the row count m. It then hands flat or 2D arrays to Run_Function or to the
' ClassSlamPloeCon2DTo2D object. Results go out through ShowMatrix or ShowObject. A failed check
' reports an error through DispContant and returns early, usually with nothing shown.
Imports TalteVio
Imports StaticLib
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Applies one rotation and translation to every pose row of the first matrix; a pose variable
    ''' must have exactly 12 columns, so K1.Length must equal m * 12. The rotation defaults to
    ''' identity and the translation to zero. A 12-element second argument supplies both at once and
    ''' makes the third argument ignored. Only type 0 runs SLAM_PoseTransform; for any other type
    ''' the 1x1 result array is shown as it was created.
    ''' </summary>
    Private Sub SLAMFun2(ByVal pose As String, ByVal transR As String, ByVal tranT As String, ByVal type As Byte)
        Dim transR2(2, 2) As Double
        Dim transT2(2) As Double
        Dim index As Integer
        index = GetMathIndex(pose)
        If index = -1 OrElse Math1(index).K1.Length <> Math1(index).m * 12 Then
            DispContant("第1个参数必须是列数为12的矩阵变量", False)
            Return
        End If
        Dim k1 As Matrix = Math1(index)
        ' With no rotation argument, transR2 is set to identity by its diagonal, and transT2 keeps
        ' its zero default unless tranT is given.
        If transR = "" Then
            transR2(0, 0) = 1
            transR2(1, 1) = 1
            transR2(2, 2) = 1
        Else
            index = GetMathIndex(transR)
            If index = -1 Then
                DispContant("第2个参数必须为仅包含9或者12个元素的矩阵变量", False)
                Return
            End If
            ' The nine values are read into the 3x3 rotation as row n, column m = KK(n * 3 + m).
            ' So flat element 5 lands at row 1, column 2.
            If Math1(index).K1.Length = 9 Then
                Dim KK() As Double = CopyArry2DTo1D(Math1(index).K1)
                For n = 0 To 2
                    For m = 0 To 2
                        transR2(n, m) = KK(n * 3 + m)
                    Next
                Next
            ElseIf Math1(index).K1.Length = 12 Then
                Dim KK() As Double = CopyArry2DTo1D(Math1(index).K1)
                For n = 0 To 2
                    For m = 0 To 2
                        transR2(n, m) = KK(n * 3 + m)
                    Next
                    transT2(n) = KK(9 + n)
                Next
                ' Clearing tranT stops the later block from overwriting the translation just taken
                ' from the 12-element argument.
                tranT = ""
            Else
                DispContant("第2个参数必须为仅包含9或者12个元素的矩阵变量", False)
                Return
            End If
        End If

        ' An explicit translation must have exactly 3 elements in any shape; it replaces transT2
        ' wholesale.
        If tranT <> "" Then
            index = GetMathIndex(tranT)
            If index = -1 OrElse Math1(index).K1.Length <> 3 Then
                DispContant("第3个参数必须为仅包含3个元素的矩阵变量", False)
                Return
            End If
            transT2 = CopyArry2DTo1D(Math1(index).K1)
        End If

        ' Starts as a 1x1 array; SLAM_PoseTransform receives it as its output target.
        Dim result As Double(,) = New Double(0, 0) {}
        If type = 0 Then Run_Function.SLAM_PoseTransform(k1.K1, result, transR2, transT2)
        ShowMatrix(result, 0)
    End Sub

    ''' <summary>
    ''' Estimates one 3D location from N known tag positions (an N x 3 matrix) and N distances. An
    ''' optional N-element weight vector can be given; when it is missing, every weight is 1. For
    ''' example, 4 tags need a 4x3 tag matrix (12 elements), 4 distances, and either 4 weights or
    ''' none. The answer is a 1x3 row.
    ''' </summary>
    Private Sub SLAM_LoactionByDist(ByVal tag As String, ByVal dist As String, ByVal weight As String)
        Dim k1 As Matrix = Nothing
        Dim k2 As Matrix = Nothing
        If GetMatrixFromVar(tag, 1, k1) = False Then Return
        If GetMatrixFromVar(dist, 2, k2) = False Then Return
        ' m * 3 = Length means exactly three columns: 5 rows need 15 elements.
        If k1.m * 3 <> k1.K1.Length Then
            DispContant("第1个参数的列数必须为3", False)
            Return
        End If
        ' Distances are matched by total count only, so a 1xN row or an Nx1 column both pass.
        If k2.K1.Length <> k1.m Then
            DispContant("第2个参数元素个数与第1个参数行数不一致", False)
            Return
        End If
        Dim result(0, 2) As Double
        If weight = "" Then
            Dim k3(0) As Double
            ' Builds a default weight array of length k1.m filled with 1, so unweighted calls use
            ' the same routine as weighted ones.
            ReDim k3(k1.m - 1)
            For n = 0 To k3.Length - 1
                k3(n) = 1
            Next
            ' Each array is passed by its first element together with the row count k1.m, so the
            ' called routine relies on the sizes checked above.
            pose_locationBy3D(k1.K1(0, 0), k2.K1(0, 0), k3(0), k1.m, result(0, 0))
        Else
            Dim k3 As Matrix = Nothing
            If GetMatrixFromVar(weight, 3, k3) = False Then Return
            If k3.K1.Length <> k1.m Then
                DispContant("第3个参数元素个数与第1个参数行数不一致", False)
                Return
            End If
            pose_locationBy3D(k1.K1(0, 0), k2.K1(0, 0), k3.K1(0, 0), k1.m, result(0, 0))
        End If

        ShowMatrix(result, 0)
    End Sub

    ''' <summary>
    ''' Sets the transform held by an existing 2D-to-2D object. It takes either a 6-element vector
    ''' (1x6 or 6x1) or a 4x4 homogeneous matrix. ShowMatrix(1, 0) signals success and ShowMatrix(0,
    ''' 0) signals failure, so callers get a status value on every path.
    ''' </summary>
    Private Sub SLAM_PC2DTo2D_SetT(ByVal obj As String, ByVal vT As String)
        Dim m1 As ClassSlamPloeCon2DTo2D = Nothing
        If GetObjFromVar(obj, m1, "ClassSlamPloeCon2DTo2D") = False Then
            DispContant("第1个参数无法识别", False)
            ShowMatrix(0, 0)
            Return
        End If

        Dim k3 As Matrix = Nothing
        If GetMatrixFromVar(vT, 2, k3) = False Then
            ShowMatrix(0, 0)
            Return
        End If
        If k3.K1.Length = 6 Then
            ' Length = m means a single column; with Length already 6, this allows a 6x1 column or
            ' a 1x6 row and rejects shapes such as 2x3 or 3x2.
            If k3.m = 1 Or k3.K1.Length = k3.m Then
                m1.SetT(CopyArry2DTo1D(k3.K1))
                ShowMatrix(1, 0)
            Else
                DispContant("第2个参数维度有误", False)
                ShowMatrix(0, 0)
            End If
        ElseIf k3.m = 4 And k3.K1.Length = 16 Then
            Dim R As Double(,) = New Double(2, 2) {}
            Dim T As Double() = New Double(5) {}
            For n = 0 To 2
                For m = 0 To 2
                    R(n, m) = k3.K1(n, m)
                Next
                T(3 + n) = k3.K1(n, 3)
            Next
            Run_Function.SLAM_R_To_AngleAxis(R, T)
            m1.SetT(T)
            ShowMatrix(1, 0)
        Else
            DispContant("第2个参数维度有误", False)
            ShowMatrix(0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Shows the value returned by GetError2 of an existing 2D-to-2D object; nothing is shown if
    ''' the variable is not that object type.
    ''' </summary>
    Private Sub SLAM_PC2DTo2D_GetError2(ByVal sobj As String)
        Dim m1 As ClassSlamPloeCon2DTo2D = Nothing
        If GetObjFromVar(sobj, m1, "ClassSlamPloeCon2DTo2D") = False Then
            DispContant("参数无法识别", False)
            Return
        End If
        ShowMatrix(m1.GetError2(), 0)
    End Sub


    ''' <summary>
    ''' Shows the transform currently held by an existing 2D-to-2D object, as returned by GetT;
    ''' nothing is shown for an unrecognised variable.
    ''' </summary>
    Private Sub SLAM_PC2DTo2D_GetT(ByVal sobj As String)
        Dim m1 As ClassSlamPloeCon2DTo2D = Nothing
        If GetObjFromVar(sobj, m1, "ClassSlamPloeCon2DTo2D") = False Then
            DispContant("参数无法识别", False)
            Return
        End If

        ShowMatrix(m1.GetT(), 0)
    End Sub

    ''' <summary>
    ''' Builds a 2D-to-2D object and shows it via ShowObject. It needs two 3x3 matrices, a 4x4
    ''' matrix, two N x 2 point lists with equal N, and an optional N x 1 sixth argument. params
    ''' must hold at least five entries; exactly six selects the constructor with the extra
    ''' argument. For example, 10 point pairs need two 10x2 lists (20 elements each) and, if given,
    ''' a 10x1 column.
    ''' </summary>
    Private Sub SLAM_PC2DTo2D_Create(ByRef params As String())
        Dim k1 As Matrix = Nothing
        If GetMatrixFromVar(params(0), 1, k1) = False Then Return
        ' Or (not OrElse) evaluates both sides, which is harmless here; failing either the row
        ' count or the element count rejects the argument.
        If k1.m <> 3 Or k1.K1.Length <> 3 * 3 Then
            DispContant("第1个参数必须为3*3的矩阵变量", False)
            Return
        End If
        Dim k2 As Matrix = Nothing
        If GetMatrixFromVar(params(1), 2, k2) = False Then Return
        If k2.m <> 3 Or k2.K1.Length <> 3 * 3 Then
            DispContant("第2个参数必须为3*3的矩阵变量", False)
            Return
        End If
        Dim k3 As Matrix = Nothing
        If GetMatrixFromVar(params(2), 3, k3) = False Then Return
        If k3.m <> 4 Or k3.K1.Length <> 4 * 4 Then
            DispContant("第3个参数必须为4*4的矩阵变量", False)
            Return
        End If
        Dim k4 As Matrix = Nothing
        If GetMatrixFromVar(params(3), 4, k4) = False Then Return
        ' m * 2 = Length enforces two columns, e.g. 7 rows need 14 elements.
        If k4.m * 2 <> k4.K1.Length Then
            DispContant("第4个参数的列数不为2", False)
            Return
        End If
        Dim k5 As Matrix = Nothing
        If GetMatrixFromVar(params(4), 5, k5) = False Then Return
        If k5.m * 2 <> k5.K1.Length Then
            DispContant("第5个参数的列数不为2", False)
            Return
        End If
        If k4.m <> k5.m Then
            DispContant("第4、5个参数的行数不一致", False)
            Return
        End If

        Dim k6 As Matrix
        Dim m1 As ClassSlamPloeCon2DTo2D
        If params.Length = 6 Then
            k6 = Nothing
            If GetMatrixFromVar(params(5), 6, k6) = False Then Return
            ' Length = m forces the sixth argument to be a single column whose row count matches
            ' the point lists; a 1xN row is rejected.
            If k6.m <> k5.m Or k6.K1.Length <> k6.m Then
                DispContant("第5、6个参数的行数不一致", False)
                Return
            End If
            m1 = New ClassSlamPloeCon2DTo2D(k1.K1, k2.K1, k3.K1, k4.K1, k5.K1, k6.K1)
        Else
            m1 = New ClassSlamPloeCon2DTo2D(k1.K1, k2.K1, k3.K1, k4.K1, k5.K1)
        End If
        ShowObject(m1, 0)
    End Sub

    ''' <summary>
    ''' Dispatches one single-operand SLAM conversion chosen by FunType on a matrix variable, then
    ''' shows the result. Each case validates the shape and sizes result before calling
    ''' Run_Function. A failed check reports an error and returns without showing anything. A
    ''' FunType not listed shows the initial 1x1 result. Cases that accept "4x4 or 6-vector" treat a
    ''' 6-element input as valid only when it is 1x6 or 6x1.
    ''' </summary>
    Private Sub SLAMFun(ByRef var As String, ByVal FunType As SLAMFunType_E)
        Dim result(0, 0) As Double
        Dim k2(0) As Double
        Dim index As Integer
        index = GetMathIndex(var)
        If index = -1 Then
            DispContant("参数必须为矩阵变量", False)
            Return
        End If
        Dim k1 As Matrix = Math1(index)

        Select Case FunType
            Case SLAMFunType_E.SLAM_RToV_E
                ' Rotation input must be exactly 3x3; checking only Length would let a 1x9 row
                ' through.
                If k1.K1.Length <> 3 * 3 Or k1.m <> 3 Then
                    DispContant("参数必须为3*3的矩阵变量", False)
                    Return
                End If

                ' The angle-axis output is laid out as a 3x1 column.
                ReDim result(2, 0)
                Dim v(2) As Double
                Run_Function.SLAM_R_To_AngleAxis(k1.K1, v)
                result(0, 0) = v(0)
                result(1, 0) = v(1)
                result(2, 0) = v(2)
            Case SLAMFunType_E.SLAM_RToQ_E
                If k1.K1.Length <> 3 * 3 Or k1.m <> 3 Then
                    DispContant("参数必须为3*3的矩阵变量", False)
                    Return
                End If
                ' The quaternion is returned as a 4x1 column in the order written by
                ' SLAM_R_To_Quaternion.
                ReDim result(3, 0)
                Dim v(3) As Double
                Run_Function.SLAM_R_To_Quaternion(k1.K1, v)
                For n = 0 To 3
                    result(n, 0) = v(n)
                Next
            Case SLAMFunType_E.SLAM_VToR_E
                ' Any 3-element shape is accepted, since the input is flattened before use.
                If k1.K1.Length <> 3 Then
                    DispContant("第1个参数的元素个数必须为3", False)
                    Return
                End If
                ReDim result(2, 2)
                Dim v() As Double
                v = ModuleFun.CopyArry2DTo1D(k1.K1)
                Run_Function.SLAM_AngleAxis_To_R(v, result)
            Case SLAMFunType_E.SLAM_QToR_E
                If k1.K1.Length <> 4 Then
                    DispContant("参数必须为包含4个元素的矩阵变量", False)
                    Return
                End If
                ReDim result(2, 2)
                Dim v() As Double
                v = CopyArry2DTo1D(k1.K1)
                ' The quaternion is normalised in place before conversion, so a non-unit input
                ' such as (2, 0, 0, 0) is handled like (1, 0, 0, 0).
                Run_Function.NormVector(v, v)
                Run_Function.SLAM_Quaternion_To_R(v, result)
            Case SLAMFunType_E.SLAM_GetCenter_E
                ' Only a full 4x4 pose is accepted; the 3x1 result is filled by SLAM_GetCenter.
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ReDim result(2, 0)
                    Run_Function.SLAM_GetCenter(k1.K1, result)
                Else
                    DispContant("参数必须为4*4的矩阵变量", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_IsRotationMatrix_E
                ' Never reports an error: the result is 1 only for a 3x3 input that passes the
                ' check with tolerance 0.1, and 0 for anything else, including wrong shapes.
                ReDim result(0, 0)
                If k1.K1.Length = 3 * 3 And k1.m = 3 Then
                    If Run_Function.SLAM_IsRotationMatrix(k1.K1, 0.1) Then
                        result(0, 0) = 1
                    End If
                End If
            Case SLAMFunType_E.SLAM_VToQ_E
                If k1.K1.Length <> 3 Then
                    DispContant("第1个参数的元素个数必须为3", False)
                    Return
                End If
                ReDim result(3, 0)
                Dim k(2) As Double
                k = CopyArry2DTo1D(k1.K1)
                Dim v(3) As Double
                Run_Function.SLAM_AngleAxis_To_Quaternion(k, v)
                For n = 0 To 3
                    result(n, 0) = v(n)
                Next
            Case SLAMFunType_E.SLAM_QToV_E
                If k1.K1.Length <> 4 Then
                    DispContant("参数必须是元素为4的矩阵变量", False)
                    Return
                End If
                Dim v() As Double
                Dim k(2) As Double
                v = ModuleFun.CopyArry2DTo1D(k1.K1)
                ' As in the quaternion-to-rotation case, the quaternion is normalised before
                ' conversion to angle-axis.
                Run_Function.NormVector(v, v)
                Run_Function.SLAM_Quaternion_To_AngleAxis(v, k)
                ReDim result(2, 0)
                result(0, 0) = k(0)
                result(1, 0) = k(1)
                result(2, 0) = k(2)
            Case SLAMFunType_E.SLAM_AntiSymMatrix_E
                If k1.K1.Length <> 3 Then
                    DispContant("参数必须为1*3或3*1的矩阵变量", False)
                    Return
                End If
                ReDim result(2, 2)
                ' A 3-element vector maps to the 3x3 antisymmetric matrix produced by
                ' SLAM_AntiSymmetricMatrix.
                Run_Function.SLAM_AntiSymmetricMatrix(ModuleFun.CopyArry2DTo1D(k1.K1), result)
            Case SLAMFunType_E.SLAM_SO3_Jl_E
                ' The SO(3) Jacobian cases take either a 3x3 rotation or a 3-element vector; both
                ' overloads fill a 3x3 result.
                If k1.K1.Length = 3 * 3 And k1.m = 3 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SO3_JacobiLeft(k1.K1, result)
                ElseIf k1.K1.Length = 3 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SO3_JacobiLeft(ModuleFun.CopyArry2DTo1D(k1.K1), result)
                Else
                    DispContant("参数必须为列数为3*3或者1*3或3*1的矩阵变量", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SO3_Jr_E
                If k1.K1.Length = 3 * 3 And k1.m = 3 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SO3_JacobiRight(k1.K1, result)
                ElseIf k1.K1.Length = 3 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SO3_JacobiRight(ModuleFun.CopyArry2DTo1D(k1.K1), result)
                Else
                    DispContant("参数必须为列数为3*3或者1*3或3*1的矩阵变量", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SO3_invJl_E
                If k1.K1.Length = 3 * 3 And k1.m = 3 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SO3_invJL(k1.K1, result)
                ElseIf k1.K1.Length = 3 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SO3_invJL(ModuleFun.CopyArry2DTo1D(k1.K1), result)
                Else
                    DispContant("参数必须为列数为3*3或者1*3或3*1的矩阵变量", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_invJr_E
                If k1.K1.Length = 3 * 3 And k1.m = 3 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SO3_invJr(k1.K1, result)
                ElseIf k1.K1.Length = 3 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SO3_invJr(ModuleFun.CopyArry2DTo1D(k1.K1), result)
                Else
                    DispContant("参数必须为列数为3*3或者1*3或3*1的矩阵变量", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_VtoT_E
                ' A 6-vector becomes a 4x4 pose; m = 1 or 6 with Length 6 limits it to a single
                ' row or column.
                If k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim v() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(3, 3)
                    Run_Function.SLAM_SE3_Vector_To_T(v, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_TtoV_E
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    Dim v(5) As Double
                    Run_Function.SLAM_SE3_T_To_Vector(k1.K1, v)
                    ' The result shape is whatever Copy1DTo2D builds from the six values.
                    result = Run_Function.Copy1DTo2D(v)
                Else
                    DispContant("参数必须为列数为4*4的矩阵变量", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_Adj_E
                ' The next cases of this form accept either a 4x4 pose or a 6-vector. Each routine
                ' has an overload per input form, and result is sized per operation: 6x6 here.
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_Adj(k1.K1, result)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_Adj(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_Jl_E
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_JL(k1.K1, result)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_JL(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_Jr_E
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_Jr(k1.K1, result)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_Jr(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_invJl_E
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_InvJL(k1.K1, result)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_InvJL(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_AntiSym_E
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ' The output is 4x4 here, not 6x6, in both input forms.
                    ReDim result(3, 3)
                    Run_Function.SLAM_SE3_AntiSym(k1.K1, result)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(3, 3)
                    Run_Function.SLAM_SE3_AntiSym(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_Ql_E
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ' These two cases produce a 3x3 block from either input form.
                    ReDim result(2, 2)
                    Run_Function.SLAM_SE3_QL(k1.K1, result)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(2, 2)
                    Run_Function.SLAM_SE3_QL(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_Qr_E
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SE3_Qr(k1.K1, result)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(2, 2)
                    Run_Function.SLAM_SE3_Qr(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_GetR_E
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ReDim result(2, 2)
                    Run_Function.SLAM_SE3_GetR(k1.K1, result)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(2, 2)
                    Run_Function.SLAM_SE3_GetR(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_GetT_E
                ' The translation part comes back as three values converted with Copy1DTo2D, as in
                ' the other vector-returning cases.
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    Dim k3(2) As Double
                    Run_Function.SLAM_SE3_GetT(k1.K1, k3)
                    result = Run_Function.Copy1DTo2D(k3)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    Dim k4(2) As Double
                    Run_Function.SLAM_SE3_GetT(k3, k4)
                    result = Run_Function.Copy1DTo2D(k4)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_AntiSym2_E
                If k1.K1.Length = 4 * 4 And k1.m = 4 Then
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_AntiSym2(k1.K1, result)
                ElseIf k1.K1.Length = 6 And (k1.m = 1 Or k1.m = 6) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(5, 5)
                    Run_Function.SLAM_SE3_AntiSym2(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_PAntiSym_E
                ' Takes a 4-element row or column and yields a 4x6 matrix; the case after it
                ' yields the transposed shape, 6x4.
                If k1.K1.Length = 4 And (k1.m = 4 Or k1.m = 1) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(3, 5)
                    Run_Function.SLAM_SE3_PAntiSym(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_SE3_PAntiSym2_E
                If k1.K1.Length = 4 And (k1.m = 4 Or k1.m = 1) Then
                    Dim k3() As Double = CopyArry2DTo1D(k1.K1)
                    ReDim result(5, 3)
                    Run_Function.SLAM_SE3_PAntiSym2(k3, result)
                Else
                    DispContant("参数维度有误", False)
                    Return
                End If
            Case SLAMFunType_E.SLAM_RToEuler_E
                If k1.K1.Length <> 3 * 3 Or k1.m <> 3 Then
                    DispContant("参数必须为3*3的矩阵变量", False)
                    Return
                End If
                Dim k3(2) As Double
                ' Three Euler values come back from the 3x3 rotation; the ordering convention is
                ' that of SLAM_SO3_RToEuler.
                Run_Function.SLAM_SO3_RToEuler(k1.K1, k3)
                result = Run_Function.Copy1DTo2D(k3)
            Case SLAMFunType_E.SLAM_VToEuler_E
                If k1.K1.Length <> 3 Then
                    DispContant("参数必须为3*1或者1*3的矩阵变量", False)
                    Return
                End If
                Dim k4(2), k3(2) As Double
                k3 = CopyArry2DTo1D(k1.K1)
                Run_Function.SLAM_SO3_VToEuler(k3, k4)
                result = Run_Function.Copy1DTo2D(k4)
            Case SLAMFunType_E.SLAM_QToEuler_E
                If k1.K1.Length <> 4 Then
                    DispContant("参数必须为4*1或者1*4的矩阵变量", False)
                    Return
                End If
                Dim k4(2), k3(3) As Double
                k3 = CopyArry2DTo1D(k1.K1)
                ' Unlike the other quaternion cases, the input here is not normalised before
                ' conversion.
                Run_Function.SLAM_SO3_QuaternionToEuler(k3, k4)
                result = Run_Function.Copy1DTo2D(k4)
            Case SLAMFunType_E.SLAM_EulerToR_E
                If k1.K1.Length <> 3 Then
                    DispContant("参数必须为3*1或者1*3的矩阵变量", False)
                    Return
                End If
                Dim k3(2) As Double
                ' The Euler-to-rotation case writes straight into a 3x3 result; the two cases
                ' after it return vectors through Copy1DTo2D.
                ReDim result(2, 2)
                k3 = CopyArry2DTo1D(k1.K1)
                Run_Function.SLAM_SO3_EulerToR(k3, result)
            Case SLAMFunType_E.SLAM_EulerToV_E
                If k1.K1.Length <> 3 Then
                    DispContant("参数必须为3*1或者1*3的矩阵变量", False)
                    Return
                End If
                Dim k3(2), k4(2) As Double
                k3 = CopyArry2DTo1D(k1.K1)
                Run_Function.SLAM_SO3_EulerToV(k3, k4)
                result = Run_Function.Copy1DTo2D(k4)
            Case SLAMFunType_E.SLAM_EulerToQ_E
                If k1.K1.Length <> 3 Then
                    DispContant("参数必须为3*1或者1*3的矩阵变量", False)
                    Return
                End If
                Dim k3(2), k4(3) As Double
                k3 = CopyArry2DTo1D(k1.K1)
                Run_Function.SLAM_SO3_EulerToQuaternion(k3, k4)
                result = Run_Function.Copy1DTo2D(k4)
        End Select
        ShowMatrix(result, 0)
    End Sub

    ''' <summary>
    ''' Shows a matrix from SLAM_RandMatrix for an integer argument. The argument is resolved
    ''' through getSymMatrix before parsing; an empty or unparseable value leaves the argument at 0.
    ''' </summary>
    Private Sub SLAM_RandMatrix(ByVal v As String)
        Dim v1 As Integer = 0
        If v <> "" Then
            v = getSymMatrix(v)
            Integer.TryParse(v, v1)
        End If
        ShowMatrix(Run_Function.SLAM_RandMatrix(v1), 0)
    End Sub

    ''' <summary>
    ''' Combines a 3x3 rotation and a 3-element translation into a 4x4 homogeneous pose. For
    ''' example, identity R with t = (1, 2, 3) gives last column (1, 2, 3, 1) and bottom row (0, 0,
    ''' 0, 1).
    ''' </summary>
    Private Sub SLAM_SE3(ByVal R As String, ByVal t As String)
        Dim index As Integer
        index = GetMathIndex(R)
        If index = -1 OrElse
            Math1(index).K1.Length <> 3 * 3 OrElse Math1(index).m <> 3 Then
            DispContant("第1个变量必须为3*3矩阵", False)
            Return
        End If
        Dim k1 As Matrix = Math1(index)

        index = GetMathIndex(t)
        If index = -1 Then
            DispContant("第2个变量必须为1*3或者3*1的矩阵", False)
            Return
        End If
        Dim k2 As Matrix = Math1(index)
        If k2.K1.Length <> 3 Then
            DispContant("第2个变量必须为1*3或者3*1的矩阵", False)
            Return
        End If
        Dim result(3, 3) As Double
        Dim k(2) As Double
        k = CopyArry2DTo1D(k2.K1)

        ' Row n gets R's row n in columns 0 to 2 and t(n) in column 3. Row 3 stays zero from
        ' allocation except the corner set next.
        For n = 0 To 2
            For m = 0 To 2
                result(n, m) = k1.K1(n, m)
            Next
            result(n, 3) = k(n)
        Next
        result(3, 3) = 1
        ShowMatrix(result, 0)
    End Sub

    ''' <summary>
    ''' Interpolates between two rotations (isR, both 3x3) or two 4x4 poses at parameter t. t must
    ''' parse as a Double after getSymMatrix. ret records success, and ObjSetFlag(ret, 1) is always
    ''' called. So a caller gets 0 on any failed lookup, parse or shape check, and the matrix is
    ''' shown only when ret is 1.
    ''' </summary>
    Private Sub SLAM_Interpolation(a As String, b As String, t As String, v As String, isR As Boolean)
        Dim r(0, 0) As Double
        Dim ti As Double
        Dim k1 As Matrix
        Dim k2 As Matrix
        Dim v1 As Byte = 0
        Dim ret As Integer = 0
        Dim index As Integer
        index = GetMathIndex(a)
        If index <> -1 Then
            k1 = Math1(index)
            index = GetMathIndex(b)
            If index <> -1 Then
                k2 = Math1(index)
                t = getSymMatrix(t)
                ' An empty or non-numeric t stops here with ret still 0, so only the failure flag
                ' is reported.
                If t <> "" AndAlso Double.TryParse(t, ti) Then
                    If isR Then
                        If (k1.m = 3 And k1.K1.Length = 9) AndAlso (k2.m = 3 And k2.K1.Length = 9) Then
                            r = New Double(2, 2) {}
                            Run_Function.SLAM_InterpolationR(k1.K1, k2.K1, ti, r)
                            ret = 1
                        End If
                    Else
                        ' v is resolved and parsed only on the pose path; a missing or non-numeric
                        ' v parses to 0.
                        v = getSymMatrix(v)
                        Dim vi As Integer = 0
                        Integer.TryParse(v, vi)
                        ' Any nonzero value becomes 1, so SLAM_InterpolationT only receives 0 or
                        ' 1.
                        If vi <> 0 Then v1 = 1
                        ' Both poses must be full 4x4 matrices; with a mismatched pair nothing is
                        ' interpolated and ret stays 0.
                        If (k1.m = 4 And k1.K1.Length = 16) AndAlso (k2.m = 4 And k2.K1.Length = 16) Then
                            r = New Double(3, 3) {}
                            Run_Function.SLAM_InterpolationT(k1.K1, k2.K1, ti, r, v1)
                            ret = 1
                        End If
                    End If
                End If
            End If
        End If
        If ret = 1 Then ShowMatrix(r, 0)

        ObjSetFlag(ret, 1)
    End Sub


End Class
