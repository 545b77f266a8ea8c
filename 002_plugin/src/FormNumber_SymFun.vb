Imports TalteVio
Imports System.Windows.Forms.LinkLabel
Imports MathSword
Imports MathSword.FormPlotMath
Imports System.Math
Imports System.Web
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "Case_m"
    ''' <summary>
    ''' Routes every command name that begins with "m", in three groups: names starting with
    ''' "mouse", names starting with "music", and all others. Only IsRun is assigned here; the other
    ''' ByRef parameters are only read. Each branch checks the argument count n and, when it is
    ''' wrong, shows a usage message through DispContant instead of running the command.
    ''' </summary>
    Private Sub Case_m(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As System.Windows.Forms.KeyEventArgs)
        ' The prefix test comes before any exact match. A new math command whose name begins with
        ' "mouse" or "music" would never reach the third group. It would fall into that group's
        ' Case Else and set IsRun instead.
        If comment.StartsWith("mouse") Then
            ' Case labels are matched exactly against the lower-case names below. The mixed-case
            ' spelling appears only in the usage messages.
            Select Case comment
                Case "mousemove"
                    Select Case n
                        Case 1
                            ' The third argument of MouseEvent selects the action, and each
                            ' command uses a different code. A missing second argument is passed
                            ' as an empty string, so the callee decides its default.
                            MouseEvent(arry(0), "", 0)
                        Case 2
                            MouseEvent(arry(0), arry(1), 0)
                        Case Else
                            DispContant("MouseMove函数只接收1-2个参数", False)
                    End Select
                Case "mousemove2"
                    Select Case n
                        Case 1
                            MouseEvent(arry(0), "", 16)
                        Case 2
                            MouseEvent(arry(0), arry(1), 16)
                        Case Else
                            DispContant("MouseMove2函数只接收1-2个参数", False)
                    End Select
                Case "mouseposition"
                    ' A call with no arguments still arrives with n = 1, which is why every
                    ' zero-argument command here tests n = 1 and passes empty strings. The
                    ' one-argument "D" variants also test n = 1 but use arry(0).
                    If n = 1 Then
                        MouseEvent("", "", 15)
                    Else
                        DispContant("MousePosition函数不接收参数", False)
                    End If
                Case "mouseleftclick"
                    If n = 1 Then
                        MouseEvent("", "", 1)
                    Else
                        DispContant("MouseLeftClick函数不接收参数", False)
                    End If
                Case "mouseleftclickd"
                    If n = 1 Then
                        MouseEvent(arry(0), "", 2)
                    Else
                        DispContant("MouseLeftClickD函数只接收1个参数", False)
                    End If
                Case "mouserightclick"
                    If n = 1 Then
                        MouseEvent("", "", 5)
                    Else
                        DispContant("MouseRightClick函数不接收参数", False)
                    End If
                Case "mouserightclickd"
                    If n = 1 Then
                        MouseEvent(arry(0), "", 6)
                    Else
                        DispContant("MouseRightClickD函数只接收1个参数", False)
                    End If
                Case "mousemiddleclick"
                    If n = 1 Then
                        MouseEvent("", "", 9)
                    Else
                        DispContant("MouseMiddleClick函数不接收参数", False)
                    End If
                Case "mousemiddleclickd"
                    If n = 1 Then
                        MouseEvent(arry(0), "", 10)
                    Else
                        DispContant("MouseMiddleClickD函数只接收1个参数", False)
                    End If
                Case "mousemiddlemove"
                    If n = 1 Then
                        MouseEvent(arry(0), "", 13)
                    Else
                        DispContant("MouseMiddleMove函数只接收1个参数", False)
                    End If
                Case "mouseleftdown"
                    If n = 1 Then
                        MouseEvent("", "", 3)
                    Else
                        DispContant("MouseLeftDown函数不接收参数", False)
                    End If
                Case "mouseleftup"
                    If n = 1 Then
                        MouseEvent("", "", 4)
                    Else
                        DispContant("MouseLeftUp函数不接收参数", False)
                    End If
                Case "mouserightdown"
                    If n = 1 Then
                        MouseEvent("", "", 7)
                    Else
                        DispContant("MouseRightDown函数不接收参数", False)
                    End If
                Case "mouserightup"
                    If n = 1 Then
                        MouseEvent("", "", 8)
                    Else
                        DispContant("MouseRightUp函数不接收参数", False)
                    End If
                Case "mousemiddledown"
                    If n = 1 Then
                        MouseEvent("", "", 11)
                    Else
                        DispContant("MouseMiddleDown函数不接收参数", False)
                    End If
                Case "mousemiddleup"
                    If n = 1 Then
                        MouseEvent("", "", 12)
                    Else
                        DispContant("MouseMiddleUp函数不接收参数", False)
                    End If
                Case "mouseselectpos"
                    If n = 1 Then
                        ' n = 1 covers both the zero-argument and one-argument forms, matching the
                        ' 0-2 range in the message.
                        MouseSelectPos(arry(0), "")
                    ElseIf n = 2 Then
                        MouseSelectPos(arry(0), arry(1))
                    Else
                        DispContant("MouseSelectPos函数仅接受0-2个参数", False)
                    End If
                Case Else
                    ' IsRun is set to True only when no name in a group matches. Every matched
                    ' name, including one with a wrong count, leaves it unchanged.
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("music") Then
            Select Case comment
                Case "musicload"
                    If n = 1 Then
                        ' This is the only music call that takes its argument in the second slot.
                        ' The first slot is the fixed string "1", and the mode is 0 rather than a
                        ' MusicType_E member.
                        MusicFunction("1", arry(0), 0)
                    Else
                        DispContant("MusicLoad函数只接收1个参数", False)
                    End If
                Case "musicplay"
                    If n = 1 Then
                        ' The remaining music commands pass the first argument through unchanged
                        ' and select the operation with MusicType_E.
                        MusicFunction(arry(0), "", MusicType_E.Play)
                    Else
                        DispContant("MusicPlay函数只接收1个参数", False)
                    End If
                Case "musicseek"
                    If n = 2 Then
                        MusicFunction(arry(0), arry(1), MusicType_E.Seek)
                    Else
                        DispContant("MusicSeek函数只接收2个参数", False)
                    End If
                Case "musicloop"
                    If n = 1 Then
                        MusicFunction(arry(0), "", MusicType_E.Loop_m)
                    Else
                        DispContant("MusicLoop函数只接收1个参数", False)
                    End If
                Case "musicpause"
                    If n = 1 Then
                        MusicFunction(arry(0), "", MusicType_E.Pause)
                    Else
                        DispContant("MusicPause函数只接收1个参数", False)
                    End If
                Case "musicresume"
                    If n = 1 Then
                        MusicFunction(arry(0), "", MusicType_E.Resume)
                    Else
                        DispContant("MusicResume函数只接收1个参数", False)
                    End If
                Case "musicstop"
                    If n = 1 Then
                        MusicFunction(arry(0), "", MusicType_E.Stop_M)
                    Else
                        DispContant("MusicStop函数只接收1个参数", False)
                    End If
                Case "musicclose"
                    If n = 1 Then
                        MusicFunction(arry(0), "", MusicType_E.Close_m)
                    Else
                        DispContant("MusicClose函数只接收1个参数", False)
                    End If
                Case "musicposition"
                    If n = 1 Then
                        MusicFunction(arry(0), "", MusicType_E.Position)
                    Else
                        DispContant("MusicPosition函数只接收1个参数", False)
                    End If
                Case "musiclength"
                    If n = 1 Then
                        MusicFunction(arry(0), "", MusicType_E.Length_m)
                    Else
                        DispContant("MusicLength函数只接收1个参数", False)
                    End If
                Case "musicstatus"
                    If n = 1 Then
                        MusicFunction(arry(0), "", MusicType_E.Status_m)
                    Else
                        DispContant("MusicStatus函数只接收1个参数", False)
                    End If
                Case "musicvolume"
                    If n = 2 Then
                        MusicFunction(arry(0), arry(1), MusicType_E.Volume)
                    Else
                        DispContant("MusicVolume函数只接收2个参数", False)
                    End If
                Case "musicstep"
                    If n = 2 Then
                        MusicFunction(arry(0), arry(1), MusicType_E.Step_M)
                    Else
                        DispContant("MusicStep函数只接收2个参数", False)
                    End If
                Case "musicwav"
                    If n = 1 Then
                        MusicWav(arry(0))
                    Else
                        DispContant("MusicWav函数只接收1个参数", False)
                    End If
                Case "musicwavcreate"
                    If n = 1 Then
                        ' Omitted trailing arguments are passed as empty strings, so arguments can
                        ' only be left out from the end.
                        MusicWavCreate(arry(0), "", "", "")
                    ElseIf n = 2 Then
                        MusicWavCreate(arry(0), arry(1), "", "")
                    ElseIf n = 3 Then
                        MusicWavCreate(arry(0), arry(1), arry(2), "")
                    ElseIf n = 4 Then
                        MusicWavCreate(arry(0), arry(1), arry(2), arry(3))
                    Else
                        DispContant("MusicWavCreate函数只接收1-4个参数", False)
                    End If
                Case Else
                    IsRun = True
            End Select
        Else
            Select Case comment
                Case "meshgrid"
                    Select Case n
                        Case 1
                            ' Names(0) is read without a bounds check in several branches, so
                            ' Names must hold at least one element before they run.
                            Meshgrid(arry(0), Names(0))
                        Case 2
                            ' The separate arguments are joined into one range string. For
                            ' example, arguments 0, 0.5 and 2 become "0:0.5:2".
                            Meshgrid(arry(0) & ":" & arry(1), Names(0))
                        Case 3
                            Meshgrid(arry(0) & ":" & arry(1) & ":" & arry(2), Names(0))
                        Case Else
                            DispContant("MeshGrid只接受1-3个参数", False)
                    End Select
                Case "meshgrid2"
                    Select Case n
                        Case 2
                            ' With only two arguments, the third parameter defaults to "10".
                            MeshGrid2(arry(0), arry(1), "10", "")
                        Case 3
                            MeshGrid2(arry(0), arry(1), arry(2), "")
                        Case 4
                            MeshGrid2(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("MeshGrid2只接受1-3个参数", False)
                    End Select
                Case "max"
                    Select Case n
                        Case 1
                            ' Max and Min share MaxMin, and the Boolean selects which one runs.
                            MaxMin(arry(0), "", True)
                        Case 2
                            MaxMin(arry(0), arry(1), True)
                        Case Else
                            DispContant("Max只接收2个参数", False)
                    End Select
                Case "maxpeakvalue"
                    If n = 1 Then
                        ' MaxPeakValue, MinPeakValue and Mechi2 share OneVarFun1 and differ only
                        ' in the code passed as the second argument.
                        OneVarFun1(arry(0), 5)
                    Else
                        DispContant("MaxPeakValue只接收1个参数", False)

                    End If
                Case "minpeakvalue"
                    If n = 1 Then
                        OneVarFun1(arry(0), 6)
                    Else
                        DispContant("MinPeakValue只接收1个参数", False)

                    End If
                Case "mechi2"
                    If n = 1 Then
                        OneVarFun1(arry(0), 7)
                    Else
                        DispContant("Mechi2只接收1个参数", False)

                    End If

                Case "min"
                    Select Case n
                        Case 1
                            MaxMin(arry(0), "", False)
                        Case 2
                            MaxMin(arry(0), arry(1), False)
                        Case Else
                            DispContant("Min只接收2个参数", False)
                    End Select
                Case "minrosenbrock"
                    Select Case n
                        Case 2
                            ' Each omitted trailing argument takes a fixed default, in order: "0",
                            ' "3.56", "-0.1", "1e-6", "1000". For example, n = 4 passes four user
                            ' values followed by "-0.1", "1e-6" and "1000". Because positions are
                            ' fixed, a later argument cannot be given without the earlier ones.
                            RosenbrockLmit(arry(0), arry(1), "0", "3.56", "-0.1", "1e-6", "1000", Names(0))
                        Case 3
                            RosenbrockLmit(arry(0), arry(1), arry(2), "3.56", "-0.1", "1e-6", "1000", Names(0))
                        Case 4
                            RosenbrockLmit(arry(0), arry(1), arry(2), arry(3), "-0.1", "1e-6", "1000", Names(0))
                        Case 5
                            RosenbrockLmit(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-6", "1000", Names(0))
                        Case 6
                            RosenbrockLmit(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "1000", Names(0))
                        Case 7
                            RosenbrockLmit(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0))
                        Case Else
                            DispContant("MinRosenbrock只接受2-7个参数", False)
                    End Select
                Case "multipeakfit"
                    Select Case n
                        Case 2
                            ' From the third parameter on, missing arguments are passed as empty
                            ' strings for the callee to default.
                            nlinFitPeakByGaussLorentz(arry(0), arry(1), "", "", "", "")
                        Case 3
                            nlinFitPeakByGaussLorentz(arry(0), arry(1), arry(2), "", "", "")
                        Case 4
                            nlinFitPeakByGaussLorentz(arry(0), arry(1), arry(2), arry(3), "", "")
                        Case 5
                            nlinFitPeakByGaussLorentz(arry(0), arry(1), arry(2), arry(3), arry(4), "")
                        Case 6
                            nlinFitPeakByGaussLorentz(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5))
                        Case Else
                            DispContant("MultiPeakFit只接受2-6个参数", False)
                    End Select
                Case "matlab"
                    If n = 1 Then
                        MatlabONorOFF(arry(0))
                    Else
                        DispContant("Matlab命令只接受1个参数", False)

                    End If
                Case "mapvalue"
                    Select Case n
                        Case 3
                            ' At least three arguments are required. Missing slots are empty
                            ' strings, except slot 8, which defaults to "400", and slot 10, which
                            ' defaults to "0".
                            MapValue(arry(0), arry(1), arry(2), "", "", "", "", "400", "", "0")
                        Case 4
                            MapValue(arry(0), arry(1), arry(2), arry(3), "", "", "", "400", "", "0")
                        Case 5
                            MapValue(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "400", "", "0")
                        Case 6
                            MapValue(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "400", "", "0")
                        Case 7
                            MapValue(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "400", "", "0")
                        Case 8
                            MapValue(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "", "0")
                        Case 9
                            MapValue(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "0")
                        Case 10
                            MapValue(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9))
                        Case Else
                            DispContant("MapValue命令只接受3-10个参数", False)

                    End Select
                Case "mapvalue2"
                    Select Case n
                        Case 2
                            ' At least two arguments are required, and any missing slots up to
                            ' eight are passed as empty strings.
                            MapValue2(arry(0), arry(1), "", "", "", "", "", "")
                        Case 3
                            MapValue2(arry(0), arry(1), arry(2), "", "", "", "", "")
                        Case 4
                            MapValue2(arry(0), arry(1), arry(2), arry(3), "", "", "", "")
                        Case 5
                            MapValue2(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "")
                        Case 6
                            MapValue2(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "")
                        Case 7
                            MapValue2(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "")
                        Case 8
                            MapValue2(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7))

                        Case Else
                            DispContant("MapValue2命令只接受2-8个参数", False)

                    End Select
                Case "mapindex"
                    If n = 2 Then
                        MapIndex(arry(0), arry(1))
                    Else
                        DispContant("MapIndex命令只接受2个参数", False)

                    End If
                Case "mechmoi"
                    Select Case n
                        Case 2
                            ' Only two or four arguments are accepted, not three. The two-argument
                            ' form passes empty strings for the third and fourth.
                            Momentofinertia(arry(0), arry(1), "", "", Names(0), 9)
                        Case 4
                            Momentofinertia(arry(0), arry(1), arry(2), arry(3), Names(0), 9)
                        Case Else
                            DispContant("Mechmoi函数只接收2、4个参数", False)

                    End Select
                Case "mod"
                    If n = 2 Then
                        ModMatrix(arry(0), arry(1), Names(0))
                    Else
                        DispContant("Mod函数只接收2个参数", False)
                    End If
                Case "mittagleffler"
                    ' No count check is made in this branch. The whole argument array is handed to
                    ' mulVarFun together with 3 and the MittagLeffler function type.
                    mulVarFun(arry, 3, ModuleFun2.APIFunType_E.MittagLeffler_E)
                Case "maptostring"
                    Select Case n
                        Case 1
                            ' Trailing arguments that are not given are passed as empty strings.
                            MapToString(arry(0), "", "", "", "")
                        Case 2
                            MapToString(arry(0), arry(1), "", "", "")
                        Case 3
                            MapToString(arry(0), arry(1), arry(2), "", "")
                        Case 4
                            MapToString(arry(0), arry(1), arry(2), arry(3), "")
                        Case 5
                            MapToString(arry(0), arry(1), arry(2), arry(3), arry(4))
                        Case Else
                            DispContant("MapToString函数只接收1-5个参数", False)
                    End Select
                Case "magic"
                    If n = 1 Then
                        ' Magic reuses Eye, with code 7 selecting the kind of matrix to build.
                        Eye(arry(0), "", 7)
                    Else
                        DispContant("Magic只接受1个参数", False)
                    End If
                Case "matrixtoobj"
                    If n = 1 Then
                        ' MatrixToObj and MatrixFromObj share Convert, selected by codes 0 and 2.
                        Convert(arry(0), 0)
                    Else
                        DispContant("MatrixToObj只接受1个参数", False)
                    End If
                Case "matrixfromobj"
                    If n = 1 Then
                        Convert(arry(0), 2)
                    Else
                        DispContant("MatrixFromObj只接受1个参数", False)
                    End If
                Case "matrixfromsymvector"
                    If n = 1 Then
                        MatrixFromSymVector(arry(0))
                    Else
                        DispContant("MatrixFromSymVector只接受1个参数", False)
                    End If
                Case "matrixfromdata2d"
                    If n = 1 Then
                        MatrixFromData2d(arry(0))
                    Else
                        DispContant("MatrixFromData2d只接受1个参数", False)
                    End If
                Case "matrixfromlistdouble"
                    If n = 1 Then
                        ' MatrixFromListDouble, MatrixToData2d and MatrixToListDouble share
                        ' MatrixToFun, selected by codes 255, 1 and 0.
                        MatrixToFun(arry(0), 255)
                    Else
                        DispContant("MatrixFromListDouble只接受1个参数", False)
                    End If
                Case "matrixtodata2d"
                    If n = 1 Then
                        MatrixToFun(arry(0), 1)
                    Else
                        DispContant("MatrixToData2d只接受1个参数", False)
                    End If
                Case "matrixtolistdouble"
                    If n = 1 Then
                        MatrixToFun(arry(0), 0)
                    Else
                        DispContant("MatrixToListDouble只接受1个参数", False)
                    End If
                Case Else
                    IsRun = True
            End Select
        End If
    End Sub
#End Region

End Class
