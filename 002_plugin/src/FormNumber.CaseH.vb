' Routes a parsed command whose name begins with "h" to the calculation routine for that command,
' checking first that the argument count fits. The caller supplies the lowercase command name, the
' argument strings in arry and their count in n. Each matched branch either calls a shared helper
' with an enum that selects the function, or shows a count message through DispContant with False.
' A name that matches no branch sets IsRun to True for the caller to read.
Option Strict Off
Option Explicit On

Imports TalteVio
Imports System.Runtime.InteropServices.Marshal
Imports VBMath
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' IsRun is written only in the Case Else branch, so a matched command leaves it as the caller
    ''' passed it in.
    ''' </summary>
    Private Sub Case_h(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        Select Case comment
            Case "hypergeometric0f1"
                ' Each hypergeometric variant has one required count: 0F1 needs 2, 1F1 and mFn and
                ' U need 3, and 2F1 needs 4. All of them go to HypergeometricFun, which receives
                ' the whole array.
                If n = 2 Then
                    HypergeometricFun(arry, CalFunType_E.Hypergeometric0F1_E)
                Else
                    DispContant("Hypergeometric0F1只接收2个参数", False)
                End If
            Case "hypergeometric1f1"
                If n = 3 Then
                    HypergeometricFun(arry, CalFunType_E.Hypergeometric1F1_E)
                Else
                    DispContant("Hypergeometric1F1只接收3个参数", False)
                End If
            Case "hypergeometric2f1"
                If n = 4 Then
                    HypergeometricFun(arry, CalFunType_E.Hypergeometric2F1_E)
                Else
                    DispContant("Hypergeometric2F1只接收4个参数", False)
                End If
            Case "hypergeometric_mfn"
                If n = 3 Then
                    HypergeometricFun(arry, CalFunType_E.Hypergeometric_mFn_E)
                Else
                    DispContant("Hypergeometric_mFn只接收3个参数", False)
                End If
            Case "hypergeometricu"
                If n = 3 Then
                    HypergeometricFun(arry, CalFunType_E.HypergeometricU_E)
                Else
                    DispContant("HypergeometricU只接收3个参数", False)
                End If
            Case "hurwitz"
                ' With a single argument, the literal "x" is passed as the second argument. So
                ' "hurwitz(f)" is treated like "hurwitz(f, x)", and both use Names(0).
                If n = 1 Then
                    Hurwitz(arry(0), "x", Names(0))
                ElseIf n = 2 Then
                    Hurwitz(arry(0), arry(1), Names(0))
                Else
                    DispContant("hurwitz只接受1-2个参数", False)
                End If
            Case "hurwitzzeta"
                If n = 2 Then
                    TwoParamFun(arry(0), arry(1), APIFunType_E.HurwitzZeta_E)
                Else
                    DispContant("HurwitzZeta只接受2个参数", False)
                End If
            Case "hyperfactorial"
                If n = 1 Then
                    MathCalculate(arry(0), APIFunType_E.Hyperfactorial_E)
                Else
                    DispContant("Hyperfactorial只接受1个参数.", False)
                End If
            Case "help"
                If n = 1 Then
                    ' The key event args are passed through to HelpCommand, the only branch here
                    ' that uses e.
                    HelpCommand(arry(0), e)
                Else
                    DispContant("help命令只接受1个参数", False)
                End If
            Case "hadamard"
                If n = 1 Then
                    ' Hadamard and Hilbert reuse Eye with an empty second argument and a
                    ' SpecialMatrixType value that picks the matrix kind.
                    Eye(arry(0), "", SpecialMatrixType.Hadamard_E)

                Else
                    DispContant("Hadamard命令只接受1个参数", False)
                End If
            Case "hilbert"
                If n = 1 Then
                    Eye(arry(0), "", SpecialMatrixType.Hilbert_E)

                Else
                    DispContant("Hilbert命令只接受1个参数", False)
                End If
            Case "hess"
                If n = 1 Then
                    ' Hess, Hamilton and Hankel share OneVarFun1 and differ only in the
                    ' CalFunType_E value.
                    OneVarFun1(arry(0), CalFunType_E.Hess_E)

                Else
                    DispContant("Hess只接收1个参数", False)
                End If
            Case "hamilton"
                If n = 1 Then
                    OneVarFun1(arry(0), CalFunType_E.Hamilton_E)
                Else
                    DispContant("Hamilton只接收1个参数", False)
                End If
            Case "hankel"
                If n = 1 Then
                    OneVarFun1(arry(0), CalFunType_E.Hankel_E)
                Else
                    DispContant("Hankel只接收1个参数", False)
                End If
            Case "heumannlambda"
                ' n is not checked here. The array and the count 2 are handed to mulVarFun.
                mulVarFun(arry, 2, APIFunType_E.HeumannLambda_E)
            Case Else
                IsRun = True
        End Select
    End Sub

End Class
