' Checks user-chosen variable names against reserved constants, function keys and an internal
' naming pattern, and runs a polynomial fit between two stored matrices. NameIsApply strips line
' feeds from the caller's string in place, reports each rejection through DispContant and returns
' True only when every check passes. PolyFit_Call resolves x and y as matrices, sizes the result
' buffer from the optional third argument and hands both to math_polyFit.
Imports System.Text
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports MathSwordPlugin
Imports System.Security.Cryptography
Imports MathSwordThird

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Function NameIsApply(ByRef name_ As String) As Boolean
        name_ = name_.Replace(vbLf, "")
        If name_ = "" Then
            Return False
        End If
        Dim _Patn As New System.Text.RegularExpressions.Regex("sk\d*")
        If name_ = "e" Or name_ = "pi" Then
            DispContant("禁用的变量名称:" & name_ & ".因为本名称已经被作为特殊的常量使用.", False)
            Return False
        End If
        If keyTipMatrix_.isFunKey(name_) Then
            DispContant("禁用的变量名称:" & name_ & ".因为本名称已经被作为函数使用.", False)
            Return False
        End If
        If _Patn.IsMatch(name_) Then
            ' The first match must cover the whole name, so "sk12" is rejected while "ask1"
            ' passes, because its match "sk1" differs.
            If _Patn.Match(name_).Value = name_ Then
                '一样
                DispContant("禁用的变量名称:" & name_ & ".因为本名称可能和某些内部运算函数名称冲突.", False)
                Return False
            End If
        End If
        Dim i As Integer
        Dim v As Integer
        i = name_.Length
        v = Asc(Mid(name_, 1, 1))
        ' The first character must be a lowercase a to z.
        If v < 97 Or v > 122 Then
            DispContant("变量名称必须以字母开头:" & name_, False)
            Return False
        End If
        ' Checks from the last character down to the second; only digits, underscore (95) and
        ' lowercase letters pass, so "x_1" is accepted and "xA" (65) is rejected.
        While i > 1
            v = Asc(Mid(name_, i, 1))
            If v < 48 Or v > 122 Then
                DispContant("不规则的命名:" & name_, False)
                Return False
            End If

            '_ 95
            If v > 57 And v <> 95 And v < 97 Then
                DispContant("不规则的命名:" & name_, False)
                Return False
            End If
            i -= 1
        End While
        NameIsApply = True
    End Function
    Private Sub PolyFit_Call(x As String, y As String, n As String)
        Dim v1 As Matrix = Nothing
        If GetMatrixFromVar(x, 1, v1) = False Then Exit Sub
        Dim v2 As Matrix = Nothing
        If GetMatrixFromVar(y, 2, v2) = False Then Exit Sub
        If v1.K1.Length <> v2.K1.Length Then
            DispContant("第1,2个参数维度不一致", False)
            Exit Sub
        End If
        ' Three slots by default; with n = 4, ReDim gives five slots, indices 0 to 4.
        Dim ress(0, 2) As Double
        Dim res As Double
        Dim nD As Integer
        If n <> "" Then
            nD = 0
            If Integer.TryParse(n, nD) = False Then
                ' A non-integer n is read as a variable name, which must hold exactly one value
                ' within -0.0001 to 100000; CInt then rounds it, so 2.6 becomes 3.
                nD = GetMathIndex(n)

                If nD = -1 Then
                    DispContant("第3个参数有误", False)
                    Exit Sub

                End If
                If Math1(nD).K1.Length <> 1 Or Math1(nD).K1(0, 0) < -0.0001 Or Math1(nD).K1(0, 0) > 100000 Then
                    DispContant("第3个参数有误", False)
                    Exit Sub

                End If
                nD = CInt(Math1(nD).K1(0, 0))

            End If
            If nD < 0 Then
                DispContant("第3个参数范围有误", False)
                Exit Sub
            End If
            ReDim ress(0, nD)
        End If

        ' Passes the first elements of x, y and the buffer with their element counts; the returned
        ' value is shown after the buffer.
        res = math_polyFit(v1.K1(0, 0), v2.K1(0, 0), ress(0, 0), v1.K1.Length, ress.Length)
        ShowMatrix(ress, 0)
        ShowMatrix(res, 1)
    End Sub
End Class
