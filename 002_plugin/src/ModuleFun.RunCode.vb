' Helper routines for the host application: loading a native library, finding a Python executable
' on PATH, building a MathJax script tag, mapping member names by reflection, normal-distribution
' math, flattening matrices, and writing and reading XOR-masked script files. The central path is
' RunVBCode: FixCode and its match evaluators rewrite the user's script, RunVBCode wraps and
' compiles it, then calls the generated API_LoadFun with an ArrayList whose item order must match
' FixCode's name list. DialogShow and InputBoxStr build borderless modal forms that share the
' click, key and drag handlers; the drag handlers share the Input_ fields.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports System
Imports System.Text.RegularExpressions

Partial Public Module ModuleFun
    Public ConstLatexLink$
    ''' <summary>
    ''' Tries three loader entry points in turn and returns the first non-zero handle; exceptions
    ''' from any attempt, such as a missing entry point, are swallowed so the next one can run.
    ''' </summary>
    Public Function ApiLoadLibrary(ByVal s$) As IntPtr
        Dim h As IntPtr = 0
        Try
            h = LoadLibraryA(s)
            If h <> IntPtr.Zero Then Return (h)
        Catch ex As Exception
        End Try
        Try
            h = LoadLibrary(s)
            If h <> IntPtr.Zero Then Return (h)
        Catch ex As Exception
        End Try
        Try
            h = LoadLibraryW(s)
            ' The last attempt's handle is returned as is, so IntPtr.Zero means every attempt
            ' failed.
            Return (h)
        Catch ex As Exception
            Return (IntPtr.Zero)
        End Try
    End Function
    ''' <summary>
    ''' Returns the first PATH match that is an existing directory holding python.exe, or failing
    ''' that python3.exe; returns an empty string when no match qualifies.
    ''' </summary>
    Public Function GetPythonPath$()
        Dim path$ = System.Environment.GetEnvironmentVariable("path")
        ' The pattern is not anchored to entry starts: each match runs from the leftmost letter A
        ' to G (either case) up to the end of a semicolon-separated entry that contains "python".
        Dim box As New Text.RegularExpressions.Regex("(?i)[ABCDEFG][^;]+python[^;]*")
        For Each ma As Text.RegularExpressions.Match In box.Matches(path)
            If My.Computer.FileSystem.DirectoryExists(ma.Value) Then
                Dim pyPath$
                If ma.Value.EndsWith("\") Then
                    pyPath = ma.Value & "python.exe"
                Else
                    pyPath = ma.Value & "\python.exe"
                End If
                If My.Computer.FileSystem.FileExists(pyPath) Then Return (pyPath)
                If ma.Value.EndsWith("\") Then
                    pyPath = ma.Value & "python3.exe"
                Else
                    pyPath = ma.Value & "\python3.exe"
                End If
                If My.Computer.FileSystem.FileExists(pyPath) Then Return (pyPath)
            End If
        Next
        Return ("")
    End Function
    Public Sub InitLatexLink()
        ' A local MathJax copy is preferred, with backslashes turned into slashes for the script
        ' URL. "&#038;" is the HTML entity for "&" in the query string.
        Dim fp$ = My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath).DirectoryName & "\Calculator\mathJax\MathJax.js"
        If My.Computer.FileSystem.FileExists(fp) Then
            ConstLatexLink = "<script src='" & fp.Replace("\", "/") & "?config=TeX-AMS-MML_HTMLorMML&#038;ver=1.3.8'></script>"
            Return
        End If
        ' With no local copy, the tag points at a remote script with the same query string.
        ConstLatexLink = "<script src='http://www.formula-tools.example/wp-content/plugins/mathjax-latex/MathJax-master/MathJax.js?config=TeX-AMS-MML_HTMLorMML&#038;ver=1.3.8'></script>"
    End Sub
    ''' <summary>
    ''' Adds lower-cased public method and property names of the type to map, with the declared
    ''' spelling as the value. A key already present is kept, so among overloads the first one wins,
    ''' and methods take precedence over properties. The map is shared and is only added to.
    ''' </summary>
    Public Sub ReflectionNET(ByRef obj As Type, ByRef map As Dictionary(Of String, String), Optional needLine As Boolean = True)
        Dim s$
        For Each mp As Reflection.MethodInfo In obj.GetMethods
            s = mp.Name.ToLower
            ' With needLine False, method names containing an underscore are skipped, which also
            ' drops property accessors such as get_X; property names are not filtered.
            If needLine = False And s.IndexOf("_") <> -1 Then Continue For
            If map.ContainsKey(s) Then Continue For
            map.Add(s, mp.Name)
        Next
        For Each i As Reflection.PropertyInfo In obj.GetProperties
            s = i.Name.ToLower
            If map.ContainsKey(s) Then Continue For
            map.Add(s, i.Name)
        Next
    End Sub
    ''' <summary>
    ''' Standard normal CDF through erf: 0.5 + 0.5·erf(x/√2).
    ''' </summary>
    Public Function math_normalDF(ByVal x As Double) As Double
        Return 0.5 + math_erf(x * 0.707106781186547) * 0.5
    End Function
    ''' <summary>
    ''' Inverse of math_normalDF. A series gives a starting guess, then up to ten Newton steps
    ''' refine it. p must lie strictly between 0 and 1, because at 0 or 1 the log argument becomes
    ''' zero. Example: p = 0.975 gives about 1.96.
    ''' </summary>
    Public Function math_invNormalDF(ByVal p As Double) As Double
        Dim s As Double = 0, pp As Double
        ' The guess is computed for the lower tail pp ≤ 0.5 and its sign is flipped afterwards; p
        ' = 0.5 returns 0 at once.
        If p < 0.5 Then
            pp = p
        ElseIf p > 0.5 Then
            pp = 1 - p
        Else
            Return (0)
        End If
        Dim t As Double = -1.38629436111989 - Math.Log(pp - pp * pp)
        Dim t2 As Double
        Dim cc() = {
            1.570796288, 0.03706987906, -0.0008364353589,
            -0.0002250947176, 0.000006841218299,
            0.000005824238515, -0.00000104527497,
            0.00000008360937017,
            -0.000000003231081277,
            0.00000000003657763036,
            0.0000000000006936233982}
        ' Evaluates the polynomial cc(0) + cc(1)·t + … + cc(10)·t^10 by building successive powers
        ' of t in t2.
        s = cc(0)
        t2 = 1
        For i = 1 To 10
            t2 *= t
            s += t2 * cc(i)
        Next
        ' The root of the polynomial times t is the magnitude of the guess; it is negated for the
        ' lower half.
        s = Math.Sqrt(s * t)
        If p < 0.5 Then s = -s

        Dim u, td As Double
        Dim ss As Double = s

        td = Double.MaxValue
        t = td

        ' The loop tracks the s with the smallest |CDF(s) − p| in ss, so a step that moves away
        ' from the root is never returned.
        For i As Integer = 1 To 10
            t = math_normalDF(s) - p
            If Math.Abs(t) < td Then
                td = Math.Abs(t)
                ss = s
                ' Returns early once the error falls below 1e-12; otherwise the best of the ten
                ' tries is returned.
                If td < 0.000000000001 Then Return (s)
            End If
            ' u is the standard normal density at s, which is the derivative of math_normalDF, so
            ' s −= t/u is a Newton step.
            u = 1.4142135623731 * Math.Exp(-(Math.Pow(s, 2) / 2)) * 0.282094791773878
            s -= t / u
        Next
        Return (ss)
    End Function

    ''' <summary>
    ''' Removes at most one trailing carriage return, in place.
    ''' </summary>
    Public Sub TrimEndVbCr(ByRef s$)
        If s.EndsWith(vbCr) Then s = Mid(s, 1, s.Length - 1)
    End Sub
    ''' <summary>
    ''' Flattens a 2-D array row by row into a Long array: for a 2×3 input, k(1,0) lands at index 3.
    ''' An input with zero rows makes the integer division throw DivideByZeroException.
    ''' </summary>
    Public Function MatrixTo1DLong(ByRef k(,) As Double) As Long()
        Dim rM As Integer = k.GetLength(0)
        Dim cM As Integer = k.Length \ rM
        Dim av() As Long
        ReDim av(0)
        ReDim av(rM * cM - 1)
        rM -= 1
        cM -= 1
        Dim ii As Integer = 0
        For r = 0 To rM
            For c = 0 To cM
                ' CLng rounds to the nearest integer, with halves going to the even value, so 2.5
                ' becomes 2.
                av(ii) = CLng(k(r, c))
                ii += 1
            Next
        Next
        Return (av)
    End Function

    Public Sub SetHQForGraph(ByRef g As System.Drawing.Graphics)
        g.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
        g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
        g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
    End Sub


    ''' <summary>
    ''' File layout: byte 0 is a random key js in 1..254, byte 1 is flag XOR js, and then the
    ''' UTF-16LE text follows with every byte XORed with js. OpenRunEncryptionCode reads the same
    ''' layout back.
    ''' </summary>
    Public Sub SaveRunEncryptionCode(ByRef s$, ByRef FPath$, Optional ByVal flag As Byte = 0)
        If flag = 0 Then
            ' With flag 0 the text is compacted first: runs of two or more spaces or commas become
            ' one space, and everything from // to the end of a line is removed.
            Dim box As New Text.RegularExpressions.Regex("[ ,]{2,}")
            s = box.Replace(s, " ")
            box = New Text.RegularExpressions.Regex("//.+")
            s = box.Replace(s, "")
        End If


        Dim k() As Byte
        ReDim k(1024 - 1)
        Dim js As Byte = 0
        ' Seeded from the tick count, so two saves in the same tick get the same key.
        Dim ra As New Random(System.Environment.TickCount)
        js = CByte(ra.Next(1, 255))
        If My.Computer.FileSystem.FileExists(FPath) Then My.Computer.FileSystem.DeleteFile(FPath)
        Dim fs As New FileStream(FPath, FileMode.CreateNew, FileAccess.Write)
        fs.WriteByte(js)
        fs.WriteByte((flag Xor js))

        Dim l As Integer = s.Length
        Dim ii As Integer = 1
        Dim jj As Integer
        ' Text goes out 1024 characters at a time, which is 2048 bytes per chunk in UTF-16.
        Do While l > 1024
            k = System.Text.Encoding.Unicode.GetBytes(Mid(s, ii, 1024))
            For jj = 0 To (k.Length - 1)
                k(jj) = CByte(CInt(k(jj)) Xor CInt(js))
            Next
            fs.Write(k, 0, k.Length)
            l -= 1024
            ii += 1024
        Loop
        If l > 0 Then
            k = System.Text.Encoding.Unicode.GetBytes(Mid(s, ii, l))
            For jj = 0 To (k.Length - 1)
                k(jj) = CByte(CInt(k(jj)) Xor CInt(js))
            Next
            fs.Write(k, 0, k.Length)
        End If
        fs.Close()
    End Sub
    ''' <summary>
    ''' Restores the text written by SaveRunEncryptionCode into s and returns the stored flag byte.
    ''' The stream is closed in Finally even when reading fails.
    ''' </summary>
    Public Function OpenRunEncryptionCode(ByRef s$, ByRef FPath$) As Byte
        Dim k(0 To 1023) As Byte
        Dim ra As New Random(System.Environment.TickCount)
        Dim fs As New FileStream(FPath, FileMode.Open, FileAccess.Read)
        Try
        ' rest is a byte budget set one below the file length, with the two header bytes read
        ' next; the body is then read in 1024-byte blocks.
        Dim rest As Integer = fs.Length - 1
        Dim js As Byte = CByte(fs.ReadByte)
        Dim flag As Byte = CByte(fs.ReadByte Xor js)
        Dim bs As New StringBuilder("")
        Do While rest > 1024
            fs.Read(k, 0, 1024)
            For i = 0 To 1023
                k(i) = CByte(CInt(k(i)) Xor CInt(js))
            Next
            bs.Append(System.Text.Encoding.Unicode.GetString(k))

            rest -= 1024
        Loop

        If rest > 0 Then
            ReDim k(rest - 1)
            fs.Read(k, 0, rest)
            For i = 0 To rest - 1
                k(i) = CByte(CInt(k(i)) Xor CInt(js))
            Next
            bs.Append(System.Text.Encoding.Unicode.GetString(k))

        End If
        s = bs.ToString
        ' A final U+FFFD, which Unicode decoding yields for an unpaired trailing byte, is dropped.
        If s.Length <> 0 AndAlso AscW(Mid(s, s.Length, 1)) = 65533 Then
            s = Mid(s, 1, s.Length - 1)
        End If
        Return (flag)
        Finally
            fs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns "" on success, or error text: compiler messages, or "Error:" plus an exception
    ''' message. code is replaced by the full assembled source. With an empty exePath the assembly
    ''' is built in memory, returned through asm, and initialized; otherwise an executable is
    ''' written to exePath and nothing is invoked.
    ''' </summary>
    Public Function RunVBCode$(ByRef code$, ByRef asm As Reflection.Assembly, Optional ByVal exePath$ = "")

        FixCode(code)
        Dim bs As New StringBuilder

        bs.Append("Imports System.Windows.Forms")
        bs.Append(vbCrLf)
        bs.Append("Imports Microsoft.VisualBasic.Constants")
        bs.Append(vbCrLf)
        bs.Append("Imports Microsoft.VisualBasic")
        bs.Append(vbCrLf)
        bs.Append("Imports System.Drawing")
        bs.Append(vbCrLf)
        bs.Append("Imports System.Collections")
        bs.Append(vbCrLf)
        bs.Append("Imports System.Collections.Generic")
        bs.Append(vbCrLf)
        bs.Append("Imports System")
        bs.Append(vbCrLf)
        bs.Append("Imports plugin")
        bs.Append(vbCrLf)
        bs.Append("Imports plugin.ModuleExportFun")
        bs.Append(vbCrLf)
        bs.Append("Imports plugin.ModuleLineProg")
        bs.Append(vbCrLf)
        bs.Append("Imports plugin.ModuleExportClass")
        bs.Append(vbCrLf)
        bs.Append("Imports plugin.ModuleHighPrecision")
        bs.Append(vbCrLf)

        bs.Append("Namespace RunC")
        bs.Append(vbCrLf)
        bs.Append("Module Test")
        bs.Append(vbCrLf)
        ' The user code, already rewritten by FixCode, sits in module RunC.Test after passing
        ' through FormNumber.StrConvSK.
        bs.Append(My.Forms.FormNumber.StrConvSK(code))
        bs.Append(vbCrLf)

        ' Every .vb file in DefineFunction\VBNET under the application directory is read as UTF-8
        ' and pasted into the same module, so the files share its scope.
        Dim distPath$ = My.Forms.FormNumber.ApplicationDirectoryName & "DefineFunction\VBNET"
        If My.Computer.FileSystem.DirectoryExists(distPath) Then
            For Each s$ In My.Computer.FileSystem.GetFiles(distPath)
                If s.ToLower.EndsWith(".vb") Then
                    bs.Append(My.Computer.FileSystem.ReadAllText(s, System.Text.Encoding.UTF8))
                    bs.Append(vbCrLf)
                End If
            Next
        End If

        bs.Append("End Module")
        bs.Append(vbCrLf)

        bs.Append("End Namespace")
        code = bs.ToString
        Try
            Dim cp As New VBCodeProvider()
            Dim para As New System.CodeDom.Compiler.CompilerParameters()
            '复加dll
            para.ReferencedAssemblies.Add("System.Windows.Forms.dll")
            para.ReferencedAssemblies.Add("System.Drawing.dll")
            ' Referencing the host assembly lets the script use the plugin namespaces imported
            ' above.
            para.ReferencedAssemblies.Add(GetType(FormNumber).Assembly.Location)
            '是否有警告就报错
            para.TreatWarningsAsErrors = False
            ' An empty exePath selects an in-memory DLL; any other value selects an EXE written to
            ' that path.
            If exePath.Length = 0 Then
                para.GenerateExecutable = False
                para.GenerateInMemory = True
            Else
                para.GenerateExecutable = True
                para.GenerateInMemory = False
                para.IncludeDebugInformation = False
                para.OutputAssembly = exePath
            End If
            '编译返回的错误信息结构
            Dim results = cp.CompileAssemblyFromSource(para, code)
            '判断是否有编译错误
            If (results.Errors.HasErrors = True) Then
                bs = bs.Replace(vbCr, "")
                ' Compiler line numbers are 1-based and count the whole assembled source,
                ' including the imports and FixCode's generated header, so they index into this
                ' split of code.
                Dim vbArray = code.Split(CChar(vbLf))
                Dim bs2 As New StringBuilder()
                For Each var As System.CodeDom.Compiler.CompilerError In results.Errors
                    bs2.Append("Error tip:")
                    bs2.Append(var.ErrorText)
                    bs2.Append(", Error Code:")
                    If var.Line > 0 Then bs2.Append(Trim(vbArray(var.Line - 1)))
                    bs2.Append(vbCrLf)
                Next
                Return (bs2.ToString)
            End If
            '获取编译后的程序集
            If exePath.Length = 0 Then
                asm = results.CompiledAssembly
                ' API_LoadFun is generated by FixCode; it exists only because every script passes
                ' through it.
                Dim moth As System.Reflection.MethodInfo = asm.GetType("RunC.Test").GetMethod("API_LoadFun")
                ' The order here must match FixCode's knum array: integral, three-argument
                ' integral, ODE solver, differentiator, then the form object.
                Dim sk_ar As New ArrayList
                sk_ar.Add(New Type_Integral(AddressOf IntegralFun1D))
                sk_ar.Add(New Type_Integral2(AddressOf IntegralFun1D2))
                Dim odeObj As Type_ODE
                ' One Type_ODE wrapper is created on first use and reused for later compilations.
                If scriptOde_ IsNot Nothing Then
                    odeObj = scriptOde_
                Else
                    odeObj = New Type_ODE(AddressOf ScriptODE45)
                    scriptOde_ = odeObj
                End If
                sk_ar.Add(odeObj)
                sk_ar.Add(New Type_Diff(AddressOf DiffFun1D))


                sk_ar.Add(ModuleExportFun.GetObjForm)

                moth.Invoke(Nothing, New Object() {sk_ar})
            End If
            Return ("")
        Catch ex As Exception
            Return ("Error:" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites user script text in place. It removes spaces before every "(", turns the API_*
    ''' calls into delegate invocations, and maps inf, ln, lg, e and pi to .NET names. It then
    ''' prepends Object fields and an API_LoadFun sub that fills those fields from an ArrayList by
    ''' position.
    ''' </summary>
    Private Sub FixCode(ByRef code$)
        Dim knum$() = {"API_IntegralFun1D", "API_IntegralFun1D2", "API_SolveODE45", "API_DiffFun1D", "objForm_"}
        Dim bs As New StringBuilder()
        For Each kn$ In knum
            bs.Append("Dim ")
            bs.Append(kn)
            bs.Append(" As Object")
            bs.Append(vbCrLf)
        Next
        ' The generated sub assigns ar(0) to the first name, ar(1) to the second and so on, and
        ' then passes objForm_ to ModuleExportFun.SetObjForm.
        bs.Append("Public Sub API_LoadFun(ByRef ar As ArrayList)")
        For i As Integer = 0 To knum.Length - 1
            bs.Append(vbCrLf)
            bs.Append(knum(i))
            bs.Append("=ar(")
            bs.Append(i.ToString)
            bs.Append(")")
        Next
        bs.Append(vbCrLf)
        bs.Append("ModuleExportFun.SetObjForm(objForm_)")
        bs.Append(vbCrLf)
        bs.Append("end sub")
        Dim box As Regex
        ' Removing spaces before "(" lets the later patterns find a name directly followed by its
        ' parenthesis; it also affects strings and comments.
        box = New System.Text.RegularExpressions.Regex(" +(?=\()")
        code = box.Replace(code, "")
        ' Matches a full API_IntegralFun1D call with balanced parentheses, using .NET balancing
        ' groups, so nested calls inside the arguments stay in the match.
        box = New Text.RegularExpressions.Regex("\bAPI_IntegralFun1D *\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)", RegexOptions.IgnoreCase)
        code = box.Replace(code, New MatchEvaluator(AddressOf FixCode_callIntegral1D))

        ' Calls left as API_IntegralFun1D(...) by FixCode_callIntegral1D are caught here and get
        ' their first argument wrapped as a delegate.
        box = New Text.RegularExpressions.Regex("\bAPI_IntegralFun1D *\( *[a-z][a-z\d_]*", RegexOptions.IgnoreCase)
        code = box.Replace(code, New MatchEvaluator(AddressOf FixCode_call1))
        box = New Text.RegularExpressions.Regex("\bAPI_SolveODE45 *\( *[a-z][a-z\d_]*", RegexOptions.IgnoreCase)
        code = box.Replace(code, New MatchEvaluator(AddressOf FixCode_call2))
        box = New Text.RegularExpressions.Regex("\bAPI_DiffFun1D *\( *[a-z][a-z\d_]*", RegexOptions.IgnoreCase)
        code = box.Replace(code, New MatchEvaluator(AddressOf FixCode_call1))
        ' inf, ln and lg are matched as whole words in any case.
        box = New Text.RegularExpressions.Regex("\binf\b", RegexOptions.IgnoreCase)
        code = box.Replace(code, "Double.PositiveInfinity")
        box = New Text.RegularExpressions.Regex("\bln\b", RegexOptions.IgnoreCase)
        code = box.Replace(code, "log")
        box = New Text.RegularExpressions.Regex("\blg\b", RegexOptions.IgnoreCase)
        code = box.Replace(code, "log10")
        ' These whole-word, case-insensitive swaps apply anywhere in the text, including strings
        ' and comments, but e and pi not after a dot (Math.E stays). A user variable named e, pi,
        ' ln, lg or inf is renamed as well.
        box = New Text.RegularExpressions.Regex("(?<!\.)\be\b", RegexOptions.IgnoreCase)
        code = box.Replace(code, "Math.E")
        box = New Text.RegularExpressions.Regex("(?<!\.)\bpi\b", RegexOptions.IgnoreCase)
        code = box.Replace(code, "Math.PI")

        bs.Append(vbCrLf)
        bs.Append(code)
        code = bs.ToString
    End Sub

    ''' <summary>
    ''' A call with exactly three comma-separated arguments, such as API_IntegralFun1D(f,0,1),
    ''' becomes API_IntegralFun1D2.Invoke(New Func(Of Double, Double)(AddressOf f), 0, 1). Any other
    ''' count is returned as written, and the split also counts commas inside nested arguments.
    ''' </summary>
    Private Function FixCode_callIntegral1D$(ByVal tmp As Text.RegularExpressions.Match)
        Dim i As Integer = tmp.Value.IndexOf("(")
        ' Takes the text between the first "(" and the final ")".
        Dim arg1$ = Mid(tmp.Value, i + 2, tmp.Value.Length - i - 2)
        Dim ar$() = arg1.Split(CChar(","))
        If ar.Length = 3 Then
            Return ("API_IntegralFun1D2.Invoke(New Func(Of Double, Double)(AddressOf " & ar(0) & "), " & ar(1) & ", " & ar(2) & ")")
        Else
            Return ("API_IntegralFun1D(" & arg1 & ")")
        End If
    End Function
    ''' <summary>
    ''' Turns "NAME(f" into "NAME.Invoke(New Func(Of Double(), Double)(AddressOf f)", leaving the
    ''' remaining arguments and the closing parenthesis of the original call after it.
    ''' </summary>
    Private Function FixCode_call1$(ByVal tmp As Text.RegularExpressions.Match)
        Dim s As String = tmp.Value
        Dim i As Integer = s.IndexOf("(")
        ' Example: "API_DiffFun1D(g" has "(" at index 13, so Mid(s,1,13) is the name and
        ' Mid(s,15,1) is "g".
        Return (Mid(s, 1, i) & ".Invoke(New Func(Of Double(), Double)(AddressOf " & Mid(s, i + 2, s.Length - i - 1) & ")")
    End Function
    ''' <summary>
    ''' Replaces "API_SolveODE45(f" with a Dim of sk_ode_fun bound to AddressOf f, a line break, and
    ''' "API_SolveODE45.Invoke(sk_ode_fun"; the rest of the original argument list follows
    ''' unchanged.
    ''' </summary>
    Private Function FixCode_call2$(ByVal tmp As Text.RegularExpressions.Match)
        Dim s As String = tmp.Value
        Dim i As Integer = s.IndexOf("(")
        Dim bs As New StringBuilder()
        ' The Dim line is placed where the call text began, so it ends up in front of whatever
        ' followed on that line.
        bs.AppendLine("Dim sk_ode_fun As ModuleFun2.ODEFunPtr2 = AddressOf " & Mid(s, i + 2, s.Length - i - 1))
        bs.Append("API_SolveODE45.Invoke(sk_ode_fun")
        Return (bs.ToString)
    End Function

    ''' <summary>
    ''' Loads the named file from the plugin folder under the application directory.
    ''' </summary>
    Public Function LoadAsm(ByVal name$) As Reflection.Assembly
        Return (Reflection.Assembly.LoadFile(My.Forms.FormNumber.ApplicationDirectoryName & "plugin\" & name))
    End Function
    ''' <summary>
    ''' Shows Rich in a borderless 600×400 modal box under a title, with an OK button. Rich is
    ''' reparented, made read-only and disposed when the box closes, so the caller must not use it
    ''' afterwards.
    ''' </summary>
    Public Sub DialogShow(ByRef Title$, ByRef Rich As System.Windows.Forms.RichTextBox)
        Dim form As New Form '输入窗口
        Dim la As New Label '提示
        Dim bu As New Button
        form.FormBorderStyle = FormBorderStyle.None
        form.Width = 600
        form.Height = 400
        bu.Font = New Font(Rich.Font.FontFamily, 12)
        bu.Text = ("确定")
        bu.Height = 30
        bu.Width = 80
        bu.Top = form.Height - 5 - bu.Height
        bu.Left = form.Width - 5 - bu.Width
        AddHandler bu.Click, AddressOf InputBox_But '绑定按钮点击事件
        form.Controls.Add(bu)

        la.Font = New Font(Rich.Font.FontFamily, 14)
        la.Left = 5
        la.Top = 8
        la.Text = Title
        form.Controls.Add(la)

        ' Rich fills the space between the title label and the button, with 5-pixel margins.
        Rich.Left = 5
        Rich.Top = la.Top + la.Height + 5
        Rich.Width = form.Width - 10
        Rich.Height = bu.Top - 5 - Rich.Top
        Rich.Font = bu.Font
        Rich.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Rich.ReadOnly = True
        Rich.WordWrap = False
        form.Controls.Add(Rich)

        form.TopMost = True
        form.StartPosition = FormStartPosition.CenterScreen
        AddHandler form.MouseDown, AddressOf InputBox_MouseDown
        AddHandler form.MouseUp, AddressOf InputBox_MouseUp
        AddHandler form.MouseMove, AddressOf InputBox_MouseMove
        Beep()
        form.ShowDialog()
        form.Dispose()
        la.Dispose()
        bu.Dispose()
        Rich.Dispose()
    End Sub
    ''' <summary>The ODE solver handed to compiled scripts (Type_ODE), created once.</summary>
    Private scriptOde_ As Type_ODE = Nothing

    ''' <summary>
    ''' Adapts ODE45Solve to the delegate shape expected by Type_ODE.
    ''' </summary>
    Private Sub ScriptODE45(fun As ModuleFun2.ODEFunPtr2, x0 As Double, ByRef y0 As Double(), ByRef x As Double(), ByRef y As Double(,))
        ODE45Solve(fun, x0, y0, x, y)
    End Sub

    ''' <summary>
    ''' Shows a borderless modal prompt and returns the text box content once the form closes.
    ''' Closing happens through the button or Enter, and DefaultReturn comes back if nothing was
    ''' edited.
    ''' </summary>
    Public Function InputBoxStr$(ByRef Tip$, ByRef Title$, ByVal DefaultReturn$, ByRef Fonts As Font)
        Dim form As New Form '输入窗口
        Dim la As New Label '提示
        Dim INTips As New System.Windows.Forms.RichTextBox '输入提示
        Dim INReturn As New System.Windows.Forms.TextBox '输入提示
        Dim bu As New Button
        form.FormBorderStyle = FormBorderStyle.None
        form.Width = 400
        form.Height = 240
        bu.Font = New Font(Fonts.FontFamily, 12)
        bu.Text = ("确定")
        bu.Height = 30
        bu.Width = 80
        bu.Top = form.Height - 5 - bu.Height
        bu.Left = form.Width - 5 - bu.Width
        AddHandler bu.Click, AddressOf InputBox_But '绑定按钮点击事件
        form.Controls.Add(bu)

        INReturn.Font = bu.Font
        INReturn.Left = 5
        INReturn.Top = bu.Top - 5 - INReturn.Height
        INReturn.Width = form.Width - 10
        INReturn.Text = DefaultReturn
        ' Enter in the text box closes the form just as the button does.
        AddHandler INReturn.KeyDown, AddressOf InputBox_KeyDown
        form.Controls.Add(INReturn)

        INTips.Left = 5
        INTips.Top = 40
        INTips.Width = form.Width - 10
        INTips.Height = INReturn.Top - 5 - INTips.Top
        INTips.Font = bu.Font
        INTips.Text = Tip
        INTips.BorderStyle = System.Windows.Forms.BorderStyle.None
        ' When the tip box gets focus, focus moves on to the input box, so clicking the tip text
        ' does not trap the caret there.
        AddHandler INTips.Enter, AddressOf InputBox_Call
        form.Controls.Add(INTips)

        la.Text = Title
        la.Left = 5
        la.Top = 10
        la.Font = New Font(Fonts.FontFamily, 14)
        form.Controls.Add(la)

        form.TopMost = True
        form.StartPosition = FormStartPosition.CenterScreen
        AddHandler form.MouseDown, AddressOf InputBox_MouseDown
        AddHandler form.MouseUp, AddressOf InputBox_MouseUp
        AddHandler form.MouseMove, AddressOf InputBox_MouseMove
        Beep()
        form.ShowDialog()

        ' The value is read before disposal; the controls are disposed after the form.
        InputBoxStr = INReturn.Text
        form.Dispose()
        INReturn.Dispose()
        bu.Dispose()
        la.Dispose()
        INTips.Dispose()
    End Function
    ''' <summary>
    ''' Works for both the button and the text box because each was added directly to the form, so
    ''' Parent is the Form.
    ''' </summary>
    Private Sub InputBox_But(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender.Parent, Form).Close()
    End Sub
    Private Sub InputBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            InputBox_But(sender, Nothing)
        End If
    End Sub
    Private Sub InputBox_Call(ByVal sender As Object, ByVal e As EventArgs)
        Dim fore As System.Windows.Forms.Form = sender.Parent
        Dim ctr As Control
        Dim tmpTextBox As New TextBox
        For Each ctr In fore.Controls
            ' Compares the type name suffix, which matches TextBox but not RichTextBox, since the
            ' latter ends in "RichTextBox".
            If ctr.GetType.ToString.EndsWith(".TextBox") Then
                ctr.Focus()
                Return
            End If
        Next
    End Sub
    ''' <summary>
    ''' Records the cursor's offset from the form's top-left corner and the press time, for dragging
    ''' by InputBox_MouseMove.
    ''' </summary>
    Private Sub InputBox_MouseDown(ByVal f As Object, ByVal e As MouseEventArgs)
        Input_Mouse = True
        Input_x = f.MousePosition.X - f.Left
        Input_y = f.MousePosition.Y - f.Top
        Input_t = Environment.TickCount
    End Sub

    Private Sub InputBox_MouseUp(ByVal sender As Object,
            ByVal e As System.Windows.Forms.MouseEventArgs)
        Input_Mouse = False
    End Sub

    ''' <summary>
    ''' Moves the form so that the recorded offset is kept, at most once every 80 ms. Input_Mouse is
    ''' cleared while moving, so moves that re-enter through DoEvents are ignored.
    ''' </summary>
    Private Sub InputBox_MouseMove(ByVal f As Object, ByVal e As MouseEventArgs)
        If Input_Mouse Then
            Input_Mouse = False
            If Environment.TickCount - Input_t > 80 Then
                Application.DoEvents()
                f.Left = f.MousePosition.X - Input_x
                f.Top = f.MousePosition.Y - Input_y
                Input_t = Environment.TickCount
            End If
            ' Dragging resumes only while a mouse button is still held; this covers a release that
            ' happened outside the form.
            Input_Mouse = Control.MouseButtons <> MouseButtons.None
        End If
    End Sub

End Module
