' Wraps a native two-dimensional table of Doubles that is reached only through the handle in ptr.
' It copies data between that table, .NET arrays and binary files, one row buffer at a time. A
' handle must come from the sized constructor, ReadData or ReadDataFromFile before any other
' member is used.
Imports System.IO
Public Class ClassData2d
    '2维数据
    Public ptr As IntPtr

    Sub New()

    End Sub
    Sub New(ByVal row As Integer, ByVal col As Integer)
        ptr = api_Data2D_Create(row, col)
    End Sub
    ''' <summary>
    ''' Returns the row count, which Item uses as its index bound.
    ''' </summary>
    Public Function Width() As Integer
        Return api_Data2D_GetRowNum(ptr)
    End Function
    ''' <summary>
    ''' Returns the column count, which is the length of one row buffer.
    ''' </summary>
    Public Function Height() As Integer
        Return api_Data2D_GetColNum(ptr)
    End Function
    Public Function Count() As Long
        ' Widens to Long before multiplying so the product cannot overflow Integer; for example,
        ' 50000 by 50000 gives 2,500,000,000, which is above Integer's maximum.
        Return CLng(api_Data2D_GetRowNum(ptr)) * api_Data2D_GetColNum(ptr)
    End Function
    '得到数组中第i行的数据
    Public Function Item(ByVal i As Integer) As Double()
        ' Valid rows run from 0 to the row count minus one; any other index throws before the
        ' native call is made.
        If i < 0 Or i >= Width() Then Throw New ArgumentException("i")
        Dim x(0) As Double
        ReDim x(Height() - 1)
        ' The native call fills the buffer starting at x(0), so x is sized to one slot per column
        ' beforehand.
        api_Data2D_GetRowValue(ptr, i, x(0))
        Return x
    End Function
    '数据写入文件
    Public Sub WriteData(ByRef fw As FileStream)
        Dim rn As Integer = api_Data2D_GetRowNum(ptr)
        Dim cn As Integer = api_Data2D_GetColNum(ptr)
        ' The file layout is the row count, then the column count, then each row as a Double
        ' array, which is the order ReadData reads back.
        WriteInteger(rn, fw)
        WriteInteger(cn, fw)
        rn -= 1
        cn -= 1
        Dim x(0) As Double
        ReDim x(cn)
        For i As Integer = 0 To rn
            api_Data2D_GetRowValue(ptr, i, x(0))
            Write1D_Double(x, fw)
        Next
    End Sub
    '从文件读取数据
    Public Sub ReadData(ByRef fr As FileStream)
        Dim rn As Integer = ReadInteger(fr)
        Dim cn As Integer = ReadInteger(fr)
        ' Creates a new table sized from the header before any rows are copied in.
        ptr = api_Data2D_Create(rn, cn)
        rn -= 1
        cn -= 1
        Dim x(0) As Double
        ReDim x(cn)
        cn += 1
        For i As Integer = 0 To rn
            ' One buffer is reused for every row, and each read refills all of its column slots.
            Read1D_Double(fr, x)
            api_Data2D_SetRowValue(ptr, i, x(0))
        Next
    End Sub
    Public Sub SetRowData(ByRef x() As Double, ByVal i As Integer)
        api_Data2D_SetRowValue(ptr, i, x(0))
    End Sub
    '设置数据
    Public Sub SetData(ByRef x(,) As Double)
        ' Passes the array from its first element; its size is not checked here against the native
        ' table.
        api_Data2D_SetValue(ptr, x(0, 0))
    End Sub
    Public Sub GetData(ByRef k As Double(,))
        Dim rn As Integer = api_Data2D_GetRowNum(ptr) - 1
        Dim cn As Integer = api_Data2D_GetColNum(ptr) - 1
        ' Resizes the caller's array to the native dimensions so the single bulk copy has room.
        ReDim k(rn, cn)
        api_Data2D_GetValue(ptr, k(0, 0))
    End Sub
    Public Sub GetDataByRow(ByVal i As Integer, ByRef x() As Double)
        api_Data2D_GetRowValue(ptr, i, x(0))
    End Sub
    Public Sub GetDataByCol(ByVal i As Integer, ByRef x() As Double)
        api_Data2D_GetColValue(ptr, i, x(0))
    End Sub
    Public Sub GetMinMax(ByRef vMin As Double, ByRef vMax As Double)
        api_Data2D_GetMinMax(ptr, vMin, vMax)
    End Sub
    '从文件读取二进制数据，文件由数据按行写入，第一个int32为行，第二个int32为列
    '文件格式4类，1、Byte 2、int32 3、single 4、double
    Public Function ReadDataFromFile(ByRef f As String, ByVal mul As Double, ByVal tp As Integer) As Boolean
        Dim fr As FileStream = Nothing
        Try
            fr = New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.Read)
        Catch ex As Exception
            Return False
        End Try
        '文件大小
        If fr.Length < 9 Then
            fr.Close()
            Return False
        End If
        '计算数据行和列
        Dim rn As Integer = ReadInteger(fr)
        Dim cn As Integer = ReadInteger(fr)
        If rn < 1 Or cn < 1 Then
            fr.Close()
            Return False
        End If
        ' Sets the bytes per value: 1 for Byte, 4 for Int32 and Single, and 8 for Double. Any
        ' other tp keeps 8 and is read by the Double branch.
        Dim tps As Integer = 8
        If tp = 1 Then tps = 1
        If tp = 2 Then tps = 4
        If tp = 3 Then tps = 4
        If tp = 4 Then tps = 8
        ' The length must match exactly; for example, 3 rows, 4 columns and Single data need
        ' 3*4*4+8 = 56 bytes.
        If fr.Length <> CLng(rn) * CLng(cn) * tps + 8 Then
            fr.Close()
            Return False
        End If
        ptr = api_Data2D_Create(rn, cn)

        rn -= 1
        cn -= 1
        Dim x(0) As Double
        ReDim x(cn)
        Dim bd(tps - 1) As Byte
        ' Each value is multiplied by mul as it is converted, and each finished row is then copied
        ' into the native table.
        Select Case tp
            Case 1
                For i As Integer = 0 To rn
                    For j As Integer = 0 To cn
                        x(j) = fr.ReadByte() * mul
                    Next
                    api_Data2D_SetRowValue(ptr, i, x(0))
                Next
            Case 2
                For i As Integer = 0 To rn
                    For j As Integer = 0 To cn
                        fr.Read(bd, 0, 4)
                        x(j) = BitConverter.ToInt32(bd, 0) * mul
                    Next
                    api_Data2D_SetRowValue(ptr, i, x(0))
                Next
            Case 3
                For i As Integer = 0 To rn
                    For j As Integer = 0 To cn
                        fr.Read(bd, 0, 4)
                        x(j) = BitConverter.ToSingle(bd, 0) * mul
                    Next
                    api_Data2D_SetRowValue(ptr, i, x(0))
                Next
            Case Else
                For i As Integer = 0 To rn
                    For j As Integer = 0 To cn
                        fr.Read(bd, 0, 8)
                        x(j) = BitConverter.ToDouble(bd, 0) * mul
                    Next
                    api_Data2D_SetRowValue(ptr, i, x(0))
                Next
        End Select
        x = Nothing
        fr.Close()
        GC.Collect()
        Return True
    End Function
End Class
