' Helpers for the plugin. Text files are converted in place through the native routine
' ModuleFun.file_transTxT, either one file or every file under a folder tree, using a single temp
' file as the scratch target. Keyword and signature hints are loaded into a ClassKeyTip, partly
' from a fixed list and partly by reflecting over sample instances and the executable's
' ModuleExportFun type, and ClassKeyTip.InitNote is called only after all notes are in place. The
' module also merges files into one, fetches a web response as text, and formats doubles as LaTeX.
Imports TalteVio
Public Module ModuleFun3


    ''' <summary>
    ''' Passes ANSI copies of both paths to file_transTxT with mode 0. The unmanaged copies are
    ''' freed before the result is checked. On success the source is deleted and dst is moved onto
    ''' the source path, so dst no longer exists afterwards and the same temp path can be reused for
    ''' the next file.
    ''' </summary>
    Private Function TextUbuntuToWin(ByRef src As String, ByRef dst As String) As Boolean
        Dim pSrc As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(src)
        Dim pDst As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(dst)
        Dim b As Boolean = ModuleFun.file_transTxT(pSrc, pDst, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pSrc)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDst)
        If b Then
            My.Computer.FileSystem.DeleteFile(src)
            My.Computer.FileSystem.MoveFile(dst, src)
        End If
        Return b
    End Function

    ''' <summary>
    ''' Same as TextUbuntuToWin, but calls file_transTxT with mode 1.
    ''' </summary>
    Private Function TextWinToUbuntu(ByRef src As String, ByRef dst As String) As Boolean
        Dim pSrc As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(src)
        Dim pDst As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(dst)
        Dim b As Boolean = ModuleFun.file_transTxT(pSrc, pDst, 1)
        Runtime.InteropServices.Marshal.FreeHGlobal(pSrc)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDst)
        If b Then
            My.Computer.FileSystem.DeleteFile(src)
            My.Computer.FileSystem.MoveFile(dst, src)
        End If
        Return b
    End Function

    ''' <summary>
    ''' Converts the files directly in src first, then recurses into each subfolder, and returns the
    ''' total number of successful conversions. Example: two files succeed at the top and one
    ''' succeeds in a subfolder, giving 2 + 1 = 3.
    ''' </summary>
    Private Function TextTrans_Call(src As String, ByRef tmp As String, Optional isUbuntuToWin As Boolean = True) As Integer
        Dim cnt_ As Integer = 0
        For Each fi In My.Computer.FileSystem.GetFiles(src)
            If (isUbuntuToWin) Then
                If TextUbuntuToWin(fi, tmp) Then
                    cnt_ += 1
                End If
            Else
                If TextWinToUbuntu(fi, tmp) Then
                    cnt_ += 1
                End If
            End If
        Next

        For Each fo In My.Computer.FileSystem.GetDirectories(src)
            cnt_ += TextTrans_Call(fo, tmp, isUbuntuToWin)
        Next
        Return cnt_
    End Function
    ''' <summary>
    ''' Accepts either a single file or a folder. A path that is neither leaves the count at 0.
    ''' </summary>
    Public Function TextTransLinusAndWin(src As String, Optional isUbuntuToWin As Boolean = True) As Integer
        ' GetTempFileName creates an empty file. Every conversion in this call reuses that one
        ' path as its target.
        Dim tmpFile As String = My.Computer.FileSystem.GetTempFileName()

        Dim cnt_ As Integer = 0
        If My.Computer.FileSystem.FileExists(src) Then
            If (isUbuntuToWin) Then
                If TextUbuntuToWin(src, tmpFile) Then
                    cnt_ += 1
                End If
            Else
                If TextWinToUbuntu(src, tmpFile) Then
                    cnt_ += 1
                End If
            End If

        ElseIf My.Computer.FileSystem.DirectoryExists(src) Then
            cnt_ = TextTrans_Call(src, tmpFile, isUbuntuToWin)
        End If
        ' The temp file still exists when no conversion moved it onto a source file, for example
        ' when none succeeded, so it is removed here.
        If My.Computer.FileSystem.FileExists(tmpFile) Then
            My.Computer.FileSystem.DeleteFile(tmpFile)
        End If
        Return cnt_
    End Function

    ''' <summary>
    ''' Turns a reflected type name into VB-style text. For a ByRef Double array, "Double[]&amp;"
    ''' becomes "Double()", and "Int32[,]" becomes "Int32(,)".
    ''' </summary>
    Public Function getNetTypeName(ByRef t As System.Type) As String
        Return t.Name.Replace("&", "").Replace("[", "(").Replace("]", ")")
    End Function
    ''' <summary>
    ''' Order matters here. Keywords and fixed notes come first, then reflected members of the
    ''' sample objects, then the executable's ModuleExportFun methods, and InitNote is called last.
    ''' </summary>
    Public Sub InitVBFun(ByRef obj As ClassKeyTip)
        Dim arrKey() As String = New String() _
            {"AddHandler", "Array", "ArrayList", "As", "As ArrayList", "As Bitmap",
             "As Boolean", "As Byte", "As Char", "As Dictionary", "End Select",
             "As Double", "AddressOf", "As Exception", "As Int16", "As Int32", "As Int64",
             "As Integer", "As IntPtr", "As Long", "As List", "List", "HashSet", "As New",
             "As Object", "As Plural", "As Single", "As String", "As UInt16",
             "As UInt32", "As UInt64", "As UInteger", "As UIntPtr", "As ULong", "Asc",
             "End", "AscW", "Asec", "Asech", "Boolean", "ByRef", "End While", "Byte", "Double",
             "CallByName", "ByVal", "Case", "Else If", "Catch", "CBool", "Dim",
             "CByte", "CDbl", "CDec", "Char", "ChrW", "CInt", "Class", "ClassHPNumber",
             "Do Until", "Clear", "Color.FromArgb", "Color.Transparent",
             "Computer", "Console", "Console.Clear", "Console.Read", "Console.ReadLine", "Console.Write", "Console.Writeline",
             "Const", "CShort", "CStr", "Default", "Delegate", "Dictionary",
             "Do", "Do While", "Double.IsInfinity", "Double.IsNaN", "Each", "Else",
             "End Class", "Encoding", "DirectoryExists", "End For",
             "End Function", "End If", "End Structure", "End Sub", "End Try", "Environment",
             "Erase", "Exception", "Exit", "Exit For", "Exit Function",
             "Exit Select", "Exit Sub", "Exit While", "False", "FileSystem",
             "Finally", "Floor", "For", "For Each", "Func", "Function", "Graphics", "Graphics.FromImage",
             "Handles", "True", "HashSet", "Hex", "If", "Imports", "Inf", "InStr", "Is Numeric",
             "InStrRev", "Int16", "Int32", "Int64", "Integer", "My", "IntPtr", "Inverse", "Invoke",
             "Is", "Is Not", "LineProgVar_E.Integer_E", "Is Nothing", "MessageBox", "Length", "Like", "LineProgEquation_E.Equal_E", "MaxValue",
             "LineProgEquation_E.GreaterEqual_E", "LineProgEquation_E.LessEqual_E", "LineProgExpress", "LineProgResType_E.BestSolution_E", "LineProgResType_E.NoBoundary_E",
             "LineProgResType_E.NoSolution_E", "LineProgSolver", "LineProgVar", "LineProgVar_E.Binary_E", "LineProgVar_E.Float_E", "Match", "MatchCollection",
             "MessageBox.Show", "My.Computer.FileSystem.CopyFile", "My.Computer.FileSystem.CreateDirectory", "My.Computer.FileSystem.DeleteFile",
             "My.Computer.FileSystem.DirectoryExists", "My.Computer.FileSystem.FileExists", "My.Computer.FileSystem.GetTempFileName",
             "My.Computer.FileSystem.ReadAllText", "My.Computer.FileSystem.WriteAllText", "NaN", "New", "Next", "Nothing", "Object",
             "Of", "Optional", "Return False", "Or", "Preserve", "Private", "PI", "Private Function", "Private Sub", "Protected", "Protected Function", "Protected Sub",
             "Public", "Public Class", "Public Function", "Public Sub", "Random", "Read", "ReadAllText", "ReadLine",
             "Redim", "ReDim ", "Regex", "Return", "Return True", "Round", "SaveFileDialog",
             "Select", "Select Case", "Show", "ShowDialog", "String", "ToString", "StringBuilder", "Structure", "Sub", "System", "System.Environment.TickCount", "System.Random",
             "System.Text.Encoding.Default", "System.Text.Encoding.UTF8",
             "System.Text.RegularExpressions.Match", "System.Text.RegularExpressions.MatchCollection", "System.Text.RegularExpressions.Regex", "Text", "Then", "TickCount", "Title", "To", "Try", "UInt16", "UInt32", "UInt64", "UInteger", "UIntPtr", "ULong", "While", "Until", "Preserve",
             "UTF8", "Value", "vbCr", "vbCrLf", "vbLf", "vbOK", "Write", "WriteAllText", "Writeline", "Xor"
         }
        ' Each keyword gets an empty note unless one exists. The ContainsKey guard also keeps
        ' repeated entries in the list, such as "HashSet" and "Preserve", from making Add throw.
        For Each x In arrKey
            obj.AddKey(x, False)
            If Not obj.mapNote_.ContainsKey(x) Then
                obj.mapNote_.Add(x, "")
            End If
        Next
        ' These notes are added with Add after the keyword loop, so they sit beside any empty
        ' keyword entries and can later have reflected signatures appended by LoadObject.
        obj.mapNote_.Add("API_IntegralFun1D", "Public Function API_IntegralFun1D(ByVal f As Func(Of Double, Double), ByVal a As Double, ByVal b As Double) As Double" & vbCrLf & "Public Function API_IntegralFun1D(ByVal f As Func(Of Double(), Double), ByVal a As Double, ByVal b As Double, ByVal var() As Double, ByVal i As Integer) As Double")
        obj.mapNote_.Add("API_DiffFun1D", "Public Function API_DiffFun1D(ByVal f As Func(Of Double(), Double), ByVal var() As Double, ByVal i As Integer) As Double")
        obj.mapNote_.Add("API_SolveODE45", "Public Sub API_SolveODE45(ByVal f As Action(of [ByVal x As Double, ByRef y() As Double, ByRef dy() As Double)], ByVal x0 As Double, ByRef y0() As Double, ByRef x() As Double, ByRef outDy(,) As Double)")

        ' The instances are created only so their types can be reflected; they are closed or
        ' disposed at the end.
        Dim exportO As New List(Of Object) From {
            New ClassProgShortPath, New ClassProgTSP,
            New LineProgVar(False), New LineProgSolver, New LineProgExpress,
            New ClassTimeModel, New ModuleExportClass.OptFilter, New ModuleExportClass.ClassTempData,
            New ModuleExportClass.ClassByOptFunForVibration, New ModuleExportClass.ClassByPiecewisePoly,
            New ClassKDE()
        }

        For Each pO In exportO
            ' Keeps the text after the last "+" or ".", whichever comes later. Example: for
            ' "NS.ModuleExportClass+OptFilter" the "+" is at index 20, index1 becomes 21, and
            ' Mid(name_, 22, 9) gives "OptFilter".
            Dim name_ As String = pO.GetType.ToString
            Dim index1 As Integer = name_.LastIndexOf("+")
            Dim index2_ As Integer = name_.LastIndexOf(".")
            If index1 < index2_ Then
                index1 = index2_
            End If
            If index1 <> -1 Then
                index1 += 1
                name_ = Mid(name_, index1 + 1, name_.Length - index1)
            End If

            ' Registers the bare class name and its "As" and "As New" forms together, only when
            ' the bare name is not yet known.
            If Not obj.mapNote_.ContainsKey(name_) Then
                obj.mapNote_.Add(name_, "a class")
                obj.mapNote_.Add("As " + name_, "a class")
                obj.mapNote_.Add("As New " + name_, "a class")
            End If

            ' needLine False skips methods whose names contain "_". Passing the class name makes
            ' LoadObject prefix method signatures and also list public fields.
            LoadObject(obj, pO.GetType, name_, False)
        Next

        Dim myPath_ As String = Application.ExecutablePath
        ' Reflects over the running executable itself to find the exported function module.
        Dim v As Reflection.Assembly = Reflection.Assembly.LoadFile(myPath_)
        If v Is Nothing Then
            obj.InitNote()
            Return
        End If

        ' Only the first type whose full name ends with "ModuleExportFun" is loaded. With an empty
        ' class name, all of its public methods are listed unprefixed and its fields are not
        ' listed.
        For Each type_ In v.GetTypes
            If type_.FullName.EndsWith("ModuleExportFun") Then
                LoadObject(obj, type_, "")
                Exit For
            End If
        Next

        obj.InitNote()

        ' Close is tried first through late binding. If it throws, including when the object has
        ' no Close, Dispose is tried instead, and failures of either are ignored.
        For Each pO In exportO
            Dim isCalldispose = True
            Try
                pO.Close()
                isCalldispose = False
            Catch e As Exception
            End Try
            If isCalldispose Then
                Try
                    pO.Dispose()
                Catch e As Exception
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a VB-style declaration for each public method from ty.GetMethods, which also returns
    ''' inherited methods such as ToString. Each declaration is merged into mapNote_ under the
    ''' method's bare name, so overloads and same-named methods of different classes collect as
    ''' vbCrLf-separated lines.
    ''' </summary>
    Private Sub LoadObject(ByRef obj As ClassKeyTip, ByRef ty As System.Type, className As String, Optional needLine As Boolean = True)
        Dim sb As New System.Text.StringBuilder("")
        For Each iMi In ty.GetMethods
            If needLine OrElse iMi.Name.IndexOf("_") = -1 Then
                Dim value As String = ""
                Dim isSub As Boolean = False

                sb.Clear()
                ' A Void return type is written as a Sub with no "As" clause; any other return
                ' type is written as a Function.
                If iMi.ReturnType.Name = "Void" Then
                    sb.Append("Public Sub ")
                    isSub = True
                Else
                    sb.Append("Public Function ")
                    isSub = False
                End If
                If className <> "" Then
                    sb.Append(className + ".")
                End If

                sb.Append(iMi.Name)
                sb.Append("(")
                Dim paramCnt_ As Integer = 0
                For Each iP In iMi.GetParameters
                    If paramCnt_ <> 0 Then
                        sb.Append(" , ")
                    End If
                    ' ByRef is read from the parameter type itself. Its name then ends in "&",
                    ' which getNetTypeName strips.
                    If iP.ParameterType.IsByRef Then
                        sb.Append("ByRef ")
                    Else
                        sb.Append("ByVal ")
                    End If

                    sb.Append(iP.Name)
                    sb.Append(" As ")
                    sb.Append(getNetTypeName(iP.ParameterType))
                    paramCnt_ += 1
                Next
                sb.Append(")")
                If Not isSub Then
                    sb.Append(" As ")
                    sb.Append(getNetTypeName(iMi.ReturnType))
                End If

                Dim v As String = sb.ToString()

                ' An existing note gains the line only if it doesn't already contain it. An empty
                ' note, such as a keyword placeholder like "ToString", is replaced by the line
                ' instead of being prefixed with a blank line.
                If obj.mapNote_.TryGetValue(iMi.Name, value) Then
                    If value.IndexOf(v) = -1 Then
                        If v.Length <> 0 Then
                            If value.Length = 0 Then
                                obj.mapNote_(iMi.Name) = v
                            Else
                                obj.mapNote_(iMi.Name) = value + vbCrLf + v
                            End If
                        End If
                    End If
                Else
                    obj.mapNote_.Add(iMi.Name, v)
                End If
            End If
        Next


        ' Fields are listed only when a class name is given, as "Class.Field As Type" lines.
        ' Unlike methods, field lines are appended without a duplicate check.
        If className.Length >= 1 Then
            For Each [iF] In ty.GetFields
                ' Fields named "type" are skipped, whatever their letter case.
                If [iF].Name.ToLower <> "type" Then
                    Dim value As String = ""
                    If obj.mapNote_.TryGetValue([iF].Name, value) Then
                        obj.mapNote_([iF].Name) = value + vbCrLf + className + "." + [iF].Name + " As " + [iF].FieldType.Name.Replace("[", "(").Replace("]", ")")
                    Else
                        obj.mapNote_.Add([iF].Name, className + "." + [iF].Name + " As " + [iF].FieldType.Name.Replace("[", "(").Replace("]", ")"))
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes all sources line by line into a fresh temp file and moves it to dstFile only if every
    ''' source opened, so dstFile is never left partly written by this method. An empty source list
    ''' produces an empty file and returns True.
    ''' </summary>
    Public Function MergeAllFile(ByRef srcFile As List(Of String), dstFile As String) As Boolean
        Dim myTempFile As String = My.Computer.FileSystem.GetTempFileName()

        Dim fs As IO.FileStream
        Try
            fs = New IO.FileStream(myTempFile, IO.FileMode.Create)
        Catch e As Exception
            Return False
        End Try
        ' ReadLine and WriteLine rewrite every line with the writer's newline, so a last line
        ' without a line break gains one.
        Dim mySW As New IO.StreamWriter(fs)

        For Each x In srcFile
            Dim fs_ As IO.FileStream
            Try
                ' FileShare.ReadWrite lets a source be read while another process still has it
                ' open for writing.
                fs_ = New IO.FileStream(x, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Catch e As Exception
                ' If any source cannot be opened, the partial temp file is discarded and False is
                ' returned.
                mySW.Close()
                fs.Close()
                My.Computer.FileSystem.DeleteFile(myTempFile)
                Return False
            End Try
            Dim iSR As New IO.StreamReader(fs_)
            Dim cntLine As Integer = 0
            While Not iSR.EndOfStream
                mySW.WriteLine(iSR.ReadLine)
                cntLine += 1
                ' Flushes every 128 lines, and again after each source file.
                If cntLine = 128 Then
                    cntLine = 0
                    mySW.Flush()
                End If
            End While
            iSR.Close()
            fs_.Close()
            mySW.Flush()
        Next

        mySW.Close()
        fs.Close()

        Try
            ' MoveFile without overwrite fails when dstFile already exists; the temp file is then
            ' deleted and False is returned.
            My.Computer.FileSystem.MoveFile(myTempFile, dstFile)
            Return True
        Catch e As Exception
            My.Computer.FileSystem.DeleteFile(myTempFile)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Any failure, including a timeout, an error status raised by GetResponse or an unreadable
    ''' stream, yields an empty string. The caller therefore cannot tell an error from an empty
    ''' body.
    ''' </summary>
    Public Function GetDataFromWeb(links As String) As String
        Try
            Dim httpWebReq_ As Net.HttpWebRequest = Net.HttpWebRequest.Create(links)
            ' The timeout is 500 milliseconds, so only quick responses get through.
            httpWebReq_.Timeout = 500
            httpWebReq_.Method = "GET"

            Using resp_ As Net.WebResponse = httpWebReq_.GetResponse()
                Dim stream_Read1_ As IO.Stream = resp_.GetResponseStream
                If Not stream_Read1_.CanRead Then
                    Return ""
                End If

                Dim ms_ As New IO.MemoryStream
                stream_Read1_.CopyTo(ms_)
                ' The body is always decoded as UTF-8, whatever charset the server declares.
                Return System.Text.Encoding.UTF8.GetString(ms_.ToArray)
            End Using
        Catch e As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Uses the current culture's ToString and rewrites exponent notation for LaTeX.
    ''' </summary>
    Public Function DoubleToLatex(v As Double) As String
        Dim src As String = v.ToString.ToLower()
        Dim ind As Integer = src.IndexOf("e")
        If ind <> -1 Then
            Dim num As String = Mid(src, 1, ind)
            ' Keeps the exponent sign. Example: "1.5e+20" has "e" at index 3, so num is "1.5", tmp
            ' is Mid(src, 5, 3) = "+20", and the result is "1.5\times 10^{+20}". Likewise "1e-05"
            ' gives "1\times 10^{-05}".
            Dim tmp = Mid(src, ind + 2, src.Length - ind - 1)
            src = num & "\times 10^{" & tmp & "}"
        End If
        ' Negative values are wrapped in braces. Example: -2 becomes "{-2}".
        If v < 0 Then
            Return "{" + src + "}"
        Else
            Return src
        End If
    End Function
End Module
