' Routes one parsed command whose name begins with the letter a to the handler that does its work,
' after checking the argument count. Case_a receives the command name, its argument strings in
' arry and their count n. A wrong count shows an error message through DispContant, with False as
' its second argument, and calls no handler. Names beginning with "api" go to the window and
' library wrappers; all other names go to the math, bitwise, string, array and application
' handlers. A name that no case matches sets the ByRef flag IsRun to True, and nothing else is run
' for it.
Imports MathSwordDraw.CustomMath
Imports System.Math
Imports System.Threading.Thread

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '第*段大小写定义区域
    Private Sub Case_a(ByRef comment As String, ByRef arry As String(), ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        ' The prefix test picks which Select searches the name, so an "api" name never reaches the
        ' math cases below. Every Case label is a lowercase literal, and matching is exact, so a
        ' name must already be in lowercase to be found.
        If comment.StartsWith("api") Then
            Select Case comment
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '''''''''''''''''''''''''''''''api函数
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Case "apiloadlibrary"
                    ' The third argument chooses the operation inside APIFun. The library and
                    ' parameter commands here use the codes 0 through 4, and "" fills the second
                    ' slot when the command has no second argument.
                    If n = 1 Then APIFun(arry(0), "", 0) Else DispContant("ApiLoadLibrary函数只接收1个参数", False)

                Case "apifreelibrary"
                    If n = 1 Then APIFun(arry(0), "", 1) Else DispContant("ApiFreeLibrary函数只接收1个参数", False)

                Case "apigetprocaddress"
                    If n = 2 Then APIFun(arry(0), arry(1), 2) Else DispContant("ApiGetProcAddress函数只接收2个参数", False)

                Case "apiparametercreate"
                    ' The second argument of ApiParameterCreate is optional. With one argument, ""
                    ' takes its place, so APIFun always receives two strings under code 3.
                    If n = 1 Then
                        APIFun(arry(0), "", 3)
                    ElseIf n = 2 Then
                        APIFun(arry(0), arry(1), 3)
                    Else
                        DispContant("ApiParameterCreate函数只接收1-2个参数", False)
                    End If
                Case "apiparameterclose"
                    If n = 1 Then APIFun(arry(0), "", 4) Else DispContant("ApiParameterClose函数只接收1个参数", False)

                Case "apirun"
                    ' ApiRun has no upper limit on its arguments, so the whole array is handed
                    ' over rather than single elements.
                    If n >= 2 Then APIMethod(arry) Else DispContant("ApiRun函数只接收参数不能少于2个", False)


                Case "apisendmessage"
                    ' ApiSendMessage and ApiPostMessage pass the same four arguments in the same
                    ' order. Only the final Boolean differs: True here and False for the post
                    ' form.
                    If n = 4 Then API_Message(arry(0), arry(1), arry(2), arry(3), True) Else DispContant("ApiSendMessage只接收4个参数", False)

                Case "apipostmessage"
                    If n = 4 Then API_Message(arry(0), arry(1), arry(2), arry(3), False) Else DispContant("ApiPostMessage只接收4个参数", False)

                Case "apifindwindow"
                    ' The plain form fills only the first two slots, leaving "" in the last two,
                    ' and is flagged by True.
                    If n = 2 Then API_FindWindow(arry(0), arry(1), "", "", True) Else DispContant("ApiFindWindow只接收2个参数", False)

                Case "apifindwindowex"
                    ' The arguments are reordered so both find commands share one handler.
                    ' ApiFindWindowEx(a, b, c, d) becomes API_FindWindow(c, d, a, b, False), which
                    ' puts the user's last two arguments in the slots that the plain form uses.
                    If n = 4 Then API_FindWindow(arry(2), arry(3), arry(0), arry(1), False) Else DispContant("ApiFindWindowEx只接收4个参数", False)

                Case "apisetwindowpos"
                    ' All seven arguments are forwarded as the array, so API_SetWindowPos reads
                    ' them by position.
                    If n = 7 Then API_SetWindowPos(arry) Else DispContant("ApiSetWindowPos只接收7个参数", False)


                Case "apigetdc"
                    If n = 1 Then API_GetDC(arry(0)) Else DispContant("ApiGetDC只接收1个参数", False)

                Case "apireleasedc"
                    ' With one argument, "" stands in for the optional second argument of
                    ' API_ReleaseDC.
                    If n = 1 Then
                        API_ReleaseDC(arry(0), "")
                    ElseIf n = 2 Then
                        API_ReleaseDC(arry(0), arry(1))
                    Else
                        DispContant("ApiReleaseDC只接收1-2个参数", False)
                    End If

                Case "apiinvalidaterect"
                    ' The count must be exactly 1, yet the call takes nothing from arry.
                    If n = 1 Then API_InvalidateRect() Else DispContant("APIInvalidateRect只接收1个参数", False)

                Case "apiregisterhotkey" '注册热键
                    If n = 2 Then
                        API_RegisterHotKey(arry(0), arry(1))
                    Else
                        DispContant("APIRegisterHotKey只接收2个参数", False)
                    End If

                Case "apiunregisterhotkey" '注销热键
                    If n = 1 Then
                        API_UnRegisterHotKey(arry(0))
                    Else
                        DispContant("APIUnRegisterHotKey只接收1个参数", False)
                    End If

                ' An "api" name that matches no case is reported back through IsRun, the same way
                ' as an unmatched name in the other branch.
                Case Else
                    IsRun = True
            End Select

        Else
            '数学函数
            Select Case comment
                Case "adj"
                    ' Adj is called directly with its one argument rather than through
                    ' MathCalculate.
                    If n = 1 Then Adj(arry(0)) Else DispContant("Adj函数只接受1个参数", False)

                Case "abs"
                    ' Most one-argument math commands go through MathCalculate. The APIFunType_E
                    ' member passed in selects the function to evaluate.
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.Abs_E) Else DispContant("Abs函数只接受1个参数", False)

                Case "acos"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ACos_E) Else DispContant("Acos函数只接受1个参数", False)

                Case "asin"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ASin_E) Else DispContant("Asin函数只接受1个参数", False)

                Case "asinm"
                    If n = 1 Then
                        ' The M-suffixed inverse functions go through OneVarFun1 with an integer
                        ' selector instead of an enum. Each command uses its own code: 37, 38, 41,
                        ' 42, 45, 46, 49 and 50 appear in this file.
                        OneVarFun1(arry(0), 37)
                    Else
                        DispContant("ASinM只接受1个参数.", False)
                    End If

                Case "acosm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 38)
                    Else
                        DispContant("ACosM只接受1个参数.", False)
                    End If

                Case "asinhm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 41)
                    Else
                        DispContant("ASinhM只接受1个参数.", False)
                    End If

                Case "acoshm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 42)
                    Else
                        DispContant("ACoshM只接受1个参数.", False)
                    End If

                Case "atan"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ATan_E) Else DispContant("Atan函数只接受1个参数", False)

                Case "atanm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 45)
                    Else
                        DispContant("ATanM只接受1个参数.", False)
                    End If

                Case "atan2"
                    ' The two arguments are passed to atan2Fun in the order the user typed them.
                    If n = 2 Then atan2Fun(arry(0), arry(1)) Else DispContant("Atan2函数只接受2个参数", False)

                Case "acot"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ACot_E) Else DispContant("Acot函数只接受1个参数", False)

                Case "acotm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 46)
                    Else
                        DispContant("ACotM只接受1个参数.", False)
                    End If

                Case "acoth"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ACoth_E) Else DispContant("Acoth函数只接受1个参数", False)

                Case "acothm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 50)
                    Else
                        DispContant("ACothM只接受1个参数.", False)
                    End If


                Case "acosh"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ACosh_E) Else DispContant("Acosh函数只接受1个参数", False)

                Case "asinh"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ASinh_E) Else DispContant("Asinh函数只接受1个参数", False)

                Case "atanh"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ATanh_E) Else DispContant("Atanh函数只接受1个参数", False)

                Case "atanhm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 49)
                    Else
                        DispContant("ATanhM只接受1个参数.", False)
                    End If


                Case "asec"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ASec_E) Else DispContant("Asec函数只接受1个参数", False)

                Case "acsc"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ACsc_E) Else DispContant("Acsc函数只接受1个参数", False)

                Case "asech"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ASech_E) Else DispContant("Asech函数只接受1个参数", False)

                Case "acsch"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.ACsch_E) Else DispContant("Acsch函数只接受1个参数", False)

                Case "airyai"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.AiryAi_E) Else DispContant("AiryAi函数只接受1个参数", False)

                Case "airybi"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.AiryBi_E) Else DispContant("AiryBi函数只接受1个参数", False)

                Case "airyaizero"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.AiryAiZero_E) Else DispContant("AiryAiZero函数只接受1个参数", False)

                Case "airybizero"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.AiryBiZero_E) Else DispContant("AiryBiZero函数只接受1个参数", False)

                Case "airygi"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.AiryGi_E) Else DispContant("AiryGi函数只接受1个参数", False)

                Case "airyhi"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.AiryHi_E) Else DispContant("AiryHi函数只接受1个参数", False)

                Case "airyaidiff"
                    ' For the Airy derivative commands, the Diff prefix is on the enum member
                    ' rather than the suffix. For example, "airyaidiff" maps to DiffAiryAi_E.
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.DiffAiryAi_E) Else DispContant("AiryAiDiff函数只接受1个参数", False)

                Case "airybidiff"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.DiffAiryBi_E) Else DispContant("AiryBiDiff函数只接受1个参数", False)

                Case "airygidiff"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.DiffAiryGi_E) Else DispContant("AiryGiDiff函数只接受1个参数", False)

                Case "airyhidiff"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.DiffAiryHi_E) Else DispContant("AiryHiDiff函数只接受1个参数", False)

                Case "airyaizerodiff"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.DiffAiryAiZero_E) Else DispContant("AiryAiZeroDiff函数只接受1个参数", False)

                Case "airybizerodiff"
                    If n = 1 Then MathCalculate(arry(0), APIFunType_E.DiffAiryBiZero_E) Else DispContant("AiryBiZeroDiff函数只接受1个参数", False)

                Case "and"
                    ' The bitwise And goes to BitRun with operator code 1 and the first entry of
                    ' Names.
                    If n = 2 Then BitRun(arry(0), arry(1), 1, Names(0)) Else DispContant("And只接收2个参数", False)


                Case "asciitostring"
                    ' ASCIItoString calls StringToASCII with mode 1, and also passes Names(0) in
                    ' the same way as And does.
                    If n = 1 Then StringToASCII(arry(0), Names(0), 1) Else DispContant("ASCIItoString只接收1个参数", False)

                Case "applicationwinmax"
                    ' The window commands accept any n below 2, so both 0 and 1 pass the check
                    ' even though the message says they take no parameters.
                    If n < 2 Then ApplicationFun(ApplicationType_E.WindowMaximize_E) Else DispContant("ApplicationWinMax函数不接收参数", False)

                Case "applicationwinmin"
                    If n < 2 Then ApplicationFun(ApplicationType_E.WindowMinimization_E) Else DispContant("ApplicationWinMin函数不接收参数", False)

                Case "applicationwinnorm"
                    If n < 2 Then ApplicationFun(ApplicationType_E.WindowNorm_E) Else DispContant("ApplicationWinNorm函数不接收参数", False)

                Case "applicationhide"
                    If n < 2 Then ApplicationFun(ApplicationType_E.Hide_E) Else DispContant("ApplicationHide函数不接收参数", False)

                Case "applicationshow"
                    If n < 2 Then ApplicationFun(ApplicationType_E.Show_E) Else DispContant("ApplicationShow函数不接收参数", False)

                Case "applicationtopmost"
                    If n < 2 Then ApplicationFun(ApplicationType_E.TopMost) Else DispContant("ApplicationTopMost函数不接收参数", False)


                Case "applicationpath"
                    ' API_Function is selected by its second argument: 2 for the path here and 4
                    ' for the directory command below. In both cases the first argument is "".
                    If n = 1 Then API_Function("", 2) Else DispContant("ApplicationPath函数不接收参数", False)


                Case "angerj"
                    ' AngerJ and AGM share TwoParamFun, which is told which function to compute by
                    ' an APIFunType_E member.
                    If n = 2 Then TwoParamFun(arry(0), arry(1), APIFunType_E.AngerJ_E) Else DispContant("AngerJ只接受2个参数", False)


                Case "applicationdirectory"
                    If n = 1 Then API_Function("", 4) Else DispContant("ApplicationDirectory函数不接收参数", False)

                Case "applicationexit"
                    ' ApplicationExit has no count check. It runs the form's closing handler
                    ' directly, with Nothing for both sender and event arguments, before
                    ' MyBase.Dispose releases the form. This order lets the handler run while the
                    ' form still exists.
                    FormNumber_FormClosing(Nothing, Nothing)
                    MyBase.Dispose()

                Case "applicationsleep"
                    If n = 1 Then
                        ' The extra key handling applies only when the command came from a key
                        ' event, because e may be Nothing.
                        ApplicationSleep(arry(0))
                        If e IsNot Nothing Then
                            ' SuppressKeyPress stops the triggering key from reaching the text
                            ' box. The explicit vbCrLf then adds the line break itself.
                            e.SuppressKeyPress = True
                            RichTextBox_math1.AppendText(vbCrLf)
                        End If
                    Else
                        DispContant("ApplicationSleep函数只接收1个参数", False)
                    End If
                Case "applicationrestart"
                    ' In a single-line If, both statements after the colon depend on e IsNot
                    ' Nothing. The key is suppressed and the input box cleared only for keyboard
                    ' calls, while the restart below always runs, with no count check.
                    If e IsNot Nothing Then e.SuppressKeyPress = True : RichTextBox_math1.Clear()
                    ApplicationFun(ApplicationType_E.Restart_E)

                Case "arraycreate"
                    ' ArrayCreate requires n = 1 even though its message says it takes 0
                    ' parameters. The call forwards no user text, only empty strings and mode 0.
                    If n = 1 Then ArrayListFun("", "", "", 0) Else DispContant("ArrayCreate只接收0个参数", False)

                Case "arrayappend"
                    ' ArrayListFun's last argument picks the operation: 1 for append, 2 for count,
                    ' 3 for item and 4 for replace.
                    If n = 2 Then ArrayListFun(arry(0), arry(1), "", 1) Else DispContant("ArrayAppend只接收2个参数", False)

                Case "arraycount"
                    If n = 1 Then ArrayListFun(arry(0), "", "", 2) Else DispContant("ArrayCount只接收1个参数", False)

                Case "arrayitem"
                    If n = 2 Then ArrayListFun(arry(0), arry(1), "", 3) Else DispContant("ArrayItem只接收2个参数", False)

                Case "arrayreplace"
                    ' ArrayReplace swaps its last two arguments. ArrayReplace(list, i, v) becomes
                    ' ArrayListFun(list, v, i, 4), so the user's third argument goes into the
                    ' second slot and the second argument into the third.
                    If n = 3 Then ArrayListFun(arry(0), arry(2), arry(1), 4) Else DispContant("ArrayReplace只接收3个参数", False)

                Case "antirotate90"
                    ' AntiRotate90 shares OneVarFun1 with the inverse functions, using its own
                    ' selector of 21.
                    If n = 1 Then OneVarFun1(arry(0), 21) Else DispContant("AntiRotate90只接收1个参数", False)

                Case "agm"
                    If n = 2 Then TwoParamFun(arry(0), arry(1), APIFunType_E.AGM_E) Else DispContant("AGM只接收2个参数", False)

                ' Any other name is not handled in this sub and is reported back through IsRun.
                Case Else
                    IsRun = True

            End Select

        End If


    End Sub


End Class
