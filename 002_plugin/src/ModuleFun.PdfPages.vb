' Page-level PDF editing helpers (extracting a page range, removing pages, inserting one PDF into
' another), a regex-based batch file renamer, and two integer-grid image routines. Each PDF
' function loads iTextSharp at runtime and reaches its PdfReader, Document and PdfCopy types by
' full name, so member calls on those objects are resolved late at runtime. The copy sequence is
' the same in each function: open a reader on the source, bind a PdfCopy to a new Document and an
' output FileStream, and open the document. Then, for each page, set the page size with rotation,
' start a new page and add the imported page. Finally, close the document and the readers.
' ImageFilter slides a square kernel over a grid, and ImageTrace flood-fills out from a seed pixel
' across pixels at or above a threshold.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Reflection
Partial Public Module ModuleFun
    Public Function ExtractPDFInRange(ByRef srcPdf As String, ByRef newPdf As String,
        ByVal startIndex As Integer, ByVal endindex As Integer) As Boolean
        Dim asm As Reflection.Assembly = LoadAsm("itextsharp.dll")

        ' The types are looked up by their full iTextSharp names in the assembly returned by
        ' LoadAsm.
        Dim tPdfReader As Type = asm.GetType("iTextSharp.text.pdf.PdfReader")
        Dim tDocument As Type = asm.GetType("iTextSharp.text.Document")
        Dim tPdfCopy As Type = asm.GetType("iTextSharp.text.pdf.PdfCopy")

        Dim pdfReader As Object = Nothing
        Dim document As Object = Nothing
        Dim writer As Object = Nothing
        Try
            pdfReader = Activator.CreateInstance(tPdfReader, New Object() {srcPdf})
            Dim pdfNum As Integer = CInt(pdfReader.NumberOfPages)
            ' The range is clamped to the file before anything is written. For a 10-page file,
            ' 3..50 becomes 3..10 and 0..4 becomes 1..4. The range 8..5 returns False before the
            ' FileStream exists, so no output file is created.
            If (pdfNum <= endindex) Then
                endindex = pdfNum
            End If
            If (startIndex < 1) Then
                startIndex = 1
            End If
            If (startIndex > endindex) Then
                pdfReader.Close()
                Return False
            End If
            document = Activator.CreateInstance(tDocument)
            ' FileMode.Create makes a new file or truncates an existing newPdf.
            writer = Activator.CreateInstance(tPdfCopy, New Object() {document, New FileStream(newPdf, FileMode.Create)})
            document.Open()
            Dim k As Integer
            For k = startIndex To endindex
                ' The size is set before NewPage so each copied page keeps its own size and
                ' rotation instead of the previous page's.
                document.SetPageSize(pdfReader.GetPageSizeWithRotation(k))
                document.NewPage()
                writer.AddPage(writer.GetImportedPage(pdfReader, k))
            Next
            document.Close()
            pdfReader.Close()
            Return True
        Catch e As Exception
            ' The reader is created before the document, so a non-Nothing document means pdfReader
            ' is also set.
            If IsNothing(document) = False Then
                document.Close()
                pdfReader.Close()
            ElseIf IsNothing(pdfReader) = False Then
                pdfReader.Close()
            End If
            Return False
        End Try
    End Function

    '输入pdf文件名称和删除的序号，返回删除后的文件名称，src和dst可以为同一名称，src pdf被删除的序号可以不是从1开始的
    Public Function RemovePDF(ByVal src As String, ByVal dst As String, ByRef removeIndex() As Double) As Boolean
        Dim asm As Reflection.Assembly = LoadAsm("itextsharp.dll")

        Dim tPdfReader As Type = asm.GetType("iTextSharp.text.pdf.PdfReader")
        Dim tDocument As Type = asm.GetType("iTextSharp.text.Document")
        Dim tPdfCopy As Type = asm.GetType("iTextSharp.text.pdf.PdfCopy")

        Dim pdfReader As Object = Nothing
        Try
            pdfReader = Activator.CreateInstance(tPdfReader, New Object() {src})
        Catch ex As Exception
            Return False
        End Try

        ' The page count is read through explicit reflection here, while later calls in this
        ' function use late binding.
        Dim numberOfPages As Integer = CInt(tPdfReader.GetProperty("NumberOfPages").GetValue(pdfReader, Nothing))
        If numberOfPages = 0 Then
            tPdfReader.GetMethod("Close").Invoke(pdfReader, Nothing)
            Return False
        End If

        ' The array is resized to numberOfPages + 1 so page numbers index it directly as 1..n.
        ' Slot 0 absorbs a 0 in removeIndex and is never read afterwards.
        Dim boolnum(0) As Boolean
        ReDim boolnum(numberOfPages)

        For Each d As Double In removeIndex
            ' CInt rounds to the nearest even integer, so 2.5 marks page 2 and 3.5 marks page 4.
            ' Out-of-range values are ignored, and duplicates just set the same flag again.
            Dim dd As Integer = CInt(d)
            If dd <= numberOfPages And dd >= 0 Then
                boolnum(dd) = True
            End If
        Next

        ' If every page is marked for removal, nothing would be copied, so the function returns
        ' False without creating dst. For example, a 3-page file with removeIndex {1,2,3} gives
        ' False.
        Dim noCopy As Boolean = True
        For k As Integer = 1 To numberOfPages
            If boolnum(k) = False Then
                noCopy = False
                Exit For
            End If
        Next

        If noCopy = True Then
            tPdfReader.GetMethod("Close").Invoke(pdfReader, Nothing)
            Return False
        End If

        Dim document As Object = Nothing
        document = Activator.CreateInstance(tDocument)

        '使用流复制内容
        Dim writer As Object = Nothing
        Try
            writer = Activator.CreateInstance(tPdfCopy, New Object() {document, New FileStream(dst, FileMode.Create)})
        Catch ex As Exception
            pdfReader.Close()
            Return False
        End Try

        document.Open()

        Dim i As Object
        ' Only pages whose flag is still False are copied, in their original order.
        For i = 1 To pdfReader.NumberOfPages
            If boolnum(i) = False Then
                document.SetPageSize(pdfReader.GetPageSizeWithRotation(i))
                document.NewPage()
                writer.AddPage(writer.GetImportedPage(pdfReader, i))
            End If
        Next

        document.Close()
        writer.Close()
        pdfReader.Close()
        Return True
    End Function

    'srcPdf src 1 的位置插入dstpdf
    Public Function InsertPDF(ByRef srcPdf As String, ByRef dstPdf As String, ByRef newPdf As String, ByVal index As Integer) As Boolean
        ' index is 1-based and counts the srcPdf pages that come before dstPdf. With a 5-page src,
        ' index 2 and a 3-page dst, the output order is src1, src2, dst1–dst3, src3–src5, which is
        ' 8 pages in all.
        If index < 1 Then Return False

        Dim asm As Reflection.Assembly = LoadAsm("itextsharp.dll")

        Dim tPdfReader As Type = asm.GetType("iTextSharp.text.pdf.PdfReader")

        Dim tDocument As Type = asm.GetType("iTextSharp.text.Document")
        Dim tPdfCopy As Type = asm.GetType("iTextSharp.text.pdf.PdfCopy")

        Dim pdfReader As Object
        Try
            pdfReader = Activator.CreateInstance(tPdfReader, New Object() {srcPdf})
        Catch ex As Exception
            Return False
        End Try

        ' An index equal to the page count is accepted and appends dstPdf at the end; a larger
        ' index returns False.
        If pdfReader.NumberOfPages < index Then
            pdfReader.Close()
            Return False
        End If

        Dim pdfReaderDst As Object
        Try
            pdfReaderDst = Activator.CreateInstance(tPdfReader, New Object() {dstPdf})
        Catch ex As Exception
            pdfReader.Close()
            Return False
        End Try

        Dim document As Object = Activator.CreateInstance(tDocument)

        '使用流复制内容
        Dim writer As Object
        Try
            writer = Activator.CreateInstance(tPdfCopy, New Object() {document, New FileStream(newPdf, FileMode.Create)})
        Catch ex As Exception
            pdfReader.Close()
            pdfReaderDst.Close()
            Return False
        End Try

        document.Open()

        Dim i As Integer
        For i = 1 To index
            document.SetPageSize(pdfReader.GetPageSizeWithRotation(i))
            document.NewPage()
            writer.AddPage(writer.GetImportedPage(pdfReader, i))
        Next

        Dim j As Object
        For j = 1 To pdfReaderDst.NumberOfPages
            document.SetPageSize(pdfReaderDst.GetPageSizeWithRotation(j))
            document.NewPage()
            writer.AddPage(writer.GetImportedPage(pdfReaderDst, j))
        Next

        Dim k As Object
        ' When index equals the page count, this loop's start exceeds its end, so it copies
        ' nothing.
        For k = index + 1 To pdfReader.NumberOfPages
            document.SetPageSize(pdfReader.GetPageSizeWithRotation(k))
            document.NewPage()
            writer.AddPage(writer.GetImportedPage(pdfReader, k))
        Next

        document.Close()
        pdfReader.Close()
        pdfReaderDst.Close()
        writer.Close()
        Return True
    End Function

    '批量修改文件名
    Public Function FileReplaceName(ByRef vecfile As ArrayList, ByRef regtxt As String, ByRef ref As String)
        Try
            ' The pattern is applied only to the name part of each path, and RenameFile takes that
            ' result as the new name in the same folder. Any exception stops the loop and returns
            ' False, while files already renamed keep their new names.
            Dim regex As Regex = New Regex(regtxt)
            For Each filepath In vecfile
                Dim info As FileInfo = My.Computer.FileSystem.GetFileInfo(filepath)
                Dim replacestr As String = regex.Replace(info.Name, ref)
                My.Computer.FileSystem.RenameFile(filepath, replacestr)
            Next
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function


    '边缘检测函数
    Private Sub ImageFilter(ByRef src As Integer(,), ByRef out As Integer(,), ByRef k As Double(,))
        Dim twz As Double
        Dim n As Integer
        ' n is the kernel side minus one. With the assignment below, a 3×3 kernel gives n = 2 and
        ' n2 = 1.
        n = k.GetLength(0) - 1
        Dim r As Integer
        Dim c As Integer
        r = src.GetLength(0)
        ' The total element count divided by the row count gives the column count.
        c = src.Length \ r
        Dim n2 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim y As Integer
        Dim x As Integer
        n2 = n / 2
        ' i runs from n2 up to the row count minus n2 plus one, so every kernel read stays inside
        ' src. For a 5×5 grid and a 3×3 kernel, i and j run 1..3, and out cells outside that span
        ' are never written.
        r = r - (n2 + 1)
        c = c - (n2 + 1)

        For i = n2 To r
            For j = n2 To c
                twz = 0
                For y = -n2 To n2
                    For x = -n2 To n2
                        twz += src(i + y, j + x) * k(y + n2, x + n2)
                    Next
                Next
                ' The weighted sum is a Double and is rounded when stored in the Integer grid.
                out(i, j) = twz
            Next
        Next

    End Sub

    '迹检索算法
    Private Sub ImageTrace(ByRef src As Integer(,), ByRef out As Integer(,), ByVal i As Integer,
        ByVal j As Integer, ByVal th As Integer)
        Dim p As Integer
        Dim q As Integer
        ' An explicit stack replaces recursion, so large connected regions cannot exhaust the call
        ' stack.
        Dim pending As New System.Collections.Generic.Stack(Of Integer())
        pending.Push(New Integer() {i, j})
        While pending.Count > 0
            Dim cur As Integer() = pending.Pop()
            i = cur(0)
            j = cur(1)
            ' A zero in out means the pixel has not been visited. It is set to 255 before the
            ' neighbours are scanned, so the trace never processes this pixel twice.
            If out((i), (j)) = 0 Then
                '本像素未被扫描
                out(i, j) = 255
                ' The pixel itself and its 8 neighbours are read at i±1 and j±1 without bounds
                ' checks, so every pixel the trace reaches must lie at least one cell inside the
                ' grid. The seed is marked whatever its own src value, and any cell already
                ' non-zero in out acts as a barrier.
                For p = -1 To 1
                    For q = -1 To 1
                        If src(i + p, j + q) >= th Then
                            pending.Push(New Integer() {i + p, j + q})
                        End If
                    Next
                Next
            End If
        End While
    End Sub
End Module
