' Command handlers for the number form that turn parsed arguments into matrices or symbolic
' results: FFT filtering and transforms, help lookup for user and plugin functions, symbolic
' variable input, matrix builders and polynomial tools. Arguments name matrix variables in Math1
' (found by GetMathIndex), symbolic values in SymValue_ (found by GetSymIndex), or numbers written
' as text. Results go to ShowMatrix, or are appended to a symbol and shown with DispSyms. Most
' failures are reported through DispContant, after which the handler returns without output.
' PolyGetMatrixFromSym is the shared parser that turns a symbolic polynomial into a coefficient
' row for the Hurwitz, root, conversion and Sturm handlers.
Imports System.Text
Imports System.Reflection
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Private Function Hamiltonian(ByVal k As Double(,), ByVal m As Integer, ByRef ret As Double(,)) As Integer
        If (m Mod 2) = 1 Then Return 1
        If Run_Function.Math_Matrix_SPD(k) = -1 Then Return 2
        Dim mk = m \ 2
        ' m becomes the last index, so J_ is m×m in the original m, and m+1 restores that size for
        ' the multiply.
        m -= 1
        Dim J_(m, m) As Double
        For i = mk To m
            J_(i, i - mk) = 1.0#
        Next
        For i = 0 To mk - 1
            J_(i, i + mk) = -1.0#
        Next
        Run_Function.Math_Matrix_Mul(J_, k, m + 1, ret)
        Hamiltonian = 0
    End Function


    ''' <summary>
    ''' Reads the source matrix and three numbers, filters the data with the band limits and
    ''' sampling rate, and shows a result of the same shape in output slot 0.
    ''' </summary>
    Private Sub DataFilterByFFT(ByVal src As String, ByVal fs As String, ByVal downF As String, ByVal upF As String)
        Dim Matrix As Matrix = Nothing
        Dim Fs_, Down_, Up_ As Double
        If GetMatrixFromVar(src, 1, Matrix) = False Then Exit Sub
        If GetDoubleFromStr(fs, Fs_, 1024, 2) = False Then Exit Sub
        If GetDoubleFromStr(downF, Down_, 0, 3) = False Then Exit Sub
        If GetDoubleFromStr(upF, Up_, 1.0E+300, 4) = False Then Exit Sub

        ' Orders the band so the lower limit is passed first; for example 50 and 10 become 10 and
        ' 50.
        If Down_ > Up_ Then
            Dim K_ = Down_
            Down_ = Up_ : Up_ = K_
        End If

        Dim Ret_(0, 0) As Double
        Dim m_ = Matrix.K1.GetLength(0)
        Dim n_ = CInt(Matrix.K1.Length / m_)
        ReDim Ret_(m_ - 1, n_ - 1)
        ' The (0,0) elements are passed with Ret_.Length, so the callee works over the whole
        ' row-major buffers from their first element.
        ModuleFun.data_FilterByFFT(Matrix.K1(0, 0), Ret_(0, 0), Down_, Up_, Fs_, 0, Ret_.Length)
        ShowMatrix(Ret_, 0)
    End Sub

    ''' <summary>
    ''' Either the real or the imaginary part may be left empty, and the missing one becomes zeros
    ''' of the other's shape. When both are given they must match in row count and element count.
    ''' Real output goes to slot 0 and imaginary output to slot 1.
    ''' </summary>
    Private Sub FFT2D(ByVal real As String, ByVal imag As String, ByVal isInv As Boolean)
        Dim Matrix1 As Matrix = Nothing
        Dim Matrix2 As Matrix = Nothing
        If (real <> "") AndAlso (GetMatrixFromVar(real, 1, Matrix1) = False) Then Exit Sub
        If (imag <> "") AndAlso (GetMatrixFromVar(imag, 1, Matrix2) = False) Then Exit Sub
        Dim x1(0, 0) As Double
        Dim x2(0, 0) As Double
        If Matrix1 Is Nothing Then
            If Matrix2 Is Nothing Then
                DispContant("参数不能为空", False)
                Exit Sub
            Else
                x2 = Matrix2.K1
                ' The column count is the element count divided by the rows; for example, 12
                ' elements in 3 rows give a 3×4 zero matrix.
                ReDim x1(x2.GetLength(0) - 1, x2.Length / x2.GetLength(0) - 1)
            End If
        Else
            If Matrix2 Is Nothing Then
                x1 = Matrix1.K1
                ReDim x2(x1.GetLength(0) - 1, x1.Length / x1.GetLength(0) - 1)
            Else
                If (Matrix1.m <> Matrix2.m) Or (Matrix1.K1.Length <> Matrix2.K1.Length) Then
                    DispContant("两个参数维度不匹配", False)
                    Exit Sub
                End If
                x1 = Matrix1.K1
                x2 = Matrix2.K1
            End If
        End If
        Dim Ret1(0, 0) As Double
        Dim Ret2(0, 0) As Double
        Dim m_ = x1.GetLength(0)
        Dim n_ = CInt(x1.Length / m_)
        ReDim Ret1(m_ - 1, n_ - 1)
        ReDim Ret2(m_ - 1, n_ - 1)

        If isInv Then
            ModuleFun.data_InvFFT2D(x1(0, 0), x2(0, 0), m_, n_, 1, Ret1(0, 0), Ret2(0, 0), 0)
        Else
            ModuleFun.data_FFT2D(x1(0, 0), x2(0, 0), m_, n_, 1, Ret1(0, 0), Ret2(0, 0), 0)
        End If

        ShowMatrix(Ret1, 0)
        ShowMatrix(Ret2, 1)
    End Sub

    Private Sub FFT(ByVal x As String, ByVal isInv As Boolean)
        Dim m As Matrix = Nothing
        If GetMatrixFromVar(x, 1, m) = False Then Exit Sub
        ' Twice the row count below the element count means more than two columns, for example 3
        ' rows holding 9 elements.
        If (m.m * 2) < m.K1.Length Then
            DispContant("参数的列数不能超过2", False)
            Exit Sub
        End If
        Dim Ret(0, 0) As Double
        If isInv Then
            ModuleExportFun.InvFFT(m.K1, Ret)
        Else
            ModuleExportFun.FFT(m.K1, Ret)
        End If

        ShowMatrix(Ret, 0)
    End Sub
    ''' <summary>
    ''' Searches the application's DefineFunction folder in this order: Matrix\name.txt is printed
    ''' as custom function code; VBNET\name.txt or .vb is opened highlighted in a FormProgram
    ''' window; VBNET\name.exe or .dll is asked for a hint string. If none of these exists, a
    ''' FormHelp window opens on the 矩阵运算 topic. The label blocks are reached only by GoTo, never by
    ''' falling through.
    ''' </summary>
    Private Sub HelpCommand(ByVal name_ As String, ByRef e As KeyEventArgs)
        Dim filename_ As String
        Dim str_ As String = ApplicationDirectoryName
        GoTo DefineFunction
HelpForm:
        Dim H = New FormHelp
        H.BackColor = BackColor
        H.TopMost = TopMost
        H.SetText = "矩阵运算\" & name_
        ' When a key press started the command, the key is suppressed and a line break is appended
        ' to the input box the type selector picks (index 1 is the expression box).
        If e IsNot Nothing Then
            e.SuppressKeyPress = True
            If ToolStripComboBox_Type.SelectedIndex = 1 Then
                RichTextBox_express.AppendText(vbCrLf)
            Else
                RichTextBox_math1.AppendText(vbCrLf)
            End If
        End If
        H.Show()
        Exit Sub
DefineFunction:


        str_ += "DefineFunction\"
        filename_ = str_ & "Matrix\" & name_ & ".txt"
        If My.Computer.FileSystem.FileExists(filename_) Then
            filename_ = name_ + "为自定义函数,其执行代码如下:" + vbCrLf + My.Computer.FileSystem.ReadAllText(filename_) + vbCrLf
            DispContant(filename_, False)
            Exit Sub
        End If

        filename_ = str_ & "VBNET\" & name_ & ".txt"
        If My.Computer.FileSystem.FileExists(filename_) Then
' Reached directly for a .txt file, or by jump for a .vb file.
VBNETFileLoad:

            RichTextBox_HighlightFunction.Text = My.Computer.FileSystem.ReadAllText(filename_, Encoding.Default)

' Also the jump target for the assembly path, which has already put the hint text into
' RichTextBox_HighlightFunction.
VBNETForm:
            Dim F = New FormProgram
            F.RichTextBox_HighlightFunction = RichTextBox_HighlightFunction

            F.FilePath = filename_
            ' The window is first shown hidden while it switches to VB.NET mode and colors the
            ' text. The colored Rtf is then copied into its code box before it becomes visible;
            ' Visible = 0 and 1 convert to False and True.
            F.IsPop = -1
            F.Visible = 0
            F.Show()
            F.VBNETToolStripMenuItem_Click(Nothing, Nothing)
            F.ColorFunction(0, RichTextBox_HighlightFunction.Lines.Count - 1)
            F.RichTextBox_Code.Rtf = RichTextBox_HighlightFunction.Rtf
            F.IsPop = 0
            F.Visible = 1
            F.Show()
            F.TopMost = TopMost

            If e IsNot Nothing Then
                e.SuppressKeyPress = True
                RichTextBox_math1.AppendText(vbCrLf)
            End If

            F.Show()
            F.Focus()

            Exit Sub
        End If

        filename_ = str_ & "VBNET\" & name_ & ".vb"
        If My.Computer.FileSystem.FileExists(filename_) Then GoTo VBNETFileLoad
        filename_ = str_ & "VBNET\" & name_ & ".exe"
        If My.Computer.FileSystem.FileExists(filename_) Then GoTo VBNETEXEFileLoad
        filename_ = str_ & "VBNET\" & name_ & ".dll"
        If My.Computer.FileSystem.FileExists(filename_) Then GoTo VBNETEXEFileLoad
        GoTo HelpForm
VBNETEXEFileLoad:
        ' The plugin must expose a type named "Test" with a public static parameterless method
        ' "hint" that returns text, and a non-empty result is shown in the program window.
        ' Exceptions from the call are swallowed and lead to the no-help message.
        Dim ass = Assembly.LoadFile(filename_)
        If ass IsNot Nothing Then
            Dim tp = ass.GetType("Test")
            If tp IsNot Nothing Then
                Dim MInfo = tp.GetMethod("hint")

                If MInfo IsNot Nothing Then
                    Try
                        str_ = MInfo.Invoke(Nothing, Nothing)
                        If (str_ <> "") Then
                            RichTextBox_HighlightFunction.Text = str_
                            MInfo = Nothing

                            tp = Nothing
                            ass = Nothing
                            GoTo VBNETForm
                        End If
                    Catch ex As Exception

                    End Try
                    MInfo = Nothing
                End If
                tp = Nothing
            End If

            ass = Nothing
            DispContant("此插件函数没有任何帮助文件:" + filename_, False)
            Exit Sub
        End If
        DispContant("此插件函数文件有问题", False)
        Exit Sub
    End Sub

    'Sym函数
    Private Sub 创建符号变量(ByVal code As String, ByRef e As KeyEventArgs)
        code = code.Replace(" ", "")
        Dim I_ = code.IndexOf(Chr(34))
        Dim name_ As String
        ' Nothing happens when there is no quote, or when the quote is the last character.
        If (I_ > -1) And (I_ < code.Length - 1) Then

            name_ = Mid(code, 1, I_).Replace(" ", "").ToLower
            ' Because spaces are already removed, the name has length I_ and still ends with the
            ' "=" before the quote; taking I_-1 characters drops it.
            If name_.EndsWith("=") Then name_ = Mid(name_, 1, I_ - 1)
            If name_ = "" Then name_ = "ans"
            ' A name rejected by NameIsApply ends the command. Only the newline in the input box
            ' is produced, and only when a key press is being handled outside display and
            ' multi-command modes.
            If NameIsApply(name_) = False Then
                If (IsDispConstant = False) AndAlso (e IsNot Nothing) AndAlso (IsRunMulComment = False) Then
                    e.SuppressKeyPress = True
                    RichTextBox_math1.AppendText(vbCrLf)
                    RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                End If
                Exit Sub
            End If

            ' Mid is 1-based, so the value starts at I_+2, just past the quote. Trace a="x^2+1":
            ' I_=2 and length 9, so Mid(code,4,5) is x^2+1; without the closing quote the length
            ' is 8 and Mid(code,4,5) is the same.
            If code.EndsWith(Chr(34)) Then
                code = Mid(code, I_ + 2, code.Length - I_ - 2)
            Else
                code = Mid(code, I_ + 2, code.Length - I_ - 1)
            End If

            If code.Trim() = "" Then Exit Sub
            If name_.EndsWith("=") Then name_ = Mid(name_, 1, name_.Length - 1)
            If name_ = "" Then name_ = "ans"
            I_ = Me.SymIndex(name_)
            code = code.Replace(" ", "")
            ' Each call appends another value to the symbol's list, while readers such as Polyeig
            ' use item 0.
            SymValue_(I_).ArryValue.Add(code)
            If IsDispConstant Then
                DispSyms(I_)
            Else
                If (e IsNot Nothing) AndAlso (IsRunMulComment = False) Then
                    e.SuppressKeyPress = True
                    RichTextBox_math1.AppendText(vbCrLf)
                    RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes coefficients, highest power first, from a one-row matrix variable or from a symbolic
    ''' polynomial in y, and lays them out column by column in a matrix with one more row than the
    ''' coefficient count.
    ''' </summary>
    Private Sub Hurwitz(ByVal x As String, ByVal y As String, ByVal name_ As String)
        Dim Ret1(0, 0) As Double
        Dim I_ = GetMathIndex(x)
        If I_ > -1 Then
            If Math1(I_).m > 1 Then
                DispContant("创建Hurwitz矩阵时,多项式系数矩阵必须是行数为1的矩阵", False)
                Exit Sub
            End If
            Math1(I_).GetK(Ret1)
        Else
            I_ = GetSymIndex(x)
            If I_ = -1 Then
                DispContant("无法识别的句柄:" & x, False)
                Exit Sub
            End If
            If PolyGetMatrixFromSym(SymValue_(I_).ArryValue.Item(0), y, Ret1) = 0 Then
                DispContant("非多项式句柄:" & x, False)
                Exit Sub
            End If
        End If

        If Ret1.Length < 2 Then
            DispContant("用本函数创建矩阵时,多项式系数不能少于2个.", False)
            Exit Sub
        End If
        Dim m = Ret1.Length - 1
        Dim n = Ret1.Length
        Dim w1 = n
        Dim w2 = m
        Dim w4 As Integer
        Dim Wz(n, m) As Double
        ' Each column, starting from the last, is filled bottom-up from row w1 with coefficients
        ' w2..m. w2 steps back by 2 per column, and once it goes negative the starting row moves
        ' up by the overshoot. Tracing a0,a1,a2 gives rows [a1,0,0], [a0,a2,0], [0,a1,0],
        ' [0,a0,a2].
        For i = m To 0 Step -1
            w4 = w1
            For j = w2 To m
                If w4 < 0 Then Exit For
                Wz(w4, i) = Ret1(0, j)
                w4 -= 1
            Next
            w2 -= 2
            If w2 < 0 Then
                w1 += w2
                w2 = 0
            End If
        Next
        ShowMatrix(Wz, name_)

    End Sub

    ''' <summary>
    ''' Fills an n×n symmetric matrix with k(i,j) = (min(i,j)+1)/(max(i,j)+1) and 1 on the diagonal.
    ''' Example n=3: k(0,1)=1/2, k(0,2)=1/3, k(1,2)=2/3.
    ''' </summary>
    Private Sub Lehmer(ByVal n As Integer, ByRef k(,) As Double)
        Dim i_, j_ As Integer
        n -= 1
        ' ReDim zeroes k, so the += on the upper triangle starts from 0.
        ReDim k(n, n)
        For i_ = 0 To n
            k(i_, i_) = 1.0#
            j_ = i_
            While j_ < n
                j_ += 1
                k(i_, j_) += (i_ + 1) / (j_ + 1)

                k(j_, i_) = k(i_, j_)
            End While
        Next i_
    End Sub

    ''' <summary>
    ''' Returns a 1×columns row holding each column's sum, or the sum of its entries raised to Nm
    ''' when Nm is not 1. For example, column [1,2] gives 3 for Nm=1 and 5 for Nm=2.
    ''' </summary>
    Private Function ColSum(ByRef K As Double(,), ByRef Nm As Double) As Double(,)
        Dim m = K.GetLength(0)
        Dim n = (K.Length \ m) - 1
        m -= 1
        Dim v As Double
        Dim KColSum_(0, n) As Double
        Dim i, j As Integer
        If Nm = 1.0# Then
            For j = 0 To n
                v = 0
                For i = 0 To m
                    v += K(i, j)
                Next
                KColSum_(0, j) = v
            Next
        Else
            For j = 0 To n
                v = 0
                For i = 0 To m
                    v += K(i, j) ^ Nm
                Next
                KColSum_(0, j) = v
            Next
        End If
        Return KColSum_
    End Function

    ''' <summary>
    ''' Each operand is a matrix variable or a number read as 1×1, and both must have the same row
    ''' count r. An all-zero X gives [[0,1],[-1,0]]. Otherwise, with |X| taken elementwise and s a
    ''' scale, the result is the 2r-row block matrix [[|X|/s, X·pinv(|X|)·Y/s], [−X·pinv(|X|)·Y/s,
    ''' |X|/s]].
    ''' </summary>
    Private Sub Givens(ByVal xf As String, ByVal yf As String, ByVal name_ As String)
        Dim m_ As Integer
        Dim n_ As Integer
        Dim m4 As Integer
        Dim i_ As Integer
        Dim j_ As Integer
        Dim Kx(0, 0) As Double
        Dim Ky(0, 0) As Double
        Dim Ki(0, 0) As Double
        Dim Ret1(0, 0) As Double

        i_ = GetMathIndex(xf)
        If i_ = -1 Then
            Try
                Kx(0, 0) = CDbl(xf)
                m_ = 1
            Catch ex As Exception
                DispContant("非矩阵变量或者非数字变量:" & xf, False)
                Exit Sub
            End Try
        Else
            Math1(i_).GetK(Kx)
            m_ = Math1(i_).m
        End If
        j_ = GetMathIndex(yf)
        If j_ = -1 Then
            Try
                Ky(0, 0) = CDbl(yf)
                n_ = 1
            Catch ex As Exception
                DispContant("非矩阵变量或者非数字变量:" & yf, False)
                Exit Sub
            End Try
        Else
            Math1(j_).GetK(Ky)
            n_ = Math1(j_).m
        End If
        If m_ <> n_ Then
            DispContant("矩阵维数不对应,行数必须一致", False)
            Exit Sub
        End If

        m4 = (Kx.Length \ m_) - 1
        m_ -= 1
        Dim ABS5(m_, m4) As Double
        Dim Tag_ = True
        For i_ = 0 To m_
            For j_ = 0 To m4
                ABS5(i_, j_) = Math.Abs(Kx(i_, j_))
                ' Tag_ stays True only while every |X| entry is zero.
                If Tag_ AndAlso (ABS5(i_, j_) > 0) Then
                    Tag_ = False
                End If
            Next
        Next
        Dim BabyKu(0, 0) As Double
        If Tag_ Then
            ReDim BabyKu(1, 1)
            BabyKu(0, 1) = 1.0#
            BabyKu(1, 0) = -1.0#
            m_ = 2
        Else
            Dim m8 As Double = 0.0#
            ' From here n_ holds Y's column count instead of its row count.
            n_ = (Ky.Length \ n_)
            Dim m7(,) As Double = Nothing
            ' For a single row, s is the Euclidean length of the joined row [X Y]; for example
            ' X=[3] and Y=[4] give s=5.
            If m_ = 0 Then
                For i_ = 0 To m4
                    m8 += Kx(0, i_) * (Kx(0, i_))
                Next
                For j_ = 0 To Ky.Length - 1
                    m8 += Ky(0, j_) * Ky(0, j_)
                Next
                m8 = Math.Sqrt(m8)
            Else
                ReDim BabyKu(m_, Kx.Length + Ky.Length - 1)
                For i_ = 0 To m_
                    For j_ = 0 To m4
                        BabyKu(i_, j_) = Kx(i_, j_)
                    Next
                    For j_ = m4 + 1 To m4 + n_
                        BabyKu(i_, j_) = Ky(i_, j_ - m4 - 1)
                    Next
                Next
                ' For more than one row, s is the largest entry in the first column of the SVD
                ' result of [X Y], and a return below 1 aborts.
                If Run_Function.Math_Matrix_Svd(BabyKu, m_ + 1, Ret1) < 1 Then
                    DispContant("函数运行失败.", False)
                    Exit Sub
                End If
                j_ = Ret1.Length
                m8 = Ret1(0, 0)
                While j_ > 1
                    j_ -= 1
                    If Ret1(j_, 0) > m8 Then
                        m8 = Ret1(j_, 0)
                    End If
                End While
            End If
            ' Y is scaled in place, and m7 keeps |X|/s for both diagonal blocks.
            For i_ = 0 To m_
                For j_ = 0 To n_ - 1
                    Ky(i_, j_) /= m8
                Next
            Next
            ReDim m7(m_, m4)
            For i_ = 0 To m_
                For j_ = 0 To m4
                    m7(i_, j_) = ABS5(i_, j_) / m8
                Next
            Next
            ' pinv is taken of the unscaled |X| in ABS5. ABS5 and Kx are then reused as buffers,
            ' ending with Kx = X·pinv(|X|)·(Y/s), which has r rows and Y's column count.
            Run_Function.Math_Matrix_Pinv(ABS5, Ret1)
            Run_Function.Math_Matrix_Mul(Kx, Ret1, m4 + 1, ABS5)
            Run_Function.Math_Matrix_Mul(ABS5, Ky, m_ + 1, Kx)
            ReDim BabyKu(m_ + m_ + 1, m4 + n_)
            For i_ = 0 To m_
                For j_ = 0 To m4
                    BabyKu(i_, j_) = m7(i_, j_)
                Next
                For j_ = m4 + 1 To m4 + n_
                    BabyKu(i_, j_) = Kx(i_, j_ - m4 - 1)
                Next
            Next
            ' m_ becomes r, the first row of the lower block. That block swaps the column order:
            ' −Kx comes first, then |X|/s.
            m_ += 1
            For i_ = m_ To 2 * m_ - 1
                For j_ = 0 To n_ - 1
                    BabyKu(i_, j_) = -Kx(i_ - m_, j_)
                Next
                For j_ = n_ To n_ + m4
                    BabyKu(i_, j_) = m7(i_ - m_, j_ - n_)
                Next
            Next
            m_ += m_
        End If
        ShowMatrix(BabyKu, name_)
    End Sub

    ''' <summary>
    ''' Finds the roots of a polynomial given as a one-row coefficient matrix (highest power first)
    ''' or as a symbolic polynomial in x. The roots are stored as text lines x(1)=…, x(2)=… in the
    ''' symbol name_.
    ''' </summary>
    Private Sub Polyeig(ByVal f As String, ByVal x As String, ByVal name_ As String)
        Dim I_ = GetMathIndex(f)
        Dim K_(0, 0) As Double
        Dim n_ As Integer
        I_ = GetMathIndex(f)
        If I_ = -1 Then
            I_ = GetSymIndex(f)
            If I_ = -1 Then
                DispContant("无法识别的变量:" & f, False)
                Exit Sub
            End If
            f = SymValue_(I_).ArryValue.Item(0)
            If PolyGetMatrixFromSym(f, x, K_) = 0 Then
                Exit Sub
            End If
        Else
            If Math1(I_).m > 1 Then
                DispContant("多项式系数矩阵必须是行数为1的矩阵", False)
                Exit Sub
            End If
            Math1(I_).GetK(K_)
            ' Leading zero coefficients are dropped, and if none is nonzero the For loop leaves I_
            ' at K_.Length. For example, [0,0,1,2,3] gives I_=2 and becomes [1,2,3].
            For I_ = 0 To K_.Length - 1
                If K_(0, I_) <> 0 Then Exit For
            Next
            If (I_ > 0) Then
                If I_ >= K_.Length - 1 Then
                    ' At most the last coefficient is nonzero, so the polynomial is a constant and is
                    ' rejected below.
                    ReDim K_(0, 0)
                Else
                    n_ = 0
                    While I_ < K_.Length
                        K_(0, n_) = K_(0, I_)
                        I_ += 1
                        n_ += 1
                    End While
                    n_ -= 1
                    ReDim Preserve K_(0, n_)
                End If
            End If
        End If
        Dim Ret1(0, 1) As Double
        If K_.Length = 1 Then
            DispContant("多项式系数个数必须大于1才有意义", False)
            Exit Sub
        ElseIf K_.Length = 2 Then
            ' A linear a0·x+a1 stores a1/a0, which the sign flip below turns into the root −a1/a0;
            ' for example, [2,4] yields x(1)=-2.
            Ret1(0, 0) = K_(0, 1) / K_(0, 0)
        Else
            I_ = K_.Length
            ' Divides from the last coefficient down to index 1, so the divisor K_(0,0) stays
            ' unchanged throughout.
            While I_ > 1
                I_ -= 1
                K_(0, I_) /= K_(0, 0)
            End While
            I_ = K_.Length - 2
            Dim K2(I_, I_) As Double
            ' K2 is a companion matrix with ones on the subdiagonal and a first row of the
            ' normalized coefficients in alternating signs (+c1, −c2, +c3…), so its eigenvalues
            ' are the negated roots. Example x²−3x+2: K2=[[-3,-2],[1,0]] has eigenvalues −1 and
            ' −2, which are output as 1 and 2.
            Dim z_ = True
            I_ = 1
            While I_ < K_.Length
                If I_ < K_.Length - 1 Then
                    K2(I_, I_ - 1) = 1.0#
                End If
                If z_ Then
                    K2(0, I_ - 1) = K_(0, I_)
                    z_ = False
                Else
                    z_ = True
                    K2(0, I_ - 1) = -K_(0, I_)
                End If

                I_ += 1
            End While
            I_ = K_.Length - 1

            If Run_Function.Math_Matrix_EigenValue(K2, I_, 400, 7, Ret1, True) = False Then
                DispContant("求解失败", False)
                Exit Sub
            End If
        End If
        ' Ret1 holds one root per row as real and imaginary parts. The loop runs from the last
        ' root and prepends each line, so the text lists x(1) first.
        I_ = CInt(Ret1.Length / 2)
        f = ""
        While I_ > 0
            x = "x(" & I_.ToString & ")="
            I_ -= 1
            Ret1(I_, 0) = -Ret1(I_, 0)
            Ret1(I_, 1) = -Ret1(I_, 1)
            If Ret1(I_, 0) = 0 Then
                If Ret1(I_, 1) = 0 Then
                    x += "0"
                Else
                    x = x & Ret1(I_, 1).ToString & "i"
                End If
            Else
                x = x & Ret1(I_, 0).ToString
                If Ret1(I_, 1) <> 0 Then
                    x = x & "+" & Ret1(I_, 1).ToString & "i"
                End If
            End If
            f = x & vbCrLf & f
        End While
        ' Adds a leading line break and cuts the trailing one; "+-" becomes "-" for negative
        ' imaginary parts.
        f = vbCrLf & Mid(f, 1, f.Length - 2).Replace("+-", "-")
        I_ = SymIndex(name_)
        SymValue_(I_).ArryValue.Add(f)
        DispSyms(I_)
    End Sub


    ''' <summary>
    ''' Parses an expanded polynomial, after renaming its variable to x, into a one-row array of
    ''' coefficients from the highest power down, adding like powers together. Example: 3x^2-x+5
    ''' becomes 3x^2+-1x+5, splits into 3x^2, -1x and 5, and gives [3,-1,5]. Failures are reported
    ''' here and return False, so callers just exit.
    ''' </summary>
    Private Function PolyGetMatrixFromSym(ByVal f As String, ByVal x As String, ByRef k(,) As Double) As Boolean

        If x <> "x" Then
            f = RegReplace(f, "\b" & x & "\b", "x")
        End If
        ' Rejects any parenthesis, and any dot after ^digits (a non-integer exponent).
        Dim check0 As New Regex("(?<=\^\d+)[\.]|[\()]")
        f = Run_Function.Simplef(f)
        If (f = "") Or (check0.IsMatch(f)) Then
            DispContant("不符合规定的多项式", False)
            Return False
        End If

        ' These replacements make every term a coefficient followed by an optional x^power, joined
        ' by "+", so splitting on "+" yields signed terms.
        f = f.Replace("*", "")
        f = f.Replace("+x", "+1x")
        f = f.Replace("-x", "-1x")
        If f.StartsWith("x") Then f = "1" + f
        f = f.Replace("-", "+-")
        If f.StartsWith("+") Then f = Mid(f, 2, f.Length - 1)
        Dim F_() As String = f.Split("+"c)
        Dim n_ As Integer = F_.Length - 1
        Dim m1(n_, 1) As Double

        Try
            Dim I2 As Integer
            Dim N2 As Double = 0
            While n_ >= 0
                I2 = F_(n_).IndexOf("x")
                If I2 = -1 Then
                    m1(n_, 0) = CDbl(F_(n_))
                Else
                    m1(n_, 0) = CDbl(Mid(F_(n_), 1, I2))
                    F_(n_) = Mid(F_(n_), I2 + 1, F_(n_).Length - I2)
                    If F_(n_).StartsWith("x^") Then
                        m1(n_, 1) = CDbl(Mid(F_(n_), 3, F_(n_).Length - 2))
                    Else
                        m1(n_, 1) = 1
                    End If
                End If
                ' N2 ends as the highest exponent, which sets the array length to N2+1.
                If m1(n_, 1) > N2 Then N2 = m1(n_, 1)
                n_ -= 1
            End While
            I2 = N2
            ReDim k(0, I2)
            Dim I3 = I2
            n_ = F_.Length
            While n_ > 0
                n_ -= 1
                ' Exponent p goes to index N2−p, so the constant lands last.
                I2 = I3 - CInt(m1(n_, 1))
                k(0, I2) += m1(n_, 0)
            End While
            Return True

        Catch ex As Exception
            DispContant("不符合规定的多项式", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts the first stored value of a symbol into its coefficient row and shows it under
    ''' name_. Returns False when f is not a symbol or parsing fails.
    ''' </summary>
    Private Function PolySymToMatrix(ByVal f As String, ByVal x As String, ByVal name_ As String) As Boolean
        Dim I_ = GetSymIndex(f)
        If I_ = -1 Then Return False
        f = SymValue_(I_).ArryValue.Item(0).Replace(" ", "")
        Dim Ret1(0, 0) As Double

        If PolyGetMatrixFromSym(f, x, Ret1) = 0 Then
            Return False
        End If
        ShowMatrix(Ret1, name_)
        Return True
    End Function

    ''' <summary>
    ''' Reads the number value_ and gets coefficients from a matrix with exactly one row or from a
    ''' symbol's polynomial in x. These are passed to PolySturm and the scalar result is shown under
    ''' name_, with a negative result reported as failure.
    ''' </summary>
    Private Sub PolySturm_(ByVal f As String, ByVal x As String, ByVal value_ As String, ByVal name_ As String)
        Dim I_ = GetMathIndex(f)
        Dim X0 As Double
        Dim Ret1(0, 0) As Double
        Try
            X0 = CDbl(value_)
        Catch ex As Exception
            DispContant("错误的数据" + value_, False)
            Exit Sub
        End Try

        If I_ = -1 Then
            I_ = GetSymIndex(f)
            If I_ = -1 Then
                DispContant("无法识别的变量名称:" + f, False)
                Exit Sub
            ElseIf PolyGetMatrixFromSym(SymValue_(I_).ArryValue.Item(0), x, Ret1) = 0 Then
                DispContant("此符号句柄不是正规的符号多项式" + f, False)
                Exit Sub
            End If
        Else
            If Math1(I_).m <> 1 Then
                DispContant("多项式系数矩阵必须是行数为1的矩阵", False)
                Exit Sub
            Else
                Math1(I_).GetK(Ret1)
            End If
        End If

        X0 = PolySturm(Ret1, 1, f, X0)
        If X0 < 0 Then
            DispContant("求解失败", False)
            Exit Sub
        End If

        ShowMatrix(X0, name_)
    End Sub

End Class
