' Solves a nonlinear least-squares problem laid out as a graph whose vertices carry parameters and
' whose edges carry error terms, using Levenberg-Marquardt in solveByLM or dogleg in
' solveByDogLog. The caller fills every slot through addVertex and addEdge, then calls a solver,
' which runs init once to give each free vertex a column range, build the sparse lower-triangular
' JTJ_ and pass JTJ_ and JTerrorF_ to every edge. Each iteration has the edges recompute errors
' and Jacobians, reads a step from dx_ after equation_.solve, applies it through updateX, and
' keeps the best values in x0_ for setX to write back.
Imports System


Public Class ClassOptimizer_c
    ''' <summary>
    ''' init checks every slot below these counts and returns False if any vertex or edge is
    ''' Nothing.
    ''' </summary>
    Public vertexCount_ As Integer
    Public edgeCount_ As Integer

    ''' <summary>
    ''' Placeholders only; the constructor ReDims both arrays to exactly vertexCount and edgeCount
    ''' slots.
    ''' </summary>
    Public vecVertex_() As BaseVertex_c = New BaseVertex_c(0) {}
    Public vecEdge_() As BaseEdge_c = New BaseEdge_c(0) {}

    ''' <summary>
    ''' Sized by init to the total free dimension; JTerrorF1_ keeps the copy from the last accepted
    ''' point so a rejected step can restore it.
    ''' </summary>
    Public JTerrorF_ As ClassVector_c
    Public JTerrorF1_ As ClassVector_c

    ''' <summary>
    ''' dx_ receives each step; init allocates dx1_ only when solveType_ is odd, and solveByDogLog
    ''' keeps the zero-damping step in it.
    ''' </summary>
    Public dx_ As ClassVector_c
    Public dx1_ As ClassVector_c
    ''' <summary>
    ''' x0_ holds the best values found, x1_ the current point (only its squared norm is read, as
    ''' the scale for relative stops), and x2_ the trial values written by updateX.
    ''' </summary>
    Public x0_ As ClassVector_c
    Public x1_ As ClassVector_c
    Public x2_ As ClassVector_c
    ''' <summary>
    ''' Sized in init to the largest free vertex dimension, so it can carry one vertex's slice at a
    ''' time.
    ''' </summary>
    Public tmpdx_ As ClassVector_c
    Public maxValue_ As ClassVector_c
    Public minValue_ As ClassVector_c

    Public JTJ_ As ClassSparseMatrix_c
    Public equation_ As ClassSolveEquation_c

    ''' <summary>
    ''' Only its parity is read here: init allocates dx1_ when it is odd, and the constructor
    ''' default of 1 is odd.
    ''' </summary>
    Public solveType_ As Byte ''0,1是LM算法，2,3是dogleg算法
    ''' <summary>
    ''' Checked at the top of each iteration; only the constructor clears it, so after stopSolve
    ''' every later solve leaves its loop before iterating.
    ''' </summary>
    Public isStop_ As Boolean
    Public iterCount_ As Integer
    Public bestError_ As Double ''最优解
    Public stopMinError_ As Double ''停止迭代最小的误差值
    Public stopInfError_ As Double '' 梯度之小于 该值时，停止迭代
    ''' <summary>
    ''' Squared and scaled by the squared norm of x: with 1e-16 and a squared norm of 1e4, the loop
    ''' stops once the squared step falls to 1e-28.
    ''' </summary>
    Public stopRealError_ As Double ''相对误差
    Public stopDxError_ As Double
    ''' <summary>
    ''' A count of 0 gives an empty array; JTJ_ stays Nothing, which is what lets the first solve
    ''' run the build in init.
    ''' </summary>
    Public Sub New(ByVal vertexCount As Integer, ByVal edgeCount As Integer)
        vertexCount_ = vertexCount
        edgeCount_ = edgeCount

        ReDim vecVertex_(vertexCount - 1)
        ReDim vecEdge_(edgeCount - 1)

        stopMinError_ = 0.000000000001
        stopRealError_ = 0.0000000000000001
        stopInfError_ = 0.000000000001
        iterCount_ = 0
        stopDxError_ = 0.000000000001
        solveType_ = 1
        isStop_ = False

        '''需要在创建优化器之后添加节点和边，
        '''然后在进行初始化操作 init();
    End Sub
    ''' <summary>
    ''' Index must lie in 0..vertexCount-1; init assigns column ranges only once, so slots should be
    ''' filled before the first solve.
    ''' </summary>
    Public Sub addVertex(ByVal index As Integer, ByRef ver As BaseVertex_c)
        vecVertex_(index) = ver
    End Sub
    Public Sub addEdge(ByVal index As Integer, ByRef edge As BaseEdge_c)
        vecEdge_(index) = edge
    End Sub
    Public Function vertex(ByVal i As Integer) As BaseVertex_c
        Return vecVertex_(i)
    End Function
    Public Function edge(ByVal i As Integer) As BaseEdge_c
        Return vecEdge_(i)
    End Function

    Public Sub setStopMinError(ByVal err As Double)
        stopMinError_ = err
    End Sub
    ''得到迭代轮数
    Public Function getFinalIterCount() As Integer
        Return iterCount_
    End Function
    ''停止迭代
    Public Sub stopSolve()
        isStop_ = True
    End Sub

    '''LM算法
    Public Function solveByLM(ByVal iterNum) As Boolean
        If (init() = False) Then Return False
        Dim dim_ As Integer = JTJ_.colNum_
        Dim iterStep As Integer
        iterCount_ = 0
        calculateError()
        ''可选的更改雅克比矩阵和 e(x)的值
        bestError_ = 0.5 * getSumErrorByLoss()
        If (bestError_ <= stopMinError_) Then
            Return True
        End If
        calculateJacobian()
        If (JTerrorF_.maxNorm() < stopInfError_) Then
            Return True
        End If
        ' x1_ is set only here in LM, so f1 and the relative-step threshold use the starting
        ' values throughout.
        getX(x0_) ''获得初始值
        x0_.copyToArray(x1_)
        JTerrorF_.copyToArray(JTerrorF1_)
        Dim f1 As Double = x1_.squaredNorm()
        ' uk is the damping passed to equation_.solve: -1 on the first call, then taken from
        ' equation_.dump_ and floored to 1e-5 if negative; vk scales uk after a rejection.
        Dim uk As Double = -1
        Dim vk As Double = 2
        ' Fx is the error at the last accepted point and drives the gain ratio, while bestError_
        ' only decides what goes into x0_.
        Dim Fx As Double = bestError_ ''初始估算的误差值比较大
        While (iterStep < iterNum)
            If (isStop_) Then Exit While
            iterStep = iterStep + 1
            iterCount_ += 1
            equation_.solve(uk)

            uk = equation_.dump_
            If uk < 0 Then
                uk = 0.00001
            End If
            If (dx_.squaredNorm() <= Me.stopRealError_ * stopRealError_ * f1) Then
                Exit While
            End If
            updateX(x2_)
            calculateError()
            Dim FxNew As Double = getSumErrorByLoss() * 0.5
            ' A trial better than any so far is saved in x0_ even if the gain ratio below rejects
            ' it as a new point.
            If (FxNew < bestError_) Then
                x2_.copyToArray(x0_)
                bestError_ = FxNew
                If (bestError_ <= Me.stopMinError_) Then
                    Exit While
                End If
            End If

            ' Gain ratio of the actual reduction over calL0HlmOfLM; a positive value accepts the
            ' trial and rebuilds the Jacobian there.
            Dim u As Double = (Fx - FxNew) / calL0HlmOfLM(uk)
            If (u > 0) Then
                Fx = FxNew
                calculateJacobian()
                If (JTerrorF_.maxNorm() < stopInfError_) Then
                    Exit While
                End If
                JTerrorF_.copyToArray(JTerrorF1_)
                vk = 2
                ' Accepted: uk is scaled by max(1/3, 1 - (2u - 1)^3); u = 1 gives 0, clamped to
                ' 1/3, u = 0.5 gives 1, and u = 0.25 gives 1.125.
                u = 2.0 * u - 1
                u = 1.0 - Math.Pow(u, 3)
                If (u < 1.0 / 3.0) Then
                    u = 1.0 / 3.0
                End If
                uk = uk * u
            Else
                ' Rejected: uk is multiplied by vk, which then doubles, so three rejections in a
                ' row scale uk by 2, 8 and 64 cumulatively.
                JTerrorF1_.copyToArray(JTerrorF_)
                uk = uk * vk
                vk = vk + vk
            End If
        End While

        ' The vertices hold the last trial, not necessarily the best, so x0_ is written back.
        setX(x0_)
        Return True
    End Function
    '''DogLeg算法
    Public Function solveByDogLog(ByVal iterNum) As Boolean   ''演示用的DogLeg算法

        If (init() = False) Then Return False
        Dim dim_ As Integer = JTJ_.colNum_
        Dim iterStep As Integer
        Dim Jg As Double = 0.0
        Dim tr As Double = 10 ^ 6
        Dim log1ErrorStop As Double

        iterCount_ = 0
        calculateError()
        bestError_ = 0.5 * getSumErrorByLoss()
        If (bestError_ <= Me.stopMinError_) Then
            Return True
        End If
        Dim Jg2Max As Double
        Dim u As Double
        Dim tridX_squ As Double

        calculateJacobian()
        Jg = JTerrorF_.squaredNorm()
        If (Jg <= Me.stopMinError_ Or JTerrorF_.maxNorm() <= Me.stopInfError_) Then Return True
        getX(x0_)
        '获得初始值
        x0_.copyToArray(x1_)
        Dim Fx As Double = bestError_
        Dim FxNew As Double
        ' calNormOfJg starts from 1e-16, so the ratio taken each iteration never divides by zero.
        Jg2Max = calNormOfJg()
        ' Zero damping; the resulting dx_ is saved in dx1_ so a rejected iteration can reuse it.
        equation_.solve(0)
        Dim dx1_squ As Double

        dx_.copyToArray(dx1_)
        ' dx1_squ holds the squared norm of x1_, the scale for both relative stopping tests.
        dx1_squ = x1_.squaredNorm()
        JTerrorF_.copyToArray(JTerrorF1_)
        While (iterStep < iterNum)
            If (isStop_) Then Exit While
            iterStep = iterStep + 1
            iterCount_ += 1
            u = Jg / Jg2Max
            ' Overwrites dx_ with the dogleg step and returns the predicted reduction used as the
            ' gain ratio's denominator.
            tridX_squ = dogLegUpdateDxByAlpha(u, tr, Jg, Fx) ''计算新的dx
            log1ErrorStop = dx_.squaredNorm()
            If (log1ErrorStop <= Me.stopRealError_ * stopRealError_ * dx1_squ) Then Exit While

            ' updateX overwrites x2_, which dogLegUpdateDxByAlpha used as scratch, so the step
            ' must be computed first.
            updateX(x2_)
            calculateError()
            FxNew = 0.5 * getSumErrorByLoss()
            ' Unlike LM, the trial is compared with Fx, the error at the current point.
            If (FxNew < Fx) Then
                x2_.copyToArray(x0_)
                bestError_ = FxNew
                If (bestError_ <= stopMinError_) Then Exit While
            End If

            u = Fx - FxNew
            u = u / tridX_squ
            If (u > 0) Then
                x2_.copyToArray(x1_)
                calculateJacobian()
                Jg = JTerrorF_.squaredNorm()
                ' Returns without setX; the vertices keep the values updateX just produced.
                If (Jg <= stopMinError_ Or JTerrorF_.maxNorm() <= Me.stopInfError_) Then Return True
                Jg2Max = calNormOfJg()
                equation_.solve(0)
                dx_.copyToArray(dx1_)
                JTerrorF_.copyToArray(JTerrorF1_)
                dx1_squ = x1_.squaredNorm()
                Fx = FxNew
            Else
                ' Rejected: the saved step and vector return, and since u <= 0 falls in the u <
                ' 0.25 branch the next iteration reblends them with half the radius.
                dx1_.copyToArray(dx_)
                JTerrorF1_.copyToArray(JTerrorF_)
            End If
            ''修改tr的值
            If (u > 0.75) Then
                ' Good fit: tr becomes max(tr, 3 * step length); a squared step of 4 gives 6.
                log1ErrorStop = 3 * Math.Sqrt(log1ErrorStop)
                If (log1ErrorStop > tr) Then
                    tr = log1ErrorStop
                End If
            ElseIf (u < 0.25) Then
                ' Poor fit: tr halves, and the solve stops once tr^2 reaches the relative
                ' tolerance times dx1_squ; ratios from 0.25 to 0.75 keep tr.
                tr = tr * 0.5
                If (tr * tr <= Me.stopRealError_ * stopRealError_ * dx1_squ) Then Exit While
            End If
        End While
        setX(x0_)
        Return True
    End Function
    ''' <summary>
    ''' When JTJ_ already exists it returns True at once; a False return leaves JTJ_ Nothing, so the
    ''' next solve retries the whole build.
    ''' </summary>
    Private Function init() As Boolean
        If (JTJ_ IsNot Nothing) Then
            Return True
        End If
        Dim idx_ As Integer = 0
        For i_ As Integer = 0 To vertexCount_ - 1
            If (vecVertex_(i_) Is Nothing) Then Return False
            If (vecVertex_(i_).isFixed()) Then Continue For
            ' Free vertices get consecutive column ranges: free 3, fixed 2, free 6 give offsets 0
            ' and 3 and a total of 9.
            vecVertex_(i_).setIndexInJ(idx_)
            idx_ = idx_ + vecVertex_(i_).vertexCount()
        Next
        If (idx_ = 0) Then Return False
        ''判断边是否为空
        Dim i As Integer = 0
        While (i < edgeCount_)
            If (vecEdge_(i) Is Nothing) Then Return False
            i += 1
        End While
        ''初始化每条边
        i = 0
        While (i < edgeCount_)
            If (vecEdge_(i).init() = False) Then Return False
            i += 1
        End While
        JTerrorF_ = New ClassVector_c(idx_)
        JTerrorF1_ = New ClassVector_c(idx_)
        dx_ = New ClassVector_c(idx_)
        x0_ = New ClassVector_c(idx_)
        x1_ = New ClassVector_c(idx_)
        x2_ = New ClassVector_c(idx_)
        If (solveType_ Mod 2 = 1) Then dx1_ = New ClassVector_c(idx_)

        ''对矩阵进行赋值
        Dim vecIdx() As Integer = New Integer(idx_ - 1) {}
        For i_ As Integer = 0 To idx_ - 1
            vecIdx(i_) = i_
        Next

        For i_ As Integer = 0 To edgeCount_ - 1
            vecEdge_(i_).updateMinIndexInRowForL(vecIdx)
        Next
        ' Row i is stored from column vecIdx(i) to the diagonal, so the entry count is n(n+1)/2
        ' minus the sum of vecIdx; n = 3 with vecIdx {0,0,1} gives 6 - 1 = 5.
        Dim valueNum As Integer = 0
        For i_ As Integer = 0 To idx_ - 1
            valueNum += vecIdx(i_)
        Next
        valueNum = CInt(idx_ * (idx_ + 1) / 2 - valueNum)

        JTJ_ = New ClassSparseMatrix_c(valueNum, idx_, idx_)
        Dim vecElementNum As Integer = 0
        Dim curEle As ClassElement_c
        ' Row i becomes a chain through rowNextElement from column vecIdx(i) to the diagonal,
        ' taking vecData_ entries in order; row_(i) is its first element and col_(i) its diagonal.
        For i_ As Integer = 0 To idx_ - 1
            Dim curCol As Integer = vecIdx(i_)
            curEle = JTJ_.vecData_(vecElementNum)
            vecElementNum = vecElementNum + 1
            curEle.rowIndex = i_
            curEle.colIndex = curCol
            ''  第一行第一个元素 中除去原来的顺序，其他的元素均按行拿取
            JTJ_.row_(i_) = curEle
            While (curCol < i_)
                curCol = curCol + 1
                Dim nextEle As ClassElement_c = JTJ_.vecData_(vecElementNum)
                vecElementNum = vecElementNum + 1
                nextEle.rowIndex = i_
                nextEle.colIndex = curCol
                curEle.rowNextElement = nextEle
                curEle = nextEle
                ''下一行的第一个元素为上一列的元素
            End While

            JTJ_.col_(i_) = curEle
        Next

        Dim rowIdx As Integer
        Dim curRowEle As ClassElement_c
        Dim scanRowIdx As Integer
        ' Links each column downward from its diagonal: each later row is walked to its first
        ' entry at or past that column and chained through colNextElement if it sits exactly
        ' there; the walk ends because every row finishes at its own, larger, diagonal column.
        For rowIdx = 0 To idx_ - 1

            '行的头指针寻找
            curEle = JTJ_.col_(rowIdx)
            For scanRowIdx = rowIdx + 1 To idx_ - 1
                ''找出大于指定列的第一个数
                curRowEle = JTJ_.row_(scanRowIdx)
                While (curRowEle.colIndex < rowIdx)
                    curRowEle = curRowEle.rowNextElement
                End While
                If (curRowEle.colIndex = rowIdx) Then
                    '将其加入到指定的行第一个元素之后
                    curEle.colNextElement = curRowEle
                    curEle = curRowEle
                End If
            Next

        Next

        ''创建求解方程
        equation_ = New ClassSolveEquation_c(JTJ_, JTerrorF_, dx_)

        For i_ As Integer = 0 To edgeCount_ - 1
            ''设置雅儿比矩阵
            vecEdge_(i_).setJTF(JTerrorF_)
            ''设置海塞矩阵
            vecEdge_(i_).setJTJ(JTJ_)
        Next
        ' Placeholder values only (2.0 from the edges and on each diagonal); calculateJacobian
        ' zeroes JTJ_ again before real values go in.
        JTJ_.setConst(0.0)

        For i_ As Integer = 0 To edgeCount_ - 1
            vecEdge_(i_).fillJTJValue(2.0)
        Next
        For i_ As Integer = 0 To idx_ - 1
            JTJ_.col_(i_).value = 2.0
        Next
        JTJ_.updateRowCol(1.0)

        ' idx_ is reused for the largest free vertex dimension, the size tmpdx_ needs.
        idx_ = 0
        For Each ver As BaseVertex_c In vecVertex_
            If (Not ver.isFixed() AndAlso ver.vertexCount() > idx_) Then
                idx_ = ver.vertexCount()
            End If
        Next

        tmpdx_ = New ClassVector_c(idx_)
        Return True
    End Function

    ''计算误差
    Private Sub calculateError()
        For i_ As Integer = 0 To edgeCount_ - 1
            vecEdge_(i_).calculateError()
        Next
    End Sub
    ''计算雅儿比矩阵 和海塞矩阵
    Private Sub calculateJacobian()
        ' Both are zeroed first, so they hold only what this pass of calJTJandJTF leaves; each
        ' edge's Jacobian is computed just before.
        JTJ_.setConst(0)
        JTerrorF_.setConst(0.0)

        For i_ As Integer = 0 To edgeCount_ - 1
            vecEdge_(i_).calculateJacobian()
            vecEdge_(i_).calJTJandJTF()
        Next
    End Sub
    ''计算误差 和
    Private Function getSumError() As Double
        Dim result As Double = 0
        For i_ As Integer = 0 To edgeCount_ - 1
            result = result + vecEdge_(i_).chi2()
        Next
        Return result
    End Function
    ''' <summary>
    ''' The solvers halve this sum to get the value they minimize.
    ''' </summary>
    Private Function getSumErrorByLoss() As Double
        Dim result As Double = 0
        For i_ As Integer = 0 To edgeCount_ - 1
            result = result + vecEdge_(i_).chi2ByLoss()
        Next
        Return result
    End Function


    Private Function getDxError() As Double
        Return dx_.squaredNorm()
    End Function

    ''将dx删除，将dx重新赋值给顶点
    Private Sub setX(ByRef x As ClassVector_c)
        Dim idx_ As Integer
        For Each ver As BaseVertex_c In vecVertex_
            If (Not ver.isFixed()) Then
                idx_ = ver.indexInJ()
                For i_ As Integer = 0 To ver.vertexCount() - 1
                    tmpdx_.x(i_) = x.x(idx_ + i_)
                Next
                ver.setValue(tmpdx_.x)
            End If
        Next

    End Sub
    Private Sub getX(ByRef x As ClassVector_c)
        For Each ver As BaseVertex_c In vecVertex_
            If (Not ver.isFixed()) Then
                ver.getValue(x)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Applies each free vertex's slice of dx_ through update, then copyValue writes the new values
    ''' into x, giving the whole trial point.
    ''' </summary>
    Private Sub updateX(ByRef x As ClassVector_c)
        Dim idx_ As Integer
        For Each ver As BaseVertex_c In vecVertex_
            If (Not ver.isFixed()) Then
                idx_ = ver.indexInJ()
                For i As Integer = 0 To ver.vertexCount() - 1
                    tmpdx_.x(i) = dx_.x(idx_ + i)
                Next
                ver.update(tmpdx_.x)
                ver.copyValue(x)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns 0.5 * sum of dx_i * (u * dx_i - JTerrorF_i); dx = (1), u = 2, JTerrorF_ = (-3) gives
    ''' 2.5.
    ''' </summary>
    Private Function calL0HlmOfLM(ByVal u As Double) As Double
        Dim result As Double = 0.0
        For i_ As Integer = 0 To JTJ_.colNum_ - 1
            result = result + dx_.x(i_) * (dx_.x(i_) * u - JTerrorF_.x(i_))
        Next
        Return result * 0.5
    End Function
    Private Function calNormOfJg() As Double
        Dim result As Double = 0.0000000000000001
        For i_ As Integer = 0 To edgeCount_ - 1
            result = result + vecEdge_(i_).mulJg()
        Next
        Return result
    End Function
    Private Sub vectorMulValue(ByRef a As ClassVector_c, ByVal b As Double, ByVal n As Integer, ByRef c As ClassVector_c)
        For i_ As Integer = 0 To n - 1
            c.x(i_) = a.x(i_) * b
        Next
    End Sub

    ''' <summary>
    ''' If the zero-damping step fits in the radius it stays and Fx is returned; if alpha times the
    ''' gradient length reaches the radius, dx_ becomes a step of length trustRegion along
    ''' -JTerrorF_; otherwise the two are blended.
    ''' </summary>
    Private Function dogLegUpdateDxByAlpha(ByVal alpha As Double, ByVal trustRegion As Double, ByVal norm2g As Double, ByVal Fx As Double) As Double
        Dim n As Integer = JTJ_.colNum_
        Dim norm2dx As Double = dx_.squaredNorm()
        Dim tr2 As Double = trustRegion * trustRegion
        If (norm2dx <= tr2) Then
            Return Fx
        End If

        If (alpha * alpha * norm2g >= tr2) Then
            Dim beta As Double = -trustRegion / Math.Sqrt(norm2g)
            vectorMulValue(JTerrorF_, beta, n, dx_)
            Return trustRegion * (2 * alpha * Math.Sqrt(norm2g) - trustRegion) / (alpha + alpha)
        End If
        ''     a=dx_
        ''     b=JTerrorF_
        ''     c=x2_
        vectorMulValue(JTerrorF_, -alpha, n, x2_) ''产生第二部分
        Dim c As Double = 0.0
        Dim b As Double = 0.0
        Dim a As Double = 0.0
        Dim beta2 As Double = 0.0
        Dim tmp As Double
        ' With h = x2_ and d = dx_ - x2_: a = |d|^2, b = |h|^2, c = h.d, so beta2 solves a*beta^2
        ' + 2c*beta + b - tr^2 = 0, making |h + beta2*d| equal trustRegion.
        For i_ As Integer = 0 To n - 1
            tmp = dx_.x(i_) - x2_.x(i_)
            c += x2_.x(i_) * tmp
            a += tmp * tmp
            b += x2_.x(i_) * x2_.x(i_)
        Next
        ' Both branches give the same root; the c > 0 form avoids cancellation, and 1e-16 guards a
        ' = 0.
        If (c <= 0) Then
            beta2 = (Math.Sqrt(c * c + a * (trustRegion * trustRegion - b)) - c) / (a + 0.0000000000000001)
        Else
            beta2 = trustRegion * trustRegion - b
            beta2 = beta2 / (c + Math.Sqrt(c * c + a * (trustRegion * trustRegion - b)))
        End If

        ''每个dx 分别加上对应的部分
        tmp = -(alpha - beta2 * alpha)
        For i_ As Integer = 0 To n - 1
            dx_.x(i_) = beta2 * dx_.x(i_) + tmp * JTerrorF_.x(i_)
        Next
        ' beta2 = 1 returns Fx; beta2 = 0 returns 0.5 * alpha * norm2g.
        Return 0.5 * alpha * (1 - beta2) * (1 - beta2) * norm2g + beta2 * (2 - beta2) * Fx
    End Function
End Class
