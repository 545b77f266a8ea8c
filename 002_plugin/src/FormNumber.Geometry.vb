' Geometry, sequence and statistics commands for the form. Each method looks up its arguments by
' name, in the matrix table through GetMathIndex and Math1 or in the symbol table through
' GetSymIndex, SymValue_ and getSymMatrix, and checks their shapes. It then either sends a result
' to ShowMatrix under name_ or builds a message text and passes it once to DispContant. Points are
' 1×3 rows and planes are 1×4 rows a, b, c, d of a·x + b·y + c·z + d = 0, and a line given by two
' points uses their difference as its direction and the second point as its base. The geometry
' routines cover line–line intersection, angle and distance, line–plane angle and intersection,
' line–surface intersection by numeric root finding, and point-to-plane or point-to-line distance,
' while the rest build geometric and recurrence sequences, raise a big number to a power and
' compute a quantile.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads up to four 1×3 matrix variables as two lines. With all four, line one runs through
    ''' par2 with direction par1−par2, and line two runs through par4 with direction par3−par4.
    ''' Without par4, line two passes through the origin and par3; without par3, both lines pass
    ''' through the origin with directions par1 and par2. IsType 1 gives the intersection point, 2
    ''' the acute angle in radians and 3 the shortest distance.
    ''' </summary>
    Private Sub GeometryLine(par1 As String, par2 As String, par3 As String, par4 As String, IsType As Integer, name_ As String)
        Dim x0(0, 0) As Double
        Dim d0(0, 0) As Double
        Dim x1(0, 0) As Double
        Dim d1(0, 0) As Double
        Dim i As Integer

        ' GetMathIndex returns -1 for an unknown name; a usable argument must be one row (m) of
        ' three numbers.
        i = GetMathIndex(par1)
        If i <> -1 Then
            Math1(i).GetK(x0)
            If x0.Length = 3 And Math1(i).m = 1 Then GoTo L0
        End If
        GoTo L1
L0:
        i = GetMathIndex(par2)
        If i = -1 Then
            ' Each failed lookup or shape check copies the offending name into par1, so L1 can put
            ' it in the error text.
            par1 = par2
            GoTo L1
        End If
        Math1(i).GetK(d0)
        If d0.Length <> 3 Or Math1(i).m <> 1 Then
            par1 = par2
            GoTo L1
        End If
        If par3 IsNot Nothing Then
            i = GetMathIndex(par3)
            If i = -1 Then
                par1 = par3
                GoTo L1
            End If
            Math1(i).GetK(x1)
            If x1.Length <> 3 Or Math1(i).m <> 1 Then
                par1 = par3
                GoTo L1
            End If
            If par4 IsNot Nothing Then
                i = GetMathIndex(par4)
                If i = -1 Then
                    par1 = par4
                    GoTo L1
                End If
                Math1(i).GetK(d1)
                If d1.Length <> 3 Or Math1(i).m <> 1 Then
                    par1 = par4
                    GoTo L1
                End If
            Else
                ' No fourth argument: line two's base point is the origin.
                ReDim d1(0, 2)
            End If
        Else
            ' With only two arguments, i still indexes par2, so x1 receives par2's vector and both
            ' base points are zero.
            ReDim d1(0, 2)
            d0(0, 0) = 0
            d0(0, 1) = 0
            d0(0, 2) = 0
            Math1(i).GetK(x1)
        End If
        If IsType = 1 Then ' 求两直线的交点.
            For i = 0 To 2
                x1(0, i) -= d1(0, i)
                x0(0, i) -= d0(0, i)
            Next
            ' Columns are x0, −x1 and d0−d1, the augmented system s·x0 − u·x1 = d1 − d0 for the
            ' points d0 + s·x0 and d1 + u·x1.
            Dim l(2, 2) As Double
            For i = 0 To 2
                l(i, 0) = x0(0, i)
                l(i, 1) = -x1(0, i)
                l(i, 2) = d0(0, i) - d1(0, i)
            Next
            i = ModuleFun2.matrixRank(l(0, 0), l.GetLength(0), l.Length / l.GetLength(0))
            ' Rank 3 means an inconsistent system (skew lines), and rank 2 with a zero cross
            ' product x0×x1 means parallel but distinct lines. Rank 1 means all three columns are
            ' parallel, so the lines coincide.
            If i = 3 Or (i = 2 And x0(0, 1) * x1(0, 2) - x0(0, 2) * x1(0, 1) = 0 And x0(0, 2) * x1(0, 0) - x0(0, 0) * x1(0, 2) = 0 And x0(0, 0) * x1(0, 1) - x0(0, 1) * x1(0, 0) = 0) Then
                par1 = "2直线没有交点"
                GoTo L2
            End If
            If i = 1 Then
                par1 = "2直线已经重合"
                GoTo L2
            End If
            ' Splits l into the 3×2 coefficient matrix d0 and the right-hand side x0 = d1 − d0
            ' (the negated third column).
            ReDim x0(2, 0)
            ReDim d0(2, 1)
            For i = 0 To 2
                d0(i, 0) = l(i, 0)
                d0(i, 1) = l(i, 1)
                x0(i, 0) = -l(i, 2)
            Next
            ' The pseudo-inverse gives [s; u]. The rank checks above leave a consistent system
            ' with independent directions, so this solution is exact, and d0(1,0) is u.
            Run_Function.Math_Matrix_Pinv(d0, l)
            Run_Function.Math_Matrix_Mul(l, x0, 3, d0)
            ReDim x0(0, 2)
            ' Example: par1 (1,0,0), par2 (0,0,0), par3 (2,1,0) and par4 (2,0,0) give s = 2, u = 0
            ' and the point (2,0,0).
            For i = 0 To 2
                x0(0, i) = d1(0, i) + x1(0, i) * d0(1, 0)
            Next
        ElseIf IsType = 2 Then
            ' After the summing lines below, x0(0,0), x1(0,0) and d1(0,0) hold |x0|², |x1|² and
            ' x0·x1; d1 can be reused because the angle needs no base points.
            For i = 0 To 2
                x1(0, i) -= d1(0, i)
                x0(0, i) -= d0(0, i)
                d1(0, i) = x1(0, i) * x0(0, i)
                x0(0, i) *= x0(0, i)
                x1(0, i) *= x1(0, i)
            Next
            x0(0, 0) += x0(0, 1) + x0(0, 2)
            x1(0, 0) += x1(0, 1) + x1(0, 2)
            d1(0, 0) += d1(0, 1) + d1(0, 2)
            If x0(0, 0) = 0 Or x1(0, 0) = 0 Then
                par1 = "提供的直线数据有问题.因为在夹角的运算中产生了0向量"
                GoTo L2
            End If

            ' The absolute value keeps the angle in [0, π/2]. Example: directions (1,0,0) and
            ' (1,1,0) give cos = 1/√2 and about 0.7854 radians.
            d0(0, 0) = Math.Abs(d1(0, 0)) / (Math.Sqrt(x0(0, 0)) * Math.Sqrt(x1(0, 0)))
            ReDim x0(0, 0)
            x0(0, 0) = Math.Acos(d0(0, 0))
        ElseIf IsType = 3 Then
            For i = 0 To 2
                x1(0, i) -= d1(0, i)
                x0(0, i) -= d0(0, i)
            Next
            If x1(0, 0) = 0 And x1(0, 1) = 0 And x1(0, 2) = 0 Then
                par1 = "提供的直线坐标数据有误."
                GoTo L2
            End If
            If x0(0, 0) = 0 And x0(0, 1) = 0 And x0(0, 2) = 0 Then
                par1 = "提供的直线坐标数据有误."
                GoTo L2
            End If
            ' Each row states that the connecting vector (d0 + s·x0) − (d1 + u·x1) is
            ' perpendicular to x0 or to x1, in the form l(r,0)·s + l(r,1)·u + l(r,2) = 0.
            Dim l(1, 2) As Double
            For i = 0 To 2
                l(0, 0) -= x0(0, i) * x0(0, i)
                l(0, 1) += x0(0, i) * x1(0, i)
                l(0, 2) += x0(0, i) * (d1(0, i) - d0(0, i))
                l(1, 0) -= x1(0, i) * x0(0, i)
                l(1, 1) += x1(0, i) * x1(0, i)
                l(1, 2) += x1(0, i) * (d1(0, i) - d0(0, i))
            Next
            ' Cross-multiplying gives both rows the same s coefficient, so subtracting them
            ' eliminates s and leaves k(0)·u = k(1).
            Dim t As Double = l(0, 0)
            l(0, 0) *= l(1, 0)
            l(0, 1) *= l(1, 0)
            l(0, 2) *= l(1, 0)
            l(1, 0) *= t
            l(1, 1) *= t
            l(1, 2) *= t

            Dim k(0 To 1) As Double
            k(0) = l(0, 1) - l(1, 1)
            k(1) = l(1, 2) - l(0, 2)
            ' Both become zero exactly when the directions are parallel. The distance is then from
            ' d0 to its perpendicular foot on line two, d1 − x1·((d1−d0)·x1/|x1|²).
            If k(0) = 0 And k(1) = 0 Then
                l(0, 0) = x1(0, 0) * x1(0, 0) + x1(0, 1) * x1(0, 1) + x1(0, 2) * x1(0, 2)
                l(0, 1) = (d1(0, 0) - d0(0, 0)) * x1(0, 0) + (d1(0, 1) - d0(0, 1)) * x1(0, 1) + (d1(0, 2) - d0(0, 2)) * x1(0, 2)
                If l(0, 0) <> 0 Then
                    k(0) = l(0, 1) / l(0, 0)
                    l(0, 0) = 0
                    For i = 0 To 2
                        d1(0, i) -= x1(0, i) * k(0)
                        l(0, 0) += Math.Pow(d0(0, i) - d1(0, i), 2)
                    Next
                End If
            Else
                ' After scaling, k(0) equals |x0|²|x1|² − (x0·x1)², which is positive for
                ' non-parallel directions, so k(1) becomes u.
                If k(0) <> 0 Then k(1) /= k(0)
                If l(0, 0) <> 0 Then
                    k(0) = (-l(0, 2) - l(0, 1) * k(1)) / l(0, 0)
                Else
                    ' With x0 ⊥ x1, row 0 was scaled to zeros; unscaled it reads -|x0|²·s + x0·(d1-d0) = 0.
                    k(0) = -(x0(0, 0) * (d1(0, 0) - d0(0, 0)) + x0(0, 1) * (d1(0, 1) - d0(0, 1)) + x0(0, 2) * (d1(0, 2) - d0(0, 2))) / t
                End If
                l(0, 0) = 0
                ' Example: par1 (1,0,0), par2 origin, par3 (0,1,1) and par4 (0,0,1) give u = 0, s
                ' = 0, closest points (0,0,0) and (0,0,1), and distance 1.
                For i = 0 To 2
                    x0(0, i) = d0(0, i) + x0(0, i) * k(0)
                    x1(0, i) = d1(0, i) + x1(0, i) * k(1)
                    l(0, 0) += Math.Pow(x0(0, i) - x1(0, i), 2)
                Next
            End If
            ReDim x0(0, 0)
            x0(0, 0) = Math.Sqrt(l(0, 0))
        End If
        ' x0 now holds either a 1×3 point or a 1×1 value.
        ShowMatrix(x0, name_)
        Exit Sub
' L1 prefixes the offending argument name, while L2 shows an already complete message.
L1:
        par1 = "错误的变量:" + par1
L2:
        DispContant(par1, False)
    End Sub
    ''' <summary>
    ''' Treats point1 and point2 as the line point2 + x·(point1 − point2). IsType 3 intersects it
    ''' with a surface equation f. Otherwise f is a 1×4 plane, and IsType 1 gives the line–plane
    ''' angle while any other value gives the intersection point.
    ''' </summary>
    Private Sub GeometryLineInterFace(point1 As String, point2 As String, f As String, IsType As Integer, name_ As String)
        Dim p0(0, 0) As Double
        Dim p1(0, 0) As Double
        Dim x(0, 0) As Double
        Dim i As Integer
        i = GetMathIndex(point1)
        ' Unknown names go to L0, which adds the wrong-variable prefix; shape and data errors go
        ' to L1 with a finished message.
        If i = -1 Then
            GoTo L0
        End If
        Math1(i).GetK(p0)
        If p0.Length <> 3 Or Math1(i).m <> 1 Then
            point1 += " 变量的维数必须是1*3的."
            GoTo L1
        End If
        i = GetMathIndex(point2)
        If i = -1 Then
            point1 = point2
            GoTo L0
        End If
        Math1(i).GetK(p1)
        If p1.Length <> 3 Or Math1(i).m <> 1 Then
            point1 = point2 + " 变量的维数必须是1*3的."
            GoTo L1
        End If
        ' Equal points leave no direction vector.
        If p0(0, 0) = p1(0, 0) And p0(0, 1) = p1(0, 1) And p0(0, 2) = p1(0, 2) Then
            point1 = "提供的坐标数据不能构成一条直线"
            GoTo L1
        End If

        p0(0, 0) -= p1(0, 0)
        p0(0, 1) -= p1(0, 1)
        p0(0, 2) -= p1(0, 2)


        If IsType = 3 Then
            Dim d0(), d1() As Double
            Dim t As String
            Dim s() As String
            ' f may name a symbol, whose first stored value is then the equation text; lowercasing
            ' lets X, Y and Z match too.
            i = GetSymIndex(f)
            If i > -1 Then f = SymValue_(i).ArryValue.Item(0)
            f = f.ToLower
            ' Each coordinate becomes text such as (1-2*x) or (3+0.5*x), with a negative value
            ' bringing its own minus sign from ToString; a zero direction component leaves only
            ' the constant, e.g. (1).
            point1 = "(" + p1(0, 0).ToString
            If p0(0, 0) < 0 Then
                point1 = point1 + p0(0, 0).ToString + "*x"
            ElseIf p0(0, 0) > 0 Then
                point1 = point1 + "+" + p0(0, 0).ToString + "*x"
            End If
            point1 += ")"
            ' x has to be substituted first, because the y and z substitutions bring in the
            ' parameter x, which a later x replacement would rewrite. \b limits matches to whole
            ' words, so the x inside exp is left alone.
            f = RegReplace(f, "\bx\b", point1)

            point1 = "(" + p1(0, 1).ToString
            If p0(0, 1) < 0 Then
                point1 = point1 + p0(0, 1).ToString + "*x"
            ElseIf p0(0, 1) > 0 Then
                point1 = point1 + "+" + p0(0, 1).ToString + "*x"
            End If
            point1 += ")"
            f = RegReplace(f, "\by\b", point1)


            point1 = "(" + p1(0, 2).ToString
            If p0(0, 2) < 0 Then
                point1 = point1 + p0(0, 2).ToString + "*x"
            ElseIf p0(0, 2) > 0 Then
                point1 = point1 + "+" + p0(0, 2).ToString + "*x"
            End If
            point1 += ")"
            f = RegReplace(f, "\bz\b", point1)

            ' Both solvers get the same equation, variable and arguments, and an empty Aitken
            ' result is taken as a bad equation. Each result is read as two numbers separated by
            ' commas or spaces.
            t = Aitken_Call(f, "x", "1.728", "0.0001", "2000")
            If t = "" Then
                point1 = "请注意你的曲面方程是否有问题."
                GoTo L1
            End If
            point2 = Root_Call(f, "x", "1.728", "0.0001", "2000").Replace(",", " ")
            Dim tx(1, 2) As Double
            d0 = New Double() {0, 0}
            d1 = New Double() {0, 0}
            s = t.Replace(",", " ").Split(" ")
            d0(0) = CDbl(s(0))
            d0(1) = CDbl(s(1))
            s = point2.Split(" ")
            d1(0) = CDbl(s(0))
            d1(1) = CDbl(s(1))
            ' The Aitken root is kept unless the Root_Call result has a second number of smaller
            ' magnitude.
            If Math.Abs(d1(1)) < Math.Abs(d0(1)) Then d0(0) = d1(0)

            ' Maps the chosen parameter back to the point point2 + root·(point1 − point2).
            ReDim x(0, 2)
            x(0, 0) = p0(0, 0) * d0(0) + p1(0, 0)
            x(0, 1) = p0(0, 1) * d0(0) + p1(0, 1)
            x(0, 2) = p0(0, 2) * d0(0) + p1(0, 2)

        Else
            Dim p2() As Double
            i = GetMathIndex(f)
            If i = -1 Then
                point1 = f
                GoTo L0
            End If
            Math1(i).GetK(x)
            If x.Length <> 4 Or Math1(i).m <> 1 Then
                point1 = f + " 变量的维数必须是1*4的."
                GoTo L1
            End If
            ' A zero normal (a, b, c) cannot define a plane.
            If x(0, 0) = 0 And x(0, 1) = 0 And x(0, 2) = 0 Then
                point1 = f + ":里面的参数数据无法构成一个平面."
                GoTo L1
            End If
            ' sin θ = |n·dir|/(|n||dir|), so θ lies in [0, π/2]. Example: direction (0,0,1) with
            ' plane (0,0,1,0) gives sin θ = 1 and θ = π/2.
            If IsType = 1 Then
                For i = 0 To 2
                    p1(0, i) = x(0, i) * p0(0, i)
                    x(0, i) *= x(0, i)
                    p0(0, i) *= p0(0, i)
                Next
                p1(0, 0) += p1(0, 1) + p1(0, 2)
                p0(0, 0) += p0(0, 1) + p0(0, 2)
                x(0, 0) += x(0, 1) + x(0, 2)
                If x(0, 0) = 0 Then
                    point1 = "提供平面的法向量是错误的.请重新提供."
                    GoTo L1
                End If
                p1(0, 0) = Math.Abs(p1(0, 0)) / (Math.Sqrt(x(0, 0)) * Math.Sqrt(p0(0, 0)))
                ReDim x(0, 0)
                x(0, 0) = Math.Asin(p1(0, 0))
            Else
                ' p2(1) becomes the plane value at the base point, n·point2 + d, and p2(0) becomes
                ' n·dir; the intersection parameter is −p2(1)/p2(0).
                ReDim p2(1)
                For i = 0 To 2
                    p2(1) += x(0, i) * p1(0, i)
                    p2(0) += x(0, i) * p0(0, i)
                Next
                p2(1) += x(0, 3)
                ' n·dir = 0 means the line is parallel to the plane. The base point's plane value
                ' then decides between lying in the plane (infinitely many points) and missing it.
                If p2(0) = 0 Then
                    p2(0) = x(0, 0) * p1(0, 0) + x(0, 1) * p1(0, 1) + x(0, 2) * p1(0, 2) + x(0, 3)
                    If p2(0) = 0 Then
                        point1 = "直线在平面内,因此有无数交点"
                        GoTo L1
                    Else
                        point1 = "直线平行于平面,但直线不在平面内.因此直线与平面没有交点."
                        GoTo L1
                    End If
                End If
                ' Example: point1 (0,0,2), point2 (0,0,1) and plane (0,0,1,0) give p2(1) = 1,
                ' p2(0) = 1, parameter −1 and the point (0,0,0).
                p2(0) = -p2(1) / p2(0)
                ReDim x(0, 2)
                x(0, 0) = p1(0, 0) + p0(0, 0) * p2(0)
                x(0, 1) = p1(0, 1) + p0(0, 1) * p2(0)
                x(0, 2) = p1(0, 2) + p0(0, 2) * p2(0)

            End If
        End If
        ShowMatrix(x, name_)
        Exit Sub
L0:
        point1 = "错误的变量:" + point1
L1:
        DispContant(point1, False)
    End Sub
    ''' <summary>
    ''' Requires the first two arguments to be 2×2 matrices and the third to have two columns.
    ''' Run_Function.GeoSimilarTransformation then fills m, which has the third argument's shape,
    ''' from their K1 data.
    ''' </summary>
    Private Sub GeoSimilarZoom(x0 As String, x1 As String, x As String)
        Dim i As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        i = GetMathIndex(x0)
        If i = -1 Then GoTo L0
        i2 = GetMathIndex(x1)
        If i2 = -1 Then GoTo L1
        i3 = GetMathIndex(x)
        If i3 = -1 Then GoTo L2
        If Math1(i).m <> 2 Or Math1(i).K1.Length <> 4 Then GoTo L0
        If Math1(i2).m <> 2 Or Math1(i2).K1.Length <> 4 Then GoTo L1
        ' With m as the row count, a K1 length of twice m means two columns.
        If Math1(i3).m * 2 <> Math1(i3).K1.Length Then GoTo L2

        Dim m(0, 0) As Double
        ReDim m(Math1(i3).m - 1, 1)
        Dim ret As Byte = Run_Function.GeoSimilarTransformation(Math1(i).K1, Math1(i2).K1, Math1(i3).K1, m)
        ' Return code 0 or 1 reports that the first or second argument has two equal rows; any
        ' other code shows m.
        If ret = 0 Then
            DispContant("第1个参数的两行数据不能一致", False)
            Exit Sub
        ElseIf ret = 1 Then
            DispContant("第2个参数的两行数据不能一致", False)
            Exit Sub
        End If
        ShowMatrix(m, 0)
        Exit Sub
L0:
        DispContant("第1个参数必须为2*2的矩阵变量", False)
        Exit Sub
L1:
        DispContant("第2个参数必须为2*2的矩阵变量", False)
        Exit Sub
L2:
        DispContant("第3个参数必须为列数为2的矩阵变量", False)
    End Sub
    ''' <summary>
    ''' Shows the distance from the 1×3 point point_ either to a plane or to a line. When line2 is
    ''' omitted, line1 is a 1×4 plane row; otherwise the line passes through the 1×3 points line1
    ''' and line2.
    ''' </summary>
    Private Sub GeometryPoint(point_ As String, line1 As String, line2 As String, name_ As String)
        Dim p0(0, 0) As Double
        Dim d0(0, 0) As Double
        Dim d1(0, 0) As Double
        Dim i As Integer
        i = GetMathIndex(point_)
        If i <> -1 Then
            Math1(i).GetK(p0)
            If p0.Length = 3 And Math1(i).m = 1 Then GoTo L0
        End If
' Reached by falling through when point_ is invalid, or by GoTo after a later bad name has been
' copied into point_; the valid path jumps over it to L0.
L1:
        point_ = "错误的矩阵变量:" + point_
        GoTo L2
L0:
        i = GetMathIndex(line1)
        If i = -1 Then
            point_ = line1
            GoTo L1
        End If
        Math1(i).GetK(d0)
        Dim tx(1) As Double
        If line2 Is Nothing Then
            If d0.Length <> 4 Or Math1(i).m <> 1 Then
                point_ = line1
                GoTo L1
            End If
            If d0(0, 0) = 0 And d0(0, 1) = 0 And d0(0, 2) = 0 Then
                point_ = line1 + ":此参数的数据无法构成一个平面"
                GoTo L2
            End If
            ' A point already in the plane jumps to L3 and shows 0.
            tx(1) = d0(0, 0) * p0(0, 0) + d0(0, 1) * p0(0, 1) + d0(0, 2) * p0(0, 2) + d0(0, 3)
            If tx(1) = 0 Then GoTo L3
            ' tx(0) = (n·p + d)/|n|², and n scaled by it is the vector from the perpendicular foot
            ' to the point, of length |n·p + d|/|n|. Example: point (0,0,3) and plane (0,0,2,−2)
            ' give 4/4 = 1, vector (0,0,2), distance 2.
            tx(0) = 0
            tx(1) = 0
            For i = 0 To 2
                tx(0) += p0(0, i) * d0(0, i)
                tx(1) += d0(0, i) * d0(0, i)
            Next
            tx(0) += d0(0, 3)
            tx(0) /= tx(1)
            tx(1) = 0
            For i = 0 To 2
                p0(0, i) = d0(0, i) * tx(0)
                tx(1) += p0(0, i) * p0(0, i)
            Next
        Else
            If d0.Length <> 3 Or Math1(i).m <> 1 Then
                point_ = line1
                GoTo L1
            End If
            i = GetMathIndex(line2)
            If i = -1 Then
                point_ = line2
                GoTo L1
            End If
            Math1(i).GetK(d1)
            If Math1(i).m <> 1 Or d1.Length <> 3 Then
                point_ = line2
                GoTo L1
            End If
            ' The line is line2 + t·(line1 − line2).
            d0(0, 0) -= d1(0, 0)
            d0(0, 1) -= d1(0, 1)
            d0(0, 2) -= d1(0, 2)
            If d0(0, 0) = 0 And d0(0, 1) = 0 And d0(0, 2) = 0 Then
                point_ = "提供的直线坐标无法构成一条直线,因为2个坐标一样了,只能构成点."
                GoTo L2
            End If
            ' tx starts as zeros from its Dim. The minimizing t is −(line2 − p)·dir/|dir|², and d1
            ' becomes the foot of the perpendicular. Example: point (0,1,0), line1 (1,0,0), line2
            ' origin give t = 0 and distance 1.
            For i = 0 To 2
                tx(0) += (d1(0, i) - p0(0, i)) * d0(0, i)
                tx(1) += d0(0, i) * d0(0, i)
            Next
            If tx(1) = 0 Then GoTo L3
            tx(0) = -tx(0) / tx(1)
            tx(1) = 0
            For i = 0 To 2
                d1(0, i) += d0(0, i) * tx(0)
                tx(1) += Math.Pow(d1(0, i) - p0(0, i), 2)
            Next
        End If
        ' Both branches leave the squared distance in tx(1).
        tx(1) = Math.Sqrt(tx(1))
L3:
        ShowMatrix(tx(1), name_)
        Exit Sub
L2:
        DispContant(point_, False)
    End Sub
    ''' <summary>
    ''' Uses the first stored value of f and n when they name symbols, and passes the strings to
    ''' Run_Function.BigNumberPow6. A non-empty result is appended to the value list of the symbol
    ''' that SymIndex returns for name_, then shown with DispSyms.
    ''' </summary>
    Private Sub BigNumberPow2(f As String, n As String, name_ As String)
        Dim i As Integer
        i = GetSymIndex(f)
        If i > -1 Then f = SymValue_(i).ArryValue.Item(0)

        i = GetSymIndex(n)
        If i > -1 Then n = SymValue_(i).ArryValue.Item(0)
        f = Run_Function.BigNumberPow6(f, n)
        If f = "" Then DispContant("数据有误!", False) : Exit Sub
        i = SymIndex(name_)
        SymValue_(i).ArryValue.Add(f)
        DispSyms(i)
    End Sub
    ''' <summary>
    ''' Builds a 1×n row that starts at a0, with each term the previous one times q, or divided by q
    ''' when isMul is given.
    ''' </summary>
    Private Sub sequence(a0 As String, q As String, n1 As String, name_ As String, isMul As String)
        a0 = getSymMatrix(a0)
        q = getSymMatrix(q)
        n1 = getSymMatrix(n1)
        Dim n As Integer
        Dim a00, q0 As Double
        Dim m(,) As Double
        Dim i As Integer
        Try
            a00 = CDbl(a0)
            q0 = CDbl(q)
            n = CInt(n1)
        Catch ex As Exception
            DispContant("错误的数据", False)
            Exit Sub
        End Try
        If n < 1 Then DispContant("数据数不能小于1:" + n1, False) : Exit Sub
        ' n becomes the last index, so ReDim m(0, n) gives exactly the requested count.
        n -= 1
        ReDim m(0, n)
        i = 1
        m(0, 0) = a00
        ' The = comparison treats Nothing and an empty string alike, so either one selects
        ' multiplication. Example: a0 2, q 3, n1 4 give 2, 6, 18, 54; with isMul set they give 2,
        ' 0.667, 0.222, 0.074 (rounded).
        If isMul = Nothing Then
            While i <= n
                m(0, i) = m(0, i - 1) * q0
                i += 1
            End While
        Else
            ' Only the dividing mode needs a nonzero q.
            If q0 = 0 Then DispContant("除数不能为0:" + q, False) : Exit Sub
            While i <= n
                m(0, i) = m(0, i - 1) / q0
                i += 1
            End While
        End If
        ShowMatrix(m, name_)
    End Sub
    ''' <summary>
    ''' Builds a recurrence sequence: f is an expression in x that gives each term from the previous
    ''' one, a0 is the first term and n_ the count. The loop runs as generated VB source through
    ''' RunCode, and its comma-joined output becomes a 1×n row.
    ''' </summary>
    Private Sub sequence2(f As String, a0 As String, n_ As String, name_ As String)
        Dim i As Integer
        i = GetSymIndex(f)
        a0 = getSymMatrix(a0)
        n_ = getSymMatrix(n_)
        If i > -1 Then
            f = SymValue_(i).ArryValue.item(0)
        End If
        Try
            ' From here i holds the term count until it sizes m; the symbol index is no longer
            ' needed once f is resolved.
            i = CInt(n_)
            If i < 1 Then
                DispContant("数列构造的数据不能小于1:" + n_, False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("错误的数据:" + n_, False)
            Exit Sub
        End Try
        Dim t As String = f
        Dim length As Integer = f.Length

        f = ""
        ' The expression is cut between tokens into pieces of at most 80 characters that end in the
        ' " _" continuation, so it stays one statement inside the generated source.
        While length > 80
            Dim cut As Integer = SafeCut(t)
            If cut = 0 Then Exit While
            length = length - cut
            f += Mid(t, 1, cut) + " _" + vbCrLf
            t = Mid(t, cut + 1, length)
        End While
        f += t

        ' a0 and f are pasted in as source text. The generated loop runs count − 1 times,
        ' appending x before stepping it, then appends the last x. Example: f x*2, a0 1, n_ 4
        ' yield 1,2,4,8.
        t = "Public Function Main() as string"
        t += vbCrLf + "dim x as double=" + a0
        t += vbCrLf + "dim i as integer=" + (i - 1).ToString
        t += vbCrLf + "dim ret as string"
        t += vbCrLf + "while i>0"
        t += vbCrLf + "i-=1"
        t += vbCrLf + "ret+=Cstr(x)+"","""
        t += vbCrLf + "x=" + f
        t += vbCrLf + "end while"
        t += vbCrLf + "ret+=Cstr(x)"
        t += vbCrLf + "return ret"
        t += vbCrLf + "End Function"
        Dim bRet As Boolean = False
        f = RunCode(t, bRet)
        If f = "" Then Exit Sub
        Dim m(,) As Double
        ReDim m(0, i - 1)
        Dim s() As String = f.Split(",")
        Dim k As Integer
        k = s.Length - 1
        For i = 0 To k
            ' These are the texts that CStr can give for positive infinity, NaN and negative
            ' infinity, and they are reported as a division by zero.
            If s(i) = "正无穷大" Or s(i) = "非数字" Or s(i) = "负无穷大" Then
                DispContant("你的表达式出现除0的情况,请仔细检查!", False)
                Exit Sub
            End If
            m(0, i) = CDbl(s(i))
        Next
        ShowMatrix(m, name_)

    End Sub
    ''' <summary>
    ''' Flattens matrix k row by row, sorts its values ascending and shows the np quantile. The
    ''' index is floor(np·count), averaged with the element below it when np·count is a whole
    ''' number.
    ''' </summary>
    Private Sub DataAnalysisQuantile(np As String, k As String, name_ As String)
        '计算分位数
        Dim m(0, 0) As Double
        Dim m_(0) As Double
        Dim i As Integer
        i = GetMathIndex(k)
        If i = -1 Then DispContant("此变量非矩阵变量:" + k, False) : Exit Sub
        np = getSymMatrix(np)
        Dim np_ As Double
        Try
            np_ = CDbl(np)
            If np_ < 0 Or np_ >= 1 Then
                DispContant("此参数的范围必须是在[0,1)之间:" + np, False)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("此参数必须为数字变量:" + np, False)
            Exit Sub
        End Try
        Dim m2, m1 As Integer
        m1 = Math1(i).m
        Math1(i).GetK(m)
        ' m1 is the row count, so Length \ m1 is the column count; both are then turned into upper
        ' bounds.
        m2 = m.Length \ m1 - 1
        m1 -= 1
        ReDim m_(m.Length - 1)
        Dim j As Integer
        Dim j2 As Integer
        j = 0
        For i = 0 To m1
            For j2 = 0 To m2
                m_(j) = m(i, j2)
                j += 1
            Next
        Next
        j -= 1
        Dim t As Double
        ' Exchange sort: any later value smaller than position i is swapped in, so each position
        ' ends with the minimum of the rest.
        For i = 0 To j
            j2 = i
            While j2 < j
                j2 += 1
                If m_(i) > m_(j2) Then
                    t = m_(i)
                    m_(i) = m_(j2)
                    m_(j2) = t
                End If
            End While
        Next
        ' np < 1 keeps t below the count, so the floored index stays in range.
        t = np_ * m_.Length
        i = t

        ' Assigning a Double to an Integer rounds to nearest, with ties to even, so i can land
        ' above t; this brings it down to the floor. Example with sorted values 1..10: np 0.25
        ' gives t 2.5 and i 2, so the result is m_(2) = 3; np 0.5 gives t 5 and the result is
        ' (m_(5)+m_(4))/2 = 5.5.
        If i > t Then i -= 1
        If i * 1.0 <> t Then
            t = m_(i)
        Else
            ' np 0 gives t 0, and since no element lies below index 0, the smallest value is taken
            ' alone.
            If i > 0 Then
                t = m_(i) + m_(i - 1)
                t /= 2
            Else
                t = m_(0)
            End If
        End If
        ShowMatrix(t, name_)
    End Sub

End Class
