' Keeps the calculator's named variables in four stores on the form: SymValue_ (ClassSym entries
' with lists of string values), ObjVar_ (ClassObj entries holding arbitrary objects), the Math1
' Matrix array whose slot 0 serves ans, and PluralRunData. ObjIndex, SymIndex, MathIndex and
' SymMatrixIndex each remove a name from the first other store that holds it, reuse or append an
' entry in their own store, and register the name with keyTipMatrix_. The symbol and object
' lookups scan from newest to oldest and drop entries that are empty or disposed as they go.
' DisposeObj releases an object only when no other name still refers to it. The remaining code
' prepares and runs user VB code through ModuleFun.RunVBCode, loads digit text from files, sorts
' matrix rows or columns through an index-returning sort helper, and trims floating-point noise
' from matrix values.
Option Strict Off
Option Explicit On
Imports MathSwordDraw.FormMathCell
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "字段"



#End Region

#Region "获取文件"
    '获取目录下的指定扩展名文件
    '返回文件列表
    Private Function GetFilesFromDirectory(DirectoryPath As String, Extension As String, ByRef Files() As String) As Integer
        ' Returns how many paths in DirectoryPath end with Extension, compared in lower case, and
        ' leaves those paths in their original case in Files. Callers should rely on the returned
        ' count rather than Files.Length, because when nothing matches 0 is returned without
        ' trimming Files.
        If My.Computer.FileSystem.DirectoryExists(DirectoryPath) = False Then Return 0
        If My.Computer.FileSystem.GetFiles(DirectoryPath).Count = 0 Then Return 0

        Dim comList() As String = My.Computer.FileSystem.GetFiles(DirectoryPath).ToArray
        Dim FileC As Integer = comList.Length - 1
        Dim re As Integer = 0
        Dim Con As String
        ' Extension is ByVal, so lowercasing it here only affects the comparisons below.
        Extension = Extension.ToLower()
        ' A single file needs no sorting: it is either the one match or there is none.
        If FileC = 0 Then
            If comList(0).ToLower.EndsWith(Extension) Then
                ReDim Files(0)
                Files(0) = comList(0)
                Return 1
            Else
                Return 0
            End If
        Else
            ReDim Files(FileC)
            For i As Integer = 0 To FileC
                Files(i) = comList(i)
                comList(i) = comList(i).ToLower
                ' Non-matching entries are blanked in both arrays rather than removed, so comList
                ' and Files stay paired index by index for the sort.
                If comList(i).EndsWith(Extension) = False Then
                    comList(i) = ""
                    Files(i) = ""
                End If
            Next
            ' Exchange sort in descending order of the lowercased path, swapping Files alongside
            ' comList; blank entries compare lowest and collect at the end. Example with .txt:
            ' a.txt, B.TXT, c.doc becomes b.txt, a.txt, blank, while Files keeps B.TXT in its own
            ' case.
            For i As Integer = 0 To FileC - 1
                For x As Integer = i + 1 To FileC
                    If comList(i) < comList(x) Then
                        Con = comList(i)
                        comList(i) = comList(x)
                        comList(x) = Con

                        Con = Files(i)
                        Files(i) = Files(x)
                        Files(x) = Con
                    End If
                Next x
            Next i
            ' Walks back to the last non-blank entry, cuts Files to that length and returns it; in
            ' the example above Files shrinks to two entries and 2 is returned.
            re = Files.Length
            While re > 0
                re -= 1
                If Files(re) <> "" Then
                    ReDim Preserve Files(re)
                    Return re + 1
                End If
            End While
            Return 0
        End If
    End Function

#End Region

#Region "定义函数"
    '没有匹配的索引返回-1
    Private Function GetSymIndex(ByVal name_ As String) As Integer
        ' An empty name (an argument left out) is no variable: it must not find, and so remove, the
        ' unnamed first entry that Load_Main keeps for DeleteSym's one-entry rule.
        If name_ = "" Then Return -1
        ' Scanning from the end lets the most recently added entry win when a name occurs more
        ' than once.
        Dim i As Integer = SymValue_.Count
        '从后向前,查询最近添加的变量
        While i > 0
            i -= 1
            If SymValue_(i).Name = name_ Then
                ' An entry with an empty value list counts as undefined: it is removed here as a
                ' side effect, and -1 is returned without looking at earlier entries of the same
                ' name.
                If SymValue_(i).ArryValue.Count = 0 Then
                    '删除变量
                    SymValue_.RemoveAt(i)
                    Return -1
                Else
                    Return i
                End If
            End If
        End While
        Return -1
    End Function

    '返回PObjVar的索引, 不存在为-1
    Public Function GetObjIndex(ByVal name_ As String) As Integer
        ' As in GetSymIndex: the unnamed first entry is kept for DeleteObj's rule.
        If name_ = "" Then Return -1
        ' The backward scan means removing the entry at i leaves the indexes still to be visited
        ' unchanged, so Nothing entries can be dropped on the way.
        Dim i As Integer = ObjVar_.Count
        While i > 0
            i -= 1
            If ObjVar_(i) Is Nothing Then
                ObjVar_.RemoveAt(i)
            ElseIf ObjVar_(i).name = name_ Then
                ' An entry with no value goes through DeleteObj(Integer), which keeps it only when
                ' it is the last entry left in ObjVar_.
                If ObjVar_(i).Value Is Nothing Then
                    DeleteObj(i)
                    Return -1
                End If
                ' Objects exposing an IsDisposed property, such as forms and controls, are checked
                ' through reflection; a disposed one is deleted and treated as undefined.
                Dim obj1 As System.Reflection.PropertyInfo = ObjVar_(i).Value.GetType.GetProperty("IsDisposed")
                If obj1 IsNot Nothing Then
                    If CBool(obj1.GetValue(ObjVar_(i).Value, Nothing)) Then
                        DeleteObj(i)
                        Return -1
                    End If
                End If
                Return i  '找到了需要定位的下标
            End If

        End While
        Return -1
    End Function

    Public Sub DeleteObj(ByVal s As String)
        ' The name is lowercased before lookup, while GetObjIndex itself compares names
        ' case-sensitively.
        Dim i As Integer = GetObjIndex(s.ToLower)
        If i = -1 Then Exit Sub
        DeleteObj(i)

    End Sub

    Private Sub DeleteObj(ByVal i As Integer)
        ' A list of one entry is left alone, so ObjVar_ is never emptied here. The name ans stays
        ' registered in keyTipMatrix_.
        If ObjVar_.Count <= 1 Then '至少要保留一个元素
            Exit Sub
        End If
        Dim str As String
        If ObjVar_(i).name <> "ans" Then   'ANS是特殊的变量 不能删除
            str = ObjVar_(i).name
            keyTipMatrix_.DeleteKey(str)
            ObjVar_(i).name = str
        End If
        DisposeObj(ObjVar_(i))
        ObjVar_.RemoveAt(i)

    End Sub
    '释放内存
    Private Sub DisposeObj(ByRef obj As ClassObj)
        ' A missing entry only triggers a collection.
        If obj Is Nothing Then   '没有元素
            GC.Collect()
            Exit Sub
        End If
        If obj.Value Is Nothing Then Exit Sub '已经释放过内存
        ' The marker is cleared here, so it spares the value from exactly one release.
        If obj.Name = freeVar_ Then  '引用转移到其他变量了
            freeVar_ = ""
            Exit Sub
        End If
        '检查是否有引用关系存在
        For Each temp As ClassObj In ObjVar_
            If temp.Value Is obj.Value Then
                If temp.Name <> obj.Name Then ' 存在引用
                    obj.Value = Nothing '解除引用
                    Exit Sub
                End If
            End If
        Next
        '不存在引用关系
        Dim ms As System.Reflection.MethodInfo = obj.Value.GetType.GetMethod("Dispose")
        If ms IsNot Nothing Then        '调用析构函数
            If ms.GetParameters.Count = 0 Then obj.Value.Dispose()

        End If
        obj.Value = Nothing
        GC.Collect()
    End Sub
    Private Sub DeleteSym(ByVal i As Integer)
        ' As in DeleteObj, a list of one entry is left untouched, so SymValue_ never becomes
        ' empty, and ans is never taken off keyTipMatrix_.
        If SymValue_.Count <= 1 Then Exit Sub     'ans 是默认赋予的元素不能删除
        If SymValue_(i).Name <> "ans" Then
            Dim str As String = SymValue_(i).Name
            keyTipMatrix_.DeleteKey(str)
            SymValue_(i).Name = str
        End If
        SymValue_(i) = Nothing
        GC.Collect()
        SymValue_.RemoveAt(i) '还有 ans

    End Sub
    Private Sub DeleteMath(ByVal i As Integer)
        ' Removes by moving the last Matrix into slot i and shrinking the array by one, so the
        ' former last entry changes index: with length 4, deleting 1 copies Math1(3) to Math1(1)
        ' and leaves length 3. Slot 0 is never removed, only reset to a 1×1 zero array.
        If i > 0 Then    '0 已进行了数据处理
            Dim str As String = Math1(i).Name
            keyTipMatrix_.DeleteKey(str)
            Math1(i).Name = str
            Math1(i) = Math1(Math1.Length - 1)  ' 最后一个元素
            ReDim Preserve Math1(Math1.Length - 2) '重定义大小
        Else
            Math1(i).K1 = New Double(0, 0) {}   '0 已添加了数据与大小
        End If
        GC.Collect()
    End Sub


    Public Function GetMathIndex(ByVal name_ As String) As Integer
        If name_ Is Nothing Then Return -1
        ' Spaces are stripped before comparing, so "a b" finds a matrix named ab.
        name_ = name_.Replace(" ", "")
        ' ans maps to slot 0 unless a symbol named ans exists, in which case -1 is returned;
        ' GetSymIndex may also drop an empty ans symbol on the way.
        If name_ = "ans" Then                      '在计算过程中会临时替换这个字母
            Dim i As Integer = GetSymIndex(name_)   '优先找到已定义的变量
            If i <> -1 Then Return -1
            Return 0
        End If
        Dim j As Integer = Math1.Length
        '查询最近添加的先
        While j > 1 '0向量系统占用
            j -= 1
            If Math1(j).Name = name_ Then Return j
        End While
        '未定义的
        Return -1
    End Function

    '必须是没有定义的
    Public Function ObjIndex(ByVal Name_ As String) As Integer
        ' Makes Name_ an object variable. The name is removed from the first store that holds it,
        ' checked in the order symbols, objects, matrices. An existing object entry keeps its
        ' index and only its old value is released; otherwise a new empty ClassObj is appended and
        ' its index returned.
        updateVar = True
        Dim i As Integer = GetSymIndex(Name_)
        If i <> -1 Then
            DeleteSym(i)
        Else
            i = GetObjIndex(Name_)  '查询ObjVar是否已经定义
            If i <> -1 Then
                DisposeObj(ObjVar_(i))
                keyTipMatrix_.AddKey(Name_, False)
                Return i
            Else
                i = GetMathIndex(Name_) '查询是否定义过Math
                '防止因为其他线程已经做了修改，导致删除了不该是Math的变量
                If i <> -1 Then DeleteMath(i)
            End If
        End If
        i = ObjVar_.Count
        ObjVar_.Add(New ClassObj)
        ObjVar_(i).name = Name_

        keyTipMatrix_.AddKey(Name_, False)
        '定义成功
        Return i
    End Function

    Public Function SymIndex(ByVal Name_ As String) As Integer
        ' Symbol counterpart of ObjIndex, checking objects first and leaving updateVar alone. An
        ' existing symbol keeps its index with its list cleared. Because GetSymIndex drops symbols
        ' whose list is already empty, such a symbol is replaced by a new entry at the end.
        Dim i As Integer = GetObjIndex(Name_)
        If i <> -1 Then
            DeleteObj(i)
        Else
            i = GetSymIndex(Name_)
            If i <> -1 Then
                SymValue_(i).ArryValue.Clear()
                keyTipMatrix_.AddKey(Name_, False)
                Return i
            Else
                i = GetMathIndex(Name_) '查询是否定义过Math
                If i <> -1 Then DeleteMath(i)
            End If

        End If
        SymValue_.Add(New ClassSym)
        i = SymValue_.Count - 1
        SymValue_(i).Name = Name_
        keyTipMatrix_.AddKey(Name_, False)
        '定义成功
        Return i
    End Function

    Public Function MathIndex(ByVal Name_ As String) As Integer
        ' Matrix counterpart: a matrix that already exists is reused with m set to 1 and K1 reset
        ' to a 1×1 zero array.
        updateVar = True
        Dim i As Integer = GetSymIndex(Name_)
        If i <> -1 Then
            DeleteSym(i)
        Else
            i = GetObjIndex(Name_)
            If i <> -1 Then   '查询是否定义过Math
                DeleteObj(i)
            Else
                i = GetMathIndex(Name_) '查询是否定义过Math
                If i <> -1 Then
                    Math1(i).m = 1  '不论是否存在都转换为 数字函数
                    Math1(i).K1 = New Double(0, 0) {}  '不论是否存在都  替换这个变量
                    Return i   '不需要再定义
                End If
            End If
        End If
        ' GetMathIndex maps ans to slot 0, so this branch is reached only after a symbol or object
        ' named ans was found above; ans then reuses slot 0 instead of growing Math1.
        If Name_ = "ans" Then   '定义变量 ans 为矩阵  注意函数emt_ans的使用
            Math1(0).m = 1
            Math1(0).K1 = New Double(0, 0) {}
            Return 0
        End If
        ' New names grow Math1 by one, so the returned index is the old length.
        i = Math1.Length
        ReDim Preserve Math1(i) '扩大一个大小
        Math1(i) = New Matrix
        Math1(i).Name = Name_    '新建立 或引用新的空间
        keyTipMatrix_.AddKey(Name_, False)
        Return i
    End Function

    Public Function SymMatrixIndex(ByVal Name_ As String) As Integer
        ' Same steps as MathIndex, except that m is set to 0 instead of 1, both for a reused
        ' matrix and for ans.
        Dim i As Integer = GetSymIndex(Name_)
        If i <> -1 Then
            DeleteSym(i)
        Else
            i = GetObjIndex(Name_)
            If i <> -1 Then   '查询是否定义过Math
                DeleteObj(i)
            Else
                i = GetMathIndex(Name_) '查询是否定义过Math
                If i <> -1 Then
                    Math1(i).m = 0  '不论是否存在都转换为 数字函数
                    Math1(i).K1 = New Double(0, 0) {}  '不论是否存在都  替换这个变量
                    Return i   '不需要再定义
                End If
            End If
        End If

        If Name_ = "ans" Then
            Math1(0).m = 0   '定义变量 ans 为矩阵  注意EMT_ANS的使用
            Math1(0).K1 = New Double(0, 0) {}
            Return 0
        End If
        i = Math1.Length
        ReDim Preserve Math1(i) '扩大一个大小
        Math1(i) = New Matrix
        Math1(i).Name = Name_    '新建立 或引用新的空间
        keyTipMatrix_.AddKey(Name_, False)
        Return i
    End Function


    '查询是否定义过Math,没有则分配内存并初始化，所有Math必须初始化
    Public Function PluralIndex(ByRef Name_ As String) As Integer
        ' Lookup is exact and case-sensitive; an unknown name always yields a new Plural at the
        ' end of PluralRunData.
        Dim i As Integer = PluralRunData.Length
        '查询最近添加的先
        While i > 0
            i -= 1
            If PluralRunData(i).Name = Name_ Then
                Return i
            End If

        End While
        i = PluralRunData.Length
        ReDim Preserve PluralRunData(i) '扩大一个大小
        PluralRunData(i) = New Plural
        PluralRunData(i).Name = Name_    '新建立 或引用新的空间
        Return i
    End Function


    '按正则表达式把匹配的文本替换为ReplaceText
    Public Function RegReplace(texts As String, RegExpression As String, ReplaceText As String) As String
        ' Constructing the Regex throws on an invalid pattern before Ans is touched.
        Dim regObj As Regex = New Regex(RegExpression)
        Dim LastAns As String = Ans
        Ans = ReplaceText
        ' A MatchEvaluator result is inserted literally, so a "$" in ReplaceText is not read as a
        ' group reference. Ans carries the text to RegReplace_Call and is restored afterwards.
        texts = regObj.Replace(texts, AddressOf RegReplace_Call)
        Ans = LastAns
        Return texts

    End Function

    '对应的处理函数，返回需要替换的字符
    Private Function RegReplace_Call(ByVal temp As Match) As String
        Return Ans
    End Function

    '把以" _"结尾的语句串成一行
    Private Function RunCall(f As String) As String
        ' Joins only numbers split by a line continuation. Where " _" has a digit or dot before
        ' it, and also four characters on (past the space, underscore and a CR LF pair), those
        ' four characters are cut out. Example: "3.1 _" CR LF "4" becomes "3.14". Any other " _"
        ' is kept, and the search resumes past it.
        Dim digitOrDot As Regex = New Regex("\d|\.")
        Dim sta As Integer = 1, i As Integer = 0
        While True
            i = InStr(sta, f, " _", CompareMethod.Binary)
            If i = 0 Then Return f
            Dim t As String = Mid(f, i - 1, 1)  '要删除的下标，不是下一个下标
            '前是数字
            If digitOrDot.IsMatch(t) = True Then
                t = Mid(f, i + 4, 1)
                '后是数字
                If digitOrDot.IsMatch(t) = True Then
                    t = Mid(f, 1, i - 1)  '前
                    f = Mid(f, i + 4, f.Length - i - 3)   '后
                    f = t + f
                    ' The search resumes at the join point, so a number split over several lines
                    ' is glued back piece by piece.
                    sta = i
                    Continue While
                End If


            End If
            sta = i + 3
        End While
    End Function


    ''' <summary>
    ''' 出错时返回空字符串,否则返回代码运行的结果
    ''' </summary>
    Public Function RunCode(code As String, ByRef IsTrue As Boolean) As String
        code = RunCall(code)
        ' The order matters: "1---2" first becomes "1+-2" through the -- rule and then "1-2"
        ' through the +- rule.
        code = code.Replace("--", "+")
        code = code.Replace("+-", "-")
        ' The whole word inf, in any case, is rewritten to Double.PositiveInfinity.
        code = RegReplace(code, "(?i)\binf\b", "Double.PositiveInfinity")
        ' A set CodePath receives one copy of the prepared code and is then cleared, so only the
        ' next run is saved.
        If CodePath <> "" Then
            My.Computer.FileSystem.WriteAllText(CodePath, code, False)
            CodePath = ""
        End If

        Dim my_Dlls As System.Reflection.Assembly = Nothing

        ' A non-empty result from RunVBCode is an error message; otherwise the code below takes
        ' the compiled assembly from my_Dlls.
        Dim re As String = ModuleFun.RunVBCode(code, my_Dlls, "")
        If re <> "" Then
            DispContant("运行自定义代码出错:" + re, False)
            Return ""
        End If

        Try

            ' Calls the shared Main of RunC.Test with no arguments, and its result is converted to
            ' String implicitly under Option Strict Off. IsTrue only decides whether an error is
            ' shown and is never assigned here.
            re = my_Dlls.GetType("RunC.Test").GetMethod("Main").Invoke(Nothing, Nothing)
        Catch ex As Exception
            If IsTrue Then DispContant("运行自定义代码出错:" + ex.Message, False)
            Return ""
        End Try
        Return re
    End Function

    Private Function RunCode_Call(code As String) As String
        ' When the code calls min( without defining its own min, the calls are renamed to sk_min(
        ' and a two-Double helper is appended after the code. The \b does not match inside sk_min,
        ' because the underscore is a word character, so renamed calls are not touched again.
        If New Regex("(?i)\bmin\(").IsMatch(code) Then
            If Not New Regex("(?i)sub +min\(|function min\(").IsMatch(code) Then
                code = RegReplace(code, "(?i)\bmin\(", "sk_min(")
                code &= vbCrLf + "Private Function sk_min(ByVal a As Double, ByVal b As Double) As Double"
                code &= vbCrLf + "If a < b Then"
                code &= vbCrLf + "Return a"
                code &= vbCrLf + "Else"
                code &= vbCrLf + "Return b"
                code &= vbCrLf + "End If"
                code &= vbCrLf + "End Function"
            End If
        End If
        ' The same treatment is applied to max.
        If New Regex("(?i)\bmax\(").IsMatch(code) Then
            If Not New Regex("(?i)sub +max\(|function max\(").IsMatch(code) Then
                code = RegReplace(code, "(?i)\bmax\(", "sk_max(")
                code &= vbCrLf + "Private Function sk_max(ByVal a As Double, ByVal b As Double) As Double"
                code &= vbCrLf + "If a > b Then"
                code &= vbCrLf + "Return a"
                code &= vbCrLf + "Else"
                code &= vbCrLf + "Return b"
                code &= vbCrLf + "End If"
                code &= vbCrLf + "End Function"
            End If
        End If
        Return code
    End Function
    '获取PI及其e
    Private Sub GetPiOrE(ByVal n As String, ByVal Filename As String, ByVal name_ As String)
        ' The file is read from a Calculator folder beside the executable and named Filename plus
        ' .s.
        Dim str As String = Application.ExecutablePath
        Dim i As Integer = InStrRev(str, "\")
        str = Mid(str, 1, i) + "Calculator\" + Filename + ".s"
        If My.Computer.FileSystem.FileExists(str) = False Then
            DispContant(Filename & "文件数据丢失", False)
            Exit Sub
        End If
        str = My.Computer.FileSystem.ReadAllText(str)
        ' With a count n, resolved through getSymMatrix, only the first n + 2 characters are kept,
        ' so n = 5 keeps 7. The count must lie between 1 and the text length minus 2.
        If n <> "" Then
            n = getSymMatrix(n)
            Try
                i = CInt(n)
            Catch ex As Exception
                DispContant("错误的数字变量", False)
                Exit Sub
            End Try
            If i + 2 > str.Length Or i < 1 Then
                DispContant("超出范围的的数字变量:" + n, False)
                Exit Sub
            End If
            str = Mid(str, 1, i + 2)
        End If



        ' Whatever the name held before is replaced by a symbol holding the text.
        i = SymIndex(name_)  '不论前面是什么已经定义过的,都重新定义
        SymValue_(i).ArryValue.Add(str)
        DispSyms(i)

    End Sub

#End Region
#Region "排序"
    '对arry的每一列从小到大或从大到小排序
    '列数n
    ''' <summary>
    ''' 把二维数组arry的第n列排序，并整体排序，
    ''' </summary>
    ''' <param name="k">需要排序的矩阵，排序结束后arry保持不变，如需排序arry，请把结构复制到ret</param>
    ''' <param name="n">第几列，从1开始算</param>
    ''' <param name="assend">true 从小到大 false 从大到小</param>
    ''' <param name="ret">排列完的结果</param>
    Public Function SortCol(k As Double(,), n As Integer, assend As Boolean, ByRef ret As Double(,)) As Boolean
        Dim i As Integer = k.GetLength(0)  '行数
        ' The product check rejects n beyond the column count: for 3 rows and 2 columns, n = 3
        ' gives 9 > 6.
        If n < 1 Or i * n > k.Length Then Return False '超出范围了
        '行 转发为列
        Dim x As Integer, re As Double(), ii() As Integer
        Dim j As Integer, s As Integer = i - 1
        n = n - 1
        ReDim re(0), ii(0)
        ReDim re(s), ii(s)
        For j = 0 To s
            re(j) = k(j, n)
        Next
        If assend = True Then
            ' The key column is copied into re and the sort helper fills ii. The values in ii must
            ' be 0-based row numbers, because each ii(j) indexes k directly as the source row of
            ' output row j.
            ModuleFun2.apiFun_SortForIndex(re(0), re.Length, 1, ii(0)) '从小到大
        Else
            ModuleFun2.apiFun_SortForIndex(re(0), re.Length, 0, ii(0))  '从大到小
        End If
        ' n is reused here as the last column index.
        n = k.Length \ (s + 1) - 1
        ReDim ret(s, n)
        ' Whole rows move together: sorting {{3,7},{1,8},{2,9}} ascending on column 1 gives ii =
        ' 1,2,0 and ret = {{1,8},{2,9},{3,7}}.
        For j = 0 To s '行
            x = ii(j)
            For i = 0 To n '列
                ret(j, i) = k(x, i)    '赋值
            Next
        Next


        Return True
    End Function
    ''' <summary>
    ''' 把二维数组arry的第m行排序，并整体排序
    ''' </summary>
    ''' <param name="k">需要排序的矩阵，排序结束后arry保持不变，如需排序arry，请把结构复制到ret</param>
    ''' <param name="m">第几行，从1开始算</param>
    ''' <param name="assend">true 从小到大 false 从大到小</param>
    ''' <param name="ret">排列完的结果</param>
    Public Function SortRow(k As Double(,), m As Integer, assend As Boolean, ByRef ret As Double(,)) As Boolean
        Dim i As Integer = k.GetLength(0)  '行数
        ' An empty matrix fails the m > i check, so the division below never sees zero rows.
        If m < 1 Or m > i Then Return False '超出范围了
        Dim j As Integer, e As Integer, x As Integer, re As Double(), ii() As Integer
        ' e is the last column index. The chosen row is copied into re and ii gives the source
        ' column of each output column, so whole columns move together.
        e = k.Length \ i - 1
        m = m - 1
        j = i - 1
        ReDim re(0), ii(0)
        ReDim re(e), ii(e)

        For i = 0 To e
            re(i) = k(m, i)
        Next
        If assend = True Then
            ModuleFun2.apiFun_SortForIndex(re(0), re.Length, 1, ii(0)) '从小到大
        Else
            ModuleFun2.apiFun_SortForIndex(re(0), re.Length, 0, ii(0))  '从大到小
        End If
        ReDim ret(j, e)
        For i = 0 To e
            x = ii(i)
            For n = 0 To j
                ret(n, i) = k(n, x)
            Next
        Next


        Return True
    End Function
    Private Sub SortRow4(ByRef a As String)
        Dim k As Matrix = Nothing
        ' Nothing is shown when the variable a cannot be read as a matrix.
        If GetMatrixFromVar(a, 1, k) = False Then Exit Sub
        Dim ret(,) As Double = New Double(0, 0) {}

        ModuleFun.SortRow4(k.K1, ret)
        ShowMatrix(ret, 0)
    End Sub
#End Region


#Region "导出数组"
    Private Sub Int2(ByVal arry(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        ' Removes floating-point noise from the value's text. After the point, a run of 00000 cuts
        ' the fraction there. A run of 99999 keeps the digits up to the first 9 and adds one unit
        ' in that last place, with the value's sign. m is the row count of arry.
        Dim n As Integer = arry.Length \ m - 1
        Dim i As Integer, p As Integer, str As String, str1 As String, str2 As String, j As Integer
        m = m - 1
        ReDim ret(m, n)
        For i = 0 To m
            For p = 0 To n
                str = arry(i, p).ToString
                j = str.IndexOf(".")
                If j > 0 Then
                    str1 = Mid$(str, 1, j) + "."
                    str = Mid$(str, j + 2, str.Length - j - 1)
                    j = str.IndexOf("00000")
                    If j = -1 Then
                        j = str.IndexOf("99999")
                        If j = -1 Then
                            ' Values whose fraction has neither run are copied unchanged.
                            ret(i, p) = arry(i, p)   '如果超大数字暂不处理
                        Else  '由于测试误差产生多余的9999
                            str2 = Mid$(str, 1, j + 1)
                            ' Example: for -1.2999999997 the fraction is 2999999997 and the nines
                            ' start at index 1, so -1.29 plus -1 × 0.01 gives -1.3.
                            str1 = (CDbl(str1 + str2) + Math.Sign(arry(i, p)) * CDbl("0." + StrDup(j, "0") + "1")).ToString
                            '可能出现科学计数法

                            j = str.IndexOf("E")
                            If j > 0 Then
                                str = Mid$(str, j + 1, str.Length - j)
                                str1 = str1 + str
                            End If
                            ret(i, p) = CDbl(str1)
                        End If
                    Else
                        ' For 2.3000000001 the zeros start at index 1, giving 2.3; zeros right
                        ' after the point, as in 4.000001, give 4.0.
                        If j = 0 Then
                            str1 = str1 + "0"
                        Else
                            str2 = Mid$(str, 1, j)
                            str1 = str1 + str2
                        End If
                        '可能出现科学计数法

                        j = str.IndexOf("E")
                        ' An exponent suffix such as E-05 is copied over from the original text,
                        ' because the digits kept above do not include it.
                        If j > 0 Then
                            str = Mid$(str, j + 1, str.Length - j)
                            str1 = str1 + str
                        End If
                        ret(i, p) = CDbl(str1)
                    End If
                Else
                    ' Values whose text has no point, such as integers, are copied unchanged.
                    ret(i, p) = arry(i, p)
                End If

            Next p
        Next i

    End Sub
#End Region


End Class
