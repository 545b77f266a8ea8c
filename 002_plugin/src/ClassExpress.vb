' Holds one fitted term (c + Σ a·x[aIndex]) / (1 + Σ b·x[bIndex]) and renders, stores and
' evaluates it. aNum and bNum are the last indexes of the numerator and denominator arrays, with
' -1 meaning that part is empty. AddExpress and AddVar number the coefficients the same way
' (constant, then a, then b), so their output matches for the same id. ReadData and WriteData
' share one binary layout.
Imports System.IO
Public Class ClassExpress
    Public a() As Double = New Double(0) {}
    Public b() As Double = New Double(0) {}
    Public c As Double
    Public aNum As Integer, bNum As Integer

    Public aIndex() As Integer = New Integer(0) {}
    Public bIndex() As Integer = New Integer(0) {}


    ''' <summary>
    ''' Number of coefficients, constant included, so the next term's names can start at id +
    ''' VarSize().
    ''' </summary>
    Function VarSize() As Integer
        Return aNum + bNum + 3
    End Function

    ''' <summary>
    ''' Appends the formula, naming parameters varName plus a number and columns as #index, and
    ''' always ends with " + ". Example: varName p, id 0, one a on column 2 and one b on column 1
    ''' give (p0 + p1 * #2) / (1 + p2 * #1) + .
    ''' </summary>
    Public Sub AddExpress(ByRef f As System.Text.StringBuilder, ByVal varName As String, ByVal id As Integer)

        ' Without a denominator, no parentheses or division are written.
        If bNum < 0 Then
            f.Append(varName & id.ToString)
            Dim index As Integer = id
            For i As Integer = 0 To aNum
                index += 1
                f.Append(" + " & varName & index.ToString & " * #" & aIndex(i).ToString)

            Next

        Else
            ' The numerator is bracketed only when it has column terms.
            If aNum >= 0 Then f.Append("(")
            f.Append(varName & id.ToString)
            Dim index As Integer = id
            For i As Integer = 0 To aNum
                index += 1
                f.Append(" + " & varName & index.ToString & " * #" & aIndex(i).ToString)

            Next
            If aNum >= 0 Then f.Append(")")

            f.Append(" / (1")
            For i As Integer = 0 To bNum
                index += 1
                f.Append(" + " & varName & index.ToString & " * #" & bIndex(i).ToString)
            Next
            f.Append(")")
        End If



        f.Append(" + ")
    End Sub

    ''' <summary>
    ''' Writes one name = value line per coefficient, in the order AddExpress numbers them.
    ''' </summary>
    Public Sub AddVar(ByRef var As System.Text.StringBuilder, ByVal varName As String, ByVal id As Integer)
        var.Append(varName & id.ToString & " = " & c.ToString & vbNewLine)
        Dim index As Integer = id
        For i As Integer = 0 To aNum
            index += 1
            var.Append(varName & index.ToString & " = " & a(i).ToString & vbNewLine)
        Next


        For i As Integer = 0 To bNum
            index += 1
            var.Append(varName & index.ToString & " = " & b(i).ToString & vbNewLine)
        Next
    End Sub

    ''' <summary>
    ''' The layout is Int32 aNum and Int32 bNum, then an Int32 column index and a Double for each
    ''' numerator entry. The denominator entries follow in the same form, then the Double constant,
    ''' all in BitConverter's machine byte order.
    ''' </summary>
    Public Sub ReadData(ByRef fr As Stream)
        Dim arr_int(3) As Byte
        Dim arr_double(7) As Byte

        fr.Read(arr_int, 0, 4)
        aNum = BitConverter.ToInt32(arr_int, 0)
        fr.Read(arr_int, 0, 4)
        bNum = BitConverter.ToInt32(arr_int, 0)

        If aNum >= 0 Then
            ' The count is checked before allocating, so a corrupt count fails instead of sizing
            ' huge arrays.
            CheckCount(fr, aNum)
            ReDim a(aNum)
            ReDim aIndex(aNum)
            For i As Integer = 0 To aNum
                fr.Read(arr_int, 0, 4)
                aIndex(i) = BitConverter.ToInt32(arr_int, 0)
                If aIndex(i) < 0 Then Throw New InvalidDataException()
                fr.Read(arr_double, 0, 8)
                a(i) = BitConverter.ToDouble(arr_double, 0)
            Next
        End If

        If bNum >= 0 Then
            CheckCount(fr, bNum)
            ReDim b(bNum)
            ReDim bIndex(bNum)
            For i As Integer = 0 To bNum
                fr.Read(arr_int, 0, 4)
                bIndex(i) = BitConverter.ToInt32(arr_int, 0)
                If bIndex(i) < 0 Then Throw New InvalidDataException()
                fr.Read(arr_double, 0, 8)
                b(i) = BitConverter.ToDouble(arr_double, 0)
            Next
        End If


        fr.Read(arr_double, 0, 8)
        c = BitConverter.ToDouble(arr_double, 0)
    End Sub

    ''' <summary>
    ''' Each entry takes 12 bytes, so n + 1 entries need (n + 1)·12 bytes; aNum 9 needs 120. Only
    ''' seekable streams are checked, and CLng keeps the product out of Int32 range limits.
    ''' </summary>
    Private Shared Sub CheckCount(ByVal fr As Stream, ByVal n As Integer)
        If fr.CanSeek AndAlso (CLng(n) + 1) * 12 > fr.Length - fr.Position Then
            Throw New InvalidDataException()
        End If
    End Sub

    Public Sub WriteData(ByRef fw As Stream)
        Dim arr_int(3) As Byte
        Dim arr_double(7) As Byte

        
        arr_int = BitConverter.GetBytes(aNum)
        fw.Write(arr_int, 0, 4)
        arr_int = BitConverter.GetBytes(bNum)
        fw.Write(arr_int, 0, 4)

        ' With a count of -1 these loops write nothing, matching ReadData's skip.
        For i As Integer = 0 To aNum
            arr_int = BitConverter.GetBytes(aIndex(i))
            fw.Write(arr_int, 0, 4)
            arr_double = BitConverter.GetBytes(a(i))
            fw.Write(arr_double, 0, 8)
        Next

        For i As Integer = 0 To bNum
            arr_int = BitConverter.GetBytes(bIndex(i))
            fw.Write(arr_int, 0, 4)
            arr_double = BitConverter.GetBytes(b(i))
            fw.Write(arr_double, 0, 8)
        Next

        arr_double = BitConverter.GetBytes(c)
        fw.Write(arr_double, 0, 8)
    End Sub

    ''' <summary>
    ''' Adds this term's value on each row of x to y(i, 0), so several terms can be summed into the
    ''' same column; y must already hold the running total.
    ''' </summary>
    Public Sub CalY(ByRef x(,) As Double, ByRef y(,) As Double)

        Dim v As Double
        Dim v1 As Double
        For i As Integer = 0 To x.GetLength(0) - 1
            v = c
            v1 = 1
            For j As Integer = 0 To aNum
                v += x(i, aIndex(j)) * a(j)
            Next
            For j As Integer = 0 To bNum
                v1 += x(i, bIndex(j)) * b(j)
            Next
            y(i, 0) += v / v1
        Next
    End Sub

    ''' <summary>
    ''' Marks every column this term reads; isCal must have more elements than getMaxIndex().
    ''' </summary>
    Public Sub InitIndex(ByRef isCal() As Boolean)
        For i As Integer = 0 To aNum
            isCal(aIndex(i)) = True
        Next
        For i As Integer = 0 To bNum
            isCal(bIndex(i)) = True
        Next
    End Sub

    ''' <summary>
    ''' Largest column index used, or 0 when the term uses no columns.
    ''' </summary>
    Public Function getMaxIndex() As Integer
        Dim n As Integer = 0

        For i As Integer = 0 To aNum
            If aIndex(i) > n Then n = aIndex(i)
        Next
        For i As Integer = 0 To bNum
            If bIndex(i) > n Then n = bIndex(i)
        Next
        Return n


    End Function
End Class
