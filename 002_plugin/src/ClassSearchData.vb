''' <summary>
''' Holds one data column together with the monomial it represents, mapName giving each variable
''' name and its exponent. ToName rebuilds name and the total degree n from mapName: entries are
''' sorted by ordinal key order, an exponent is written only when it is not 1, and terms are joined
''' by "*", so {x2:1, x1:2} becomes "x1^2*x2" with n=3. An empty map leaves name empty and n at 0.
''' </summary>
Public Class ClassSearchData
    Public data() As Double = New Double(0) {}
    ''' <summary>
    ''' 名称
    ''' </summary>
    ''' <remarks></remarks>
    Public name As String = ""
    ''' <summary>
    ''' 名称与对应数字的映射，数字用于标记幂次例如，x_1^2,则map里就有一个项[x_1,2]
    ''' </summary>
    ''' <remarks></remarks>
    Public mapName As New Generic.Dictionary(Of String, Integer)
    ''' <summary>
    ''' 此数据由多少个x相乘的结果构成
    ''' </summary>
    ''' <remarks></remarks>
    Public n As Integer = 0
    ''' <summary>
    ''' 根据名称与数字生成最后的数据名称，例如[x_1,2],[x_2,1]->x_1^2x_2
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ToName()
        '将所有的名称分开，然后按顺序排列
        name = "" : n = 0
        If mapName.Count = 0 Then Return

        Dim vec As New Generic.List(Of KeyValuePair(Of String, Integer))
        For Each it In mapName
            vec.Add(it)
            n += it.Value
        Next

        vec.Sort(Function(a, b) String.CompareOrdinal(a.Key, b.Key))
        '开始生成名称
        For Each k In vec
            name &= k.Key
            If k.Value <> 1 Then
                name &= "^" & k.Value.ToString
            End If
            name &= "*"
        Next
        name = Mid(name, 1, name.Length - 1)

    End Sub

End Class
