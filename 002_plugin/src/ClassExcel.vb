' Writes a binary spreadsheet file as a sequence of records. The constructor deletes any existing
' file and writes a fixed header of six 16-bit values. Each WriteDouble or WriteString call
' appends one cell record, and Close appends an end record and closes the stream. The two-byte
' prefixes are built once in the constructor and reused for every cell, and positions are 16-bit,
' so the range helpers keep them within 32767.
Imports System.IO

Public Class ClassExcel
    Private FWriter As FileStream
    Private B203(0) As Byte
    Private B14(0) As Byte
    Private B0(0) As Byte
    Private B204(0) As Byte
    Private B(0) As Byte
    Sub New(ByVal Path As String)
        '删除已存在的文件
        If My.Computer.FileSystem.FileExists(Path) Then My.Computer.FileSystem.DeleteFile(Path)
        '写入前言
        FWriter = New FileStream(Path, FileMode.CreateNew)
        ' Six Short values make up a 12-byte header.
        Dim S As Short() = {2057, 8, 0, 16, 0, 0}
        For I As Integer = 0 To S.Length - 1
            B = BitConverter.GetBytes(S(I))
            FWriter.Write(B, 0, B.Length)
        Next
        ' S is reused here only to turn each constant into its two-byte form for later records.
        S(0) = 515
        B203 = BitConverter.GetBytes(S(0))
        S(0) = 516
        B204 = BitConverter.GetBytes(S(0))
        S(0) = 0
        B0 = BitConverter.GetBytes(S(0))
        S(0) = 14
        B14 = BitConverter.GetBytes(S(0))
    End Sub
    Public Sub Close()
        Dim B(1) As Byte
        If True Then
            Dim S(1) As Short
            ' The closing record is identifier 10 followed by a zero length field.
            S(0) = 10 : S(1) = 00
            B = BitConverter.GetBytes(S(0))
            FWriter.Write(B, 0, B.Length)
            B = BitConverter.GetBytes(S(1))
            FWriter.Write(B, 0, B.Length)
        End If
        FWriter.Close()
    End Sub
    ''' <summary>
    ''' The record body is 14 bytes: row, column and a zero field at 2 bytes each, plus the 8-byte
    ''' Double, which matches the length stored in B14.
    ''' </summary>
    Public Sub WriteDouble(ByVal x As Short, ByVal y As Short, ByVal Value As Double)
        FWriter.Write(B203, 0, B203.Length)
        FWriter.Write(B14, 0, B14.Length)
        B = BitConverter.GetBytes(x) : FWriter.Write(B, 0, B.Length)
        B = BitConverter.GetBytes(y) : FWriter.Write(B, 0, B.Length)
        FWriter.Write(B0, 0, B0.Length)
        B = BitConverter.GetBytes(Value)
        FWriter.Write(B, 0, B.Length)
    End Sub
    Public Sub WriteString(ByVal x As Short, ByVal y As Short, ByVal Value As String)
        FWriter.Write(B204, 0, B204.Length)
        B = System.Text.Encoding.Default.GetBytes(Value)
        ' The length counts four 2-byte fields plus the text bytes, so a 3-byte string gives 11;
        ' each field write uses B203.Length, which is 2 bytes.
        FWriter.Write(BitConverter.GetBytes(CShort(8 + B.Length)), 0, B203.Length)
        FWriter.Write(BitConverter.GetBytes(x), 0, B203.Length)
        FWriter.Write(BitConverter.GetBytes(y), 0, B203.Length)
        FWriter.Write(B0, 0, B203.Length)
        FWriter.Write(BitConverter.GetBytes(CShort(B.Length)), 0, B203.Length)
        FWriter.Write(B, 0, B.Length)
    End Sub
    Public Function WriteStringRow(ByVal x As Short, ByVal y As Short, ByRef v As ArrayList) As Boolean
        Dim n As Integer = v.Count - 1
        Dim k As Integer = y
        ' Strings are placed along the second coordinate starting at y, and the last index, y+n,
        ' must stay within the Short maximum of 32767.
        If x < 0 Or y < 0 Or y + n + 1 > 32768 Then Return False
        For i As Integer = 0 To n
            WriteString(x, CShort(k), CStr(v(i)))
            k += 1
        Next
        Return True
    End Function
    Public Function WriteStringCol(ByVal x As Short, ByVal y As Short, ByRef v As ArrayList) As Boolean
        Dim n As Integer = v.Count - 1
        Dim k As Integer = x
        If x < 0 Or y < 0 Or x + n + 1 > 32768 Then Return False
        For i As Integer = 0 To n
            WriteString(CShort(k), y, CStr(v(i)))
            k += 1
        Next
        Return True
    End Function
    Public Function WriteMatrix(ByVal x As Short, ByVal y As Short, ByRef value(,) As Double) As Boolean
        Dim n As Integer = value.GetLength(0)
        ' The last column index is the total element count divided by the rows, minus one; a 3×5
        ' array gives 15/3-1 = 4.
        Dim m As Integer = CInt(value.Length / n) - 1
        n -= 1
        If x < 0 Or y < 0 Or x + n > 32767 Or y + m > 32767 Then Return False
        Dim k1 As Integer = x
        For i As Integer = 0 To n
            Dim k2 As Integer = y
            For j As Integer = 0 To m
                WriteDouble(CShort(k1), CShort(k2), value(i, j))
                k2 += 1
            Next
            k1 += 1
        Next
        Return True
    End Function
End Class
