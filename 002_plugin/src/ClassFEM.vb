''' <summary>
''' 有限元分析
''' </summary>
Public Class ClassFEM

#Region "导入文件"
    ''' <summary>
    ''' Reads a load file whose data rows are "type,node,direction,value". Type 0 is a force and
    ''' type 1 a prescribed displacement. Node is a 1-based index no larger than Node.Length, and
    ''' direction is 0 or 1, which GetLoadF and GetLoadU map to the node's x or y degree of freedom.
    ''' A first pass checks the rows and a second copies them into freshly sized arrays. A bad row
    ''' sets ErrorText and returns False; a read or parse exception also returns False but leaves
    ''' ErrorText unchanged.
    ''' </summary>
    Function ImportLoad(ByRef f As String, ByRef ErrorText As String, ByRef Node As Class_FEM_Node(), ByRef LoadForce As Class_FEM_LoadForce(),
                        ByRef LoadDisplacement As Class_FEM_Displacement()) As Boolean
        Try
            Dim temp As String = My.Computer.FileSystem.ReadAllText(f, System.Text.Encoding.Default)
            Dim s As String() = temp.Split(ChrW(10))
            Dim ss As String() = New String(0) {}
            Dim i As Integer
            Dim Max As Integer
            Max = s.Length - 1
            ' Lines with no comma at the end and at the start are skipped as header or blank
            ' lines. Every line between the first and last comma line must be a data row, or the
            ' conversions throw. A file with no comma at all drives the index below zero and ends
            ' in the Catch.
            While s(Max).IndexOf(",") = -1 : Max -= 1 : End While
            i = 0
            While s(i).IndexOf(",") = -1 : i += 1 : End While
            Dim LoadIndex As Integer = 0
            Dim Len1 As Integer = Max - i + 1
            Dim LoadValue(Len1 - 1) As Double
            Dim tempA(Len1 - 1, 2) As Integer
            Dim LoadForce_Index As Integer = 0
            Dim LoadDisplacement_Index As Integer = 0
            Dim Node_Len As Integer = Node.Length
            ' First pass: keep the raw fields and count each kind, so that the output arrays can
            ' be sized exactly.
            While i <= Max
                ss = s(i).Split(",")
                i += 1
                tempA(LoadIndex, 0) = CInt(ss(0))
                tempA(LoadIndex, 1) = CInt(ss(1))
                tempA(LoadIndex, 2) = CInt(ss(2))
                LoadValue(LoadIndex) = CDbl(ss(3))
                If tempA(LoadIndex, 0) = 0 Then
                    LoadForce_Index += 1
                ElseIf tempA(LoadIndex, 0) = 1 Then
                    LoadDisplacement_Index += 1
                Else
                    ' i has already been moved past this row, so it equals the row's 1-based line
                    ' number in the file.
                    ErrorText = i.ToString + ":边界加载类型有误"
                    Return False
                End If
                ' The range check uses Node.Length, so the nodes must be imported before the
                ' loads.
                If tempA(LoadIndex, 1) > Node_Len Or tempA(LoadIndex, 1) < 1 Then
                    ErrorText = i.ToString + ":节点索引指向有误"
                    Return False
                End If
                If tempA(LoadIndex, 2) > 1 Or tempA(LoadIndex, 2) < 0 Then
                    ErrorText = i.ToString + ":指向方向有误"
                    Return False
                End If
                LoadIndex += 1
            End While
            ' An array is re-sized only when at least one row of its kind exists. With zero rows
            ' the caller's array is left as passed, which GetLoadU and GetLoadF must cope with.
            ' Example: 3 force rows give LoadForce(0 To 2).
            If LoadForce_Index > 0 Then
                LoadForce_Index -= 1
                ReDim LoadForce(LoadForce_Index)
            End If
            If LoadDisplacement_Index > 0 Then
                LoadDisplacement_Index -= 1
                ReDim LoadDisplacement(LoadDisplacement_Index)
            End If
            LoadForce_Index = 0
            LoadDisplacement_Index = 0
            ' Second pass: both counters restart at 0 and rows go to their arrays in file order.
            ' Any type other than 0 or 1 was already rejected, so Else means type 1.
            For i = 0 To LoadValue.Length - 1
                If tempA(i, 0) = 0 Then
                    Dim tempF As New Class_FEM_LoadForce
                    LoadForce(LoadForce_Index) = tempF
                    tempF.LoadNodeIndex = tempA(i, 1)
                    tempF.Type = CShort(tempA(i, 2))
                    tempF.F = LoadValue(i)
                    LoadForce_Index += 1
                Else
                    Dim tempD As New Class_FEM_Displacement
                    LoadDisplacement(LoadDisplacement_Index) = tempD
                    tempD.LoadNodeIndex = tempA(i, 1)
                    tempD.Type = CShort(tempA(i, 2))
                    tempD.D = LoadValue(i)
                    LoadDisplacement_Index += 1
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Node rows are "id,x,y" and element rows are "id,n1,n2,n3,n4,E,v". Each object is stored at
    ''' position id-1, so ids must run from 1 to the row count without gaps or repeats; otherwise
    ''' slots stay Nothing or an index exception lands in the Catch. An empty Nodef keeps the Node
    ''' array passed in. On any failure both arrays become one-slot arrays and the result is False.
    ''' </summary>
    Function ImportNodeElement(ByRef Nodef As String, ByRef Elementf As String, ByRef Node As Class_FEM_Node(), ByRef Element As Class_FEM_Element()) As Boolean
        Try
            Dim ss As String() = New String(0) {}
            Dim s As String()
            Dim i As Integer, Max As Integer
            If Nodef <> "" Then
                Dim temp As String = My.Computer.FileSystem.ReadAllText(Nodef, System.Text.Encoding.Default)

                s = temp.Split(ChrW(10))
                Max = s.Length - 1
                While s(Max).IndexOf(",") = -1 : Max -= 1 : End While
                i = 0
                While s(i).IndexOf(",") = -1 : i += 1 : End While
                ' The array length equals the number of data rows between the first and last comma
                ' line.
                ReDim Node(Max - i)
                While i <= Max
                    ss = s(i).Split(",")
                    Dim tempNode As New Class_FEM_Node

                    tempNode.x = CDbl(ss(1))
                    tempNode.y = CDbl(ss(2))
                    tempNode.NodeIndex = CInt(ss(0))


                    Node(tempNode.NodeIndex - 1) = tempNode
                    i += 1
                End While
            End If
            ' With no element file, only the nodes are loaded and the call still succeeds.
            If Elementf = "" Then Return True

            Dim temp2 As String = My.Computer.FileSystem.ReadAllText(Elementf, System.Text.Encoding.Default)
            s = temp2.Split(ChrW(10))
            Max = s.Length - 1
            While s(Max).IndexOf(",") = -1 : Max -= 1 : End While
            i = 0
            While s(i).IndexOf(",") = -1 : i += 1 : End While
            ReDim Element(Max - i)
            While i <= Max
                ss = s(i).Split(",")
                Dim tempElement As New Class_FEM_Element

                ' Element corners are taken from the Node array by their 1-based numbers, so nodes
                ' must already be loaded. The four are expected in the order GetBi assumes, which
                ' is natural corners (+1,+1), (-1,+1), (-1,-1), (+1,-1).
                tempElement.Node = New Class_FEM_Node(3) {}
                tempElement.Node(0) = Node(CInt(ss(1)) - 1)
                tempElement.Node(1) = Node(CInt(ss(2)) - 1)
                tempElement.Node(2) = Node(CInt(ss(3)) - 1)
                tempElement.Node(3) = Node(CInt(ss(4)) - 1)
                tempElement.Material_E = CDbl(ss(5))
                tempElement.Material_v = CDbl(ss(6))
                tempElement.Index = CInt(ss(0))


                Element(tempElement.Index - 1) = tempElement
                i += 1
            End While
            Return True
        Catch ex As Exception
            ReDim Node(0)
            ReDim Element(0)
            Return False
        End Try
    End Function


#End Region
#Region "数据转换和求解"
    ''' <summary>
    ''' In the skyline lower triangle stored row by row, KvIndex(i) is the 1-based position of row
    ''' i's diagonal. Row i therefore holds KvIndex(i)-KvIndex(i-1) entries ending at the diagonal,
    ''' and its first stored column is i minus that count plus 1. Example: KvIndex 1,3,6 gives rows
    ''' of 1, 2 and 3 entries, and StartIndex(3) = 3-3+1 = 1. Slot 0 is unused.
    ''' </summary>
    Sub GetStartIndex(ByRef KvIndex As Integer(), ByRef StartIndex As Integer())
        Dim Len1 As Integer = KvIndex.Length - 1
        ReDim StartIndex(Len1)
        StartIndex(1) = 1
        For i As Integer = 2 To Len1
            StartIndex(i) = i - (KvIndex(i) - KvIndex(i - 1)) + 1
        Next
    End Sub
    ''' <summary>
    ''' Allocates L with the same length as Kv and copies every entry, so LLT can factor L in place
    ''' while Kv keeps the assembled stiffness.
    ''' </summary>
    Sub CopyK(ByRef Kv As Double(), ByRef L As Double())
        Dim Max As Integer = Kv.Length - 1
        ReDim L(Max)
        While Max >= 0
            L(Max) = Kv(Max)
            Max -= 1
        End While
    End Sub
#Region "LL^T法"
    ''' <summary>
    ''' Applies prescribed displacements to the skyline stiffness L and the load vector P, before
    ''' LLT runs on L. For each DOF t with IsLoad(t), every stored entry coupling t to a DOF j is
    ''' moved to the right side as P(j) -= K(j,t)*U(t) and then zeroed. The diagonal becomes 1 and
    ''' P(t) = U(t), so the solve returns exactly U(t) for that DOF.
    ''' </summary>
    Sub PTromU(ByRef L As Double(), ByRef LIndex As Integer(), ByRef StartIndex As Integer(), ByRef IsLoad As Boolean(), ByRef U As Double(), ByRef P As Double())
        Dim i As Integer, j As Integer, k As Integer
        Dim Len As Integer = LIndex.Length - 1
        ' DOF 1 has no entries left of its diagonal, so only the lower rows that reach column 1
        ' are handled.
        If IsLoad(1) Then
            L(1) = 1.0
            P(1) = U(1)
            i = Len
            For j = 2 To i
                If StartIndex(j) = 1 Then
                    ' Entry (j,1) lies j-1 places before row j's diagonal at LIndex(j).
                    k = LIndex(j) - (j - 1)
                    P(j) -= L(k) * U(1)
                    L(k) = 0
                End If
            Next
        End If
        i = Len
        For t As Integer = 2 To i
            If IsLoad(t) Then
                ' This walks row t from its first stored column to t-1; entry (t,j) equals K(j,t)
                ' by symmetry. If j was constrained earlier, this entry was already zeroed in j's
                ' pass, so P(j) = U(j) is not disturbed. Constrained rows further down are
                ' overwritten with their own U later.
                k = LIndex(t - 1)
                For j = StartIndex(t) To t - 1
                    k += 1
                    P(j) -= L(k) * U(t)
                    L(k) = 0
                Next
                Dim g As Integer = Len
                For j = t + 1 To g
                    If StartIndex(j) <= t Then
                        ' Entry (j,t) of a lower row lies j-t places before that row's diagonal.
                        ' Rows whose skyline starts after column t store nothing for t.
                        k = LIndex(j) - (j - t)
                        P(j) -= L(k) * U(t)
                        L(k) = 0.0
                    End If
                Next
                L(LIndex(t)) = 1.0
                P(t) = U(t)
            End If
        Next
        If IsLoad(1) Then
            i = Len
            For j = 2 To Len
                If StartIndex(j) = 1 Then
                    k = LIndex(j) - (j - 1)
                    L(k) = 0
                End If
            Next
        End If
        For t As Integer = 2 To Len
            If IsLoad(t) Then
                k = LIndex(t - 1)
                For j = StartIndex(t) To t - 1
                    k += 1
                    L(k) = 0.0
                Next
                For j = t + 1 To Len
                    If StartIndex(j) <= t Then
                        k = LIndex(j) - (j - t)
                        L(k) = 0.0
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Node n's x DOF is 2n-1 (Type 0) and its y DOF is 2n (Type 1), the same numbering FEM2D_GetK
    ''' and GetUFromData use; for example, node 5 in y gives index 10. IsLoad and U must hold at
    ''' least 2×(node count)+1 slots. An array whose first slot is Nothing is treated as having no
    ''' entries.
    ''' </summary>
    Sub GetLoadU(ByRef LoadDisplacement As Class_FEM_Displacement(), ByRef IsLoad As Boolean(), ByRef U As Double())
        If LoadDisplacement(0) IsNot Nothing Then
            Dim index As Integer
            For Each d As Class_FEM_Displacement In LoadDisplacement
                index = d.LoadNodeIndex + d.LoadNodeIndex
                If d.Type = 0 Then index -= 1
                IsLoad(index) = True
                U(index) = d.D
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses the same DOF numbering as GetLoadU. Each force is assigned, not added, so two rows for
    ''' the same node and direction leave only the last value in P.
    ''' </summary>
    Sub GetLoadF(ByRef LoadF As Class_FEM_LoadForce(), ByRef P As Double())
        If LoadF(0) IsNot Nothing Then
            Dim index As Integer
            For Each f As Class_FEM_LoadForce In LoadF
                index = f.LoadNodeIndex + f.LoadNodeIndex
                If f.Type = 0 Then index -= 1
                P(index) = f.F
            Next
        End If
    End Sub
#End Region
#End Region
#Region "有限元分析"
#Region "生成刚度矩阵"
    ''' <summary>
    ''' Builds the global stiffness of a four-node element mesh as a skyline lower triangle. It
    ''' first derives the row extents in KvIndex from node connectivity, then computes each
    ''' element's 2×2 node blocks by sampling 16 points and adds them into Kv. Node n owns DOFs 2n-1
    ''' (x) and 2n (y). Kv and KvIndex are 1-based with slot 0 unused, and both are re-dimensioned
    ''' here.
    ''' </summary>
    Function FEM2D_GetK(ByRef Node As Class_FEM_Node(), ByRef Element As Class_FEM_Element(), ByRef Thickness As Double, ByRef IsPlaneStress As Boolean, ByRef Kv As Double(), ByRef KvIndex As Integer()) As Boolean
        Dim i As Integer, j As Integer, a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, g As Integer, m As Integer
        Dim g0 As Integer, g1 As Integer
        Dim Index(3) As Integer
        Dim MinNodeIndex(0) As Integer
        Dim Bi(3, 2) As Double
        Dim J_(3, 3) As Double
        Dim J_Inv(2, 2) As Double
        Dim N_K(2, 4) As Double
        Dim N_Index(2, 2) As Double

        Dim Bi_Transpos(3, 2) As Double       'Bi的转置
        Dim temp1(2, 3) As Double               '用于暂存转置B^T和D的乘积
        Dim Pe(2, 2) As Double                 '单元刚度矩阵

        Dim CoordinateTran(4, 2) As Double     '节点数据，每一列对应一个节点(x,y)的转置
        Dim T12 As Double, T34 As Double, B1 As Double, D1 As Double
        '进行的积分时的高斯点信息
        Dim Gauss_Xiy() As Double = {0.211324865405187, -0.211324865405187, 0.788675134594813, -0.788675134594813}

        Dim Len As Integer = Node.Length
        Dim EleLen As Integer = Element.Length
        '第一步确定你矩阵KvIndex数组
        ReDim KvIndex(Len + Len)
        ' MinNodeIndex(n) ends as the lowest node index that shares any element with n, or n
        ' itself. It sets how far left rows 2n-1 and 2n of the stiffness reach.
        ReDim MinNodeIndex(Len)
        For i = 1 To Len
            MinNodeIndex(i) = i
        Next
        For i = 0 To EleLen - 1
            If i = 8463 Then
                c = 0
            End If
            For j = 0 To 3
                Index(j) = Element(i).Node(j).NodeIndex
            Next
            ' A selection sort puts the four node numbers in ascending order, so Index(0) is the
            ' element's lowest node.
            For j = 0 To 2
                a = j
                For b = j + 1 To 3
                    If Index(b) < Index(a) Then a = b
                Next
                If a > j Then
                    b = Index(a)
                    Index(a) = Index(j)
                    Index(j) = b
                End If
            Next
            For j = 1 To 3
                If MinNodeIndex(Index(j)) > Index(0) Then MinNodeIndex(Index(j)) = Index(0)
            Next
        Next
        ' Node 1's rows hold 1 and 2 entries. For node i with lowest neighbour mn, a = 2(i-mn+1);
        ' row 2i-1 covers columns 2mn-1..2i-1 (a-1 entries) and row 2i covers columns 2mn-1..2i (a
        ' entries). Example: node 3 with mn=1 gives a=6, so with KvIndex(4)=10 rows 5 and 6 end at
        ' positions 15 and 21.
        KvIndex(1) = 1
        KvIndex(2) = 3

        j = 3
        For i = 2 To Len
            a = i - MinNodeIndex(i) + 1
            a += a
            KvIndex(j) = KvIndex(j - 1) + a - 1
            j += 1

            KvIndex(j) = KvIndex(j - 1) + a
            j += 1
        Next
        i = KvIndex(Len + Len)
        ' Kv gets KvIndex(2*Len)+1 slots, enough for every stored entry at positions 1 through
        ' KvIndex(2*Len).
        ReDim Kv(KvIndex(Len + Len))

        For a = 0 To EleLen - 1
            '第二步，生成单元刚度矩阵Pe
            If IsPlaneStress Then
                '平面应力
                T12 = Element(a).Material_E / (1 - Element(a).Material_v * Element(a).Material_v)
                ' J_ holds the 3×3 elasticity matrix D, ordered as εx, εy, γxy. Entries (1,3),
                ' (2,3), (3,1) and (3,2) are never written and stay zero. Plane stress uses
                ' E/(1-v²) times [1 v 0; v 1 0; 0 0 (1-v)/2].
                J_(1, 1) = T12
                J_(2, 2) = T12
                J_(3, 3) = T12 * (1.0 - Element(a).Material_v) * 0.5
                J_(1, 2) = T12 * Element(a).Material_v
                J_(2, 1) = J_(1, 2)
            Else
                '平面应变
                T12 = Element(a).Material_E * (1.0 - Element(a).Material_v) _
                    / ((1 + Element(a).Material_v) * (1 - 2 * Element(a).Material_v))
                ' Plane strain uses E(1-v)/((1+v)(1-2v)) times [1, v/(1-v), 0; v/(1-v), 1, 0; 0,
                ' 0, (1-2v)/(2(1-v))]. A v of 0.5 makes the factor divide by zero.
                J_(1, 1) = T12
                J_(2, 2) = T12
                J_(3, 3) = T12 * (1.0 - Element(a).Material_v * 2) / (2 * (1.0 - Element(a).Material_v))
                J_(2, 1) = T12 * Element(a).Material_v / (1.0 - Element(a).Material_v)
                J_(1, 2) = J_(2, 1)
            End If

            ' CoordinateTran(m,1) and CoordinateTran(m,2) hold the x and y of the element's m-th
            ' node, counted from 1, for building the Jacobian.
            For b = 0 To 3
                CoordinateTran(b + 1, 1) = Element(a).Node(b).x
                CoordinateTran(b + 1, 2) = Element(a).Node(b).y
            Next
            '开始积分
            For c = 0 To 3
                For d = 0 To 3
                    '由于Pe具有对称性，所以只求下三角矩阵
                    If Element(a).Node(c).NodeIndex >= Element(a).Node(d).NodeIndex Then
                        Pe(1, 1) = 0
                        Pe(1, 2) = 0
                        Pe(2, 1) = 0
                        Pe(2, 2) = 0
                        For e = 0 To 3
                            ' T34 is the ξ sample value and B1 the η value. Four values each give
                            ' 16 points per node pair, all with equal weight, which is applied
                            ' once at the end.
                            T34 = Gauss_Xiy(e)
                            For f = 0 To 3
                                B1 = Gauss_Xiy(f)

                                ' Rows 1 and 2 of N_K are ∂N/∂ξ and ∂N/∂η of the four bilinear
                                ' shape functions, with nodes 1 to 4 at natural corners (+1,+1),
                                ' (-1,+1), (-1,-1), (+1,-1).
                                N_K(1, 1) = (1.0 + B1) * 0.25
                                N_K(1, 2) = -N_K(1, 1)
                                N_K(1, 3) = -(1.0 - B1) * 0.25
                                N_K(1, 4) = -N_K(1, 3)
                                N_K(2, 1) = (1.0 + T34) * 0.25
                                N_K(2, 2) = (1.0 - T34) * 0.25
                                N_K(2, 3) = -N_K(2, 2)
                                N_K(2, 4) = -N_K(2, 1)
                                '计算N_Index，即RNM积分方程
                                For g = 1 To 2
                                    For i = 1 To 2
                                        T12 = 0
                                        For m = 1 To 4
                                            T12 += N_K(g, m) * CoordinateTran(m, i)
                                        Next
                                        N_Index(g, i) = T12
                                    Next
                                Next
                                'N_Index(2,2)为Jacobi式
                                D1 = N_Index(1, 1) * N_Index(2, 2) - N_Index(1, 2) * N_Index(2, 1)
                                ' The 2×2 inverse swaps the diagonal and negates the off-diagonal,
                                ' all over D1. A collapsed element gives D1 = 0 and a division by
                                ' zero.
                                J_Inv(1, 1) = N_Index(2, 2) / D1
                                J_Inv(1, 2) = -N_Index(1, 2) / D1
                                J_Inv(2, 1) = -N_Index(2, 1) / D1
                                J_Inv(2, 2) = N_Index(1, 1) / D1
                                '开始计算N
                                GetBi(Bi, J_Inv, c, T34, B1)
                                GetBi(Bi_Transpos, J_Inv, d, T34, B1)
                                '求Bi的转置和D的乘积
                                For g = 1 To 2
                                    For i = 1 To 3
                                        T12 = 0
                                        For m = 1 To 3
                                            T12 += Bi(m, g) * J_(m, i)
                                        Next
                                        temp1(g, i) = T12
                                    Next
                                Next
                                For g = 1 To 2
                                    For i = 1 To 2
                                        T12 = 0
                                        For m = 1 To 3
                                            T12 += temp1(g, m) * Bi_Transpos(m, i)
                                        Next
                                        Pe(g, i) += T12 * D1
                                    Next
                                Next
                            Next
                        Next
                        '第三步求总刚度矩阵Kv
                        '先得节点自由度位置g0,g1(节点在总刚度矩阵中的顶点坐标，而m,n可以得到刚度矩阵中每个子矩阵的位置)
                        g0 = Element(a).Node(c).NodeIndex
                        g0 += g0
                        If c <> d Then
                            'Pe的下三角矩阵部分
                            g1 = Element(a).Node(d).NodeIndex
                            g1 += g1
                            ' For c≠d the four positions are (yc,yd), (yc,xd), (xc,yd) and
                            ' (xc,xd). Example: nodes 3 and 1 give g0=6 and g1=2; with
                            ' KvIndex(5)=15 and KvIndex(6)=21, the positions are 17, 16, 12 and
                            ' 11.
                            m = KvIndex(g0) - (g0 - g1)
                            Kv(m) += Pe(2, 2)
                            m -= 1
                            Kv(m) += Pe(2, 1)
                            m = KvIndex(g0 - 1) - (g0 - 1 - g1)
                            Kv(m) += Pe(1, 2)
                            m -= 1
                            Kv(m) += Pe(1, 1)
                        Else
                            'Pe在斜对角上
                            m = KvIndex(g0)
                            Kv(m) += Pe(2, 2)
                            m -= 1
                            Kv(m) += Pe(2, 1)
                            m = KvIndex(g0 - 1)
                            Kv(m) += Pe(1, 1)
                        End If
                    End If
                Next
            Next
        Next
        ' Each of the 16 samples weighs 1/4, giving a total of 4, the area of the ξ,η square from
        ' -1 to 1. This weight is folded together with the thickness into one scale over all
        ' stored entries.
        T12 = Thickness * 0.25
        m = KvIndex(Len + Len)
        For a = 1 To m
            Kv(a) *= T12
        Next
    End Function
    ''' <summary>
    ''' i (0..3) picks the node; a and b are ∂N_i/∂ξ and ∂N_i/∂η at (Integral_x, Integral_y) = (ξ,
    ''' η), and InvJ turns them into ∂N_i/∂x and ∂N_i/∂y. Bi becomes the node's strain block: rows
    ''' (∂N/∂x, 0), (0, ∂N/∂y) and (∂N/∂y, ∂N/∂x). Entries (1,2) and (2,1) are not written, so the
    ''' zeros callers allocated stay in place. Any i above 2 selects the fourth node.
    ''' </summary>
    Private Sub GetBi(ByRef Bi As Double(,), ByRef InvJ As Double(,), ByRef i As Integer, ByRef Integral_x As Double, ByRef Integral_y As Double)
        Dim a As Double, b As Double
        If (i < 1) Then
            '1
            a = (Integral_y + 1.0) * 0.25
            b = (Integral_x + 1.0) * 0.25
        ElseIf (i < 2) Then
            '2 i=1
            a = -(Integral_y + 1.0) * 0.25
            b = (1.0 - Integral_x) * 0.25
        ElseIf (i < 3) Then
            '3 i=2
            a = -(1.0 - Integral_y) * 0.25
            b = -(1.0 - Integral_x) * 0.25
        Else
            '4 i=3
            a = (1.0 - Integral_y) * 0.25
            b = -(Integral_x + 1.0) * 0.25
        End If

        Bi(1, 1) = InvJ(1, 1) * a + InvJ(1, 2) * b
        Bi(2, 2) = InvJ(2, 1) * a + InvJ(2, 2) * b
        Bi(3, 1) = Bi(2, 2)
        Bi(3, 2) = Bi(1, 1)

    End Sub
#End Region
    ''' <summary>
    ''' Performs an in-place Cholesky factorisation of the skyline matrix in Kv, row by row. Each
    ''' off-diagonal L(k,i) = (K(k,i) - Σ L(k,m)L(i,m)) / L(i,i), summed over the columns both rows
    ''' store, and L(k,k) = sqrt(K(k,k) - Σ L(k,i)²). Columns of constrained DOFs are forced to zero
    ''' and DOF 1's diagonal to 1, matching the rows PTromU cleared; a cleared constrained row thus
    ''' ends with diagonal sqrt(1) = 1. n is the DOF count.
    ''' </summary>
    Function LLT(ByRef Kv As Double(), ByRef KvIndex As Integer(), ByRef StartIndex As Integer(), ByRef IsLoad As Boolean(), ByRef n As Integer) As Boolean
        '求解KvIndex数组（其实就是下三角矩阵的索引，下三角矩阵是稀疏矩阵)
        '使用LL^T法来分解Kv也就是下三角矩阵，将结果储存在Kv中，同时求出总刚度矩阵kv的下三角矩阵L，在计算中重复使用该数组来保存矩阵L
        Dim t As Double, s As Double
        Dim k As Integer, i As Integer, j As Integer, ia As Integer, ja As Integer
        Dim c As Integer
        If IsLoad(1) Then
            Kv(1) = 1.0
        Else
            If Kv(1) < 0.0 Then Return False
            Kv(1) = Math.Sqrt(Kv(1))
        End If
        For k = 2 To n
            t = Kv(KvIndex(k))     'k列的主对角线上的元素
            j = KvIndex(k - 1)
            For i = StartIndex(k) To k - 1       '第k行i左边的非零元素
                j += 1
                If IsLoad(i) Then
                    s = 0.0
                Else
                    s = Kv(j)
                    ' The dot product starts at the later of the two rows' first stored columns,
                    ' because left of it one row is zero. Example: rows starting at 3 and 1 begin
                    ' at column 3. ja and c then walk rows k and i up to column i-1.
                    If StartIndex(k) > StartIndex(i) Then ia = StartIndex(k) Else ia = StartIndex(i)
                    ja = KvIndex(k) - (k - ia)
                    c = KvIndex(i) - (i - ia)
                    While ia < i
                        s -= Kv(ja) * Kv(c)
                        ia += 1
                        ja += 1
                        c += 1
                    End While
                    s /= Kv(KvIndex(i))
                    t -= s * s
                End If
                Kv(j) = s
            Next
            ' A negative remainder stops the factorisation with False. A remainder of exactly zero
            ' passes and leaves a zero pivot for later divisions.
            If (t < 0.0) Then Return False
            Kv(KvIndex(k)) = Math.Sqrt(t)
        Next
        Return True
    End Function

    Sub LLT_Solve(ByRef L As Double(), ByRef LIndex As Integer(), ByRef StartIndex As Integer(), ByRef n As Integer, ByRef P As Double(), ByRef U As Double())
        '使用高斯消去法求解线性方程组,
        '其中L为矩阵L，LIndex是对应矩阵元素在L中的位置，StartIndex是每一列第一个非零元素所在行的下标，P为每行能量乘积，U为未知数
        '相当于求解Lx=P,L^Tx=y，解得x
        Dim i As Integer, j As Integer, k As Integer, s As Double
        ' The forward pass writes y into U. The backward pass then overwrites U in place from the
        ' last DOF down, reading only U(j) for j>i, which are already final. Row i of L^T is
        ' column i of L, so the backward pass gathers L(j,i) by scanning the rows below i whose
        ' skyline reaches i. All arrays must be the ones used by LLT.
        U(1) = P(1) / L(1)
        For i = 2 To n
            s = P(i)
            k = LIndex(i - 1) + 1
            For j = StartIndex(i) To i - 1
                s -= L(k) * U(j)
                k += 1
            Next
            U(i) = s / L(LIndex(i))
        Next
        For i = n To 1 Step -1
            s = U(i)
            For j = i + 1 To n
                If StartIndex(j) <= i Then
                    s -= L(LIndex(j) - j + i) * U(j)
                End If
            Next
            U(i) = s / L(LIndex(i))
        Next
    End Sub
#End Region
#Region "各点取值"
#Region "各点应变"

    ''' <summary>
    ''' Strain per element is the mean of B over the 16 sample points (their sum / 16) · u, where
    ''' u = (Ux1, Uy1, ..., Ux4, Uy4).
    ''' </summary>
    Sub GetStrain(ByRef Node As Class_FEM_Node(), ByRef Element As Class_FEM_Element(), ByRef Thickness As Double)
        '获得节点应变，Element中的Node()应当有数据，其中节点求解出了位移值
        Dim i As Integer, j As Integer, k As Integer, m As Integer, a As Integer, b As Integer
        Dim J_(2, 4) As Double, J_Inv(2, 2) As Double
        Dim T3(2, 2) As Double
        Dim P(4, 2) As Double, Bi(3, 2) As Double
        Dim BU(3, 8) As Double, U(8) As Double
        Dim T12 As Double, T34 As Double, Sum As Double, Det As Double
        Dim dis() As Double = {0.211324865405187, -0.211324865405187, 0.788675134594813, -0.788675134594813}

        For i = 0 To Element.Length - 1
            ' P gets the corner coordinates and U the eight displacements in the order
            ' Ux1,Uy1..Ux4,Uy4, read through the element's nodes after GetUFromData.
            k = 1
            For j = 0 To 3
                P(j + 1, 1) = Element(i).Node(j).x
                P(j + 1, 2) = Element(i).Node(j).y
                U(k) = Element(i).Node(j).Ux
                k += 1
                U(k) = Element(i).Node(j).Uy
                k += 1
            Next

            '应变
            For j = 1 To 3
                ' BU is cleared for each element because it sums the 3×8 B matrix over all 16
                ' points.
                For k = 1 To 8
                    BU(j, k) = 0
                Next
            Next
            For a = 0 To 3
                ' Here T12 is ξ and T34 is η, matching the order passed to GetBi.
                T12 = dis(a)
                For b = 0 To 3
                    T34 = dis(b)

                    J_(1, 1) = (1.0 + T34) * 0.25
                    J_(1, 2) = -J_(1, 1)
                    J_(1, 3) = -(1.0 - T34) * 0.25
                    J_(1, 4) = -J_(1, 3)
                    J_(2, 1) = (1.0 + T12) * 0.25
                    J_(2, 2) = (1.0 - T12) * 0.25
                    J_(2, 3) = -J_(2, 2)
                    J_(2, 4) = -J_(2, 1)
                    For j = 1 To 2
                        For k = 1 To 2
                            Sum = 0.0
                            For m = 1 To 4
                                Sum += J_(j, m) * P(m, k)
                            Next
                            T3(j, k) = Sum
                        Next
                    Next
                    '求J行列式
                    Det = T3(1, 1) * T3(2, 2) - T3(1, 2) * T3(2, 1)
                    '求逆矩阵
                    J_Inv(1, 1) = T3(2, 2) / Det
                    J_Inv(1, 2) = -T3(1, 2) / Det
                    J_Inv(2, 1) = -T3(2, 1) / Det
                    J_Inv(2, 2) = T3(1, 1) / Det
                    ' Node m's block fills BU columns 2m+1 and 2m+2 (x, then y), matching U's
                    ' order. Unlike the stiffness, the points are summed without the Jacobian
                    ' determinant, so each point counts equally.
                    k = 1
                    For m = 0 To 3
                        GetBi(Bi, J_Inv, m, T12, T34)
                        BU(1, k) += Bi(1, 1)
                        BU(2, k) += Bi(2, 1)
                        BU(3, k) += Bi(3, 1)
                        k += 1
                        BU(1, k) += Bi(1, 2)
                        BU(2, k) += Bi(2, 2)
                        BU(3, k) += Bi(3, 2)
                        k += 1
                    Next
                Next
            Next
            ' Row 3 of B gives the engineering shear γxy, which is stored as Strain_XY.
            T34 = 0
            For m = 1 To 8
                T34 += BU(1, m) * U(m)
            Next
            Element(i).Strain_X = T34 / 16
            T34 = 0
            For m = 1 To 8
                T34 += BU(2, m) * U(m)
            Next
            Element(i).Strain_Y = T34 / 16
            T34 = 0
            For m = 1 To 8
                T34 += BU(3, m) * U(m)
            Next
            Element(i).Strain_XY = T34 / 16
            ' The first principal strain is (εx+εy)/2 + sqrt(((εx-εy)/2)² + (γxy/2)²). Example:
            ' εx=5, εy=1 and γxy=3 give (6+5)/2 = 5.5.
            Element(i).StrainMainFirst = (Element(i).Strain_X + Element(i).Strain_Y + Math.Sqrt((Element(i).Strain_X - Element(i).Strain_Y) ^ 2 + Element(i).Strain_XY ^ 2)) * 0.5

        Next

    End Sub
    ''' <summary>
    ''' Needs the strains from GetStrain. Stresses are D·ε with the same D as FEM2D_GetK for the
    ''' chosen mode; the local Kv's shear-coupling entries stay zero. Max shear is sqrt(((σx-σy)/2)²
    ''' + τ²), and the first principal stress is the mean normal stress plus that value. Example:
    ''' σx=100, σy=0 and τ=0 give 50 and 100, with StressMisses 100.
    ''' </summary>
    Sub GetStress(ByRef Element As Class_FEM_Element(), ByRef IsPlaneStress As Boolean)
        Dim j As Double
        Dim Kv(3, 3) As Double

        If IsPlaneStress Then
            '平面应力
            For Each e As Class_FEM_Element In Element
                j = e.Material_E / (1 - e.Material_v * e.Material_v)
                Kv(1, 1) = j
                Kv(2, 2) = j
                Kv(3, 3) = j * (1.0 - e.Material_v) * 0.5
                Kv(1, 2) = j * e.Material_v
                Kv(2, 1) = Kv(1, 2)

                e.Stress_X = Kv(1, 1) * e.Strain_X + Kv(1, 2) * e.Strain_Y + Kv(1, 3) * e.Strain_XY
                e.Stress_Y = Kv(2, 1) * e.Strain_X + Kv(2, 2) * e.Strain_Y + Kv(2, 3) * e.Strain_XY
                e.Stress_XY = Kv(3, 1) * e.Strain_X + Kv(3, 2) * e.Strain_Y + Kv(3, 3) * e.Strain_XY

                e.StressMaxShear = Math.Sqrt((e.Stress_X - e.Stress_Y) ^ 2 / 4 + e.Stress_XY ^ 2)
                ' Plane stress uses the von Mises form with σz = 0.
                e.StressMisses = Math.Sqrt(e.Stress_X ^ 2 - e.Stress_X * e.Stress_Y + e.Stress_Y ^ 2 + 3 * e.Stress_XY ^ 2)
                e.StressMainFirst = (e.Stress_X + e.Stress_Y) / 2 + e.StressMaxShear
            Next
        Else
            '平面应变
            For Each e As Class_FEM_Element In Element
                j = e.Material_E * (1.0 - e.Material_v) / ((1 + e.Material_v) * (1 - 2 * e.Material_v))
                Kv(1, 1) = j
                Kv(2, 2) = j
                Kv(3, 3) = j * (1.0 - e.Material_v * 2) / (2 * (1.0 - e.Material_v))
                Kv(2, 1) = j * e.Material_v / (1.0 - e.Material_v)
                Kv(1, 2) = Kv(2, 1)

                e.Stress_X = Kv(1, 1) * e.Strain_X + Kv(1, 2) * e.Strain_Y + Kv(1, 3) * e.Strain_XY
                e.Stress_Y = Kv(2, 1) * e.Strain_X + Kv(2, 2) * e.Strain_Y + Kv(2, 3) * e.Strain_XY
                e.Stress_XY = Kv(3, 1) * e.Strain_X + Kv(3, 2) * e.Strain_Y + Kv(3, 3) * e.Strain_XY

                e.StressMaxShear = Math.Sqrt((e.Stress_X - e.Stress_Y) ^ 2 / 4 + e.Stress_XY ^ 2)
                ' Von Mises with the out-of-plane stress σz = v(σx + σy) that plane strain holds.
                j = e.Material_v * (e.Stress_X + e.Stress_Y)
                e.StressMisses = Math.Sqrt(((e.Stress_X - e.Stress_Y) ^ 2 + (e.Stress_Y - j) ^ 2 + (j - e.Stress_X) ^ 2) / 2 + 3 * e.Stress_XY ^ 2)
                e.StressMainFirst = (e.Stress_X + e.Stress_Y) / 2 + e.StressMaxShear
            Next
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Copies the solved DOFs back, so node n takes U(2n-1) as Ux and U(2n) as Uy. It must run
    ''' after LLT_Solve and before GetStrain, which reads the displacements through each element's
    ''' nodes.
    ''' </summary>
    Sub GetUFromData(ByRef Node As Class_FEM_Node(), ByVal U As Double())
        For Each n As Class_FEM_Node In Node
            n.Ux = U(n.NodeIndex + n.NodeIndex - 1)
            n.Uy = U(n.NodeIndex + n.NodeIndex)
        Next
    End Sub

#End Region
#Region "导出数据"
    ''' <summary>
    ''' Replaces file f with a timestamp line, whose fields are not zero-padded (e.g. 9:5:3), then a
    ''' header and one " , "-separated row per node (Type_ 0) or per element (Type_ 1). Any other
    ''' Type_ leaves no file. Rows build up in a string that AppendAllText flushes every 64 nodes or
    ''' 16 elements, and once more for the remainder.
    ''' </summary>
    Sub ExprotData(ByRef f As String, ByRef Node As Class_FEM_Node(), ByRef Element As Class_FEM_Element(), ByRef Type_ As Integer)
        If My.Computer.FileSystem.FileExists(f) Then My.Computer.FileSystem.DeleteFile(f)
        Dim temp As String
        Dim sp As String = " , "
        Dim count As Integer = 1
        temp = "By " & Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString & "  " & Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString
        If Type_ = 0 Then
            '节点
            temp &= vbCrLf & "ID" & sp & "x" & sp & "y" & sp & "Ux" & sp & "Uy"
            For Each n As Class_FEM_Node In Node
                temp &= vbCrLf & n.NodeIndex.ToString & sp & n.x.ToString & sp & n.y.ToString & sp & n.Ux.ToString & sp & n.Uy.ToString
                ' count starts at 1, so the first flush comes after exactly 64 rows. Resetting
                ' count to 0 and then adding 1 keeps every later chunk at 64 rows as well.
                If count >= 64 Then
                    System.IO.File.AppendAllText(f, temp, System.Text.Encoding.Default)
                    temp = ""
                    count = 0
                End If
                count += 1
            Next
            System.IO.File.AppendAllText(f, temp, System.Text.Encoding.Default)
        ElseIf Type_ = 1 Then
            '单元
            temp &= vbCrLf & "ID" & sp & "Node1" & sp & "Node2" & sp & "Node3" & sp & "Node4" & sp & " E " & sp & " v " &
                sp & "StressX" & sp & "StressY" & sp & "StressXY" & sp & "StrainX" & sp & "StrainY" & sp & "StrainXY" & sp &
                "StressMisses" & sp & "StressStretch" & sp & "StressShear" & sp & "StrainStretch"
            ' The columns StressStretch, StressShear and StrainStretch hold StressMainFirst,
            ' StressMaxShear and StrainMainFirst.
            For Each e As Class_FEM_Element In Element
                temp &= vbCrLf & e.Index.ToString & sp & e.Node(0).NodeIndex.ToString & sp & e.Node(1).NodeIndex.ToString & sp
                temp &= e.Node(2).NodeIndex.ToString & sp & e.Node(3).NodeIndex.ToString & sp & e.Material_E.ToString & sp & e.Material_v.ToString & sp & e.Stress_X.ToString & sp
                temp &= e.Stress_Y.ToString & sp & e.Stress_XY.ToString & sp & e.Strain_X.ToString & sp & e.Strain_Y.ToString & sp & e.Strain_XY.ToString & sp
                temp &= e.StressMisses.ToString & sp & e.StressMainFirst.ToString & sp & e.StressMaxShear.ToString & sp & e.StrainMainFirst.ToString
                If count >= 16 Then
                    System.IO.File.AppendAllText(f, temp, System.Text.Encoding.Default)
                    temp = ""
                    count = 0
                End If
                count += 1
            Next
            System.IO.File.AppendAllText(f, temp, System.Text.Encoding.Default)
        End If

    End Sub
#End Region

End Class
