' Dispatches a command whose name begins with f. The name arrives in comment, its arguments in
' arry and the argument count in n. Five prefix groups are tested in order: fz, fill, file, fra
' and for. Each group has its own Select Case and returns once it finishes, and names outside
' these groups fall through to a final Select Case. In each case, n chooses a call that forwards
' the given arguments, fills missing ones with fixed default strings and sometimes moves an
' argument to a different parameter position. A wrong count shows a message through DispContant,
' and a name no case knows sets IsRun to True for the caller.
Partial Public Class FormNumber
    Inherits Form
    ''' <summary>
    ''' n is treated as the number of filled entries in arry, because every branch reads arry only
    ''' from index 0 to n - 1; arry must therefore hold at least n elements. IsRun is the only
    ''' parameter this method assigns, and it is only ever set to True. When a name is recognised,
    ''' whether or not its argument count is accepted, IsRun keeps the value the caller passed in. A
    ''' caller that uses it as a not-handled flag therefore has to clear it before the call.
    ''' </summary>
    Private Sub Case_f(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        ' Every prefix group ends with Return, so a name that starts with one of these prefixes is
        ' looked up only inside that group. A new command beginning with fz, fill, file, fra or
        ' for has to be added inside its group, because the final Select Case is never reached for
        ' it. StartsWith compares case-sensitively and all case labels are lowercase, so comment
        ' has to be lowercase for any of these branches to match.
        If comment.StartsWith("fz") Then
            Select Case comment
                Case "fzamb"
                    ' fzamb takes one or two arguments. With one, the fourth FuzzyRun parameter
                    ' defaults to "0"; the second and third parameters are always empty and the
                    ' selector is always 3. For example, fzamb a b calls FuzzyRun(a, "", "", b, 3,
                    ' Names(0)).
                    Select Case n
                        Case 1
                            FuzzyRun(arry(0), "", "", "0", 3, Names(0))
                        Case 2
                            FuzzyRun(arry(0), "", "", arry(1), 3, Names(0))
                        Case Else
                            ' A wrong-count branch only displays a message. It neither sets IsRun
                            ' nor throws, so to the caller a bad argument count looks like a
                            ' handled command.
                            DispContant("FzAmb只接受1-2个参数", False)
                    End Select
                Case "fzlength"
                    ' fzlength uses selector 1. With two arguments the fourth FuzzyRun parameter
                    ' defaults to "2" and the third stays empty. With four arguments the last two
                    ' user arguments swap places: fzlength a b c d calls FuzzyRun(a, b, d, c, 1,
                    ' Names(0)). The fourth argument fills the third parameter, and the third
                    ' fills the fourth.
                    Select Case n
                        Case 2
                            FuzzyRun(arry(0), arry(1), "", "2", 1, Names(0))
                        Case 3
                            FuzzyRun(arry(0), arry(1), "", arry(2), 1, Names(0))
                        Case 4
                            FuzzyRun(arry(0), arry(1), arry(3), arry(2), 1, Names(0))
                        Case Else
                            DispContant("FzLength只接受2-4个参数", False)
                    End Select
                Case "fzclose"
                    ' fzclose has the same layout as fzlength, with selector 2 and a default of
                    ' "4" for the fourth parameter. It has no form that fills the third parameter,
                    ' which is always sent empty.
                    Select Case n
                        Case 2
                            FuzzyRun(arry(0), arry(1), "", "4", 2, Names(0))
                        Case 3
                            FuzzyRun(arry(0), arry(1), "", arry(2), 2, Names(0))
                        Case Else
                            DispContant("FzClose只接受2-3个参数", False)
                    End Select
                Case "fzis"
                    ' FzIs, FzResid and FzPro each take exactly one argument. They differ only in
                    ' the selector 0, 1 or 2 handed to FzFunction1.
                    If n = 1 Then
                        FzFunction1(arry(0), 0)
                    Else
                        DispContant("FzIs只接受1个参数", False)
                    End If
                Case "fzresid"
                    If n = 1 Then
                        FzFunction1(arry(0), 1)
                    Else
                        DispContant("FzResid只接受1个参数", False)
                    End If
                Case "fzpro"
                    If n = 1 Then
                        FzFunction1(arry(0), 2)
                    Else
                        DispContant("FzPro只接受1个参数", False)
                    End If
                Case "fzunion"
                    ' The two-argument commands fzunion, fzinter, fzmul and fzsolve share
                    ' FzFunction2. They are told apart only by its third argument: 3, 2, 4 and 6
                    ' respectively.
                    If n = 2 Then
                        FzFunction2(arry(0), arry(1), 3)
                    Else
                        DispContant("FzUnion只接受2个参数", False)
                    End If
                Case "fzinter"
                    If n = 2 Then
                        FzFunction2(arry(0), arry(1), 2)
                    Else
                        DispContant("FzInter只接受2个参数", False)
                    End If
                Case "fzmul"
                    If n = 2 Then
                        FzFunction2(arry(0), arry(1), 4)
                    Else
                        DispContant("FzMul只接受2个参数", False)
                    End If
                Case "fzsolve"
                    If n = 2 Then
                        FzFunction2(arry(0), arry(1), 6)
                    Else
                        DispContant("FzSolve只接受2个参数", False)
                    End If
                Case "fzcut"
                    If n = 2 Then
                        ' FzCut takes the same two arguments as the commands above but has its own
                        ' handler instead of a FzFunction2 selector.
                        FzCut(arry(0), arry(1))
                    Else
                        DispContant("FzCut只接受2个参数", False)
                    End If
                Case Else
                    ' An unknown fz name sets IsRun and then leaves at the Return below, without
                    ' trying the fill, file, fra, for or final checks.
                    IsRun = True
            End Select
            Return
        End If
        ' fill is tested after fz and before file. The two prefixes already differ at the fourth
        ' character, so neither group can capture the other's names.
        If comment.StartsWith("fill") Then
            Select Case comment
                Case "fillclosedcurve"
                    ' Each shape fill accepts two or three arguments, and a missing third one is
                    ' sent to DrawFun as an empty string. The cases differ only in the trailing
                    ' integer, which runs from 101 to 110 in this group.
                    If n = 2 Then
                        DrawFun(arry(0), arry(1), "", 101)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 101)
                    Else
                        DispContant("FillClosedCurve只接受2-3个参数", False)
                    End If
                Case "fillpolygon"
                    If n = 2 Then
                        DrawFun(arry(0), arry(1), "", 102)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 102)
                    Else
                        DispContant("FillPolygon只接受2-3个参数", False)
                    End If
                Case "fillrectangle"
                    If n = 2 Then
                        DrawFun(arry(0), arry(1), "", 103)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 103)
                    Else
                        DispContant("FillRectangle只接受2-3个参数", False)
                    End If
                Case "filldiamond"
                    If n = 2 Then
                        DrawFun(arry(0), arry(1), "", 104)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 104)
                    Else
                        DispContant("FillDiamond只接受2-3个参数", False)
                    End If
                Case "fillcircle"
                    If n = 2 Then
                        DrawFun(arry(0), arry(1), "", 105)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 105)
                    Else
                        DispContant("FillCircle只接受2-3个参数", False)
                    End If
                Case "fillellipse"
                    If n = 2 Then
                        DrawFun(arry(0), arry(1), "", 106)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 106)
                    Else
                        DispContant("FillEllipse只接受2-3个参数", False)
                    End If
                Case "fillpie"
                    If n = 2 Then
                        DrawFun(arry(0), arry(1), "", 107)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 107)
                    Else
                        DispContant("FillPie只接受2-3个参数", False)
                    End If
                Case "fillchamferedrectangle"
                    If n = 2 Then
                        DrawFun(arry(0), arry(1), "", 108)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 108)
                    Else
                        DispContant("FillChamferedRectangle只接受2-3个参数", False)
                    End If
                Case "fillstar"
                    If n = 2 Then
                        ' fillstar sends 110 and fillregularpolygon sends 109, although fillstar
                        ' is listed first. Keep the numbers, not the listing order, in mind when
                        ' adding a shape.
                        DrawFun(arry(0), arry(1), "", 110)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 110)
                    Else
                        DispContant("FillStar只接受2-3个参数", False)
                    End If
                Case "fillregularpolygon"
                    If n = 2 Then
                        DrawFun(arry(0), arry(1), "", 109)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 109)
                    Else
                        DispContant("FillRegularPolygon只接受2-3个参数", False)
                    End If
                Case "fillscreen"
                    ' FillScreen always receives seven strings. The given arguments fill them from
                    ' the left and the rest are empty, so fillscreen a b c calls FillScreen(a, b,
                    ' c, "", "", "", "").
                    Select Case n
                        Case 1
                            FillScreen(arry(0), "", "", "", "", "", "")
                        Case 2
                            FillScreen(arry(0), arry(1), "", "", "", "", "")
                        Case 3
                            FillScreen(arry(0), arry(1), arry(2), "", "", "", "")
                        Case 4
                            FillScreen(arry(0), arry(1), arry(2), arry(3), "", "", "")
                        Case 5
                            FillScreen(arry(0), arry(1), arry(2), arry(3), arry(4), "", "")
                        Case 6
                            FillScreen(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "")
                        Case 7
                            FillScreen(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6))
                        Case Else
                            DispContant("FillScreen函数只接受0-7个参数", False)
                    End Select
                Case Else
                    IsRun = True
            End Select
            Return
        End If
        If comment.StartsWith("file") Then
            Select Case comment
                Case "fileisexit"
                    ' FileIsExit has its own handler and takes exactly one argument.
                    If n = 1 Then
                        FileIsExit(arry(0))
                    Else
                        DispContant("FileIsExit只接受1个参数", False)
                    End If
                Case "filedelete"
                    ' FileDelete, FileSize and FileName are one-argument calls into API_Function,
                    ' told apart by the selectors 3, 5 and 7.
                    If n = 1 Then
                        API_Function(arry(0), 3)
                    Else
                        DispContant("FileDelete只接受1个参数", False)
                    End If
                Case "filecopy"
                    ' FileCopy, FileCompare, FileResetName and FileMove all go through API_Fun,
                    ' with selectors 1, 5, 0 and 0. The last two therefore build the same call,
                    ' and any change to how selector 0 is handled reaches both commands.
                    If n = 2 Then
                        API_Fun(arry(0), arry(1), 1)
                    Else
                        DispContant("FileCopy只接受2个参数", False)
                    End If
                Case "filecopybylist"
                    If n = 2 Then
                        ' CopyFileFromList gets an empty third parameter when only two arguments
                        ' are given.
                        CopyFileFromList(arry(0), arry(1), "")
                    ElseIf n = 3 Then
                        CopyFileFromList(arry(0), arry(1), arry(2))
                    Else
                        DispContant("FileCopyByList只接受2-3个参数", False)
                    End If
                Case "filecompare"
                    If n = 2 Then
                        API_Fun(arry(0), arry(1), 5)
                    Else
                        DispContant("FileCompare只接受2个参数", False)
                    End If
                Case "fileresetname"
                    If n = 2 Then
                        API_Fun(arry(0), arry(1), 0)
                    Else
                        DispContant("FileResetName只接受2个参数", False)
                    End If
                Case "filemove"
                    If n = 2 Then
                        API_Fun(arry(0), arry(1), 0)
                    Else
                        DispContant("FileMove只接受2个参数", False)
                    End If
                Case "filesize"
                    If n = 1 Then
                        API_Function(arry(0), 5)
                    Else
                        DispContant("FileSize只接受1个参数", False)
                    End If
                Case "filemergebybinary"
                    Select Case n
                        ' The value returned by ModuleFun.FileMergeByBinary is handed straight to
                        ' ShowMatrix with a 0 selector, so the merge finishes before anything is
                        ' shown. Missing second and third arguments go to the merge as empty
                        ' strings.
                        Case 1
                            ShowMatrix(ModuleFun.FileMergeByBinary(arry(0), "", ""), 0)
                        Case 2
                            ShowMatrix(ModuleFun.FileMergeByBinary(arry(0), arry(1), ""), 0)
                        Case 3
                            ShowMatrix(ModuleFun.FileMergeByBinary(arry(0), arry(1), arry(2)), 0)
                        Case Else
                            DispContant("FileMergeByBinary只接受0-3个参数", False)
                    End Select
                Case "filename"
                    If n = 1 Then
                        API_Function(arry(0), 7)
                    Else
                        DispContant("FileName只接受1个参数", False)
                    End If
                Case "filetxtmerge"
                    If n = 2 Then
                        ' FileTxtMerge takes exactly two arguments, passed in order.
                        FileTxtMerge(arry(0), arry(1))
                    Else
                        DispContant("FileTxtMerge只接受2个参数", False)
                    End If
                Case "filehash"
                    If n = 1 Then
                        ' FileHash defaults its second Hash parameter to "1" when only one
                        ' argument is given. Names(0) is forwarded as the last parameter either
                        ' way.
                        Hash(arry(0), "1", Names(0))
                    ElseIf n = 2 Then
                        Hash(arry(0), arry(1), Names(0))
                    Else
                        DispContant("FileHash函数只接受1-2个参数", False)
                    End If
                Case "filegettime"
                    If n = 1 Then
                        ' FileGetTime and FileSetTime both pass True as the last argument of their
                        ' handlers. GetTimeFun defaults its second parameter to an empty string.
                        GetTimeFun(arry(0), "", True)
                    ElseIf n = 2 Then
                        GetTimeFun(arry(0), arry(1), True)
                    Else
                        DispContant("FileGetTime函数只接受1-2个参数", False)
                    End If
                Case "filesettime"
                    If n = 2 Then
                        ' SetTimeFun needs at least two arguments; a missing third is sent empty.
                        SetTimeFun(arry(0), arry(1), "", True)
                    ElseIf n = 3 Then
                        SetTimeFun(arry(0), arry(1), arry(2), True)
                    Else
                        DispContant("FileSetTime函数只接受1-2个参数", False)
                    End If
                Case "fileinterlace"
                    If n = 1 Then
                        ' FileInterlace takes one to five arguments and fills the unused
                        ' parameters on the right with empty strings.
                        FileInterlace(arry(0), "", "", "", "")
                    ElseIf n = 2 Then
                        FileInterlace(arry(0), arry(1), "", "", "")
                    ElseIf n = 3 Then
                        FileInterlace(arry(0), arry(1), arry(2), "", "")
                    ElseIf n = 4 Then
                        FileInterlace(arry(0), arry(1), arry(2), arry(3), "")
                    ElseIf n = 5 Then
                        FileInterlace(arry(0), arry(1), arry(2), arry(3), arry(4))
                    Else
                        DispContant("FileInterlace函数只接受0-5个参数", False)
                    End If
                Case "fileencryption"
                    ' FileEncryption receives the second and third user arguments in reverse
                    ' order: fileencryption f k m calls FileEncryption(f, m, k, True). With two
                    ' arguments, the second one lands in the third parameter and the second
                    ' parameter stays empty. filedecryption below builds the same calls with False
                    ' as the last argument.
                    If n = 1 Then
                        FileEncryption(arry(0), "", "", True)
                    ElseIf n = 2 Then
                        FileEncryption(arry(0), "", arry(1), True)
                    ElseIf n = 3 Then
                        FileEncryption(arry(0), arry(2), arry(1), True)
                    Else
                        DispContant("FileEncryption函数只接受0-3个参数", False)
                    End If
                Case "filedecryption"
                    If n = 1 Then
                        FileEncryption(arry(0), "", "", False)
                    ElseIf n = 2 Then
                        FileEncryption(arry(0), "", arry(1), False)
                    ElseIf n = 3 Then
                        FileEncryption(arry(0), arry(2), arry(1), False)
                    Else
                        DispContant("FileDecryption函数只接受0-3个参数", False)
                    End If
                Case "filecompress"
                    ' filecompress and filedecompress share FileCompress, passing True or False in
                    ' the fourth position. A fourth user argument skips over that flag into the
                    ' fifth parameter, so filecompress a b c d calls FileCompress(a, b, c, True,
                    ' d).
                    Select Case n
                        Case 1
                            FileCompress(arry(0), "", "", True, "")
                        Case 2
                            FileCompress(arry(0), arry(1), "", True, "")
                        Case 3
                            FileCompress(arry(0), arry(1), arry(2), True, "")
                        Case 4
                            FileCompress(arry(0), arry(1), arry(2), True, arry(3))
                        Case Else
                            DispContant("FileCompress函数只接受1-4个参数", False)
                    End Select
                Case "filedecompress"
                    Select Case n
                        Case 1
                            FileCompress(arry(0), "", "", False, "")
                        Case 2
                            FileCompress(arry(0), arry(1), "", False, "")
                        Case 3
                            FileCompress(arry(0), arry(1), arry(2), False, "")
                        Case 4
                            FileCompress(arry(0), arry(1), arry(2), False, arry(3))
                        Case Else
                            DispContant("FileDeCompress函数只接受1-4个参数", False)
                    End Select
                Case "filebestcompress"
                    ' FileBestCompress always receives six strings: the given arguments from the
                    ' left, then empty strings.
                    Select Case n
                        Case 1
                            FileBestCompress(arry(0), "", "", "", "", "")
                        Case 2
                            FileBestCompress(arry(0), arry(1), "", "", "", "")
                        Case 3
                            FileBestCompress(arry(0), arry(1), arry(2), "", "", "")
                        Case 4
                            FileBestCompress(arry(0), arry(1), arry(2), arry(3), "", "")
                        Case 5
                            FileBestCompress(arry(0), arry(1), arry(2), arry(3), arry(4), "")
                        Case 6
                            FileBestCompress(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5))
                        Case Else
                            DispContant("FileBestCompress函数只接受0-6个参数", False)
                    End Select
                Case "filesplit"
                    If n = 1 Then
                        ' FileSplit takes exactly one argument.
                        FileSplit(arry(0))
                    Else
                        DispContant("FileSplit函数只接受0-1个参数", False)
                    End If
                Case "filemerg"
                    If n = 1 Then
                        FileMerg()
                    Else
                        DispContant("FileMerg函数只接受0个参数", False)
                    End If
                Case "fileread"
                    If n = 1 Then
                        ' FileRead receives its one argument together with Names(0).
                        FileRead(arry(0), Names(0))
                    Else
                        DispContant("FileRead函数只接受0-1个参数", False)
                    End If
                Case "filesearchlinebyreg"
                    If n = 1 Then
                        FileSearchLineByReg(arry(0))
                    Else
                        DispContant("FileSearchLineByReg函数只接受0-1个参数", False)
                    End If
                Case "filedata"
                    ' FileData takes one to four arguments, with empty strings for the missing
                    ' ones.
                    Select Case n
                        Case 1
                            FileData(arry(0), "", "", "")
                        Case 2
                            FileData(arry(0), arry(1), "", "")
                        Case 3
                            FileData(arry(0), arry(1), arry(2), "")
                        Case 4
                            FileData(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("FileData函数只接受1-4个参数", False)
                    End Select
                Case "filewrite"
                    ' FileWrite's second parameter is empty when only one argument is given;
                    ' Names(0) is always forwarded.
                    If n = 1 Then
                        FileWrite(arry(0), "", Names(0))
                    ElseIf n = 2 Then
                        FileWrite(arry(0), arry(1), Names(0))
                    Else
                        DispContant("FileWrite函数只接受1-2个参数", False)
                    End If
                Case "fileopendialog"
                    ' fileopendialog and filesavedialog share FileDialog and differ only in the
                    ' last flag: False for open and True for save. Missing second and third
                    ' arguments are empty.
                    Select Case n
                        Case 1
                            FileDialog(arry(0), "", "", False)
                        Case 2
                            FileDialog(arry(0), arry(1), "", False)
                        Case 3
                            FileDialog(arry(0), arry(1), arry(2), False)
                        Case Else
                            DispContant("FileOpenDialog函数只接受1-3个参数", False)
                    End Select
                Case "filesavedialog"
                    Select Case n
                        Case 1
                            FileDialog(arry(0), "", "", True)
                        Case 2
                            FileDialog(arry(0), arry(1), "", True)
                        Case 3
                            FileDialog(arry(0), arry(1), arry(2), True)
                        Case Else
                            DispContant("FileSaveDialog函数只接受1-3个参数", False)
                    End Select
                Case "filereplacename"
                    ' FileReplaceName needs two arguments and sends an empty third one when it is
                    ' absent.
                    If n = 2 Then
                        FileReplaceName(arry(0), arry(1), "")
                    ElseIf n = 3 Then
                        FileReplaceName(arry(0), arry(1), arry(2))
                    Else
                        DispContant("FileReplaceName函数只接受2-3个参数", False)
                    End If
                Case "filebatchname"
                    ' FileBatchName takes one to four arguments, padded on the right with empty
                    ' strings.
                    Select Case n
                        Case 1
                            FileBatchName(arry(0), "", "", "")
                        Case 2
                            FileBatchName(arry(0), arry(1), "", "")
                        Case 3
                            FileBatchName(arry(0), arry(1), arry(2), "")
                        Case 4
                            FileBatchName(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("FileBatchName函数只接受1-4个参数", False)
                    End Select
                Case Else
                    ' An unknown file name sets IsRun and returns without reaching the later
                    ' groups.
                    IsRun = True
            End Select
            Return
        End If
        ' The fra prefix covers both the fraction commands and the fractal commands, since fractal
        ' also begins with fra. Any new name starting with fra has to be added inside this group.
        If comment.StartsWith("fra") Then
            Select Case comment
                Case "fractioncreate"
                    ' FractionCreate gets an empty second parameter when only one argument is
                    ' given.
                    If n = 1 Then
                        FractionCreate(arry(0), "")
                    ElseIf n = 2 Then
                        FractionCreate(arry(0), arry(1))
                    Else
                        DispContant("FractionCreate函数只接收1-2个参数", False)
                    End If
                Case "fractiontostr"
                    If n = 1 Then
                        FractionToString(arry(0))
                    Else
                        DispContant("FractionToStr函数只接收1个参数", False)
                    End If
                Case "fractionabs"
                    ' One-argument fraction operations go through FractionFun1 with a
                    ' FractionFun_E member naming the operation. FractionCreate, FractionToString,
                    ' FractionInvSum and FractionToFloat have handlers of their own instead.
                    If n = 1 Then
                        FractionFun1(arry(0), FractionFun_E.Abs_E)
                    Else
                        DispContant("FractionAbs函数只接收1个参数", False)
                    End If
                Case "fractioninvsum"
                    If n = 1 Then
                        FractionInvSum(arry(0))
                    Else
                        DispContant("FractionInvSum函数只接收1个参数", False)
                    End If
                Case "fractiontofloat"
                    ' FractionToFloat defaults its second parameter to an empty string.
                    If n = 1 Then
                        FractionToFloat(arry(0), "")
                    ElseIf n = 2 Then
                        FractionToFloat(arry(0), arry(1))
                    Else
                        DispContant("FractionToFloat函数只接收1-2个参数", False)
                    End If
                Case "fractioncopy"
                    If n = 1 Then
                        FractionFun1(arry(0), FractionFun_E.Copy_E)
                    Else
                        DispContant("FractionCopy函数只接收1个参数", False)
                    End If
                Case "fractionnot"
                    If n = 1 Then
                        FractionFun1(arry(0), FractionFun_E.Not_E)
                    Else
                        DispContant("FractionNot函数只接收1个参数", False)
                    End If
                Case "fractionnumerator"
                    If n = 1 Then
                        FractionFun1(arry(0), FractionFun_E.Numerator_E)
                    Else
                        DispContant("FractionNumerator函数只接收1个参数", False)
                    End If
                Case "fractiondenominator"
                    If n = 1 Then
                        FractionFun1(arry(0), FractionFun_E.Denominator_E)
                    Else
                        DispContant("FractionDenominator函数只接收1个参数", False)
                    End If
                Case "fractioninverse"
                    If n = 1 Then
                        FractionFun1(arry(0), FractionFun_E.Inverse_E)
                    Else
                        DispContant("FractionInverse函数只接收1个参数", False)
                    End If
                Case "fractionadd"
                    ' Two-argument fraction operations share FractionFun2 and differ only in the
                    ' FractionFun_E member passed. The same pattern continues through
                    ' fractionquotient.
                    If n = 2 Then
                        FractionFun2(arry(0), arry(1), FractionFun_E.Add_E)
                    Else
                        DispContant("FractionAdd函数只接收2个参数", False)
                    End If
                Case "fractionsub"
                    If n = 2 Then
                        FractionFun2(arry(0), arry(1), FractionFun_E.Sub_E)
                    Else
                        DispContant("FractionSub函数只接收2个参数", False)
                    End If
                Case "fractionmul"
                    If n = 2 Then
                        FractionFun2(arry(0), arry(1), FractionFun_E.Mul_E)
                    Else
                        DispContant("FractionMul函数只接收2个参数", False)
                    End If
                Case "fractiondiv"
                    If n = 2 Then
                        FractionFun2(arry(0), arry(1), FractionFun_E.Div_E)
                    Else
                        DispContant("FractionDiv函数只接收2个参数", False)
                    End If
                Case "fractionmod"
                    If n = 2 Then
                        FractionFun2(arry(0), arry(1), FractionFun_E.Mod_E)
                    Else
                        DispContant("FractionMod函数只接收2个参数", False)
                    End If
                Case "fractiongcd"
                    If n = 2 Then
                        FractionFun2(arry(0), arry(1), FractionFun_E.GCD_E)
                    Else
                        DispContant("FractionGCD函数只接收2个参数", False)
                    End If
                Case "fractionlcm"
                    If n = 2 Then
                        FractionFun2(arry(0), arry(1), FractionFun_E.LCM_E)
                    Else
                        DispContant("FractionLCM函数只接收2个参数", False)
                    End If
                Case "fractioncompare"
                    If n = 2 Then
                        FractionFun2(arry(0), arry(1), FractionFun_E.Compare_E)
                    Else
                        DispContant("FractionCompare函数只接收2个参数", False)
                    End If
                Case "fractionquotient"
                    If n = 2 Then
                        FractionFun2(arry(0), arry(1), FractionFun_E.Quotient_E)
                    Else
                        DispContant("FractionQuotient函数只接收2个参数", False)
                    End If
                Case "fractionpow"
                    ' Pow, SelfAdd and Factorial also take exactly two arguments, but they go to
                    ' FractionFun3 rather than FractionFun2.
                    If n = 2 Then
                        FractionFun3(arry(0), arry(1), FractionFun_E.Pow_E)
                    Else
                        DispContant("FractionPow函数只接收2个参数", False)
                    End If
                Case "fractionselfadd"
                    If n = 2 Then
                        FractionFun3(arry(0), arry(1), FractionFun_E.SelfAdd_E)
                    Else
                        DispContant("FractionSelfAdd函数只接收2个参数", False)
                    End If
                Case "fractionfactorial"
                    If n = 2 Then
                        FractionFun3(arry(0), arry(1), FractionFun_E.Factorial_E)
                    Else
                        DispContant("FractionFactorial函数只接收2个参数", False)
                    End If
                Case "fractalnewton"
                    ' Fractal2D always receives ten strings followed by an integer. The integer is
                    ' 1 for fractalnewton, 3 for fractalsteffensen, 2 for fractalmandelbrot and 4
                    ' for fractalmandelbrot2. For fractalnewton, missing arguments are taken from
                    ' the defaults "0", "10", "", "", "400", "", "100", "1e-8" and "" in that
                    ' order, so fractalnewton f 5 replaces only the "0" with "5". The tenth string
                    ' is always empty for this command.
                    Select Case n
                        Case 1
                            Fractal2D(arry(0), "0", "10", "", "", "400", "", "100", "1e-8", "", 1)
                        Case 2
                            Fractal2D(arry(0), arry(1), "10", "", "", "400", "", "100", "1e-8", "", 1)
                        Case 3
                            Fractal2D(arry(0), arry(1), arry(2), "", "", "400", "", "100", "1e-8", "", 1)
                        Case 4
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), "", "400", "", "100", "1e-8", "", 1)
                        Case 5
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), "400", "", "100", "1e-8", "", 1)
                        Case 6
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "100", "1e-8", "", 1)
                        Case 7
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "100", "1e-8", "", 1)
                        Case 8
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e-8", "", 1)
                        Case 9
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", 1)
                        Case Else
                            DispContant("FractalNewton函数只接收1-9个参数", False)
                    End Select
                Case "fractalifs"
                    ' FractalIFS takes one to six arguments. The second parameter defaults to
                    ' "10000" and the third to sixth parameters each default to "1".
                    Select Case n
                        Case 1
                            FractalIFS(arry(0), "10000", "1", "1", "1", "1")
                        Case 2
                            FractalIFS(arry(0), arry(1), "1", "1", "1", "1")
                        Case 3
                            FractalIFS(arry(0), arry(1), arry(2), "1", "1", "1")
                        Case 4
                            FractalIFS(arry(0), arry(1), arry(2), arry(3), "1", "1")
                        Case 5
                            FractalIFS(arry(0), arry(1), arry(2), arry(3), arry(4), "1")
                        Case 6
                            FractalIFS(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5))
                        Case Else
                            DispContant("FractalIFS函数只接收1-6个参数", False)
                    End Select
                Case "fractalifs2"
                    ' FractalIFS2 needs at least two arguments. Its third to fifth parameters
                    ' default to "100000", "0.12" and "1".
                    Select Case n
                        Case 2
                            FractalIFS2(arry(0), arry(1), "100000", "0.12", "1")
                        Case 3
                            FractalIFS2(arry(0), arry(1), arry(2), "0.12", "1")
                        Case 4
                            FractalIFS2(arry(0), arry(1), arry(2), arry(3), "1")
                        Case 5
                            FractalIFS2(arry(0), arry(1), arry(2), arry(3), arry(4))
                        Case Else
                            DispContant("FractalIFS2函数只接收2-5个参数", False)
                    End Select
                Case "fractalifs2var"
                    ' FractalIFSvar takes one to four arguments, padded on the right with empty
                    ' strings.
                    Select Case n
                        Case 1
                            FractalIFSvar(arry(0), "", "", "")
                        Case 2
                            FractalIFSvar(arry(0), arry(1), "", "")
                        Case 3
                            FractalIFSvar(arry(0), arry(1), arry(2), "")
                        Case 4
                            FractalIFSvar(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("FractalIFS2Var函数只接收1-4个参数", False)
                    End Select
                Case "fractalsteffensen"
                    ' fractalsteffensen uses exactly the same argument table and defaults as
                    ' fractalnewton. Only the trailing integer is 3 instead of 1.
                    Select Case n
                        Case 1
                            Fractal2D(arry(0), "0", "10", "", "", "400", "", "100", "1e-8", "", 3)
                        Case 2
                            Fractal2D(arry(0), arry(1), "10", "", "", "400", "", "100", "1e-8", "", 3)
                        Case 3
                            Fractal2D(arry(0), arry(1), arry(2), "", "", "400", "", "100", "1e-8", "", 3)
                        Case 4
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), "", "400", "", "100", "1e-8", "", 3)
                        Case 5
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), "400", "", "100", "1e-8", "", 3)
                        Case 6
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "100", "1e-8", "", 3)
                        Case 7
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "100", "1e-8", "", 3)
                        Case 8
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e-8", "", 3)
                        Case 9
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", 3)
                        Case Else
                            DispContant("FractalSteffensen函数只接收1-9个参数", False)
                    End Select
                Case "fractalmandelbrot"
                    ' fractalmandelbrot differs from fractalnewton in its defaults: "-1.5" and
                    ' "1.5" for the second and third strings, and "20" in the ninth slot. It is
                    ' the only Fractal2D command here that lets a tenth user argument fill the
                    ' tenth string.
                    Select Case n
                        Case 1
                            Fractal2D(arry(0), "-1.5", "1.5", "", "", "400", "", "100", "20", "", 2)
                        Case 2
                            Fractal2D(arry(0), arry(1), "1.5", "", "", "400", "", "100", "20", "", 2)
                        Case 3
                            Fractal2D(arry(0), arry(1), arry(2), "", "", "400", "", "100", "20", "", 2)
                        Case 4
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), "", "400", "", "100", "20", "", 2)
                        Case 5
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), "400", "", "100", "20", "", 2)
                        Case 6
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "100", "20", "", 2)
                        Case 7
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "100", "20", "", 2)
                        Case 8
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "20", "", 2)
                        Case 9
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", 2)
                        Case 10
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), 2)
                        Case Else
                            DispContant("FractalMandelbrot函数只接收1-10个参数", False)
                    End Select
                Case "fractalmandelbrot2"
                    ' fractalmandelbrot2 shares the first seven defaults with fractalmandelbrot.
                    ' It puts "4" and "1" in the eighth and ninth slots and ends with selector 4.
                    Select Case n
                        Case 1
                            Fractal2D(arry(0), "-1.5", "1.5", "", "", "400", "", "4", "1", "", 4)
                        Case 2
                            Fractal2D(arry(0), arry(1), "1.5", "", "", "400", "", "4", "1", "", 4)
                        Case 3
                            Fractal2D(arry(0), arry(1), arry(2), "", "", "400", "", "4", "1", "", 4)
                        Case 4
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), "", "400", "", "4", "1", "", 4)
                        Case 5
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), "400", "", "4", "1", "", 4)
                        Case 6
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "4", "1", "", 4)
                        Case 7
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "4", "1", "", 4)
                        Case 8
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1", "", 4)
                        Case 9
                            Fractal2D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1", arry(8), 4)
                        Case Else
                            DispContant("FractalMandelbrot2函数只接收1-10个参数", False)
                    End Select
                Case Else
                    ' An unknown fra name sets IsRun and returns here.
                    IsRun = True
            End Select
            Return
        End If

        ' Only forecast commands live under this prefix. fourierfit and fourapp begin with fou,
        ' not for, so they reach the final Select Case.
        If comment.StartsWith("for") Then
            Select Case comment
                Case "forecastexpsmooth1"
                    ' DataForecast receives nine strings and a trailing model number, which is 1
                    ' here. With one argument the second string is empty, the third and fourth
                    ' default to "0.5" and "1", and the fifth to ninth stay empty in every case of
                    ' this command.
                    Select Case n
                        Case 1
                            DataForecast(arry(0), "", "0.5", "1", "", "", "", "", "", 1)
                        Case 2
                            DataForecast(arry(0), arry(1), "0.5", "1", "", "", "", "", "", 1)
                        Case 3
                            DataForecast(arry(0), arry(1), arry(2), "1", "", "", "", "", "", 1)
                        Case 4
                            DataForecast(arry(0), arry(1), arry(2), arry(3), "", "", "", "", "", 1)
                        Case Else
                            DispContant("ForecastExpSmooth1函数只接收1-4个参数", False)
                    End Select
                Case "forecastexpsmooth2"
                    ' User arguments four and five swap places on the way in: forecastexpsmooth2 a
                    ' b c d e calls DataForecast(a, b, c, e, d, "1", "", "", "", 2). Unfilled
                    ' slots four to six default to "1", "0.5" and "1". A fourth argument given
                    ' alone therefore fills slot five and leaves slot four at "1".
                    Select Case n
                        Case 1
                            DataForecast(arry(0), "", "0.5", "1", "0.5", "1", "", "", "", 2)
                        Case 2
                            DataForecast(arry(0), arry(1), "0.5", "1", "0.5", "1", "", "", "", 2)
                        Case 3
                            DataForecast(arry(0), arry(1), arry(2), "1", "0.5", "1", "", "", "", 2)
                        Case 4
                            DataForecast(arry(0), arry(1), arry(2), "1", arry(3), "1", "", "", "", 2)
                        Case 5
                            DataForecast(arry(0), arry(1), arry(2), arry(4), arry(3), "1", "", "", "", 2)
                        Case 6
                            DataForecast(arry(0), arry(1), arry(2), arry(4), arry(3), arry(5), "", "", "", 2)
                        Case Else
                            DispContant("ForecastExpSmooth2函数只接收1-6个参数", False)
                    End Select
                Case "forecastexpsmoothadd"
                    ' The second user argument always goes to the ninth DataForecast slot, so at
                    ' least two arguments are needed. The rest map by index: arry(2) to slot 2,
                    ' arry(3) to slot 3, arry(6) to slot 4, arry(4) to slot 5, arry(7) to slot 6,
                    ' arry(5) to slot 7 and arry(8) to slot 8. Unfilled slots 3, 5 and 7 default
                    ' to "0.5", and slots 4, 6 and 8 default to "1".
                    Select Case n
                        Case 2
                            DataForecast(arry(0), "", "0.5", "1", "0.5", "1", "0.5", "1", arry(1), 3)
                        Case 3
                            ' For example, forecastexpsmoothadd x s y calls DataForecast(x, y,
                            ' "0.5", "1", "0.5", "1", "0.5", "1", s, 3). Slot 2 is empty only when
                            ' just two arguments are given.
                            DataForecast(arry(0), arry(2), "0.5", "1", "0.5", "1", "0.5", "1", arry(1), 3)
                        Case 4
                            DataForecast(arry(0), arry(2), arry(3), "1", "0.5", "1", "0.5", "1", arry(1), 3)
                        Case 5
                            DataForecast(arry(0), arry(2), arry(3), "1", arry(4), "1", "0.5", "1", arry(1), 3)
                        Case 6
                            DataForecast(arry(0), arry(2), arry(3), "1", arry(4), "1", arry(5), "1", arry(1), 3)
                        Case 7
                            DataForecast(arry(0), arry(2), arry(3), arry(6), arry(4), "1", arry(5), "1", arry(1), 3)
                        Case 8
                            DataForecast(arry(0), arry(2), arry(3), arry(6), arry(4), arry(7), arry(5), "1", arry(1), 3)
                        Case 9
                            DataForecast(arry(0), arry(2), arry(3), arry(6), arry(4), arry(7), arry(5), arry(8), arry(1), 3)
                        Case Else
                            DispContant("ForecastExpSmoothAdd函数只接收2-9个参数", False)
                    End Select
                Case "forecastexpsmoothmul"
                    ' forecastexpsmoothmul uses the same argument mapping and defaults as
                    ' forecastexpsmoothadd. Only the trailing model number is 4 instead of 3.
                    Select Case n
                        Case 2
                            DataForecast(arry(0), "", "0.5", "1", "0.5", "1", "0.5", "1", arry(1), 4)
                        Case 3
                            DataForecast(arry(0), arry(2), "0.5", "1", "0.5", "1", "0.5", "1", arry(1), 4)
                        Case 4
                            DataForecast(arry(0), arry(2), arry(3), "1", "0.5", "1", "0.5", "1", arry(1), 4)
                        Case 5
                            DataForecast(arry(0), arry(2), arry(3), "1", arry(4), "1", "0.5", "1", arry(1), 4)
                        Case 6
                            DataForecast(arry(0), arry(2), arry(3), "1", arry(4), "1", arry(5), "1", arry(1), 4)
                        Case 7
                            DataForecast(arry(0), arry(2), arry(3), arry(6), arry(4), "1", arry(5), "1", arry(1), 4)
                        Case 8
                            DataForecast(arry(0), arry(2), arry(3), arry(6), arry(4), arry(7), arry(5), "1", arry(1), 4)
                        Case 9
                            DataForecast(arry(0), arry(2), arry(3), arry(6), arry(4), arry(7), arry(5), arry(8), arry(1), 4)
                        Case Else
                            DispContant("ForecastExpSmoothAdd函数只接收2-9个参数", False)
                    End Select
                Case "forecastgray"
                    If n = 1 Then
                        ' GrayForecast takes exactly one argument and also receives Names(0).
                        GrayForecast(arry(0), Names(0))
                    Else
                        DispContant("ForecastGray只接受1个参数", False)
                    End If
                Case Else
                    ' An unknown for name sets IsRun and returns here.
                    IsRun = True
            End Select
            Return
        End If
        ' Names that begin with none of the earlier prefixes are matched here. A miss sets IsRun.
        Select Case comment
            Case "fft"
                If n = 1 Then
                    ' FFT and FFT2D both get False as their last argument. FFT2D's second
                    ' parameter is empty when only one argument is given.
                    FFT(arry(0), False)
                Else
                    DispContant("FFT只接受1个参数", False)
                End If
            Case "fft2d"
                If n = 1 Then
                    FFT2D(arry(0), "", False)
                ElseIf n = 2 Then
                    FFT2D(arry(0), arry(1), False)
                Else
                    DispContant("FFT2D只接受1-2个参数", False)
                End If
            Case "fresnelc"
                If n = 1 Then
                    ' Both Fresnel commands go through MathCalculate and are chosen only by the
                    ' APIFunType_E member.
                    MathCalculate(arry(0), APIFunType_E.FresnelC_E)
                Else
                    DispContant("FresnelC只接受1个参数.", False)
                End If
            Case "fresnels"
                If n = 1 Then
                    MathCalculate(arry(0), APIFunType_E.FresnelS_E)
                Else
                    DispContant("FresnelS只接受1个参数.", False)
                End If
            Case "fourierfit"
                Select Case n
                    ' The third FourierSeriesFit parameter defaults to "6.28318530717958" and the
                    ' fourth to "4". fourapp and fourierfitga use the same literal as their own
                    ' default, so changing it here leaves those two unchanged.
                    Case 2
                        FourierSeriesFit(arry(0), arry(1), "6.28318530717958", "4", Names(0))
                    Case 3
                        FourierSeriesFit(arry(0), arry(1), arry(2), "4", Names(0))
                    Case 4
                        FourierSeriesFit(arry(0), arry(1), arry(2), arry(3), Names(0))
                    Case Else
                        DispContant("FourierFit只接受2-4个参数", False)
                End Select
            Case "fourierfitga"
                Select Case n
                    Case 2
                        ' FourierFitGA always gets nine strings. The defaults after the first two
                        ' arguments are "1", "6.28318530717958", "12.5663706143592" (twice the
                        ' previous value), "0", "100", "3000" and "1e-12". Given arguments replace
                        ' them from the left.
                        FourierFitGA(arry(0), arry(1), "1", "6.28318530717958", "12.5663706143592", "0", "100", "3000", "1e-12")
                    Case 3
                        FourierFitGA(arry(0), arry(1), arry(2), "6.28318530717958", "12.5663706143592", "0", "100", "3000", "1e-12")
                    Case 4
                        FourierFitGA(arry(0), arry(1), arry(2), arry(3), "12.5663706143592", "0", "100", "3000", "1e-12")
                    Case 5
                        FourierFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), "0", "100", "3000", "1e-12")
                    Case 6
                        FourierFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "100", "3000", "1e-12")
                    Case 7
                        FourierFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "3000", "1e-12")
                    Case 8
                        FourierFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e-12")
                    Case 9
                        FourierFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8))
                    Case Else
                        DispContant("FourierFitGA只接受1-9个参数", False)
                End Select
            Case "fittwolines"
                ' FitTwoLines receives the whole arry and not n, so the 2 to 7 range checked here
                ' is the only count check in this method. And evaluates both comparisons, which
                ' has no side effect.
                If n <= 7 And n > 1 Then
                    FitTwoLines(arry)
                Else
                    DispContant("FitTwoLines只接收2-7个参数", False)
                End If
            Case "find"
                ' With two arguments the third FindMath parameter defaults to ">". With three, the
                ' middle argument is moved to the third parameter, so find x "<" y calls
                ' FindMath(x, y, "<", Names(0)).
                If n = 2 Then
                    FindMath(arry(0), arry(1), ">", Names(0))
                ElseIf n = 3 Then
                    FindMath(arry(0), arry(2), arry(1), Names(0))
                Else
                    DispContant("Find只接受2-3个参数", False)
                End If
            Case "findincol"
                If n = 4 Then
                    ' FindInCol needs exactly four arguments, passed in order.
                    FindInCol(arry(0), arry(1), arry(2), arry(3))
                Else
                    DispContant("FindInCo只接收4个参数", False)
                End If
            Case "findmaxindexbyrow"
                If n = 1 Then
                    ' FindMaxIndexByRow takes exactly one argument.
                    FindMaxIndexByRow(arry(0))
                Else
                    DispContant("FindMaxIndexByRow只接收1个参数", False)
                End If
            Case "filpleftright"
                If n = 1 Then
                    ' Both flip commands go through OneVarFun1 and differ only in the selector, 19
                    ' or 20.
                    OneVarFun1(arry(0), 19)
                Else
                    DispContant("FilpLeftRight只接收1个参数", False)
                End If
            Case "filpupdown"
                If n = 1 Then
                    OneVarFun1(arry(0), 20)
                Else
                    DispContant("FilpUpDown只接收1个参数", False)
                End If
            Case "fdisp"
                If n = 3 Then
                    ' The first user argument becomes Beta's third parameter, and the second and
                    ' third become its first and second: fdisp a b c calls Beta(b, c, a, Names(0),
                    ' 8). fdis builds the same call with 2.
                    Beta(arry(1), arry(2), arry(0), Names(0), 8)
                Else
                    DispContant("Fdisp只接受3个参数", False)
                End If
            Case "fdis"
                If n = 3 Then
                    Beta(arry(1), arry(2), arry(0), Names(0), 2)
                Else
                    DispContant("fdis只接受3个参数", False)
                End If
            Case "fourapp"
                ' fourapp accepts only two, three or five arguments, so a four-argument call gets
                ' the message. The third user argument fills the fifth Fourier parameter, which
                ' otherwise defaults to "x". The fourth and fifth user arguments replace the third
                ' and fourth parameters, whose defaults are "0" and "6.28318530717958".
                Select Case n
                    Case 2
                        Fourier(arry(0), arry(1), "0", "6.28318530717958", "x", Names(0))
                    Case 3
                        Fourier(arry(0), arry(1), "0", "6.28318530717958", arry(2), Names(0))
                    Case 5
                        Fourier(arry(0), arry(1), arry(3), arry(4), arry(2), Names(0))
                    Case Else
                        DispContant("FourApp只接受2、3、5个参数", False)
                End Select
            Case "fem2dtool"
                ' This is the only case that ignores n and arry. My.Forms returns the project's
                ' default FormFEM2D instance and creates it when none exists, so repeated commands
                ' reuse one form object.
                My.Forms.FormFEM2D.Show()
            Case Else
                ' Any other name falls through to the caller via IsRun.
                IsRun = True
        End Select
    End Sub
End Class
