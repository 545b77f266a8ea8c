''' <summary>
''' 保存一个关键词
''' </summary>
Friend Structure KeyTip_t
    Dim key As String
    Dim value As String
    Dim flag As Boolean
    Dim delete As Boolean
    Dim isFun As Boolean
    ''' <summary>
    ''' New entries start with flag True and delete False; only isFun comes from the caller.
    ''' </summary>
    Sub New(ByRef k As String, ByRef v As String, ByVal isf As Boolean)
        key = k : value = v : flag = True
        delete = False
        isFun = isf
    End Sub
End Structure
