' Shows an about dialog that stamps the executable's last write date on a label, centres itself
' over FormNumber and offers links for mail, the website, the update history, an update check and
' a support window. The update check downloads a listing page and keeps the archive links whose
' three-number version, read as year, month and day, is later than the executable's write date. It
' stores the chosen link in fields that the click handler reads back before starting an
' asynchronous download to a temp file. DownloadFileCompleted then moves that file to the path the
' user picked. The support window draws two bitmaps decoded from embedded GZip byte tables by
' CreatePayCode_Call, each overlaid with a recoloured copy of FormNumber's icon made by
' CreateIcon.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.IO.Compression

Public Class FormDescription
    ''' <summary>
    ''' downLink, IsNewM and NewMathName are the results of IsNew, which LinkLabel3_LinkClicked
    ''' reads after each call; they keep their values between clicks.
    ''' </summary>
    Private downLink As String = ""
    Private IsNewM As Boolean = False
    Private NewMathName As String = ""
    ''' <summary>
    ''' Shared by LinkLabel3_LinkClicked, which creates the client and sets both paths, and
    ''' DownloadFileCompleted, which moves the temp file at vDownFilePath_ to vNewFilePath_.
    ''' </summary>
    Private sHttpWebClinet_ As WebClient = Nothing
    Private vDownFilePath_ As String = ""
    Private vNewFilePath_ As String = ""

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            '指定启动进程是调用的应用程序和命令行参数  
            Process.Start("outlook.exe", "mailto:author@mail.example")
        Catch ex As Exception
            ' When the mail program cannot be launched, the address is copied to the clipboard
            ' instead and the message box says so.
            MessageBox.Show("邮件地址已经存在剪贴版本里了.", "author@mail.example")
            Clipboard.Clear()
            Clipboard.SetText("author@mail.example")
        End Try
    End Sub

    ''' <summary>
    ''' Opens show.html from the application directory in a resizable window that hosts a
    ''' WebBrowser, or warns and returns if the file is absent. The height is the working-area
    ''' height minus 20 when that is under 800, otherwise 830; a 768 px working area gives 748.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Dim fileD As String = FormNumber.ApplicationDirectoryName & "show.html"

        If My.Computer.FileSystem.FileExists(fileD) = False Then
            MessageBox.Show("演示文件丢失,请直接访问博客查看!")
            Return
        End If

        Dim frm As New Form, Web As New WebBrowser
        frm.Width = 940
        If My.Computer.Screen.WorkingArea.Height - 20 < 800 Then
            frm.Height = My.Computer.Screen.WorkingArea.Height - 20
        Else
            frm.Height = 830
        End If
        frm.FormBorderStyle = FormBorderStyle.Sizable
        frm.MaximizeBox = True
        frm.MinimizeBox = True
        frm.Icon = Me.Icon
        frm.StartPosition = FormStartPosition.CenterScreen
        frm.TopMost = Me.TopMost
        frm.Text = "教程演示"
        Web.Left = 0 : Web.Top = 0
        frm.Controls.Add(Web)
        Web.Dock = DockStyle.Fill
        Web.Navigate(fileD)
        frm.Show()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim frmHelp As FormHelp = New FormHelp()

        frmHelp.TopMost = TopMost
        frmHelp.BackColor = Me.BackColor
        ' FormHelp receives a relative path-like text through SetText and copies this form's
        ' TopMost and BackColor.
        frmHelp.SetText = "备用文件\更新历史"

        frmHelp.Show()
    End Sub

    ''' <summary>
    ''' Label5 gets "By " plus the executable's LastWriteTime as year/month/day, with month and day
    ''' padded by hand to two digits, so month 3 becomes "03" and day 12 stays "12".
    ''' </summary>
    Private Sub FormDescription_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim vFile As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath)

        Const emString As String = "By "
        Dim str As String
        Dim ii As Integer

        str = emString & vFile.LastWriteTime.Year.ToString & "/"
        ii = vFile.LastWriteTime.Month
        If ii < 10 Then
            str &= "0" & ii.ToString
        Else
            str &= ii.ToString
        End If
        str &= "/"
        ii = vFile.LastWriteTime.Day
        If ii < 10 Then
            str &= "0" & ii.ToString
        Else
            str &= ii.ToString
        End If
        Label5.Text = str


        ' Labels and links all take the font family of FormNumber.ContextMenuStrip11, at Label1's
        ' size; Button1 and Label7 keep their own sizes.
        Label1.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Label1.Font.Size)
        Label2.Font = Label1.Font
        Label3.Font = Label1.Font
        Label4.Font = Label1.Font
        Label5.Font = Label1.Font
        Label6.Font = Label1.Font
        LinkLabel1.Font = Label1.Font
        LinkLabel2.Font = Label1.Font
        Button1.Font = New Font(Label1.Font.FontFamily, Button1.Font.Size)
        Label7.Font = New Font(Label1.Font.FontFamily, Label7.Font.Size)

        ' Centres over FormNumber using integer division. A negative Left or Top is clamped to 0,
        ' and Top is also reset to 0 when it would lie within 200 px of the bottom of the primary
        ' screen's working area.
        Me.Left = FormNumber.Left + (FormNumber.Width - Me.Width) \ 2
        Me.Top = FormNumber.Top + (FormNumber.Height - Me.Height) \ 2
        If Me.Left < 0 Then
            Me.Left = 0
        End If
        If Me.Top < 0 Then
            Me.Top = 0
        ElseIf Me.Top > Screen.PrimaryScreen.WorkingArea.Height - 200 Then
            Me.Top = 0
        End If


        Label7.Text = FormNumber.Text
        ' Label7 repeats FormNumber's title and is centred by measuring the rendered string width;
        ' Label5 is then right-aligned with Label6's right edge.
        Label7.Left = CInt((Me.Width - Me.CreateGraphics().MeasureString(Label7.Text, Label7.Font).Width) \ 2)
        Label5.Left = Label6.Left + Label6.Width - Label5.Width

        ' TopMost is copied only after layout, so the dialog matches the main window's stacking.
        TopMost = FormNumber.TopMost
        TopLevel = True
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Try
            ' Any failure to open the site is ignored silently.
            Process.Start("www.toolsite.example")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Marks whether an archive name carries an x86 marker, an x64 marker or neither; IsNew uses it
    ''' to pick the archive for the running process.
    ''' </summary>
    Enum ProgromType_E As Byte
        X86_E = 0
        X64_E = 1
        Nothing_E = 255
    End Enum

    ''' <summary>
    ''' One candidate archive; year, month and day hold the three numbers parsed from its file name.
    ''' </summary>
    Structure SoftData
        Dim tp As ProgromType_E
        Dim name As String
        Dim link As String

        Dim year, month, day As Integer
    End Structure

    ''' <summary>
    ''' Returns True whenever the page was fetched and parsed, even if nothing newer exists, and
    ''' False on any exception; whether an update exists is reported only through IsNewM, downLink
    ''' and NewMathName. IsNewM is cleared first, so a failed call leaves it False.
    ''' </summary>
    Private Function IsNew(ByRef pro As WebProxy) As Boolean
        IsNewM = False
        Try
            Dim wUrl As String = "http://www.toolsite.example/download/"
            Dim wData As String
            Dim wClient As WebClient = New WebClient
            If (pro IsNot Nothing) Then
                wClient.Proxy = pro
            End If
            ' The whole page is read as UTF-8 text before any matching.
            Dim wStream As Stream = wClient.OpenRead(wUrl)
            wData = New StreamReader(wStream, Encoding.UTF8).ReadToEnd
            wStream.Close()
            wClient.Dispose()

            ' reg1 finds http links with no line break that end in .rar or .zip. reg2 pulls from
            ' each link a case-insensitive file name with three numbers, an optional x86 or x64
            ' marker and the extension. regVer takes the first three dot-separated numbers.
            Dim reg1 As Regex = New Regex("(?i)http:[^\n]+(\.rar|\.zip)")
            Dim reg2 As Regex = New Regex("(?i)\bmathsword\.\d+\.\d+\.\d+\.(x86\.|x64\.|)(zip|rar)")
            Dim regVer As Regex = New Regex("\d+\.\d+\.\d+")

            Dim data As Dictionary(Of String, SoftData) = New Dictionary(Of String, SoftData)()

            Dim vFile As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath)


            For Each mc As Match In reg1.Matches(wData)
                Dim vlink As String = mc.Value
                Dim vName As String = reg2.Match(vlink).Value
                ' Links without a matching file name are skipped, and for duplicate names,
                ' compared lowercased, only the first link is kept.
                If vName.Length = 0 Then Continue For
                If (Not data.ContainsKey(vName.ToLower)) Then
                    Dim vv As String() = regVer.Match(vName).Value.Split("."c)
                    Dim item As SoftData = New SoftData()
                    item.link = vlink
                    item.name = vName
                    item.year = CInt(vv(0))
                    item.month = CInt(vv(1))
                    item.day = CInt(vv(2))

                    vName = vName.ToLower()
                    If vName.IndexOf(".x86.") <> -1 Then
                        item.tp = ProgromType_E.X86_E
                    ElseIf vName.IndexOf(".x64.") <> -1 Then
                        item.tp = ProgromType_E.X64_E
                    Else
                        item.tp = ProgromType_E.Nothing_E
                    End If
                    ' Compares the version with the executable's write date field by field, and
                    ' only a strictly later version is stored. With a write date of year Y, month
                    ' 5, day 10: Y,5,11 is added, while Y,5,10 and Y,4,30 are not.
                    If (item.year > vFile.LastWriteTime.Year) Then
                        data.Add(vName, item)
                    ElseIf (item.year >= vFile.LastWriteTime.Year) Then
                        If (item.month > vFile.LastWriteTime.Month) Then
                            data.Add(vName, item)
                        ElseIf (item.month >= vFile.LastWriteTime.Month) Then
                            If (item.day > vFile.LastWriteTime.Day) Then
                                data.Add(vName, item)
                            End If
                        End If
                    End If
                End If
            Next

            ' No newer archive still counts as success, with IsNewM False. With exactly one
            ' archive, it is taken whatever its marker.
            If (data.Count = 0) Then
                IsNewM = False
                downLink = ""
                Return True
            ElseIf (data.Count = 1) Then
                Dim item As SoftData = data.ElementAt(0).Value
                downLink = item.link
                NewMathName = item.name
                IsNewM = True
                Return True
            End If

            ' An 8-byte pointer means the process runs as 64-bit.
            Dim isX64 As Boolean = (IntPtr.Size = 8)

            ' The default is the first stored entry. In the loops, an entry matching the process
            ' bitness is returned at once. An unmarked entry replaces the current choice, and a
            ' later unmarked entry replaces it again. An entry for the other bitness is chosen
            ' only when it is the default.
            Dim first As SoftData = data.ElementAt(0).Value
            downLink = first.link
            NewMathName = first.name

            IsNewM = True
            If (isX64) Then
                For Each vkv As KeyValuePair(Of String, SoftData) In data
                    If (vkv.Value.tp = ProgromType_E.X64_E) Then
                        downLink = vkv.Value.link
                        NewMathName = vkv.Value.name
                        Return True
                    ElseIf (vkv.Value.tp = ProgromType_E.Nothing_E) Then
                        downLink = vkv.Value.link
                        NewMathName = vkv.Value.name
                    End If
                Next
            Else
                For Each vkv As KeyValuePair(Of String, SoftData) In data
                    If (vkv.Value.tp = ProgromType_E.X86_E) Then
                        downLink = vkv.Value.link
                        NewMathName = vkv.Value.name
                        Return True
                    ElseIf (vkv.Value.tp = ProgromType_E.Nothing_E) Then
                        downLink = vkv.Value.link
                        NewMathName = vkv.Value.name
                    End If
                Next
            End If

            Return True
        Catch ex As Exception
            ' Network, parse or conversion errors all land here. Fields set before the error keep
            ' their values.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tries a direct connection first. If that fails and proxy.ini exists, each proxy found in it
    ''' is tried in turn, and isOK holds the result of the last one. Otherwise the user may type a
    ''' proxy, which is saved to proxy.ini only if the check then succeeds.
    ''' </summary>
    Private Sub LinkLabel3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        Dim pro As WebProxy = Nothing, strPath As String = FormNumber.ApplicationDirectoryName & "proxy.ini", isOK As Boolean = True
        ' Matches text, a colon, optional spaces and digits. After spaces are removed, "host :
        ' 8080" becomes "host:8080", which is passed to WebProxy.
        Dim reg As Regex = New Regex(".+: *\d+")
        isOK = IsNew(Nothing)
        If (My.Computer.FileSystem.FileExists(strPath) And (Not isOK)) Then
            Dim str As String = My.Computer.FileSystem.ReadAllText(strPath, Encoding.UTF8)
            If (reg.IsMatch(str)) Then
                ' pro ends as the last proxy tried, and the download below reuses it.
                For Each m As Object In reg.Matches(str)
                    Dim s As String = m.Value
                    s = s.Replace(" ", "")
                    pro = New WebProxy(s)
                    isOK = IsNew(pro)
                Next
            End If
            If (Not isOK) Then
                MessageBox.Show("无法联网")
            End If
        ElseIf (Not isOK) Then
            If (MessageBox.Show("无法联网,是否设置代理?", "无法联网", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                Dim strProxy As String = InputBoxStr("代理格式类似 10.69.140.78:8080", "代理", "", Me.Font)
                If (reg.IsMatch(strProxy)) Then
                    strProxy = reg.Match(strProxy).Value
                    strProxy = strProxy.Replace(" ", "")
                    pro = New WebProxy(strProxy)
                    isOK = IsNew(pro)
                    If (isOK) Then
                        My.Computer.FileSystem.WriteAllText(strPath, strProxy, False, Encoding.UTF8)
                    End If
                Else
                    MessageBox.Show("代理格式有误")
                End If
            End If
        End If

        If (isOK) Then
            If (IsNewM) Then
                ' Mid drops the last four characters, the ".zip" or ".rar" extension, from the
                ' displayed version name.
                If (MessageBox.Show("发现新版本[" & Mid(NewMathName, 1, NewMathName.Length - 4) & "],是否下载?", "更新", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                    Dim sfd As SaveFileDialog = New SaveFileDialog()
                    If (NewMathName.ToLower.EndsWith("rar")) Then
                        sfd.Filter = "*.rar|*.rar"
                    Else
                        sfd.Filter = "*.zip|*.zip"
                    End If
                    Dim vFile As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath)
                    ' The dialog starts in the parent of the executable's folder, or in the folder
                    ' itself when it has no parent, such as a drive root.
                    If (vFile.Directory.Parent Is Nothing) Then
                        sfd.InitialDirectory = vFile.DirectoryName
                    Else
                        sfd.InitialDirectory = vFile.Directory.Parent.FullName
                    End If
                    Dim regVer As Regex = New Regex("\.\d+\.\d+\.\d+")
                    ' The suggested file name loses its ".N.N.N" version part, so
                    ' "name.1.2.3.x64.zip" becomes "name.x64.zip".
                    sfd.FileName = regVer.Replace(NewMathName, "")
                    If (sfd.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                        vNewFilePath_ = sfd.FileName
                        Try
                            ' The download uses the proxy that worked for the check, or else the
                            ' system default proxy.
                            sHttpWebClinet_ = New WebClient
                            If (pro IsNot Nothing) Then
                                sHttpWebClinet_.Proxy = pro
                            Else
                                sHttpWebClinet_.Proxy = WebRequest.DefaultWebProxy
                            End If
                        Catch ex As Exception
                            MessageBox.Show("下载失败,请到主页下载！")
                            Return
                        End Try
                        ' Both handlers are attached before DownloadFileAsync starts, so no
                        ' progress or completion event is missed.
                        AddHandler sHttpWebClinet_.DownloadFileCompleted, New ComponentModel.AsyncCompletedEventHandler(AddressOf DownloadFileCompleted)
                        AddHandler sHttpWebClinet_.DownloadProgressChanged, New Net.DownloadProgressChangedEventHandler(AddressOf DownloadProgressChanged)
                        Try
                            ' The archive goes to a temp file first, so the chosen target is
                            ' replaced only after a completed download.
                            vDownFilePath_ = My.Computer.FileSystem.GetTempFileName()
                            ProgressBar_down.Visible = True
                            sHttpWebClinet_.DownloadFileAsync(New Uri(downLink), vDownFilePath_)
                        Catch ex As Exception
                            ProgressBar_down.Visible = False
                            MessageBox.Show("下载失败,请到主页下载！")
                        End Try
                    End If
                End If
            Else
                MessageBox.Show("当前已经是最新版本")
            End If
        End If
    End Sub

    Private Sub DownloadProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs)
        ' ProgressPercentage runs from 0 to 100, which fits the progress bar's default range.
        ProgressBar_down.Value = e.ProgressPercentage
    End Sub
    Private Sub DownloadFileCompleted(sender As Object, e As ComponentModel.AsyncCompletedEventArgs)
        ProgressBar_down.Visible = False
        ' An error, a cancellation or a missing temp file counts as failure. Otherwise an existing
        ' target is deleted before the move, because MoveFile would not overwrite it.
        If (e.Error IsNot Nothing OrElse e.Cancelled OrElse (My.Computer.FileSystem.FileExists(vDownFilePath_) = False)) Then
            MessageBox.Show("下载出错", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            If (My.Computer.FileSystem.FileExists(vNewFilePath_)) Then
                My.Computer.FileSystem.DeleteFile(vNewFilePath_)
            End If
            My.Computer.FileSystem.MoveFile(vDownFilePath_, vNewFilePath_)
            If (MessageBox.Show("下载成功,是否打开下载文件所在目录?", "成功", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                ' ModuleFun.GotoFileAndSelectFile is handed the final path of the downloaded
                ' archive.
                ModuleFun.GotoFileAndSelectFile(vNewFilePath_)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws both images on a 500x300 white canvas, centred horizontally at x 120 and x 380 and
    ''' raised 16 px from vertical centre, each with a caption centred 6 px below it and a line of
    ''' text at (36,10), then shows it in a fixed-size window.
    ''' </summary>
    Private Sub CreatePayCode()
        Dim frm As Form = New Form(), pic As PictureBox = New PictureBox(), sf As StringFormat
        frm.Text = "支持"
        frm.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        frm.MaximizeBox = False
        frm.Controls.Add(pic)

        Dim bit As Bitmap = New Bitmap(500, 300)
        Dim g As Graphics = Graphics.FromImage(bit)
        g.Clear(Color.White)
        ModuleFun.SetHQForGraph(g)

        Dim code As Bitmap = CreatePayCode(True)
        sf = New StringFormat()
        sf.Alignment = StringAlignment.Center
        ' Both images are 165 px square, so x = 120 - 82.5 and y = 67.5 - 16. Converting to
        ' Integer rounds half to even, giving x 38 and y 52.
        Dim x As Integer = 120 - code.Width / 2, y As Integer = (300 - code.Height) / 2 - 16
        g.DrawImage(code, x, y)
        g.DrawString("微信", Label1.Font, Brushes.Black, CSng(x + code.Width / 2), y + code.Height + 6, sf)

        code = CreatePayCode(False)
        x = 380 - code.Width / 2
        y = (300 - code.Height) / 2 - 16
        g.DrawImage(code, x, y)
        g.DrawString("支付宝", Label1.Font, Brushes.Black, CSng(x + code.Width / 2), y + code.Height + 6, sf)

        sf.Alignment = StringAlignment.Near
        g.DrawString("如果您喜欢本软件,感谢您进行支持！", Label1.Font, Brushes.Black, 36, 10, sf)

        frm.Width = 500
        frm.Height = 300
        pic.Width = 500
        pic.Height = 300

        pic.Image = bit
        frm.Icon = FormNumber.Icon
        frm.TopMost = FormNumber.TopMost
        frm.StartPosition = FormStartPosition.CenterScreen
        frm.Show()
    End Sub

    ''' <summary>
    ''' The first branch decodes table b as a 37-cell grid, 185 px, and scales it down to 165 px.
    ''' The second decodes bb as a 33-cell grid, already 165 px. In both, the 25 px icon is drawn at
    ''' 70,70, which is 82.5 minus 12.5, so it sits exactly in the centre.
    ''' </summary>
    Private Function CreatePayCode(ByVal IsWebChat) As Bitmap
        Dim b As Byte() = {&H1F, &H8B, &H8, &H0, &H0, &H0, &H0, &H0, &H4, &H0, &H4D, &H51, &H47, &H82, &HC3, &H20, &HC, &HC4,
        &H71, &H9, &H98, &HE2, &H5E, &H82, &HB1, &H3, &H98, &HFF, &HBF, &H71, &H47, &H38, &H87, &HBD, &H81, &H34,
        &H9A, &H22, &H49, &HA5, &H4D, &H3F, &H8C, &HD3, &HBC, &H5B, &H87, &HE7, &H34, &H6F, &HFB, &HE7, &HE0, &HC2,
        &H74, &HFD, &HBC, &HAC, &H87, &H13, &HAD, &H54, &HDD, &H38, &HAF, &HA8, &H5A, &HC7, &H85, &HEE, &H80, &H5D,
        &H8, &HE2, &H78, &HAB, &H31, &HB5, &HAC, &HDB, &HC7, &HF2, &H56, &H99, &H1E, &H20, &H50, &H88, &H16, &HFD,
        &HDD, &HB2, &HB2, &H41, &H91, &HD0, &HD3, &H8C, &HC1, &HF3, &HEB, &H23, &H7B, &H95, &H55, &HCD, &H33, &H5F,
        &H3F, &H4E, &H98, &HDB, &HF, &H77, &H5E, &HDF, &H78, &HB3, &HAA, &H69, &HD, &H64, &HAD, &H8F, &H77, &HCA,
        &HA8, &H77, &HD6, &H1F, &HC6, &HED, &H73, &H0, &H11, &H62, &H62, &HC5, &HAB, &HAA, &H9B, &H77, &H2B, &HB3,
        &HD5, &HAF, &HF, &HAC, &HAC, &H85, &H3C, &H7D, &H88, &HE8, &H94, &HD4, &H2, &HEF, &H66, &H8F, &HEB, &H4E,
        &H79, &H5C, &H6E, &H67, &HB8, &H53, &H51, &H37, &H5C, &HC8, &HEC, &HFC, &HBC, &H7C, &H48, &HD5, &H9B, &H3C,
        &H81, &HF4, &H2, &H43, &H2, &H65, &H43, &H5, &HFC, &HDD, &H15, &H12, &H83, &H39, &H5, &HA, &H9F, &HC0, &HC6,
        &HA5, &H86, &H34, &HA1, &H18, &HF1, &H9, &H42, &H59, &HB2, &HEB, &HEF, &HF4, &H2A, &H49, &H4E, &HEE, &H54,
        &H20, &HA2, &H82, &H42, &HA9, &H69, &HD9, &H1F, &HB3, &H8C, &H68, &H5B, &HA9, &H91, &H1C, &H11, &H6D, &HF6,
        &H7F, &H53, &H22, &H4, &H47, &HF1, &H59, &H58, &HA6, &HA, &H5, &H39, &HE7, &HDD, &HF0, &H6C, &HF7, &H70, &H29,
        &H87, &H11, &H52, &H9B, &HD5, &H9E, &H21, &HE2, &H43, &HFE, &HD5, &HB0, &HAC, &HCF, &HAA, &H10, &HF7, &H4E,
        &H58, &HBB, &H19, &HF2, &H41, &H1C, &HEC, &H81, &HD4, &HD0, &H79, &HB2, &H19, &H1F, &HA4, &HEA, &H97, &HD5,
        &HC1, &HA4, &HC0, &H51, &H67, &H58, &HFA, &H37, &H26, &H75, &HF7, &HDC, &HB, &HC0, &H98, &H70, &H85, &HFD,
        &H88, &H42, &H69, &HEC, &HF3, &H27, &H4F, &HD0, &H44, &H82, &H86, &HE, &HF4, &H93, &HC4, &HE8, &H1F, &H76,
        &HF9, &H6D, &H26, &H22, &H2, &H0, &H0}
        Dim bb As Byte() = {&H1F, &H8B, &H8, &H0, &H0, &H0, &H0, &H0, &H4, &H0, &H35, &H90, &H5B, &HA2, &H84, &H20, &HC, &H43, &H15,
                            &H5F, &H55, &H14, &H1, &H41, &H1C, &H54, &H60, &HFF, &HAB, &H9C, &H94, &HB9, &HF7, &H4B, &H69, &H42,
                            &H7A, &H88, &HDC, &HB4, &H39, &HFC, &H19, &HAE, &H79, &H91, &HAB, &HB2, &HCE, &HD3, &HB2, &H1F, &H2E,
                            &HD0, &HBC, &HAC, &H9B, &H32, &HF5, &HAB, &HB4, &HF1, &HE7, &H65, &H9C, &HF, &HC4, &H7, &HEB, &HCE,
                            &H6A, &HDE, &H30, &H3F, &HAE, &HA6, &H15, &HC3, &H38, &H41, &HD8, &H11, &HF3, &H79, &HDE, &H24, &H7A,
                            &H82, &HC8, &H19, &HD7, &HA7, &H88, &H91, &H9D, &HDA, &HD8, &HC3, &H21, &HE2, &H86, &HDC, &H88, &H6E,
                            &H98, &H24, &HEE, &H3A, &H5E, &HFA, &HA4, &H5C, &H9A, &HE, &H1, &H75, &HB, &HBB, &HC2, &H27, &HDE,
                            &H6F, &HCA, &HED, &H30, &H2D, &H72, &HFB, &H3B, &H66, &H2C, &HE9, &H47, &H9A, &HD7, &H7A, &H27, &H22,
                            &H5, &H93, &H6E, &H0, &H1A, &H42, &H61, &HC0, &H0, &H6, &HA4, &HF0, &H32, &H17, &HDF, &H2C, &H26, &H70,
                            &H4B, &HE7, &H21, &HFE, &H34, &H10, &HCE, &HD2, &H83, &HE8, &H7E, &H44, &HD7, &H93, &H64, &HBA, &H88,
                            &HD5, &HAD, &HE8, &H46, &H3C, &H74, &H3F, &HCE, &H10, &H11, &HA, &H6D, &HA8, &H57, &H57, &H65, &H6C,
                            &HE5, &H7B, &H73, &HC1, &HC, &HBB, &H81, &HBC, &H6B, &HCB, &H4D, &HC5, &HA, &HDD, &HFE, &H8C, &H68,
                            &H23, &HA6, &HC2, &H34, &H23, &H21, &HA7, &H2, &H32, &H51, &HA1, &H15, &HF6, &H93, &H1F, &H48, &H52,
                            &H71, &H77, &HE0, &H4E, &HA4, &H76, &HEB, &H6A, &H28, &H44, &HF7, &HF, &H9F, &HCB, &HBC, &H6C, &HDA,
                            &HFA, &H8B, &H5F, &HCE, &HE5, &H19, &H1B, &HEE, &H27, &H15, &H42, &HC7, &H1A, &H64, &HDC, &H1B, &HFF,
                            &HA3, &H61, &H54, &H1F, &H9F, &HFC, &H5, &H53, &H46, &H6C, &H20, &HB4, &H1, &H0, &H0}
        Dim ret As Bitmap

        If (IsWebChat) Then
            Dim bpcall As Bitmap = CreatePayCode_Call(b, 37, 7)
            Dim bpIcon As Bitmap = CreateIcon(25, False)
            Dim bitWeb As Bitmap = New Bitmap(165, 165), gr As Graphics = Graphics.FromImage(bitWeb)
            ModuleFun.SetHQForGraph(gr)
            gr.DrawImage(bpcall, New Rectangle(0, 0, 165, 165), 0, 0, bpcall.Width, bpcall.Height, GraphicsUnit.Pixel)
            Dim left As Integer = 25 * 3 - 5
            gr.DrawImage(bpIcon, left, left)
            ret = bitWeb
        Else
            Dim bpIcon As Bitmap = CreateIcon(25, True)
            Dim bpcall As Bitmap = CreatePayCode_Call(bb, 33, 7)
            Dim gr As Graphics = Graphics.FromImage(bpcall), left As Integer = 25 * 3 - 5
            ModuleFun.SetHQForGraph(gr)
            gr.DrawImage(bpIcon, left, left)
            ret = bpcall
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Scales FormNumber's icon to n by n pixels, falling back to saving the icon to a stream and
    ''' reloading it. If both fail, a blank bitmap is returned.
    ''' </summary>
    Private Function CreateIcon(ByVal n As Integer, ByVal isZhifuBao As Boolean) As Bitmap
        Dim icon As Bitmap = New Bitmap(n, n), bit As Bitmap = Nothing
        Dim c As Color, cc As Color = Color.FromArgb(&H0, &H8F, &HFF), i, j As Integer
        Try
            bit = FormNumber.Icon.ToBitmap()
        Catch ex As Exception

        End Try
        If (bit Is Nothing) Then
            Try
                Dim mm As System.IO.MemoryStream = New System.IO.MemoryStream()
                FormNumber.Icon.Save(mm)
                bit = Image.FromStream(mm)
                mm.Close()
            Catch ex As Exception
                Return icon
            End Try
        End If

        Dim g As Graphics = Graphics.FromImage(icon)
        ModuleFun.SetHQForGraph(g)

        g.DrawImage(bit, New Rectangle(0, 0, n, n), 0, 0, bit.Width, bit.Height, GraphicsUnit.Pixel)

        ' Pixels whose R, G and B are all equal, such as white, black and greys, are kept. Every
        ' other pixel becomes one colour per column. With isZhifuBao it is (0, 0xFA-4i, 0xFF), so
        ' green runs from 250 at column 0 to 154 at column 24. Otherwise it is (0, 0xFF-3i, 0), so
        ' green falls from 255 to 183.
        If isZhifuBao Then
            For i = 0 To n - 1
                cc = Color.FromArgb(&H0, &HFA - &H4 * i, &HFF)
                For j = 0 To n - 1
                    c = icon.GetPixel(i, j)
                    If Not (c.R = c.G) Or Not (c.R = c.B) Then
                        icon.SetPixel(i, j, cc)
                    End If
                Next
            Next
        Else
            For i = 0 To n - 1
                cc = Color.FromArgb(&H0, &HFF - &H3 * i, &H0)
                For j = 0 To n - 1
                    c = icon.GetPixel(i, j)
                    If Not (c.R = c.G) Or Not (c.R = c.B) Then
                        icon.SetPixel(i, j, cc)
                    End If
                Next
            Next
        End If

        g.Dispose()

        Return icon
    End Function

    ''' <summary>
    ''' Decompresses b, then reads each byte as the row of a black 5 px cell in an n by n grid. A
    ''' byte smaller than the one before it moves to the next column, so each column lists its rows
    ''' in rising order, while an equal byte stays in the same column. Three nested squares are then
    ''' drawn at the top-left, top-right and bottom-left corners.
    ''' </summary>
    Private Function CreatePayCode_Call(ByRef b As Byte(), ByVal n As Integer, ByVal m As Integer) As Bitmap
        Dim mem As IO.Stream = New IO.MemoryStream(), read As Integer, buf() As Byte, memUncom As IO.Stream = New IO.MemoryStream(), bitGZ As Bitmap
        mem.Write(b, 0, b.Length)
        mem.Flush()
        mem.Position = 0
        Dim gZip As IO.Compression.GZipStream = New IO.Compression.GZipStream(mem, IO.Compression.CompressionMode.Decompress)

        ' Decompression errors are swallowed, and whatever was decoded before the error is used.
        Try
            ' VB array bounds are inclusive, so this buffer holds 1025 bytes.
            Dim temp As Byte() = New Byte(1024) {}
            read = gZip.Read(temp, 0, temp.Length)
            Do While (read > 0)
                memUncom.Write(temp, 0, read)
                read = gZip.Read(temp, 0, temp.Length)
            Loop
            gZip.Flush()
        Catch ex As Exception
        Finally
            gZip.Close()
            mem.Close()
        End Try

        ReDim buf(CInt(memUncom.Length - 1))
        memUncom.Seek(0, IO.SeekOrigin.Begin)
        memUncom.Read(buf, 0, buf.Length)

        memUncom.Close()

        ' The canvas is 5 px per cell, so n = 37 gives 185 by 185 pixels.
        bitGZ = New Bitmap(n * 5, n * 5)

        Dim gZ As Graphics = Graphics.FromImage(bitGZ), x As Integer = 0, y As Integer
        gZ.Clear(Color.White)
        ModuleFun.SetHQForGraph(gZ)

        ' The first byte always lands in column 0.
        y = buf(0) * 5
        gZ.FillRectangle(Brushes.Black, x, y, 5, 5)

        For read = 1 To buf.Length - 1
            If (buf(read) < buf(read - 1)) Then
                x += 5
            End If
            y = buf(read) * 5
            gZ.FillRectangle(Brushes.Black, x, y, 5, 5)
        Next

        ' Each corner square is m cells of black, a white square inset by one cell and a black
        ' square inset by two cells. For m = 7 that is 35 px black, 25 px white at offset 5 and 15
        ' px black at offset 10.
        gZ.FillRectangle(Brushes.Black, 0, 0, 5 * m, 5 * m)
        gZ.FillRectangle(Brushes.White, 5, 5, 5 * (m - 2), 5 * (m - 2))
        gZ.FillRectangle(Brushes.Black, 10, 10, 5 * (m - 4), 5 * (m - 4))
        gZ.FillRectangle(Brushes.Black, 5 * (n - m), 0, 5 * m, 5 * m)
        gZ.FillRectangle(Brushes.White, 5 * (n - m + 1), 5, 5 * (m - 2), 5 * (m - 2))
        gZ.FillRectangle(Brushes.Black, 5 * (n - m + 2), 10, 5 * (m - 4), 5 * (m - 4))
        gZ.FillRectangle(Brushes.Black, 0, 5 * (n - m), 5 * m, 5 * m)
        gZ.FillRectangle(Brushes.White, 5, 5 * (n - m + 1), 5 * (m - 2), 5 * (m - 2))
        gZ.FillRectangle(Brushes.Black, 10, 5 * (n - m + 2), 5 * (m - 4), 5 * (m - 4))

        gZ.Save()


        Return bitGZ
    End Function

    Private Sub LinkLabel4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        ' Opens the support window built by the parameterless CreatePayCode.
        CreatePayCode()
    End Sub

End Class
