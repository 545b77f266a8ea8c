''' <summary>
''' 搜索所有新值的最高效方法
''' </summary>
''' <remarks></remarks>
Public Class ClassSearchManger
    ''' <summary>
    ''' 矩阵变量定义
    ''' </summary>
    ''' <remarks></remarks>
    Public allData As New Generic.List(Of ClassSearchData)
    ''' <summary>
    ''' 最基础的变量，1项
    ''' </summary>
    ''' <remarks></remarks>
    Public vecBaseData() As ClassSearchData = New ClassSearchData(0) {}
    ''' <summary>
    ''' 数据X的长度
    ''' </summary>
    ''' <remarks></remarks>
    Private num_ As Integer


    ''' <summary>
    ''' 根据输入变量初始化
    ''' </summary>
    ''' <param name="x">输入X</param>
    ''' <remarks></remarks>
    Public Sub setX(ByRef x(,) As Double)
        ' num_ starts as the row count, and m becomes the last column index: a 10 by 3 input gives
        ' m = 30/10-1 = 2, so three base terms.
        num_ = x.GetLength(0)
        Dim m As Integer = CInt(x.Length / num_ - 1)
        ReDim vecBaseData(m)
        ' From here on num_ is the last row index, the upper bound of every data array built by
        ' this class.
        num_ -= 1

        For k = 0 To m
            Dim cd As New ClassSearchData
            ' Each column k becomes the degree-1 term x(k+1) with exponent 1.
            cd.mapName.Add("x" & (k + 1).ToString, 1)
            cd.ToName()
            ReDim cd.data(num_)
            For t = 0 To num_
                cd.data(t) = x(t, k)
            Next
            vecBaseData(k) = cd
            ' allData is not cleared, so calling setX again appends a second set of base terms.
            allData.Add(cd)
        Next

    End Sub

    ''' <summary>
    ''' 自动添加m个基础项
    ''' </summary>
    ''' <param name="m">添加的项的基础个数，例如m=2 x_1? -> x_1^2 x_1 x_2;x_2^2</param>
    ''' <remarks></remarks>
    Public Sub AppendNum(ByVal m As Integer)
        ' Requires setX first, and the degree m-1 terms must already be in allData, e.g.
        ' AppendNum(2) before AppendNum(3).
        Dim nm As Integer = vecBaseData.Length - 1
        ' GetNData returns a separate list, so adding to allData inside these loops does not
        ' change what is being iterated.
        Dim vec As Generic.List(Of ClassSearchData) = GetNData(m - 1)
        For Each v In vec
            For k = 0 To nm
                '只与不小于当前项中最大变量序号的基础项相乘，避免重复组合
                Dim skip As Boolean = False
                ' Skips base term k when v already holds any base variable with a higher index, so
                ' with base x1,x2 and degree 1 terms the result is x1^2, x1*x2 and x2^2, each
                ' once.
                For j = k + 1 To nm
                    Dim laterName As String = vecBaseData(j).mapName.ElementAt(0).Key
                    For Each d In v.mapName
                        If d.Key = laterName Then skip = True
                    Next
                Next
                If skip Then Continue For
                Dim pv As ClassSearchData = vecBaseData(k)
                Dim cd As New ClassSearchData
                Dim keyPair = pv.mapName.ElementAt(0)
                Dim pvName As String = keyPair.Key
                '先添加当前数据的映射变量
                For Each d In v.mapName
                    ' If the base variable already appears in v its exponent is raised by one,
                    ' which brings cd.n to m.
                    If d.Key = pvName Then
                        cd.mapName.Add(d.Key, d.Value + 1)
                        cd.n += d.Value + 1
                    Else
                        cd.mapName.Add(d.Key, d.Value)
                        cd.n += d.Value
                    End If
                Next
                '然后查看是否需要添加判断
                If cd.n <> m Then cd.mapName.Add(pvName, 1)

                ReDim cd.data(num_)
                For i = 0 To num_
                    ' The new column is the row-by-row product of the lower-degree term and the
                    ' base column.
                    cd.data(i) = v.data(i) * pv.data(i)
                Next

                cd.ToName()
                ' Calling AppendNum twice with the same m appends the same terms a second time.
                allData.Add(cd)
            Next
        Next
    End Sub

    ''' <summary>
    ''' 根据n获得所有的满足的值
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNData(ByVal m As Integer) As Generic.List(Of ClassSearchData)
        Dim vec As New Generic.List(Of ClassSearchData)
        For Each k In allData
            ' Keeps allData order, so terms come out in the order they were added.
            If k.n = m Then vec.Add(k)
        Next
        Return vec
    End Function

End Class
