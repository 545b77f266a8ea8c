' Dispatches the commands whose names begin with "o" for the form class, which is split across
' partial files. Case_o takes a command name matched against lowercase literals, the already-split
' argument strings and their count n. It checks n against the counts each command accepts and
' fills any omitted trailing arguments with fixed default strings. It then calls one worker
' routine, or shows a message through DispContant with False when the count is wrong. Names
' starting with "ode" take their own branch. A name that neither branch knows sets IsRun to True,
' and no path here ever sets it back to False.
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Every parameter is ByRef, but of them only IsRun is assigned in this method. Each branch
    ''' indexes arry(0) through arry(n-1) directly, so arry must hold at least n entries. The key
    ''' event argument e is not read.
    ''' </summary>
    Private Sub Case_o(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        ' The prefix test splits the ODE family from the other "o" commands. A name such as
        ' "odexyz" that starts with "ode" but matches no case below still reaches the inner Case
        ' Else and sets IsRun.
        If comment.StartsWith("ode") Then
            Select Case comment
                ' All seven ODESolve commands share one shape: four required arguments, then up to
                ' three optional ones that default to "0", "1e-12" and "20", with Names(0) and a
                ' method number last. The numbers are rk4=1, euler=2, adams=3, rk36=4, rk23=5,
                ' hamming=6 and rk24=7. For example, with n=5, arry(4) replaces "0" while "1e-12"
                ' and "20" stay as they are.
                Case "odesolverk4"
                    Select Case n
                        Case 4
                            ' With only the four required arguments, all three trailing defaults
                            ' are used.
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), "0", "1e-12", "20", Names(0), 1)
                        Case 5
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-12", "20", Names(0), 1)
                        Case 6
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "20", Names(0), 1)
                        Case 7
                            ' With seven arguments, every default is replaced by the user's value.
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0), 1)
                        Case Else
                            Call DispContant("ODESolveRK4只接受4-7个参数", False)
                            Exit Select
                    End Select
                ' This is the same argument layout as the RK4 case above; only the final method
                ' number, 4, differs.
                Case "odesolverk36"
                    Select Case n
                        Case 4
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), "0", "1e-12", "20", Names(0), 4)
                        Case 5
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-12", "20", Names(0), 4)
                        Case 6
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "20", Names(0), 4)
                        Case 7
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0), 4)
                        Case Else
                            Call DispContant("ODESolveRK36只接受4-7个参数", False)
                            Exit Select
                    End Select
                ' The Adams variant passes method number 3 with the same defaults.
                Case "odesolveadams"
                    Select Case n
                        Case 4
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), "0", "1e-12", "20", Names(0), 3)
                        Case 5
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-12", "20", Names(0), 3)
                        Case 6
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "20", Names(0), 3)
                        Case 7
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0), 3)
                        Case Else
                            Call DispContant("ODESolveAdams只接受4-7个参数", False)
                            Exit Select
                    End Select
                ' The Euler variant passes method number 2 with the same defaults.
                Case "odesolveeuler"
                    Select Case n
                        Case 4
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), "0", "1e-12", "20", Names(0), 2)
                        Case 5
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-12", "20", Names(0), 2)
                        Case 6
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "20", Names(0), 2)
                        Case 7
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0), 2)
                        Case Else
                            Call DispContant("ODESolveEuler只接受4-7个参数", False)
                            Exit Select
                    End Select
                ' The Hamming variant passes method number 6 with the same defaults.
                Case "odesolvehamming"
                    Select Case n
                        Case 4
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), "0", "1e-12", "20", Names(0), 6)
                        Case 5
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-12", "20", Names(0), 6)
                        Case 6
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "20", Names(0), 6)
                        Case 7
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0), 6)
                        Case Else
                            Call DispContant("ODESolveHamming只接受4-7个参数", False)
                            Exit Select
                    End Select
                ' The RK23 variant passes method number 5 with the same defaults.
                Case "odesolverk23"
                    Select Case n
                        Case 4
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), "0", "1e-12", "20", Names(0), 5)
                        Case 5
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-12", "20", Names(0), 5)
                        Case 6
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "20", Names(0), 5)
                        Case 7
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0), 5)
                        Case Else
                            Call DispContant("ODESolveRK23只接受4-7个参数", False)
                            Exit Select
                    End Select
                ' The RK24 variant passes method number 7 with the same defaults.
                Case "odesolverk24"
                    Select Case n
                        Case 4
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), "0", "1e-12", "20", Names(0), 7)
                        Case 5
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-12", "20", Names(0), 7)
                        Case 6
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "20", Names(0), 7)
                        Case 7
                            Call ODESolve(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0), 7)
                        Case Else
                            Call DispContant("ODESolveRK24只接受4-7个参数", False)
                            Exit Select
                    End Select
                ' ODEBoundary needs five arguments, and the optional sixth to eighth default to
                ' "256", "1e-12" and "8". Unlike the ODESolve calls, it is given neither Names(0)
                ' nor a method number.
                Case "odeboundary"
                    Select Case n
                        Case 5
                            Call ODEBoundary(arry(0), arry(1), arry(2), arry(3), arry(4), "256", "1e-12", "8")
                        Case 6
                            Call ODEBoundary(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "1e-12", "8")
                        Case 7
                            Call ODEBoundary(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "8")
                        Case 8
                            Call ODEBoundary(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7))
                        Case Else
                            Call DispContant("ODEBoundary只接受5-8个参数", False)
                            Exit Select
                    End Select
                ' nlinFitODE takes seventeen string arguments and then an integer, and ten of the
                ' strings are required. When n is 10 to 15, empty-string locals fill the slots
                ' between the last supplied argument and the seventeenth slot, which defaults to
                ' "1". For example, with n=12 the call gets arry(0)..arry(11), then da..dd as four
                ' empty strings, then "1".
                Case "odenlinfitrk4"
                    Select Case n
                        Case 10
                            ' Locals declared inside a Case block are scoped to that block, so
                            ' each case can reuse the names da..df without clashing.
                            Dim da, db, dc, dd, de, df As String
                            da = "" : db = "" : dc = "" : dd = "" : de = "" : df = ""
                            Call nlinFitODE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), da, db, dc, dd, de, df, "1", 1)
                        Case 11
                            Dim da, db, dc, dd, de As String
                            da = "" : db = "" : dc = "" : dd = "" : de = ""
                            Call nlinFitODE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), da, db, dc, dd, de, "1", 1)
                        Case 12
                            Dim da, db, dc, dd As String
                            da = "" : db = "" : dc = "" : dd = ""
                            Call nlinFitODE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), da, db, dc, dd, "1", 1)
                        Case 13
                            Dim da, db, dc As String
                            da = "" : db = "" : dc = ""
                            Call nlinFitODE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), da, db, dc, "1", 1)
                        Case 14
                            Dim da, db As String
                            da = "" : db = ""
                            Call nlinFitODE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), da, db, "1", 1)
                        Case 15
                            Dim da As String
                            da = ""
                            Call nlinFitODE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), da, "1", 1)
                        ' With sixteen arguments no empty fillers are needed, and only the
                        ' seventeenth slot keeps its "1" default.
                        Case 16
                            Call nlinFitODE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), "1", 1)
                        Case 17
                            ' With seventeen arguments the "1" default is replaced as well. The
                            ' trailing integer stays fixed at 1, the only value this dispatcher
                            ' passes to nlinFitODE.
                            Call nlinFitODE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), arry(16), 1)
                        Case Else
                            Call DispContant("ODEnlinFitRK4只接受10-17个参数", False)
                            Exit Select
                    End Select
                Case Else
                    ' An "ode" name with no matching case is not reported here; it is only flagged
                    ' through IsRun.
                    IsRun = True
            End Select
        Else
            Select Case comment
                ' omoment reorders its arguments. With three arguments, arry(2) goes to Moment's
                ' second parameter and arry(1) to its third, so omoment(a,b,c) becomes
                ' Moment(a,c,b,…). With fewer arguments, the second parameter is "" and the third
                ' is arry(1) or the default "1".
                Case "omoment"
                    Select Case n
                        Case 1
                            Call Moment(arry(0), "", "1", Names(0), 1)
                        Case 2
                            Call Moment(arry(0), "", arry(1), Names(0), 1)
                        Case 3
                            Call Moment(arry(0), arry(2), arry(1), Names(0), 1)
                        Case Else
                            Call DispContant("omoment只接受1-3个参数", False)
                            Exit Select
                    End Select
                Case "orth"
                    ' Orth goes through the shared one-variable routine with selector 2.
                    If n = 1 Then
                        Call OneVarFun1(arry(0), 2)
                    Else
                        Call DispContant("Orth只接受1个参数", False)
                        Exit Select
                    End If
                Case "or"
                    If n = 2 Then
                        ' Or goes through the shared bitwise routine with selector 2, passing both
                        ' operands and Names(0).
                        Call BitRun(arry(0), arry(1), 2, Names(0))
                    Else
                        Call DispContant("Or只接受2个参数", False)
                        Exit Select
                    End If
                Case "ones"
                    ' ones reuses Eye with mode 2, and the second dimension is "" when only one
                    ' argument is given.
                    Select Case n
                        Case 1
                            Call Eye(arry(0), "", 2)
                        Case 2
                            Call Eye(arry(0), arry(1), 2)
                        Case Else
                            Call DispContant("ones只接受1-2个参数", False)
                            Exit Select
                    End Select
                Case "obfuscatevbnetcode"
                    If n = 1 Then
                        Call ObfuscateVBNETCode(arry(0))
                    Else
                        Call DispContant("ObfuscateVBNETCode只接受1个参数", False)
                        Exit Select
                    End If
                Case "objcreate"
                    If n = 1 Then
                        ' ObjCreate accepts exactly one argument, and it is passed unchanged to
                        ' CreateObj.
                        Call CreateObj(arry(0))
                    Else
                        Call DispContant("ObjCreate只接受1个参数", False)
                        Exit Select
                    End If
                Case "objcreatebytype"
                    Select Case n
                        Case 1
                            ' An omitted second argument is passed as an empty string.
                            Call ObjCreateByType(arry(0), "")
                        Case 2
                            Call ObjCreateByType(arry(0), arry(1))
                        Case Else
                            Call DispContant("ObjCreateByType只接受1-2个参数", False)
                            Exit Select
                    End Select
                Case "objcreatecom"
                    If n = 1 Then
                        Call ObjCreateCOM(arry(0))
                    Else
                        Call DispContant("ObjCreateCOM只接受1个参数", False)
                        Exit Select
                    End If
                Case "objaddcontrol"
                    ' ObjAddControl receives the whole array rather than single elements, so it is
                    ' not given n. Any count of two or more is accepted here.
                    If n > 1 Then
                        Call ObjAddControl(arry)
                    Else
                        Call DispContant("ObjAddControl接受参数不少于2个", False)
                        Exit Select
                    End If
                Case "objaddchild"
                    If n = 2 Then
                        ' ObjAddChild needs exactly two arguments, passed in the order given.
                        Call ObjAddChild(arry(0), arry(1))
                    Else
                        Call DispContant("ObjAddChild只接受2个参数", False)
                        Exit Select
                    End If
                Case "objremovechild"
                    Select Case n
                        Case 1
                            ' As with ObjCreateByType, an omitted second argument becomes an empty
                            ' string.
                            Call ObjRemoveChild(arry(0), "")
                        Case 2
                            Call ObjRemoveChild(arry(0), arry(1))
                        Case Else
                            Call DispContant("ObjRemoveChild只接受1-2个参数", False)
                            Exit Select
                    End Select
                Case "objopendialog"
                    If n = 1 Then
                        ' ObjOpenDialog and ObjIsNothing below each accept exactly one argument
                        ' and pass it through unchanged.
                        Call ObjOpenDialog(arry(0))
                    Else
                        Call DispContant("ObjOpenDialog仅接受1个参数", False)
                        Exit Select
                    End If
                Case "objisnothing"
                    If n = 1 Then
                        Call ObjIsNothing(arry(0))
                    Else
                        Call DispContant("ObjIsNothing仅接受1个参数", False)
                        Exit Select
                    End If
                Case Else
                    ' A name outside both branches is not reported here either; setting IsRun is
                    ' the only effect this method has for it.
                    IsRun = True
            End Select
        End If
    End Sub
End Class
