' Implements the image and matrix commands of the FormNumber form. Each method receives its
' arguments as strings and resolves them through shared lookups: GetImageFromString for images,
' GetMathIndex into Math1 for matrices, GetSymIndex into SymValue_ for symbol lists, and
' GetObjIndex into ObjVar_ for objects. It then validates the values and builds a bitmap, matrix
' or window. The result goes to ShowObject or ShowMatrix, mostly in output slot 0. Bad input is
' reported through DispContant with False, and the method returns at once without producing
' output.
Partial Public Class FormNumber
    Inherits Form
    ''' <summary>
    ''' Takes the file name from the last argument: the first element of that symbol's list if it
    ''' names a symbol, otherwise the literal text. Returns 1 after reading and -1 when the binary
    ''' read fails. Returns 0 when the dialog is cancelled (False converts to 0) or when the file
    ''' name was the only argument. Filter is ByRef, so the caller gets back the lowercased path.
    ''' </summary>
    Private Function ImportData(ByRef arry() As String, ByRef IsMatrix As Boolean, ByRef Filter As String) As Integer '从文件导入数据
        Dim filename As String
        Dim k, i As Integer
        Dim openfile As OpenFileDialog
        k = arry.Length - 1
        k = GetSymIndex(arry(k))
        If k <> -1 Then
            filename = SymValue_.Item(k).ArryValue.item(0)
        Else
            filename = arry(arry.Length - 1)
        End If

        ' A missing file is chosen through the dialog, and arry keeps all its elements. An
        ' existing file has its name element dropped, so {"a","b","x.stream"} becomes {"a","b"}
        ' before reading.
        If My.Computer.FileSystem.FileExists(filename) = False Then
            openfile = New OpenFileDialog
            openfile.Filter = Filter
            If openfile.ShowDialog = Windows.Forms.DialogResult.OK Then
                filename = openfile.FileName
            Else
                Return False
            End If
        Else
            '已输入文件名
            i = arry.Length - 2
            ' A lone argument such as {"x.txt"} gives i = -1, so nothing is read.
            If i >= 0 Then
                ReDim Preserve arry(0 To i)
            Else
                Return 0
            End If
        End If
        Filter = filename.ToLower
        ' The lowercased copy makes the ".stream" test case-insensitive. SK_Read gets arry and
        ' IsMatrix by reference. Any other extension goes to Txt_Read with the name only, and its
        ' result is not checked.
        If Filter.EndsWith(".stream") Then '读取二进制文件
            If Run_Function.SK_Read(filename, arry, IsMatrix) = False Then
                Return -1
            End If
        Else
            Run_Function.Txt_Read(filename)
        End If
        Return 1
    End Function
    ''' <summary>
    ''' Builds a grey image from weighted channels. When all three weights are blank, the
    ''' 0.299/0.587/0.114 luminance weights are used.
    ''' </summary>
    Private Sub ImageToGray(ByVal img As String, rr As String, rg As String, rb As String)
        Dim r, g, b As Single
        Dim simg As Bitmap = Nothing
        Dim bmp As Bitmap
        Dim t As Double
        Dim i As Boolean
        If GetImageFromString(img, simg) = False Then Exit Sub
        If rr = "" And rg = "" And rb = "" Then
            r = 0.299F : g = 0.587F : b = 0.114F
        Else
            ' Each weight is resolved through getSymMatrix, parsed and required to be
            ' non-negative. The weights are then normalised to sum 1, so 2,1,1 becomes
            ' 0.5,0.25,0.25.
            rr = getSymMatrix(rr) : rg = getSymMatrix(rg) : rb = getSymMatrix(rb)

            i = Double.TryParse(rr, t)
            r = t : If i = False Or r < 0 Then DispContant("第2个参数有误", False) : Exit Sub
            i = Double.TryParse(rg, t)
            g = t : If i = False Or g < 0 Then DispContant("第3个参数有误", False) : Exit Sub
            i = Double.TryParse(rb, t)
            b = t : If i = False Or b < 0 Then DispContant("第4个参数有误", False) : Exit Sub
            t = r + g + b
            ' Weights that are all zero cannot be normalised, so equal thirds are used instead.
            If t < 0.0000000000000001 Then
                r = 1 / 3
                b = 1 / 3
                g = 1 / 3
            Else
                r = r / t
                g = g / t
                b = b / t
            End If
        End If
        ' The output has the source size and is filled by ModuleFun.ImageToGray.
        bmp = New Bitmap(simg.Width, simg.Height)
        ModuleFun.ImageToGray(simg, r, g, b, bmp)
        ShowObject(bmp, 0)
    End Sub
    ''' <summary>
    ''' Returns a 1x2 matrix of [width, height].
    ''' </summary>
    Private Sub ImageSize(ByVal img As String)
        Dim simg As Bitmap = Nothing
        Dim arry(0 To 0, 0 To 1) As Double
        If GetImageFromString(img, simg) = False Then Exit Sub
        arry(0, 0) = simg.Width
        arry(0, 1) = simg.Height
        ShowMatrix(arry, 0)
    End Sub
    ''' <summary>
    ''' Builds a bitmap from channel matrices. Rows map to x and columns to y, so a 3x4 matrix gives
    ''' a bitmap 3 wide and 4 tall (height = elements / m). Color.FromArgb needs each element in
    ''' 0..255.
    ''' </summary>
    Private Sub ImageFromArgb(ByVal r As String, g As String, b As String, a As String)
        Dim r1, g1, b1, a1 As Matrix
        Dim m1, n1 As Integer
        Dim img As Bitmap
        r1 = Nothing : g1 = Nothing : b1 = Nothing : a1 = Nothing
        If GetMatrixFromVar(r, 1, r1) = False Or GetMatrixFromVar(g, 2, g1) = False Or GetMatrixFromVar(b, 3, b1) = False Then Exit Sub
        ' The g and b matrices must match r in both row count and total element count; alpha is
        ' optional.
        If r1.m <> g1.m Or r1.K1.Length <> g1.K1.Length Then DispContant("第1,2个变量维度不一致", False) : Exit Sub
        If r1.m <> b1.m Or r1.K1.Length <> b1.K1.Length Then DispContant("第2,3个变量维度不一致", False) : Exit Sub
        If a = "" Then
            a1 = Nothing
        Else
            If GetMatrixFromVar(a, 4, a1) = False Then Exit Sub
            ' Alpha is compared with b1, which by now already equals r1 in shape.
            If a1.m <> b1.m Or a1.K1.Length <> b1.K1.Length Then DispContant("第3,4个变量维度不一致", False) : Exit Sub
        End If
        m1 = r1.m
        n1 = r1.K1.Length \ m1
        img = New Bitmap(m1, n1)
        m1 -= 1 : n1 -= 1
        ' Without alpha, the three-argument FromArgb gives fully opaque pixels.
        If a1 Is Nothing Then
            For i = 0 To m1
                For j = 0 To n1
                    img.SetPixel(i, j, Color.FromArgb(r1.K1(i, j), g1.K1(i, j), b1.K1(i, j)))
                Next
            Next
        Else
            For i = 0 To m1
                For j = 0 To n1
                    img.SetPixel(i, j, Color.FromArgb(a1.K1(i, j), r1.K1(i, j), g1.K1(i, j), b1.K1(i, j)))

                Next
            Next
        End If


        ShowObject(img, 0)
    End Sub
    ''' <summary>
    ''' Splits an image into channel matrices sized width by height, with row index = x. R always
    ''' goes to slot 0. G, B and A are computed only when Names holds more than 1, 2 or 3 entries,
    ''' so fewer requested outputs skip the remaining loops.
    ''' </summary>
    Private Sub ImageToArgb(ByVal img As String)
        Dim bmp As Bitmap = Nothing
        Dim m, n As Integer
        Dim arry(0 To 0, 0 To 0) As Double
        If GetImageFromString(img, bmp) = False Then Exit Sub
        m = bmp.Width - 1
        n = bmp.Height - 1

        ReDim arry(0 To m, 0 To n)
        For i = 0 To m
            For j = 0 To n
                arry(i, j) = bmp.GetPixel(i, j).R
            Next
        Next
        ShowMatrix(arry, 0)
        If Names.Length > 1 Then
            ' ReDim without Preserve makes a fresh array for each channel, so the array already
            ' passed to ShowMatrix is not refilled.
            ReDim arry(0 To m, 0 To n)
            For i = 0 To m
                For j = 0 To n
                    arry(i, j) = bmp.GetPixel(i, j).G
                Next
            Next
            ShowMatrix(arry, 1)
        Else
            Exit Sub
        End If
        If Names.Length > 2 Then
            ReDim arry(0 To m, 0 To n)
            For i = 0 To m
                For j = 0 To n
                    arry(i, j) = bmp.GetPixel(i, j).B
                Next
            Next
            ShowMatrix(arry, 2)
        Else
            Exit Sub
        End If
        If Names.Length > 3 Then
            ReDim arry(0 To m, 0 To n)
            For i = 0 To m
                For j = 0 To n
                    arry(i, j) = bmp.GetPixel(i, j).A
                Next
            Next
            ShowMatrix(arry, 3)
        End If
    End Sub
    ''' <summary>
    ''' Has two modes. If w names an object variable, that object is treated as a form and the image
    ''' goes into its first PictureBox. Otherwise a new window is sized from w and h (default
    ''' 800x600), registered through ShowObject, and shown.
    ''' </summary>
    Private Sub ImageShow(ByVal img As String, w As String, h As String)
        Dim simg As Bitmap = Nothing
        Dim i As Integer
        Dim w0, h0 As Integer
        Dim sform As Form
        Dim PicBoxObj As PictureBox
        If GetImageFromString(img, simg) = False Then Exit Sub
        i = GetObjIndex(w)
        sform = Nothing : PicBoxObj = Nothing
        If i <> -1 Then
            Try
                sform = ObjVar_(i).Value
                i = -1
                ' Anything that is not a form or has no PictureBox ends with i = -1 and an error.
                For Each obj In sform.Controls
                    If obj.GetType.ToString.EndsWith("PictureBox") Then
                        PicBoxObj = obj
                        i = 0
                        Exit For
                    End If
                Next
            Catch ex As Exception
                i = -1
            End Try
            If i = -1 Then
                DispContant("第2个参数有误", False) : Exit Sub
            End If
        Else
            w = getSymMatrix(w)
            h = getSymMatrix(h)
            w0 = 800 : h0 = 600
            If w <> "" Then Integer.TryParse(w, w0)
            If h <> "" Then Integer.TryParse(h, h0)
            ' For images 50–2000 wide or 50–1000 tall, the requested size is capped at the image
            ' size.
            If simg.Width > 50 And simg.Width < 2000 Then If w0 > simg.Width Then w0 = simg.Width
            If simg.Height > 50 And simg.Height < 1000 Then If h0 > simg.Height Then h0 = simg.Height

            ' The width is recomputed from the height to keep the aspect ratio, less 48. For
            ' example, a 1600x900 image with h0 = 600 gives 1600*600/900 - 48 = 1018.67, which
            ' rounds to 1019.
            w0 = (simg.Width * h0) / simg.Height - 48
            ' Both dimensions are clamped to at least 100.
            If w0 < 100 Then w0 = 100
            If h0 < 100 Then h0 = 100

            sform = New Form : sform.Width = w0 : sform.Height = h0 : sform.Icon = Me.Icon
            PicBoxObj = New PictureBox : PicBoxObj.Dock = DockStyle.Fill
            ' Zoom scales the image to fit when it reaches the window size in either dimension.
            ' Otherwise Normal draws it at actual size from the top-left.
            If simg.Width >= w0 Or simg.Height >= h0 Then
                PicBoxObj.SizeMode = PictureBoxSizeMode.Zoom
            Else
                PicBoxObj.SizeMode = PictureBoxSizeMode.Normal
            End If
            sform.Controls.Add(PicBoxObj)
            sform.StartPosition = FormStartPosition.CenterScreen
            ShowObject(sform, 0)
        End If
        ' Both branches arrive here with sform and PicBoxObj set.
        PicBoxObj.Image = simg
        sform.Show()
        sform.Focus()
    End Sub
    ''' <summary>
    ''' Draws region r2 of dstimg into a copy of srcimg at region r1, and returns the copy. Each
    ''' region is a 4-element matrix x1,y1,x2,y2 whose corners may be in any order.
    ''' </summary>
    Private Sub ImagePaste(ByVal srcimg As String, dstimg As String, r1 As String, r2 As String)
        Dim simg, dimg As Bitmap
        Dim rr As Func(Of String, Integer())
        Dim rct1, rct2 As Integer()
        Dim img As Bitmap
        Dim g1 As Graphics
        simg = Nothing : dimg = Nothing
        If GetImageFromString(srcimg, simg) = False Or GetImageFromString(dstimg, dimg) = False Then Exit Sub
        ' Orders the corners, so [10,40,2,5] becomes [2,5,10,40]. Returns Nothing for a missing
        ' matrix, a matrix without 4 elements, or a region of zero width or height. Double values
        ' are rounded into Integer.
        rr = Function(x As String) As Integer()
                 Dim k2 As Integer
                 Dim t1() As Double
                 Dim rct() As Integer
                 k2 = GetMathIndex(x)
                 If k2 = -1 OrElse Math1(k2).K1.Length <> 4 Then DispContant("参数" & x & "有误", False) : Return Nothing
                 t1 = ModuleFun.CopyArry2DTo1D(Math1(k2).K1)
                 ReDim rct(0 To 3)
                 If t1(2) > t1(0) Then
                     rct(0) = t1(0) : rct(2) = t1(2)
                 Else
                     rct(0) = t1(2) : rct(2) = t1(0)
                 End If
                 If t1(3) > t1(1) Then
                     rct(1) = t1(1) : rct(3) = t1(3)
                 Else
                     rct(1) = t1(3) : rct(3) = t1(1)
                 End If
                 If rct(3) = rct(1) Or rct(0) = rct(2) Then DispContant("参数" & x & "有误", False) : Return Nothing
                 Return rct
             End Function
        rct1 = rr.Invoke(r1) : rct2 = rr.Invoke(r2)
        If rct1 Is Nothing Or rct2 Is Nothing Then Exit Sub
        ' Equal sizes make DrawImage copy pixels one-to-one, without scaling.
        If (rct1(3) - rct1(1) <> rct2(3) - rct2(1)) Or (rct1(2) - rct1(0) <> rct2(2) - rct2(0)) Then DispContant("3,4个参数粘贴区域大小不一致", False) : Exit Sub
        ' Copying simg leaves the source image unchanged.
        img = New Bitmap(simg)
        g1 = Graphics.FromImage(img)
        SetHQForGraph(g1)

        g1.DrawImage(dimg, New Rectangle(rct1(0), rct1(1), rct1(2) - rct1(0), rct1(3) - rct1(1)), New Rectangle(rct2(0), rct2(1), rct2(2) - rct2(0), rct2(3) - rct2(1)), GraphicsUnit.Pixel)
        g1.Dispose()
        ShowObject(img, 0)

    End Sub
    ''' <summary>
    ''' Crops a region; a blank r means the whole image. For example, r = [50,80,10,20] is reordered
    ''' to x 10..50 and y 20..80, giving a 40x60 result.
    ''' </summary>
    Private Sub ImageCopy(ByVal img As String, r As String)
        Dim simg As Bitmap = Nothing
        Dim ii, i As Integer
        Dim rr() As Double
        Dim x1, y1, x2, y2, w2, h2 As Integer
        Dim dimg As Bitmap
        Dim g1 As Graphics
        If GetImageFromString(img, simg) = False Then Exit Sub
        If r = "" Then
            x1 = 0
            y1 = 0
            x2 = simg.Width
            y2 = simg.Height
        Else
            ii = GetMathIndex(r) '获取矩阵传入参数
            If ii = -1 OrElse Math1(ii).K1.Length <> 4 Then DispContant("第2个变量有误", False) : Exit Sub
            rr = ModuleFun.CopyArry2DTo1D(Math1(ii).K1)
            x1 = rr(0)
            y1 = rr(1)
            x2 = rr(2)
            y2 = rr(3)
        End If
        If x1 > x2 Then
            i = x1 : x1 = x2 : x2 = i
        End If
        If y1 > y2 Then
            i = y1 : y1 = y2 : y2 = i
        End If
        w2 = x2 - x1 : h2 = y2 - y1
        ' Rejects zero-size regions and regions entirely outside the image. A partly overlapping
        ' region is accepted, and only its overlap is drawn.
        If w2 = 0 Or h2 = 0 Or x1 >= simg.Width Or x2 <= 0 Or y1 >= simg.Height Or y2 <= 0 Then DispContant("第2个参数范围有误", False) : Exit Sub
        dimg = New Bitmap(w2, h2)
        g1 = Graphics.FromImage(dimg)
        SetHQForGraph(g1)
        g1.DrawImage(simg, New Rectangle(0, 0, w2, h2), New Rectangle(x1, y1, w2, h2), GraphicsUnit.Pixel)
        g1.Save()
        g1.Dispose()
        ShowObject(dimg, 0)

    End Sub
    ''' <summary>
    ''' Blank x and y default to 0. Blank width and height default to 10000000, which is passed on
    ''' to Run_Function.ImageCaptureScreen. A Nothing result is reported as a failure.
    ''' </summary>
    Private Sub ImageCaptureScreen(ByVal x0 As String, y0 As String, w0 As String, h0 As String)
        Dim x1, y1, w1, h1 As Integer
        Dim bmp As Bitmap
        x0 = getSymMatrix(x0) : y0 = getSymMatrix(y0) : h0 = getSymMatrix(h0) : w0 = getSymMatrix(w0)

        If x0 = "" Then
            x1 = 0
        Else
            If Integer.TryParse(x0, x1) = False Then
                DispContant("第1个参数有误", False)
                Exit Sub
            End If
        End If
        If y0 = "" Then
            y1 = 0
        Else
            If Integer.TryParse(y0, y1) = False Then
                DispContant("第2个参数有误", False)
                Exit Sub
            End If
        End If
        If w0 = "" Then
            w1 = 10000000
        Else
            If Integer.TryParse(w0, w1) = False Then
                DispContant("第3个参数有误", False)
                Exit Sub
            End If
        End If
        If h0 = "" Then
            h1 = 10000000
        Else
            If Integer.TryParse(h0, h1) = False Then
                DispContant("第4个参数有误", False)
                Exit Sub
            End If
        End If
        bmp = Run_Function.ImageCaptureScreen(x1, y1, w1, h1)
        If bmp Is Nothing Then
            DispContant("截图失败,请检查参数", False)
        Else
            ShowObject(bmp, 0)
        End If
    End Sub
    ''' <summary>
    ''' n1 is the level count passed to Run_Function.ImageHistEqu, defaulting to 255 and accepted
    ''' only in 1..100000. The result is written into a fresh bitmap of the same size.
    ''' </summary>
    Private Sub ImageHistEqu(ByVal img As String, ByVal n As String)
        Dim bmp As Bitmap = Nothing
        Dim n1 As Integer
        If GetImageFromString(img, bmp) = False Then Exit Sub
        n1 = 255
        If n <> "" Then
            n = getSymMatrix(n)
            If Integer.TryParse(n, n1) = False Or n1 < 1 Or n1 > 100000 Then DispContant("第2个参数有误", False) : Exit Sub
        End If
        Dim dst As Bitmap = New Bitmap(bmp.Width, bmp.Height)
        Run_Function.ImageHistEqu(bmp, dst, n1)
        ShowObject(dst, 0)
    End Sub
    ''' <summary>
    ''' The first argument must be a matrix variable, not an image.
    ''' </summary>
    Private Sub ImageHistCount(ByVal imag As String, ByVal n0 As String)
        Dim k As Integer
        Dim n1 As Integer
        Dim arry(0 To 0, 0 To 0) As Double
        k = GetMathIndex(imag)
        n1 = 255
        If k = -1 Then DispContant("第1个参数必须为矩阵变量", False) : Exit Sub
        If n0 <> "" Then
            n0 = getSymMatrix(n0)
            Integer.TryParse(n0, n1)
            If n1 < 0 Or n1 > 10000000 Then DispContant("第2个参数有误", False) : Exit Sub
        End If

        ' The histogram has n1 + 1 rows and one column, so the default 255 gives 256 bins, indices
        ' 0..255.
        ReDim arry(0 To n1, 0 To 0)

        Run_Function.ImageHistCount(Math1(k).K1, arry)
        ShowMatrix(arry, 0)
    End Sub
    ''' <summary>
    ''' var(0) is the GIF path: a symbol's first value, a save dialog (with a time-string default
    ''' name) when blank, or literal text. The arguments that follow form groups of image, optional
    ''' delay and optional transparency. An image may be an Image/Bitmap object variable, a matrix,
    ''' a symbol listing file paths, or a file path.
    ''' </summary>
    Private Sub ImageToGif(ByRef var() As String)
        Dim imgs As New ArrayList
        Dim fileimgs As New ArrayList
        Dim delay, Trans_clr As New ArrayList
        Dim k0, k3, k1 As Integer
        Dim objname, objname2 As String
        Dim openfiledlg As SaveFileDialog
        Dim j, i, m2 As Integer
        Dim img As Bitmap
        objname = var(0)
        k1 = GetSymIndex(objname)
        If k1 <> -1 Then
            objname = SymValue_(k1).ArryValue.Item(0)
        ElseIf objname = "" Then
            openfiledlg = New SaveFileDialog
            openfiledlg.Filter = "*.gif|*.gif"
            openfiledlg.FileName = GetTimeString()
            If openfiledlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            objname = openfiledlg.FileName
        End If
        ' Creating an empty file tests that the path is writable. A failure returns 0 through
        ' ShowMatrix as the status.
        If My.Computer.FileSystem.FileExists(objname) = False Then '不存在文件则创建
            Try
                My.Computer.FileSystem.WriteAllText(objname, "", False)
            Catch ex As Exception
                DispContant("第1个参数无效", False)
                ShowMatrix(0, 0)
                Exit Sub
            End Try
        End If
        k3 = var.Length

        j = 1
        Do While j < k3
            objname2 = var(j)
            k1 = GetObjIndex(objname2)
            If k1 <> -1 Then
                Dim obj As Object = ObjVar_(k1).Value
                objname2 = obj.GetType.ToString.ToLower
                If objname2.EndsWith("image") Or objname2.EndsWith("bitmap") Then
                    imgs.Add(obj)
                Else
                    DispContant("变量[" & var(j) & "]不是有效图形对象", False)
                    ShowMatrix(0, 0)
                    DisposeImages(fileimgs)
                    Exit Sub
                End If
            Else
                k1 = GetMathIndex(objname2)
                If k1 <> -1 Then
                    Dim m1 As Matrix = Math1(k1)
                    Dim n1 As Integer
                    ' Width comes from m and height from CInt(m1.Name). Each element is a packed
                    ' 32-bit ARGB value for the single-argument Color.FromArgb.
                    m2 = m1.m : n1 = CInt(m1.Name)
                    img = New Bitmap(m2, n1)
                    m2 -= 1 : n1 -= 1
                    For i = 0 To m2
                        For t = 0 To n1
                            img.SetPixel(i, t, Color.FromArgb(m1.K1(i, t)))
                        Next
                    Next
                    imgs.Add(img)
                Else
                    k1 = GetSymIndex(objname2)

                    Try
                        If k1 <> -1 Then
                            For Each objname2 In SymValue_(k1).ArryValue
                                img = Image.FromFile(objname2)
                                imgs.Add(img)
                                ' Images loaded from files are also kept in fileimgs so they can
                                ' be disposed at the end.
                                fileimgs.Add(img)
                            Next
                        Else
                            img = Image.FromFile(objname2)
                            imgs.Add(img)
                            fileimgs.Add(img)
                        End If
                    Catch ex As Exception
                        ' Any file that fails to load ends the command with an error naming
                        ' var(j).
                        GoTo labe1
                    End Try
                End If
            End If
            ' k0 counts the images this argument added that have no delay yet. A symbol listing 3
            ' files gives k0 = 3, so the following delay and transparency apply to all three.
            k0 = imgs.Count - delay.Count
            j += 1
            ' When the list ends right after an image, that image gets the default delay 41 and
            ' transparency 255.
            If j = k3 Then
                For i = 1 To k0
                    delay.Add(41)
                    Trans_clr.Add(255)
                Next
                GoTo label2
            End If
            ' A blank delay means 41. A matrix gives its first element, and integer text is used
            ' directly; a negative value becomes 41. Non-integer text is taken as the next image:
            ' defaults are recorded and Continue Do repeats without advancing j, so
            ' ("out.gif","a","b") handles "b" as an image.
            If var(j) = "" Then '取默认值
                For i = 1 To k0
                    delay.Add(41)
                Next
            Else
                k1 = GetMathIndex(var(j))
                If k1 <> -1 Then
                    m2 = Math1(k1).K1(0, 0)
                    If m2 < 0 Then m2 = 41
                    For i = 1 To k0
                        delay.Add(m2)
                    Next
                Else
                    If Integer.TryParse(var(j), m2) Then
                        If m2 < 0 Then m2 = 41
                        For i = 1 To k0
                            delay.Add(m2)
                        Next
                    Else
                        For i = 1 To k0
                            delay.Add(41)
                            Trans_clr.Add(255)
                        Next
                        Continue Do
                    End If
                End If
            End If
            j += 1
            If j = k3 Then
                For i = 1 To k0
                    Trans_clr.Add(255)
                Next
                GoTo label2
            End If
            ' Transparency follows the same rules, clamped to 0..255. Non-integer text again falls
            ' back to 255 and is reprocessed as an image.
            If var(j) = "" Then
                For i = 1 To k0
                    Trans_clr.Add(255)
                Next
            Else
                k1 = GetMathIndex(var(j))
                If k1 <> -1 Then
                    m2 = Math1(k1).K1(0, 0)
                    If m2 < 0 Then m2 = 0 Else If m2 > 255 Then m2 = 255
                    For i = 1 To k0
                        Trans_clr.Add(m2)
                    Next
                Else
                    If Integer.TryParse(var(j), m2) Then
                        If m2 < 0 Then m2 = 0 Else If m2 > 255 Then m2 = 255
                        For i = 1 To k0
                            Trans_clr.Add(m2)
                        Next
                    Else
                        For i = 1 To k0
                            Trans_clr.Add(255)
                        Next
                        Continue Do
                    End If
                End If
            End If
            j += 1
        Loop
label2:
        ' On every path that reaches here, delay and Trans_clr hold one entry per image in imgs,
        ' in order. ShowMatrix(1, 0) reports success.
        CreateGif(imgs, objname, delay, Trans_clr)
        DisposeImages(fileimgs)
        ShowMatrix(1, 0)
        Exit Sub
labe1:
        DispContant("变量[" & var(j) & "]不是有效图形对象", False)
        ShowMatrix(0, 0)
        DisposeImages(fileimgs)
    End Sub
    ''' <summary>
    ''' Only file-loaded images are passed in. Object-variable images and matrix-built bitmaps are
    ''' not disposed here.
    ''' </summary>
    Private Sub DisposeImages(ByVal list As ArrayList)
        For Each o As Image In list
            o.Dispose()
        Next
    End Sub
    ''' <summary>
    ''' Replaces every element that is at or below the low bound, or at or above the high bound,
    ''' with setValue, and keeps interior values. The text "inf" and "-inf" are accepted. For
    ''' example, low 0, up 10 and set -1 turn [-5,0,3,10,12] into [-1,-1,3,-1,-1].
    ''' </summary>
    Private Sub SetDataByRange(ByVal obj As String, setValue As String, Low_Value As String, Up_Value As String, name_ As String)
        Dim i3, j3, i1 As Integer
        Dim ls3, ls2, ls1, ls0 As Double
        Dim ss2 As Double(,)
        i1 = GetMathIndex(obj)
        If i1 = -1 Then DispContant("第1个参数必须是矩阵变量", False) : Exit Sub
        setValue = getSymMatrix(setValue) : Low_Value = getSymMatrix(Low_Value) : Up_Value = getSymMatrix(Up_Value)

        If Low_Value = "inf" Then
            ls1 = Double.PositiveInfinity
        ElseIf Low_Value = "-inf" Then
            ls1 = Double.NegativeInfinity
        Else
            Try
                ' Implicit string-to-Double conversion throws on non-numeric text; the Catch
                ' reports that argument as invalid.
                ls1 = Low_Value
            Catch ex As Exception
                DispContant("第3个数据参数填写有误", False) : Exit Sub
            End Try
        End If
        If Up_Value = "inf" Then
            ls0 = Double.PositiveInfinity
        ElseIf Up_Value = "-inf" Then
            ls0 = Double.NegativeInfinity
        Else
            Try
                ls0 = Up_Value
            Catch ex As Exception
                DispContant("第4个数据参数填写有误", False) : Exit Sub
            End Try
        End If
        ' Swapping reversed bounds lets either order define the same range.
        If ls1 > ls0 Then
            ls2 = ls1 : ls1 = ls0 : ls0 = ls2
        End If
        If setValue = "inf" Then
            ls2 = Double.PositiveInfinity
        ElseIf setValue = "-inf" Then
            ls2 = Double.NegativeInfinity
        Else
            Try
                ls2 = setValue
            Catch ex As Exception
                DispContant("第2个数据参数填写有误", False) : Exit Sub
            End Try
        End If
        i3 = Math1(i1).m - 1
        ' The column count is the total element count divided by the row count m.
        j3 = Math1(i1).K1.Length \ Math1(i1).m - 1
        ReDim ss2(0 To i3, 0 To j3)
        For i = 0 To i3
            For j = 0 To j3
                ls3 = Math1(i1).K1(i, j)
                If ls3 <= ls1 Or ls3 >= ls0 Then
                    ss2(i, j) = ls2
                Else
                    ss2(i, j) = ls3
                End If

            Next
        Next
        ' The result is stored under the name given in name_ rather than a numbered slot.
        ShowMatrix(ss2, name_)
    End Sub

End Class
