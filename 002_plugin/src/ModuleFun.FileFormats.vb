' Reads and writes the program's binary data, with a few numeric helpers and image exporters
' beside them. ReadDataToStream checks a fixed header and then decodes one tagged variable after
' another into two parallel lists. Net_WriteData and Net_ReadData store a node object's late-bound
' fields in one shared field order. The helpers build column products, fit a circle, solve a
' symmetric system and scan for bad values. The exporters splice GIF encodings into one animated
' file, or lay bitmaps onto PDF pages through iTextSharp types reached by reflection.
Imports System.Windows.Forms
Imports System.Math
Imports TalteVio
Imports System.Windows.Forms.ComboBox
Imports System.IO
Imports plugin.ModuleFun2
Imports plugin.ClassObj
Imports plugin.MainForm
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Reflection
Imports System.Collections

Partial Public Module ModuleFun

    ''' <summary>
    ''' Returns False for a missing file, a file under six bytes, a wrong header byte, a bad symbol
    ''' block or any variable that fails to decode, closing the stream on every exit. Entries
    ''' already added to var and varType stay there after a False return.
    ''' </summary>
    Public Function ReadDataToStream(ByVal f As String, ByRef var As ArrayList, ByRef varType As List(Of Byte)) As Boolean
        If My.Computer.FileSystem.FileExists(f) = False Then Return False

        Dim fr As New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        If fr.Length < 6 Then
            fr.Close()
            Return False
        End If

        If fr.ReadByte() <> &H14 Then
            fr.Close()
            Return False
        End If

        If fr.ReadByte() <> &H14 Then
            fr.Close()
            Return False
        End If

        If fr.ReadByte() <> 1 Then
            fr.Close()
            Return False
        End If

        If fr.ReadByte() <> &H12 Then
            fr.Close()
            Return False
        End If

        'read variable symbol 
        Dim vsNum As Integer = ReadInteger(fr)
        ' The symbol block length must fit in the bytes that remain, so a corrupt count cannot
        ' drive a huge allocation.
        If vsNum < 0 OrElse vsNum > fr.Length - fr.Position Then
            fr.Close()
            Return False
        End If
        If vsNum <> 0 Then
            Dim by(0) As Byte
            ReDim by(vsNum - 1)
            fr.Read(by, 0, vsNum)
            sym_read(by(0), vsNum)
        End If

        'variables.
        Dim typeId As Byte 'varible type number.
        ' The rest of the file is a run of records, each a type byte followed by that type's data,
        ' read until the stream ends. var and varType grow in step, so index i in both lists
        ' describes the same variable.
        Do While fr.Position < fr.Length
            typeId = fr.ReadByte
            Select Case typeId
                Case 0 'matrix
                    Dim mtx As New Matrix
                    If Not ReadMatrixForStream(fr, mtx) Then
                        fr.Close()
                        Return False
                    End If
                    var.Add(mtx)
                    varType.Add(typeId)
                Case 1 'symbol vector
                    Dim v As New ClassSym
                    If Not ReadSymVectorForStream(fr, v) Then
                        fr.Close()
                        Return False
                    End If
                    var.Add(v)


                    varType.Add(typeId)
                Case 2
                    Dim m As New ClassObj
                    If ReadSymMatrixForStream(fr, m) = False Then
                        fr.Close()
                        Return False
                    End If
                    var.Add(m)


                    varType.Add(typeId)
                Case &HFF 'plural
                    Dim p As New Plural
                    If Not ReadPluralForStream(fr, p) Then
                        fr.Close()
                        Return False
                    End If
                    var.Add(p)


                    varType.Add(typeId)
                ' Every type byte not listed above goes to ReadObj, which receives the byte so it
                ' can choose the layout.
                Case Else
                    Dim obj1 As New ClassObj
                    If ReadObj(fr, obj1, typeId) = False Then
                        fr.Close()
                        Return False
                    End If
                    var.Add(obj1)
                    varType.Add(typeId)
            End Select
        Loop
        fr.Close()
        Return True
    End Function

    ''' <summary>
    ''' Members are reached by late binding, so obj needs the named fields at run time. Net_ReadData
    ''' must read in exactly this order; isInit_ is written twice and read twice to keep both sides
    ''' aligned.
    ''' </summary>
    Public Sub Net_WriteData(ByRef fw As FileStream, ByRef obj As Object)
        fw.WriteByte(obj.netType_)  'write net type
        fw.WriteByte(obj.funType_)

        WriteInteger(obj.id_, fw)
        WriteString(obj.name_, fw)
        WriteBoolean(obj.isInit_, fw)

        Write1D_Double(obj.y_, fw)
        Write1D_Double(obj.dy_, fw)

        WriteBoolean(obj.isResetY0_, fw)
        ' y0_ is stored only when the flag is set, so the reader must test the flag before it
        ' reads the array.
        If obj.isResetY0_ Then
            Write1D_Double(obj.y0_, fw)
        End If

        WriteBoolean(obj.isInit_, fw)
        WriteBoolean(obj.isSetNodeSize_, fw)
    End Sub

    ''' <summary>
    ''' Starts at funType_, so the netType byte written first must already be consumed before this
    ''' is called.
    ''' </summary>
    Public Sub Net_ReadData(ByRef fr As FileStream, ByRef obj As Object)
        obj.funType_ = fr.ReadByte
        obj.id_ = ReadInteger(fr)
        obj.name_ = ReadString(fr)
        obj.isInit_ = fr.ReadByte = 1

        obj.y_ = Read1D_Double(fr)
        obj.dy_ = Read1D_Double(fr)

        obj.isResetY0_ = fr.ReadByte = 1  'Boolean.
        If obj.isResetY0_ Then obj.y0_ = Read1D_Double(fr)
        obj.isInit_ = fr.ReadByte <> 0

        obj.isSetNodeSize_ = fr.ReadByte() <> 0

    End Sub

    ''' <summary>
    ''' Wraps a formula in braces when it contains "if" in any case or a line feed, so it stays one
    ''' operand once joined with " * ".
    ''' </summary>
    Private Function FormulaVarMul_Call(ByVal f As String) As String
        If f.ToLower.IndexOf("if") <> -1 Or f.IndexOf(vbLf) <> -1 Then
            Return "{" & f & "}"
        End If
        Return f
    End Function

    ''' <summary>
    ''' Takes every pairing of a px column with a py column and multiplies them row by row; the rows
    ''' come from px.m, and py is assumed to have at least as many. Column m0*ynum+m1 of z holds
    ''' pair (m0, m1). For example, 3 rows with 2 px columns and 3 py columns give a 3x6 z, and
    ''' column 4 is px column 1 times py column 1. fz gets one matching formula string per column.
    ''' </summary>
    Public Sub FormulaVarMul(ByRef px As Matrix, ByRef py As Matrix, ByRef fx As ArrayList, ByRef fy As ArrayList, ByRef z As Double(,), ByRef fz As ArrayList)
        Dim n As Integer = px.m - 1
        Dim xnum As Integer = px.K1.Length \ px.m
        Dim ynum As Integer = py.K1.Length \ py.m
        Dim znum As Integer = xnum * ynum - 1
        z = New Double(n, znum) {}
        ' znum is reused from here on as the running output column.
        znum = 0

        xnum -= 1
        ynum -= 1
        Dim m1 As Integer, m2 As Integer
        For m0 As Integer = 0 To xnum
            For m1 = 0 To ynum
                For m2 = 0 To n
                    z(m2, znum) = px.K1(m2, m0) * py.K1(m2, m1)
                Next
                fz.Add(FormulaVarMul_Call(fx(m0)) & " * " & FormulaVarMul_Call(fy(m1)))
                znum += 1
            Next
        Next
    End Sub

    Public Function CalCircleCenterAndR( _
                    ByVal x1 As Double, ByVal y1 As Double, _
                    ByVal x2 As Double, ByVal y2 As Double, _
                    ByVal x3 As Double, ByVal y3 As Double, _
                    ByRef r As Double, ByRef cx As Double, ByRef cy As Double) As Boolean
        ' a is twice the signed area of the triangle. A value near zero means the points are
        ' almost collinear and have no usable circle.
        Dim a As Double = x1 * y2 - x2 * y1 - x1 * y3 + x3 * y1 + x2 * y3 - x3 * y2
        If Math.Abs(a) < 0.01 Then Return False

        a = 1.0# / a
        cx = (x1 ^ 2 * y2 - x1 ^ 2 * y3 - x2 ^ 2 * y1 + x2 ^ 2 * y3 + x3 ^ 2 * y1 - x3 ^ 2 * y2 + y1 ^ 2 * y2 - y1 ^ 2 * y3 - y1 * y2 ^ 2 + y1 * y3 ^ 2 + y2 ^ 2 * y3 - y2 * y3 ^ 2) * a / 2.0#
        cy = (-x1 ^ 2 * x2 + x1 ^ 2 * x3 + x1 * x2 ^ 2 - x1 * x3 ^ 2 + x1 * y2 ^ 2 - x1 * y3 ^ 2 - x2 ^ 2 * x3 + x2 * x3 ^ 2 - x2 * y1 ^ 2 + x2 * y3 ^ 2 + x3 * y1 ^ 2 - x3 * y2 ^ 2) * a / 2.0#
        ' z is the squared radius. For (0,0), (2,0), (0,2): a = 4, cx = 8/4/2 = 1, cy = 1, the
        ' bracket is 0, so z = 2 and r = √2.
        Dim z As Double = -(-x1 ^ 2 * x2 * y3 + x1 ^ 2 * x3 * y2 + x1 * x2 ^ 2 * y3 - x1 * x3 ^ 2 * y2 + x1 * y2 ^ 2 * y3 - x1 * y2 * y3 ^ 2 - x2 ^ 2 * x3 * y1 + x2 * x3 ^ 2 * y1 - x2 * y1 ^ 2 * y3 + x2 * y1 * y3 ^ 2 + x3 * y1 ^ 2 * y2 - x3 * y1 * y2 ^ 2) * a + cx * cx + cy * cy

        If z < 0 Then Return False
        r = Math.Sqrt(z)
        Return True
    End Function

    'solve equation by LLT.
    'A*x=b
    'Input:  A is N*N symble.
    '        X is size N*1, the solve answer.
    '        damp is 正则系数, Usually the computer precision 0.000001 is used.
    'Out. the damp that was used.
    'L may have a grow ==0, need adjust.
    '
    Public Function SolveEquationByLLT(ByRef A As Double(,), ByRef L As Double(,), ByRef b As Double(), ByRef x As Double(), ByVal damp As Double, ByRef isStop As Boolean) As Double
        ' The factorization is LDLᵀ, with D kept on the diagonal of L and the unit-lower factors
        ' below it. A, L and b must be at least as large as x.
        Dim n As Integer = x.Length - 1
        Dim d, lx As Double

L2:
        ' Checked on every restart, so a caller can end the damping loop; 1.0E+200 signals that it
        ' stopped.
        If isStop Then Return 1.0E+200
        'Calcule L, L'
        For m0 As Integer = 0 To n
            lx = 0
            For m1 As Integer = 0 To m0 - 1
                d = 0
                For m2 As Integer = 0 To m1 - 1
                    d += L(m2, m2) * L(m0, m2) * L(m1, m2)
                Next
                L(m0, m1) = (A(m0, m1) - d) / L(m1, m1)
                lx += L(m1, m1) * L(m0, m1) * L(m0, m1)
            Next
            ' damp is added to every pivot.
            L(m0, m0) = A(m0, m0) - lx + damp
            If Math.Abs(L(m0, m0)) < 0.01 Then
                ' damp is reset so that this pivot would come out as 1 if lx were unchanged. The
                ' whole factorization then restarts from row 0 with the new damp, which also
                ' shifts the earlier pivots.
                damp = 1 - A(m0, m0) + lx
                GoTo L2
            End If
        Next

        'cal L*b
        For m0 As Integer = 0 To n
            d = 0
            For m1 As Integer = 0 To m0 - 1
                d += L(m0, m1) * b(m1)
            Next
            b(m0) -= d
        Next

        'Cal L'*x=b
        For m0 As Integer = n To 0 Step -1
            d = 0
            For m1 As Integer = m0 + 1 To n
                d += L(m1, m0) * x(m1)
            Next
            x(m0) = b(m0) / L(m0, m0) - d
        Next

        Return damp
    End Function

    ''' <summary>
    ''' Scans in storage order and returns on the first bad value: 1 for NaN, 2 for ±Infinity, 0
    ''' when all values are finite.
    ''' </summary>
    Public Function CheckDataIsNaNOrInf(ByRef k As Double(,)) As Byte
        For Each d As Double In k
            If Double.IsNaN(d) Then Return 1
            If Double.IsInfinity(d) Then Return 2
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Every frame goes through the same MemoryStream. From the first frame's GIF encoding, bytes
    ''' 0–780 are written, followed by the 19 GifHead bytes. For each frame, an 8-byte control block
    ''' and that frame's bytes from offset 789 are written, leaving out its last byte. itertime and
    ''' transparent need at least imgs.Count entries. An empty imgs leaves an empty file.
    ''' </summary>
    Public Sub CreateGif(ByRef imgs As ArrayList, ByVal gifFilePath As String, ByRef itertime As ArrayList, ByRef transparent As ArrayList)
        Dim files As FileStream = New FileStream(gifFilePath, FileMode.Create)
        Dim ms As MemoryStream = New MemoryStream()
        Dim writer As New BinaryWriter(files)
        Try
        Dim GifHead() As Byte = New Byte() {33, 255, 11, 78, 69, 84, 83, 67, 65, 80, 69, 50, 46, 48, 3, 1, 0, 0, 0}
        Dim GifGraphCtrlExt(7) As Byte
        Dim readbuff(0) As Byte
        Dim imgBuff(0) As Byte

        GifGraphCtrlExt(0) = 33 'fixed as 0x21,
        GifGraphCtrlExt(1) = 249 'fixed as 0xF9
        GifGraphCtrlExt(2) = 4  '04
        GifGraphCtrlExt(3) = 9  '09
        GifGraphCtrlExt(7) = 0 '00

        For ii As Integer = 0 To imgs.Count - 1
            imgs(ii).Save(ms, ImageFormat.Gif)

            imgBuff = ms.ToArray
            If ii = 0 Then
                writer.Write(imgBuff, 0, 781)
                writer.Write(GifHead, 0, 19)
            End If
            ' The frame's itertime value is converted to UInt16, so a value above 65535 throws,
            ' and its two bytes fill block bytes 4 and 5 in BitConverter byte order.
            readbuff = BitConverter.GetBytes(CType(itertime(ii), UInt16))
            GifGraphCtrlExt(4) = readbuff(0)
            GifGraphCtrlExt(5) = readbuff(1)
            GifGraphCtrlExt(6) = CType(transparent(ii), Byte)
            writer.Write(GifGraphCtrlExt, 0, 8)
            writer.Write(imgBuff, 789, imgBuff.Length - 790)
            If ii + 1 = imgs.Count Then
                writer.Write(CByte(&H3B)) 'GIF trailer ";"
            End If
            ' The stream is cleared so the next ToArray holds only the next frame.
            ms.SetLength(0)
        Next
        Finally
            writer.Close()
            files.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Matches the exact runtime type name. Codes 12–19 are unused, and any other type, including
    ''' jagged arrays and Boolean, returns &amp;HFF.
    ''' </summary>
    Public Function GetObjectType(ByRef obj As Object) As Byte
        Select Case obj.GetType().ToString
            Case "System.Double"
                Return 0

            Case "System.Double[]"
                Return 1

            Case "System.Double[,]"
                Return 2

            Case "System.Int32"
                Return 3

            Case "System.Int32[]"
                Return 4

            Case "System.Int32[,]"
                Return 5

            Case "System.Int64"
                Return 6

            Case "System.Int64[]"
                Return 7

            Case "System.Int64[,]"
                Return 8

            Case "System.Single"
                Return 9

            Case "System.Single[]"
                Return 10

            Case "System.Single[,]"
                Return 11

            Case "System.String"
                Return 20

            Case "System.String[]"
                Return 21

            Case Else
                Return &HFF
        End Select
    End Function

    ''' <summary>
    ''' Returns the first public method of that name in GetMethods order, so with overloads the one
    ''' chosen depends on that order.
    ''' </summary>
    Private Function AsmGetMethod(ByRef obj As Type, ByRef name As String) As MethodInfo
        For Each m As MethodInfo In obj.GetMethods
            If m.Name.CompareTo(name) = 0 Then Return m
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The page size comes from the first bitmap, with zero margins, so an empty vecImg throws
    ''' before the file is created and returns False. Any failure closes the output stream and
    ''' returns False.
    ''' </summary>
    Public Function SaveImageToPDF(ByRef vecImg As ArrayList, ByRef f As String) As Boolean
        Dim asm As Assembly = LoadAsm("itextsharp.dll")
        Dim doc As Type = asm.GetType("iTextSharp.text.Document")
        Dim rect As Type = asm.GetType("iTextSharp.text.Rectangle")
        Dim wri As Type = asm.GetType("iTextSharp.text.pdf.PdfWriter")

        Dim image As Type = asm.GetType("iTextSharp.text.Image")
        Dim d, w As Object
        Dim fsOut As FileStream = Nothing
        Dim imgW, imgH As Integer
        Try
            imgW = vecImg(0).width
            imgH = vecImg(0).height
            d = Activator.CreateInstance(doc, Activator.CreateInstance(rect, imgW, imgH), 0, 0, 0, 0)
            fsOut = New FileStream(f, FileMode.Create)
            w = AsmGetMethod(wri, "GetInstance").Invoke(Nothing, New Object() {d, fsOut})

            d.Open()

            Dim tmpImg As Object
            tmpImg = Nothing
            ' The Image.GetInstance overload that takes a single Byte[] is chosen by inspecting
            ' parameters, since a name lookup alone would be ambiguous.
            For Each mth As MethodInfo In image.GetMethods
                If mth.Name.CompareTo("GetInstance") = 0 AndAlso mth.GetParameters.Count = 1 AndAlso mth.GetParameters()(0).ParameterType.Name.CompareTo("Byte[]") = 0 Then
                    tmpImg = mth
                    Exit For
                End If
            Next
            For Each mplot As Bitmap In vecImg
                Dim fs As New MemoryStream()
                ' Each bitmap is encoded as PNG in memory, and the bytes are handed to iTextSharp.
                mplot.Save(fs, ImageFormat.Png)

                Dim img1 As Object = tmpImg.Invoke(Nothing, New Object() {fs.ToArray})
                img1.Alignment = 5
                d.Add(img1)
                fs.Dispose()

            Next

            ' The document is closed before the writer.
            d.Close()
            w.Close()
            Return True
        Catch ex As Exception
            If fsOut IsNot Nothing Then fsOut.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' No Try here, so a missing or unreadable PDF throws to the caller.
    ''' </summary>
    Public Function GetPDFPageNum(ByRef f As String) As Integer
        Dim asm As Assembly = LoadAsm("itextsharp.dll")
        Dim typePdfReader As Type = asm.GetType("iTextSharp.text.pdf.PdfReader")
        Dim pdfr As Object = Activator.CreateInstance(typePdfReader, f)
        Dim n As Integer = pdfr.NumberOfPages
        pdfr.Close()
        Return n
    End Function
End Module
