' Dispatches calculator commands whose lowercase names begin with g, checking each command's
' argument count and passing its argument strings to the routine that does the work. Case_g
' receives the command name, the argument array, the count n and the IsRun flag. Names that begin
' with "get" are matched in a first Select Case, and the method exits there. Every other name is
' matched in a second Select Case. A wrong argument count shows a message through DispContant. An
' unmatched name sets IsRun to True, so the caller knows no command here handled it.
Imports System.Drawing.Imaging
Imports System.Math
Imports MathSword.Matrix_Operate
Imports MathSword
Imports MathSword.mainform
Imports MathSword.ModuleDataInfo
Imports MathSword.ModuleSave
Imports System.Drawing.Drawing2D
Imports MathSword.AlgoGraph
Imports MathSword.BigFloat
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' comment must already be lowercase, because every Case compares against lowercase literals
    ''' and a mixed-case name matches nothing. n is taken as the number of filled entries in arry,
    ''' so each branch reads only arry(0) to arry(n-1). IsRun is set only by the two Case Else
    ''' branches and is never passed to a callee, so a handled command leaves it as the caller set
    ''' it.
    ''' </summary>
    Private Sub Case_g(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        ' The "get" prefix splits the work into two smaller Select blocks. A name such as
        ' "gettime" can therefore never be matched by the second block, even if a case for it were
        ' added there.
        If comment.StartsWith("get") Then
                Select Case comment
                    Case "getdataincol" '获取一列中的间断数据
                        ' The whole array is passed here, not single elements, so GetDataInCol can
                        ' take any count from 2 upward rather than a fixed list.
                        If n > 1 Then
                            GetDataInCol(arry)
                        Else
                            DispContant("GetDataInCol接收的参数不能少于2个", False)
                        End If
                    Case "getdatabyindex"
                        ' The two-argument form fills the third and fourth parameters with "1" and
                        ' "0". The three-argument form sends arry(2) to the fourth parameter.
                        Select Case n
                            Case 2
                                GetDataByIndex(arry(0), arry(1), "1", "0", Names(0))
                            Case 3
                                GetDataByIndex(arry(0), arry(1), "1", arry(2), Names(0))
                            Case 4
                                ' With four arguments the last two are swapped on the way in:
                                ' arry(3) goes to the third parameter and arry(2) to the fourth,
                                ' matching the slots used by the three-argument form.
                                GetDataByIndex(arry(0), arry(1), arry(3), arry(2), Names(0))
                            Case Else
                                DispContant("GetDataByIndex函数只接收2-4个参数", False)
                        End Select
                    Case "getdatabycol"
                        If n = 2 Then
                            GetDataByCol(arry(0), arry(1))
                        Else
                            DispContant("GetDataByCol函数只接收2个参数", False)
                        End If
                    Case "getdatabyrow"
                        If n = 2 Then
                            GetDataByRow(arry(0), arry(1))
                        Else
                            DispContant("GetDataByRow函数只接收2个参数", False)
                        End If
                    ' getstartuptime and gettime ignore n and take no user argument. This case
                    ' passes the first entry of Names to GetTime, while gettime calls the
                    ' parameterless overload.
                    Case "getstartuptime"
                        GetTime(Names(0))
                    Case "getcode"
                        If n = 1 Then
                            GetCode(arry(0))
                        Else
                            DispContant("GetCode只接受1个参数", False)
                        End If
                    Case "getrow" '设定第i行元素赋值给A，格式为：row[row,col,range,i]，row表示第row行，col为列的列号数，range包括col列后面的列数，i表示第i行元素。
                        ' The user's second argument lands in the third parameter, not the second.
                        ' For example, GetRow(A,3) becomes GetRowCol(A,"1","3","1",Names(0),True),
                        ' so the column start stays at 1 and only the range changes. With three or
                        ' four arguments they map in order.
                        Select Case n
                            Case 1
                                GetRowCol(arry(0), "1", "1", "1", Names(0), True)
                            Case 2
                                GetRowCol(arry(0), "1", arry(1), "1", Names(0), True)
                            Case 3
                                GetRowCol(arry(0), arry(1), arry(2), "1", Names(0), True)
                            Case 4
                                GetRowCol(arry(0), arry(1), arry(2), arry(3), Names(0), True)
                            Case Else
                                DispContant("GetRow只接受1-4个参数", False)
                        End Select

                    Case "getcol" '设定第i列元素赋值给A，格式为：Col[col,row,range,i]，col为列号数，row为行号数，range为row开始后面的行。i表示第i列元素
                        Select Case n
                            Case 1
                                ' Same argument mapping as getrow. The only difference is the
                                ' final False, which tells GetRowCol to work on columns instead of
                                ' rows.
                                GetRowCol(arry(0), "1", "1", "1", Names(0), False)
                            Case 2
                                GetRowCol(arry(0), "1", arry(1), "1", Names(0), False)
                            Case 3
                                GetRowCol(arry(0), arry(1), arry(2), "1", Names(0), False)
                            Case 4
                                GetRowCol(arry(0), arry(1), arry(2), arry(3), Names(0), False)
                            Case Else
                                DispContant("GetCol只接受1-4个参数", False)
                        End Select
                    Case "getcolbyindex"
                        If n = 2 Then
                            GetColByIndex(arry(0), arry(1))
                        Else
                            DispContant("GetColByIndex只接受2个参数", False)
                        End If
                    Case "getmatrixpart"
                        If n = 5 Then
                            GetMatrixPart(arry(0), arry(1), arry(2), arry(3), arry(4))
                        Else
                            DispContant("GetMatrixPart只接受5个参数", False)
                        End If
                    Case "getregularpolygonxy"
                        ' Missing trailing arguments fall back to "10", "0" and "0". For example,
                        ' GetRegularPolygonXY(6) calls GetRegularPolygonXY("6","10","0","0").
                        Select Case n
                            Case 1
                                GetRegularPolygonXY(arry(0), "10", "0", "0")
                            Case 2
                                GetRegularPolygonXY(arry(0), arry(1), "0", "0")
                            Case 3
                                GetRegularPolygonXY(arry(0), arry(1), arry(2), "0")
                            Case 4
                                GetRegularPolygonXY(arry(0), arry(1), arry(2), arry(3))
                            Case Else
                                DispContant("GetRegularPolygonXY只接受1-4个参数", False)
                        End Select


                    Case "getpeaks"
                        ' GetPeaks has eleven string parameters, and the first two are required.
                        ' Each further argument takes the next slot, and any slot not supplied
                        ' keeps the default literal written in that branch, with "" marking the
                        ' slots that have no numeric default.
                        Select Case n
                            Case 2
                                GetPeaks(arry(0), arry(1), "10", "10", "1", "", "10", "", "0.8", "2", "1")
                            Case 3
                                GetPeaks(arry(0), arry(1), arry(2), "", "1", "", "10", "", "0.8", "2", "1")
                            Case 4
                                GetPeaks(arry(0), arry(1), arry(2), arry(3), "1", "", "10", "", "0.8", "2", "1")
                            Case 5
                                GetPeaks(arry(0), arry(1), arry(2), arry(3), arry(4), "", "10", "", "0.8", "2", "1")
                            Case 6
                                GetPeaks(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "10", "", "0.8", "2", "1")
                            Case 7
                                GetPeaks(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "0.8", "2", "1")
                            Case 8
                                GetPeaks(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "0.8", "2", "1")
                            Case 9
                                GetPeaks(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2", "1")
                            Case 10
                                GetPeaks(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "1")
                            Case 11
                                ' Only the full eleven-argument form passes every value from the
                                ' user. Every shorter form relies on the literals above for the
                                ' remaining slots.
                                GetPeaks(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10))
                            Case Else
                                DispContant("GetPeaks只接受2-11个参数", False)
                        End Select
                    ' The one-argument form passes "" as the second value, so GetTextFromUrl
                    ' receives two parameters on both paths.
                    Case "gettextfromurl"
                        If n = 1 Then
                            GetTextFromUrl(arry(0), "")
                        ElseIf n = 2 Then
                            GetTextFromUrl(arry(0), arry(1))
                        Else
                            DispContant("GetTextFromUrl只接受1-2个参数", False)
                        End If
                    Case "gettime"
                        GetTime()
                    Case "gettimestr"
                        ' Missing time parts are taken from the current clock and passed as text.
                        ' For example, GetTimeStr(f,30) passes "30" as seconds and the current
                        ' minute, hour, day, month and year for the rest.
                        Select Case n
                            Case 1
                                GetTimeStr(arry(0), Now().Second.ToString, Now().Minute.ToString, Now.Hour.ToString, Now.Day.ToString, Now.Month.ToString, Now.Year.ToString)
                            Case 2
                                GetTimeStr(arry(0), arry(1), Now().Minute.ToString, Now.Hour.ToString, Now.Day.ToString, Now.Month.ToString, Now.Year.ToString)
                            Case 3
                                GetTimeStr(arry(0), arry(1), arry(2), Now.Hour.ToString, Now.Day.ToString, Now.Month.ToString, Now.Year.ToString)
                            Case 4
                                GetTimeStr(arry(0), arry(1), arry(2), arry(3), Now.Day.ToString, Now.Month.ToString, Now.Year.ToString)
                            Case 5
                                GetTimeStr(arry(0), arry(1), arry(2), arry(3), arry(4), Now.Month.ToString, Now.Year.ToString)
                            Case 6
                                GetTimeStr(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), Now.Year.ToString)
                            Case 7
                                GetTimeStr(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6))
                            Case Else
                                DispContant("GetTimeStr只接受1-6个参数", False)
                        End Select



                    Case "gettimenumber" ' 获取时间
                        Select Case n
                            ' Unlike gettimestr, omitted values here are empty strings, not the
                            ' current time, so GetTimeNumber has to treat "" as an unspecified
                            ' part.
                            Case 1
                                GetTimeNumber(arry(0), "", "", "", "", "")
                            Case 2
                                GetTimeNumber(arry(0), arry(1), "", "", "", "")
                            Case 3
                                GetTimeNumber(arry(0), arry(1), arry(2), "", "", "")
                            Case 4
                                GetTimeNumber(arry(0), arry(1), arry(2), arry(3), "", "")
                            Case 5
                                GetTimeNumber(arry(0), arry(1), arry(2), arry(3), arry(4), "")
                            Case 6
                                GetTimeNumber(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5))
                            Case Else
                                DispContant("GetTimeNumber只接受1-6个参数", False)
                        End Select
                    ' gettimeformatv and gettimeformati share TimeFormat and differ only in the
                    ' final integer, 1 or 2. Omitted values are empty strings.
                    Case "gettimeformatv"
                        Select Case n
                            Case 1
                                TimeFormat(arry(0), "", "", "", "", "", "", 1)
                            Case 2
                                TimeFormat(arry(0), arry(1), "", "", "", "", "", 1)
                            Case 3
                                TimeFormat(arry(0), arry(1), arry(2), "", "", "", "", 1)
                            Case 4
                                TimeFormat(arry(0), arry(1), arry(2), arry(3), "", "", "", 1)
                            Case 5
                                TimeFormat(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", 1)
                            Case 6
                                TimeFormat(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", 1)
                            Case 7
                                TimeFormat(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), 1)
                            Case Else
                                DispContant("GetTimeFormatV只接受1-7个参数", False)
                        End Select
                    Case "gettimeformati"
                        If n = 1 Then
                            TimeFormat(arry(0), "", "", "", "", "", "", 2)
                        Else
                            DispContant("GetTimeFormatI只接受1个参数", False)
                        End If
                    Case "getdatafromclipboard"
                        If n = 1 Then
                            GetDataFromClipboard(arry(0))
                        Else
                            DispContant("GetDataFromClipboard只接受1个参数", False)
                        End If
                    Case "getsparsesize"
                        Select Case n
                            Case 2
                                ' Omitted third and fourth values default to "1" and "2". For
                                ' example, GetSparseSize(A,B) calls GetSparseSize(A,B,"1","2").
                                GetSparseSize(arry(0), arry(1), "1", "2")
                            Case 3
                                GetSparseSize(arry(0), arry(1), arry(2), "2")
                            Case 4
                                GetSparseSize(arry(0), arry(1), arry(2), arry(3))
                            Case Else
                                DispContant("GetSparseSize只接受2-4个参数", False)
                        End Select
                    Case "getsparsesize2"
                        If n = 1 Then
                            GetSparseSize2(arry(0))
                        Else
                            DispContant("GetSparseSize2只接受1个参数", False)
                        End If
                    Case "getvalue"
                        Select Case n
                            Case 1
                                ' Missing index arguments default to "1". For example, GetValue(A)
                                ' calls GetValue(A,"1","1") and so reads the first position.
                                GetValue(arry(0), "1", "1")
                            Case 2
                                GetValue(arry(0), arry(1), "1")
                            Case 3
                                GetValue(arry(0), arry(1), arry(2))
                            Case Else
                                DispContant("GetValue只接受1-3个参数", False)
                        End Select
                    Case "getvarinfo"
                        If n = 1 Then
                            GetVarInfo(arry(0))
                        Else
                            DispContant("GetVarInfo只接受1个参数", False)
                        End If
                    Case "getobjproperty"
                        If n = 2 Then
                            ' The third and fourth parameters are always "" and False here. This
                            ' command only reads a property through GetObjProperty and never
                            ' passes a value to set.
                            GetObjProperty(arry(0), arry(1), "", False)
                        Else
                            DispContant("GetObjProperty只接受2个参数", False)
                        End If
                    Case "getobjposition"
                        If n = 1 Then
                            GetObjPosition(arry(0))
                        Else
                            DispContant("GetObjPosition只接受1个参数", False)
                        End If
                    Case "getobjsize"
                        If n = 1 Then
                            GetObjSize(arry(0))
                        Else
                            DispContant("GetObjSize只接受1个参数", False)
                        End If
                    Case "getobjtext"
                        If n = 1 Then
                            GetObjText(arry(0))
                        Else
                            DispContant("GetObjText只接受1个参数", False)
                        End If
                    Case "getobjcount"
                        If n = 1 Then
                            GetObjCount(arry(0))
                        Else
                            DispContant("GetObjCount只接受1个参数", False)
                        End If
                    Case "getobjitem"
                        If n = 1 Then
                            ' The one-argument form passes "" as the item selector. GetObjItem
                            ' therefore gets two parameters whether or not the user gave one.
                            GetObjItem(arry(0), "")
                        ElseIf n = 2 Then
                            GetObjItem(arry(0), arry(1))
                        Else
                            DispContant("GetObjItem只接受1-2个参数", False)
                        End If
                    Case "getobjvisible"
                        If n = 1 Then
                            GetObjVisible(arry(0))
                        Else
                            DispContant("GetObjVisible只接受1个参数", False)
                        End If
                    Case "getobjfont"
                        If n = 1 Then
                            GetObjFont(arry(0))
                        Else
                            DispContant("GetObjFont只接受1个参数", False)
                        End If
                    Case "gettspmatrix"
                        If n = 1 Then
                            GetTSPMatrix(arry(0))
                        Else
                            DispContant("GetTSPMatrix只接受1个参数", False)
                        End If
                    Case "getmaxindexinrow" '获取一行(或一列）包含最大值的索引，用法：MaxIndex-InRow(A)
                        If n = 1 Then
                            ' One-argument commands that need no extra options go through the
                            ' shared OneVarFun1 entry. The enum value chooses the operation, as
                            ' with GeoConvexHull and GeoLineLength further down.
                            OneVarFun1(arry(0), APIFunType_E.MaxIndexInRow_E)
                        Else
                            DispContant("GetMaxIndexInRow只接受1个参数", False)
                        End If


                    Case Else
                        ' Any get-prefixed name not listed above ends up here. It sets IsRun and
                        ' then leaves through the Exit Sub below without trying the non-get cases.
                        IsRun = True

                End Select
                ' This exit is needed: without it, an unmatched get name would also fall into the
                ' second Select and reach its Case Else.
                Exit Sub
        End If
        '#############################_G_#####################################################
        Select Case comment
            Case "gamma"
                ' With one argument the value goes into the second parameter, with "" first and
                ' True as the flag. With two arguments both are passed and the flag is False, so
                ' the flag tells Gamma whether the first parameter was given.
                If n = 1 Then '有一个参数
                    Gamma("", arry(0), True)
                ElseIf n = 2 Then
                    Gamma(arry(0), arry(1), False)
                Else
                    DispContant("Gamma只接受1-2个参数", False)
                End If
            Case "gaussfit"
                Select Case n
                    Case 2
                        GaussFit(arry(0), arry(1), "", Names(0))
                    Case 3
                        GaussFit(arry(0), arry(1), arry(2), Names(0))
                    Case Else
                        DispContant("GaussFit只接受2-3个参数", False)
                End Select
            Case "givens"
                Select Case n
                    Case 1
                        ' With one argument the same matrix is passed as both operands, so
                        ' Givens(A) behaves as Givens(A,A).
                        Givens(arry(0), arry(0), Names(0))
                    Case 2
                        Givens(arry(0), arry(1), Names(0))
                    Case Else
                        DispContant("givens只接受1-2个参数", False)
                End Select
            Case "geoconvexhull"
                If n = 1 Then
                    OneVarFun1(arry(0), APIFunType_E.GeoConvexHull_E)
                Else
                    DispContant("GeoConvexHull只接受1个参数", False)
                End If

            Case "geolinelength"
                If n = 1 Then
                    OneVarFun1(arry(0), APIFunType_E.GeoLineLength_E)
                Else
                    DispContant("GeoLineLength只接受1个参数", False)
                End If
            Case "geoplspace"

                If n = 3 Then
                    ' geoplspace fills all three GeometryPoint inputs. Its output name comes from
                    ' the first entry of Names, the same as geoppspace below.
                    GeometryPoint(arry(0), arry(1), arry(2), Names(0))
                Else
                    DispContant("geoplspace只接受3个参数", False)
                End If
            Case "geoppspace"
                If n = 2 Then

                    ' This shares GeometryPoint with geoplspace. Nothing in the third slot is what
                    ' separates this two-argument form from the three-argument one.
                    GeometryPoint(arry(0), arry(1), Nothing, Names(0))
                Else
                    DispContant("Geoppspace只接受2个参数", False)

                End If
            Case "geonearestpointtosurf"
                Select Case n
                    Case 1
                        ' The user's first argument always goes into the second parameter, and the
                        ' second user argument into the first. For example,
                        ' GeoNearestPointToSurf(S,P) calls GeoNearestPointToSurf(P,S,"",""), and
                        ' the one-argument form leaves the first parameter "".
                        GeoNearestPointToSurf("", arry(0), "", "")
                    Case 2
                        GeoNearestPointToSurf(arry(1), arry(0), "", "")
                    Case 3
                        GeoNearestPointToSurf(arry(1), arry(0), arry(2), "")
                    Case 4
                        GeoNearestPointToSurf(arry(1), arry(0), arry(2), arry(3))
                    Case Else
                        DispContant("GeoNearestPointToSurf只接受1-4个参数", False)
                End Select
            Case "geonearestpointtosurf2"
                Select Case n
                    Case 1
                        ' Uses the same argument swap and empty-string defaults as
                        ' geonearestpointtosurf, only calling GeoNearestPointToSurf2.
                        GeoNearestPointToSurf2("", arry(0), "", "")
                    Case 2
                        GeoNearestPointToSurf2(arry(1), arry(0), "", "")
                    Case 3
                        GeoNearestPointToSurf2(arry(1), arry(0), arry(2), "")
                    Case 4
                        GeoNearestPointToSurf2(arry(1), arry(0), arry(2), arry(3))
                    Case Else
                        DispContant("GeoNearestPointToSurf2只接受1-4个参数", False)
                End Select
            Case "geolineangle"
                Select Case n
                    Case 2
                        ' GeometryLine handles three commands, chosen by the integer before
                        ' Names(0): 1 for geolineinter, 2 for geolineangle, 3 for geolinespace.
                        ' Unused line inputs are passed as Nothing.
                        GeometryLine(arry(0), arry(1), Nothing, Nothing, 2, Names(0))
                    Case 3
                        GeometryLine(arry(0), arry(1), arry(2), Nothing, 2, Names(0))
                    Case 4
                        GeometryLine(arry(0), arry(1), arry(2), arry(3), 2, Names(0))
                    Case Else
                        DispContant("GeoLineAngle只接受2-4个参数", False)
                End Select
            Case "geolineinter"
                If n = 4 Then
                    ' Mode 1 asks GeometryLine for an intersection and needs all four inputs.
                    GeometryLine(arry(0), arry(1), arry(2), arry(3), 1, Names(0))
                Else
                    DispContant("GeoLineInter只接受4个参数", False)
                End If


            Case "geolinespace"
                If n = 4 Then
                    ' Mode 3 also requires four inputs. Only the mode number separates it from
                    ' geolineinter.
                    GeometryLine(arry(0), arry(1), arry(2), arry(3), 3, Names(0))
                Else
                    DispContant("GeoLineSpace只接受4个参数", False)
                End If


            Case "geolinedistance"
                If n = 2 Then
                    GeoLineDistance(arry(0), arry(1))
                Else
                    DispContant("GeoLineDistance只接受2个参数", False)
                End If
            Case "geolpangle"
                If n = 3 Then
                    ' GeometryLineInterFace uses a mode number the same way: 1 for geolpangle, 2
                    ' for geolpinter, 3 for geolsinter. All three forms take exactly three inputs.
                    GeometryLineInterFace(arry(0), arry(1), arry(2), 1, Names(0))
                Else
                    DispContant("Geolpangle只接受3个参数", False)
                End If
            Case "geosimilarzoom"
                If n = 3 Then
                    GeoSimilarZoom(arry(0), arry(1), arry(2))
                Else
                    DispContant("GeoSimilarZoom只接受3个参数", False)
                End If
            Case "geolpinter"
                If n = 3 Then
                    ' Mode 2 of GeometryLineInterFace. It takes the same three inputs as
                    ' geolpangle.
                    GeometryLineInterFace(arry(0), arry(1), arry(2), 2, Names(0))
                Else
                    DispContant("Geolpinter只接受3个参数", False)
                End If


            Case "geolsinter"
                If n = 3 Then
                    ' Mode 3 of GeometryLineInterFace. It takes the same three inputs as the other
                    ' two modes.
                    GeometryLineInterFace(arry(0), arry(1), arry(2), 3, Names(0))
                Else
                    DispContant("Geolsinter只接受3个参数", False)
                End If

            Case "geodistpointtolines"
                If n = 2 Then
                    GeoDistancePointToLines(arry(0), arry(1))
                Else
                    DispContant("GeoDistPointToLines只接受2个参数", False)

                End If


            Case "geodistlinetoline"
                If n = 2 Then
                    ' The whole argument array is passed after the count check, so
                    ' GeoDistanceLineToLine reads its two inputs from arry itself.
                    GeoDistanceLineToLine(arry)
                Else
                    DispContant("GeoDistLineToLine只接受2个参数", False)

                End If

            Case "gotofile"
                If n = 1 Then
                    ' API_Function receives the single argument, and the enum value picks the file
                    ' operation.
                    API_Function(arry(0), APIFunType_E.GoToFile_E)
                Else
                    DispContant("GoToFile只接受1个参数", False)
                End If

            Case "gametool"
                ' The count is not checked, so any number of arguments opens the form and the
                ' arguments are ignored.
                FormGame.Show()

            Case "gammadiv"
                If n = 3 Then
                    GammaDiv(arry(0), arry(1), arry(2))
                Else
                    DispContant("GammaDiv只接受3个参数", False)
                End If
            Case "goodwinstaton"
                If n = 1 Then
                    ' MathCalculate is chosen through the enum value, the same way OneVarFun1 and
                    ' API_Function are.
                    MathCalculate(arry(0), APIFunType_E.GoodwinStaton_E)
                Else
                    DispContant("GoodwinStaton只接受1个参数.", False)
                End If
            Case Else
                ' Setting IsRun hands the unmatched name back to the caller, which can then try
                ' other handlers.
                IsRun = True
        End Select

    End Sub

End Class
