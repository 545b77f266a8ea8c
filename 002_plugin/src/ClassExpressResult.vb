''' <summary>
''' Holds a list of ClassExpress terms, a table pairing data columns with transform codes, and
''' replacement texts, and uses them to print or evaluate the combined expression. GetVar and
''' GetExpress go through the terms in order and give each a running variable number. The number
''' starts at 1 and grows by that term's VarSize, so the numbering stays continuous across terms.
''' CalY first asks every term which transformed slots it needs, fills only those columns of x, then
''' calls each term's CalY with x and y, last term first. ReadData and WriteData use the same field
''' order.
''' </summary>
Public Class ClassExpressResult
    ''' <summary>
    ''' Terms in the order they were added or read; this order sets the variable numbering in GetVar
    ''' and GetExpress.
    ''' </summary>
    Dim vecExpress_ As ArrayList = New ArrayList
    ''' <summary>
    ''' Data column fed to the transform for each slot j, paired by position with indexType_.
    ''' </summary>
    Dim index_(0) As Integer
    ''' <summary>
    ''' Transform code per slot, matched against the cases in InitX; a code with no case leaves that
    ''' column of x at zero.
    ''' </summary>
    Dim indexType_(0) As Byte
    Dim xSize_ As Integer
    ''' <summary>
    ''' Replacement texts: the item at position i replaces each whole-word "#i" in the GetExpress
    ''' result.
    ''' </summary>
    Dim indexExpress_ As ArrayList = New ArrayList
    Public Sub SetIndexExpress(ByRef f As ArrayList)
        ' Copies the items into this object's own list, so later adding to or removing from f does
        ' not change it.
        indexExpress_.Clear()
        For i = 0 To f.Count - 1
            indexExpress_.Add(f(i))
        Next
    End Sub

    Public Function GetVar() As String
        Dim str_res As Text.StringBuilder = New Text.StringBuilder()
        ' Variable numbers start at 1; with two terms of VarSize 2 and 3, the first term gets 1
        ' and the second gets 3.
        Dim ii = 1
        For i = 0 To vecExpress_.Count - 1
            Dim c1 As ClassExpress = vecExpress_(i)
            c1.AddVar(str_res, "a", ii)
            ii = ii + c1.VarSize()
        Next
        Dim res = str_res.ToString()
        If res <> "" Then
            ' Drops the last two characters of the joined text; the empty check keeps Mid from
            ' getting a negative length.
            res = Mid(res, 1, res.Length - 2)
        End If
        Return res
    End Function
    Public Function GetExpress() As String
        Dim str_res As Text.StringBuilder = New Text.StringBuilder()
        Dim ii = 1
        For i = 0 To vecExpress_.Count - 1
            Dim c1 As ClassExpress = vecExpress_(i)
            c1.AddExpress(str_res, "a", ii)
            ii = ii + c1.VarSize()
        Next
        Dim res = str_res.ToString()
        If res = "" Then
            Return res
        End If
        ' Drops the last three characters of the joined text before the placeholders are replaced.
        res = Mid(res, 1, res.Length - 3)
        For i = 0 To indexExpress_.Count - 1
            ' The "\b" after the number stops "#1" from matching inside "#12", because a digit
            ' follows the 1 there.
            Dim r As System.Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("#" + i.ToString + "\b")
            res = r.Replace(res, indexExpress_(i))
        Next
        Return res
    End Function
    ''' <summary>
    ''' Reads in the order WriteData writes. The terms are created empty first and filled last,
    ''' because their data comes at the end of the stream. Items are appended to vecExpress_ and
    ''' indexExpress_, not replaced.
    ''' </summary>
    Public Sub ReadData(ByRef fr As IO.Stream)

        Dim n As Integer = ReadInteger(fr)

        For i = 1 To n
            vecExpress_.Add(New ClassExpress())
        Next

        xSize_ = ReadInteger(fr)

        index_ = Read1D_Integer(fr)
        ' indexType_ takes its length from index_, which keeps the two arrays paired by position.
        ReDim indexType_(index_.Length - 1)
        fr.Read(indexType_, 0, indexType_.Length)

        n = ReadInteger(fr)
        For i = 1 To n
            indexExpress_.Add(ReadString(fr))
        Next

        For i = 0 To vecExpress_.Count - 1
            vecExpress_(i).ReadData(fr)
        Next
    End Sub
    Public Sub WriteData(ByRef fw As IO.Stream)

        WriteInteger(vecExpress_.Count, fw)

        WriteInteger(xSize_, fw)


        Write1D_Integer(index_, fw)


        ' Written without its own count, because ReadData takes the length from index_, so both
        ' arrays must be the same length here.
        fw.Write(indexType_, 0, indexType_.Length)

        WriteInteger(indexExpress_.Count, fw)
        For i = 0 To indexExpress_.Count - 1
            WriteString(indexExpress_(i), fw)
        Next

        For i = 0 To vecExpress_.Count - 1
            vecExpress_(i).WriteData(fw)
        Next
    End Sub
    Public Sub AddExpress(ByRef f As ClassExpress)
        vecExpress_.Add(f)
    End Sub
    ''' <summary>
    ''' Replaces both tables with copies of the two lists, paired by position, so ftype needs at
    ''' least as many items as findex. An empty findex gives n = -1 and empty arrays.
    ''' </summary>
    Public Sub AddIndex(ByRef findex As ArrayList, ByRef ftype As ArrayList)
        Dim n As Integer = findex.Count - 1
        ReDim index_(n), indexType_(n)
        For i = 0 To n
            index_(i) = findex(i)
            indexType_(i) = ftype(i)
        Next
    End Sub
    Public Sub AddXSize(ByVal n As Integer)
        xSize_ = n
    End Sub
    Public Function GetXSize() As Integer
        Return xSize_
    End Function
    ''' <summary>
    ''' Largest index any term reports. CalY uses it as the last slot of x and isCal, so it must not
    ''' exceed the last position of index_ and indexType_.
    ''' </summary>
    Private Function getMaxIndex() As Integer
        Dim im As Integer = 0
        For i = 0 To vecExpress_.Count - 1
            Dim index As Integer = DirectCast(vecExpress_(i), ClassExpress).getMaxIndex()
            If index > im Then
                im = index
            End If
        Next
        Return im
    End Function

    ''' <summary>
    ''' y becomes one column with a row per data row unless its element count already equals that
    ''' row count. For example, 5 data rows and a largest index of 3 give x of 5 by 4 and isCal of
    ''' 4.
    ''' </summary>
    Public Sub CalY(ByRef data(,) As Double, ByRef y(,) As Double)
        Dim nstep As Integer = getMaxIndex()
        Dim n As Integer = data.GetLength(0) - 1
        If y.Length <> n + 1 Then
            ReDim y(n, 0)
        End If
        Dim x(0, 0) As Double
        Dim isCal(0) As Boolean
        ReDim isCal(nstep), x(n, nstep)
        InitIndex(isCal)
        InitX(data, x, isCal)
        CalY_Call(x, y)
    End Sub
    Private Sub CalY_Call(ByRef x(,) As Double, ByRef y(,) As Double)
        ' Clears y so nothing from an earlier call remains before the terms are called.
        For i = 0 To x.GetLength(0) - 1
            y(i, 0) = 0
        Next
        For j = vecExpress_.Count - 1 To 0 Step -1
            DirectCast(vecExpress_(j), ClassExpress).CalY(x, y)
        Next
    End Sub
    ''' <summary>
    ''' Marks every slot unused, then lets each term mark the slots it needs, so InitX computes only
    ''' those columns.
    ''' </summary>
    Private Sub InitIndex(ByRef isCal() As Boolean)
        'index
        For j = 0 To isCal.Length - 1
            isCal(j) = False
        Next
        For i = 0 To vecExpress_.Count - 1
            DirectCast(vecExpress_(i), ClassExpress).InitIndex(isCal)
        Next
    End Sub
    ''' <summary>
    ''' For each marked slot j, applies the transform chosen by indexType_(j) to data column
    ''' index_(j) and stores it in column j of x; unmarked slots stay zero.
    ''' </summary>
    Private Sub InitX(ByRef data(,) As Double, ByRef x(,) As Double, ByRef isCal() As Boolean)
        'x
        Dim f As New ClassFindExpress()
        For j = 0 To isCal.Length - 1
            If isCal(j) Then
                Select Case (indexType_(j))
                    Case 1
                        f.Fun_x(data, index_(j), x, j)
                    Case 2
                        f.Fun_x2(data, index_(j), x, j)
                    Case 3
                        f.Fun_Sqrt(data, index_(j), x, j)
                    Case 4
                        f.Fun_x15(data, index_(j), x, j)
                    Case 5
                        f.Fun_x25(data, index_(j), x, j)

                    Case 6
                        f.Fun_inv_x(data, index_(j), x, j)
                    Case 7
                        f.Fun_inv_x2(data, index_(j), x, j)
                    Case 8
                        f.Fun_inv_sqrt(data, index_(j), x, j)
                    Case 9
                        f.Fun_inv_x15(data, index_(j), x, j)
                    Case 10
                        f.Fun_log_x(data, index_(j), x, j)
                    Case 11
                        f.Fun_inv_x25(data, index_(j), x, j)

                    Case 12
                        f.Fun_sin(data, index_(j), x, j)
                    Case 13
                        f.Fun_cos(data, index_(j), x, j)
                    Case 14
                        f.Fun_asin(data, index_(j), x, j)
                    Case 15
                        f.Fun_acos(data, index_(j), x, j)
                    Case 16
                        f.Fun_tan(data, index_(j), x, j)
                    Case 17
                        f.Fun_atan(data, index_(j), x, j)

                    Case 18
                        f.Fun_sinh(data, index_(j), x, j)
                    Case 19
                        f.Fun_cosh(data, index_(j), x, j)
                    Case 20
                        f.Fun_tanh(data, index_(j), x, j)


                    Case 21
                        f.Fun_log(data, index_(j), x, j)
                    Case 22
                        f.Fun_abs(data, index_(j), x, j)
                    Case 23
                        f.Fun_exp(data, index_(j), x, j)
                    Case 24
                        f.Fun_BentIdentity(data, index_(j), x, j)
                    Case 25
                        f.Fun_gauss(data, index_(j), x, j)
                    Case 26
                        f.Fun_Miss(data, index_(j), x, j)
                    Case 27
                        f.Fun_Sigmod(data, index_(j), x, j)
                    Case 28
                        f.Fun_Sign(data, index_(j), x, j)
                    Case 29
                        f.Fun_SofPlus(data, index_(j), x, j)
                    Case 30
                        f.Fun_Swish(data, index_(j), x, j)

                End Select
            End If
        Next
    End Sub


End Class
