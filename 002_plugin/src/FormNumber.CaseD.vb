' Routes a parsed command to its handler. The name picks a branch, the argument count is checked,
' and the string arguments are passed on, often padded with fixed defaults or paired with a mode
' code that picks a variant of a shared routine. Names that begin with "data" or "draw" are split
' off first by prefix, and every other name falls to a third table. A wrong count passes a message
' to DispContant and ends the method. An unrecognized name, or a data name that StatisticsFun also
' rejects, sets IsRun to True, which is the only way this method reports an unknown command.
Imports System.Math
Imports MathSwordPlugin
Imports TalteVio
Imports System


Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' comment holds the command name, arry holds its arguments in order, and n says how many are
    ''' used. arry must hold at least n entries, because arguments are read by index up to n - 1. Of
    ''' the ByRef parameters, only IsRun is ever assigned here, and only to True, so its value
    ''' before the call decides what a recognized name leaves behind. e is passed on only to
    ''' DataFrom3DTable, die and DialogShow.
    ''' </summary>
    Private Sub Case_d(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
        ' StartsWith with a string argument compares case-sensitively, so a name spelled DataMean
        ' would skip this branch. Every Case label below is lowercase, so names must arrive
        ' lowercased. No label in the third table starts with "data" or "draw", and any such label
        ' added there could never be reached, because these prefix tests run first.
        If comment.StartsWith("data") Then
            Select Case comment
                ' In this branch and every one below, the Exit Sub after a count message ends the
                ' method just as reaching End Sub would, since nothing follows the outer If. It
                ' would only matter if code were added after the Select, which these exits would
                ' then skip. A bad count never sets IsRun, so the name still counts as handled.
                Case "datacov"
                    If n = 2 Then
                        Call DataCov(arry(0), arry(1))
                    Else
                        ' The message spells the command in mixed case, while matching above uses
                        ' the lowercase form.
                        DispContant("DataCov只接受2个参数", False)
                        Exit Sub
                    End If
                ' The SW and SFW commands share NormTestBySW, and the Boolean picks the variant:
                ' False for datanormaltestbysw and True for datanormaltestbysfw.
                Case "datanormaltestbysw"
                    If n = 1 Then
                        Call NormTestBySW(arry(0), False)
                    Else
                        DispContant("DataNormalTestBySW只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datanormaltestbysfw"
                    If n = 1 Then
                        Call NormTestBySW(arry(0), True)
                    Else
                        DispContant("DataNormalTestBySFW只接受1个参数", False)
                        Exit Sub
                    End If
                ' The JB, AD and KS normal tests each have their own routine, and each takes only
                ' the single data argument.
                Case "datanormaltestbyjb"
                    If n = 1 Then
                        Call NormTestByJB(arry(0))
                    Else
                        DispContant("DataNormalTestByJB只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datanormaltestbyad"
                    If n = 1 Then
                        Call NormTestByAD(arry(0))
                    Else
                        DispContant("DataNormalTestByAD只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datanormaltestbyks"
                    If n = 1 Then
                        Call NormTestByKS(arry(0))
                    Else
                        DispContant("DataNormalTestByKS只接受1个参数", False)
                        Exit Sub
                    End If
                ' datatestbyad and datatestbyks share DataTestFun and differ only in the StatFun_E
                ' member passed. The datanormaltestby commands above call a separate routine per
                ' test instead.
                Case "datatestbyad"
                    If n = 1 Then
                        Call DataTestFun(arry(0), StatFun_E.AndersonDarling_E)
                    Else
                        DispContant("DataTestByAD只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datatestbyks"
                    If n = 1 Then
                        Call DataTestFun(arry(0), StatFun_E.KolmogorovSmirnov_E)
                    Else
                        DispContant("DataTestByKS只接受1个参数", False)
                        Exit Sub
                    End If
                ' DataCalcFun takes an integer mode chosen by the command: 0 for datamean, 1 for
                ' datastddev, 2 for datavar, 3 for dataskewness, 4 for datakurtosis, 5 for
                ' datamedian and 6 for datameanangle. These commands are spread through this
                ' table, so a new command routed here needs a mode not already in that list.
                Case "datastddev"
                    If n = 1 Then
                        Call DataCalcFun(arry(0), 1)
                    Else
                        DispContant("DataStdDev只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datavar"
                    If n = 1 Then
                        Call DataCalcFun(arry(0), 2)
                    Else
                        DispContant("DataVar只接受1个参数", False)
                        Exit Sub
                    End If
                ' With one argument, the second is passed as an empty string. Call is optional in
                ' Visual Basic, so the bare call in the two-argument path behaves the same.
                Case "datasegmentcount"
                    If n = 1 Then
                        Call DataSegmentCount(arry(0), "")
                    ElseIf n = 2 Then
                        DataSegmentCount(arry(0), arry(1))
                    Else
                        DispContant("DataSegmentCount只接受1-2个参数", False)
                        Exit Sub
                    End If
                ' Missing trailing arguments are filled from the right with fixed defaults. With n
                ' = 2 the call becomes DataMatch(a, b, "1", "", "1e-6"), and with n = 4 only the
                ' last slot keeps "1e-6". Any count outside 2 to 5 gets the range message.
                Case "datamatch"
                    Select Case n
                        Case 2
                            Call DataMatch(arry(0), arry(1), "1", "", "1e-6")
                        Case 3
                            Call DataMatch(arry(0), arry(1), arry(2), "", "1e-6")
                        Case 4
                            Call DataMatch(arry(0), arry(1), arry(2), arry(3), "1e-6")
                        Case 5
                            Call DataMatch(arry(0), arry(1), arry(2), arry(3), arry(4))
                        Case Else
                            DispContant("DataMatch只接受2-5个参数", False)
                            Exit Sub
                    End Select
                ' Names(0) is passed unchanged as the last argument here and to the other handlers
                ' that take it. It is not read from arry, so it does not count toward n.
                Case "datapca"
                    Select Case n
                        Case 1
                            Call PCA(arry(0), "", Names(0))
                        Case 2
                            Call PCA(arry(0), arry(1), Names(0))
                        Case Else
                            DispContant("DataPCA只接受1-2个参数", False)
                            Exit Sub
                    End Select
                ' The optional second argument of DataDiff becomes an empty string when omitted.
                Case "datadiff"
                    Select Case n
                        Case 1
                            Call DataDiff(arry(0), "")
                        Case 2
                            Call DataDiff(arry(0), arry(1))
                        Case Else
                            DispContant("DataDiff只接受1-2个参数", False)
                            Exit Sub
                    End Select
                ' datadiff2 and datadiff4 both go to TwoMatrixVar, with mode 1 and mode 2
                ' respectively.
                Case "datadiff2"
                    If n = 2 Then
                        TwoMatrixVar(arry(0), arry(1), 1)
                    Else
                        DispContant("DataDiff2只接受2个参数", False)
                        Exit Sub
                    End If
                Case "datadiff4"
                    If n = 2 Then
                        TwoMatrixVar(arry(0), arry(1), 2)
                    Else
                        DispContant("DataDiff4只接受2个参数", False)
                        Exit Sub
                    End If
                ' Here the default goes first, not last. With n = 1 the user's single argument x
                ' becomes the second parameter, giving DataAnalysisQuantile("0.5", x, Names(0)).
                ' With n = 2 the first argument takes the place of "0.5", so the meaning of the
                ' first argument depends on the count.
                Case "dataquan"
                    Select Case n
                        Case 1
                            Call DataAnalysisQuantile("0.5", arry(0), Names(0))
                        Case 2
                            Call DataAnalysisQuantile(arry(0), arry(1), Names(0))
                        Case Else
                            DispContant("DataQuan只接受1-2个参数", False)
                            Exit Sub
                    End Select
                ' Only n = 1 is rejected. Every other count, zero included, hands the whole arry
                ' to DataSimilarity with method code 0, 1 or 2 for the R, Spearman and Cos
                ' commands. n itself is not passed, so DataSimilarity works from arry as given.
                Case "datasimilarityr"
                    If n = 1 Then
                        DispContant("DataSimilarityR接收的参数个数不得少于2个", False)
                    Else
                        Call DataSimilarity(arry, 0, Names(0))
                    End If
                Case "datasimilarityspearman"
                    If n = 1 Then
                        DispContant("DataSimilaritySpearman接收的参数个数不得少于2个", False)
                    Else
                        Call DataSimilarity(arry, 1, Names(0))
                    End If
                Case "datasimilaritycos"
                    If n = 1 Then
                        DispContant("DataSimilarityCos接收的参数个数不得少于2个", False)
                    Else
                        Call DataSimilarity(arry, 2, Names(0))
                    End If
                ' This DataSmooth call takes five strings, and any of the last four may be left
                ' empty. It is a different overload from the one data1dsmooth uses, which passes a
                ' Boolean as its third argument.
                Case "datasmooth"
                    Select Case n
                        Case 1
                            Call DataSmooth(arry(0), "", "", "", "")
                        Case 2
                            Call DataSmooth(arry(0), arry(1), "", "", "")
                        Case 3
                            Call DataSmooth(arry(0), arry(1), arry(2), "", "")
                        Case 4
                            Call DataSmooth(arry(0), arry(1), arry(2), arry(3), "")
                        Case 5
                            Call DataSmooth(arry(0), arry(1), arry(2), arry(3), arry(4))
                        Case Else
                            DispContant("DataSmooth只接受1-5个参数", False)
                            Exit Sub
                    End Select
                ' OneVarFun1 is shared by commands in two of the tables, and the integer picks the
                ' operation: 51 for datasmoothline, 13 for datadup, 27 for datashift, 28 for
                ' datainvshift, 23 for datacountbyvalue and 29 for det.
                Case "datasmoothline"
                    If n = 1 Then
                        Call OneVarFun1(arry(0), 51)
                    Else
                        DispContant("DataSmoothLine只接收1个参数", False)
                        Exit Sub
                    End If
                ' Window mean and window median share DataSmoothWin, with mode 0 for mean and 1
                ' for median.
                Case "data1dsmoothbywinmean"
                    If n = 2 Then
                        Call DataSmoothWin(arry(0), arry(1), 0)
                    Else
                        DispContant("Data1DSmoothByWinMean只接受2个参数", False)
                        Exit Sub
                    End If
                Case "data1dsmoothbywinmedian"
                    If n = 2 Then
                        Call DataSmoothWin(arry(0), arry(1), 1)
                    Else
                        DispContant("Data1DSmoothByWinMedian只接受2个参数", False)
                        Exit Sub
                    End If
                ' data1dsmooth and data1dsmooth2 differ only in the Boolean, False or True. With a
                ' Boolean third argument, the call resolves to the three-parameter DataSmooth
                ' overload rather than the five-string one.
                Case "data1dsmooth"
                    If n = 2 Then
                        Call DataSmooth(arry(0), arry(1), False)
                    Else
                        DispContant("Data1DSmooth只接受2个参数", False)
                        Exit Sub
                    End If
                Case "data1dsmooth2"
                    If n = 2 Then
                        Call DataSmooth(arry(0), arry(1), True)
                    Else
                        DispContant("Data1DSmooth2只接受2个参数", False)
                        Exit Sub
                    End If
                ' The optional second argument of SmoothWhittaker1D becomes an empty string when
                ' omitted.
                Case "datasmoothwhittaker1d"
                    If n = 1 Then
                        Call SmoothWhittaker1D(arry(0), "")
                    ElseIf n = 2 Then
                        SmoothWhittaker1D(arry(0), arry(1))
                    Else
                        DispContant("SmoothWhittaker1D只接受1-2个参数", False)
                        Exit Sub
                    End If
                ' DataCalcFun mode 0.
                Case "datamean"
                    If n = 1 Then
                        Call DataCalcFun(arry(0), 0)
                    Else
                        DispContant("DataMean只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datamedian"
                    If n = 1 Then
                        Call DataCalcFun(arry(0), 5)
                    Else
                        DispContant("DataMedian只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datameanangle"
                    If n = 1 Then
                        Call DataCalcFun(arry(0), 6)
                    Else
                        DispContant("DataMeanAngle只接受1个参数", False)
                        Exit Sub
                    End If
                Case "dataskewness"
                    If n = 1 Then
                        Call DataCalcFun(arry(0), 3)
                    Else
                        DispContant("DataSkewness只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datakurtosis"
                    If n = 1 Then
                        Call DataCalcFun(arry(0), 4)
                    Else
                        DispContant("DataKurtosis只接受1个参数", False)
                        Exit Sub
                    End If
                ' Up to three optional arguments follow the first, and each one left out is passed
                ' as an empty string. So with n = 2 the call is DataAddNoise(a, b, "", "").
                Case "dataaddnoise"
                    Select Case n
                        Case 1
                            Call DataAddNoise(arry(0), "", "", "")
                        Case 2
                            Call DataAddNoise(arry(0), arry(1), "", "")
                        Case 3
                            Call DataAddNoise(arry(0), arry(1), arry(2), "")
                        Case 4
                            Call DataAddNoise(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("DataAddNoise只接受1-4个参数", False)
                            Exit Sub
                    End Select
                Case "datadup"
                    If n = 1 Then
                        Call OneVarFun1(arry(0), 13)
                    Else
                        DispContant("DataDup只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datashift"
                    If n = 1 Then
                        Call OneVarFun1(arry(0), 27)
                    Else
                        DispContant("DataShift只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datainvshift"
                    If n = 1 Then
                        Call OneVarFun1(arry(0), 28)
                    Else
                        DispContant("DataInvShift只接受1个参数", False)
                        Exit Sub
                    End If
                ' DataDetrend gets an empty string as its second argument when only one is given.
                Case "datadetrend"
                    If n = 1 Then
                        Call DataDetrend(arry(0), "")
                    ElseIf n = 2 Then
                        DataDetrend(arry(0), arry(1))
                    Else
                        DispContant("DataDetrend只接受1-2个参数", False)
                        Exit Sub
                    End If
                ' Two arguments are required. The optional third becomes an empty string.
                Case "dataintegral"
                    If n = 2 Then
                        Call DataIntegral(arry(0), arry(1), "")
                    ElseIf n = 3 Then
                        DataIntegral(arry(0), arry(1), arry(2))
                    Else
                        DispContant("DataIntegral只接受2-3个参数", False)
                        Exit Sub
                    End If
                ' dataintersection and dataintersection2 share DataIntersection and differ only in
                ' the last Boolean, False or True. The optional third argument defaults to an
                ' empty string.
                Case "dataintersection"
                    If n = 2 Then
                        Call DataIntersection(arry(0), arry(1), "", False)
                    ElseIf n = 3 Then
                        DataIntersection(arry(0), arry(1), arry(2), False)
                    Else
                        DispContant("DataIntersection只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "dataintersection2"
                    If n = 2 Then
                        Call DataIntersection(arry(0), arry(1), "", True)
                    ElseIf n = 3 Then
                        DataIntersection(arry(0), arry(1), arry(2), True)
                    Else
                        DispContant("DataIntersection2只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "datacountbyrange"
                    If n = 2 Then
                        Call DataCount(arry(0), arry(1))
                    Else
                        DispContant("DataCountByRange只接受2个参数", False)
                        Exit Sub
                    End If
                ' DataMap pads its two optional arguments with empty strings, so DataMap(a)
                ' arrives as DataMap(a, "", "").
                Case "datamap"
                    Select Case n
                        Case 1
                            Call DataMap(arry(0), "", "")
                        Case 2
                            Call DataMap(arry(0), arry(1), "")
                        Case 3
                            Call DataMap(arry(0), arry(1), arry(2))
                        Case Else
                            DispContant("DataMap只接受1-3个参数", False)
                            Exit Sub
                    End Select
                ' A Select with one labelled case, equivalent to testing n = 1.
                Case "datacountbyvalue"
                    Select Case n
                        Case 1
                            Call OneVarFun1(arry(0), 23)
                        Case Else
                            DispContant("DataCountByValue只接受1个参数", False)
                            Exit Sub
                    End Select
                ' DataGetPeak takes True for the up-peak command and False for the down-peak
                ' command.
                Case "datagetuppeak"
                    If n = 1 Then
                        Call DataGetPeak(arry(0), True)
                    Else
                        DispContant("DataGetUpPeak只接受1个参数", False)
                        Exit Sub
                    End If
                Case "datagetdownpeak"
                    If n = 1 Then
                        Call DataGetPeak(arry(0), False)
                    Else
                        DispContant("DataGetDownPeak只接受1个参数", False)
                        Exit Sub
                    End If
                ' The trailing 0 is DataTwoTest's mode, and 0 is the only mode value this table
                ' passes to it.
                Case "datatwotestbyks"
                    If n = 2 Then
                        Call DataTwoTest(arry(0), arry(1), 0)
                    Else
                        DispContant("DataTwoTestByKS只接受2个参数", False)
                        Exit Sub
                    End If
                Case "datafilterbyfir"
                    If n = 2 Then
                        Call DataFilterByFIR(arry(0), arry(1))
                    Else
                        DispContant("DataFilterByFIR只接受2个参数", False)
                        Exit Sub
                    End If
                Case "datafilterbyiir"
                    If n = 2 Then
                        Call DataFilterByFIR(arry(0), arry(1))
                    ElseIf n = 3 Then
                        DataFilterByIIR(arry(0), arry(1), arry(2))
                    Else
                        DispContant("DataFilterByIIR只接受2-3个参数", False)
                        Exit Sub
                    End If
                ' DataFilterByFFT has no defaults, so exactly four arguments are required.
                Case "datafilterbyfft"
                    If n = 4 Then
                        Call DataFilterByFFT(arry(0), arry(1), arry(2), arry(3))
                    Else
                        DispContant("DataFilterByFFT只接受4个参数", False)
                        Exit Sub
                    End If
                ' All datastatistic commands share DataStatisticFun and differ in the mode: 0
                ' create, 1 PDF, 2 CDF, 3 set parameter, 4 get parameter, 5 get name, 6 show, 7
                ' parameter size. Modes that use only the first argument pass an empty string as
                ' the second.
                Case "datastatisticcreate"
                    If n = 1 Then
                        Call DataStatisticFun(arry(0), "", 0)
                    Else
                        DispContant("DataStatisticCreate不接受参数", False)
                        Exit Sub
                    End If
                Case "datastatisticpdf"
                    If n = 2 Then
                        Call DataStatisticFun(arry(0), arry(1), 1)
                    Else
                        DispContant("DataStatisticPDF只接受2参数", False)
                        Exit Sub
                    End If
                Case "datastatisticcdf"
                    If n = 2 Then
                        Call DataStatisticFun(arry(0), arry(1), 2)
                    Else
                        DispContant("DataStatisticCDF只接受2参数", False)
                        Exit Sub
                    End If
                Case "datastatisticsetparam"
                    If n = 2 Then
                        Call DataStatisticFun(arry(0), arry(1), 3)
                    Else
                        DispContant("DataStatisticSetParam只接受2参数", False)
                        Exit Sub
                    End If
                Case "datastatisticgetparam"
                    If n = 1 Then
                        Call DataStatisticFun(arry(0), "", 4)
                    Else
                        DispContant("DataStatisticGetParam只接受1参数", False)
                        Exit Sub
                    End If
                Case "datastatisticgetname"
                    If n = 1 Then
                        Call DataStatisticFun(arry(0), "", 5)
                    Else
                        DispContant("DataStatisticGetName只接受1参数", False)
                        Exit Sub
                    End If
                Case "datastatisticshow"
                    If n = 1 Then
                        Call DataStatisticFun(arry(0), "", 6)
                    Else
                        DispContant("DataStatisticShow只接受1参数", False)
                        Exit Sub
                    End If
                Case "datastatisticparamsize"
                    If n = 1 Then
                        Call DataStatisticFun(arry(0), "", 7)
                    Else
                        DispContant("DataStatisticParamSize只接受1参数", False)
                        Exit Sub
                    End If
                ' No count is checked here. DataFrom3DTable receives only the key event e, and
                ' this branch reads neither arry nor n.
                Case "datafrom3dtable"
                    Call DataFrom3DTable(e)
                ' DataPDFAndCDF gets False for the CDF command and True for the PDF command.
                Case "datacdf"
                    If n = 1 Then
                        Call DataPDFAndCDF(arry(0), False)
                    Else
                        DispContant("DataCDF只接受1参数", False)
                        Exit Sub
                    End If
                Case "datapdf"
                    If n = 1 Then
                        Call DataPDFAndCDF(arry(0), True)
                    Else
                        DispContant("DataPDF只接受1参数", False)
                        Exit Sub
                    End If
                Case "datasmoothlinein2point"
                    If n = 2 Then
                        DataSmoothLineIn2Point(arry(0), arry(1))
                    Else
                        DispContant("DataSmoothLineIn2Point只接受2参数", False)
                        Exit Sub
                    End If
                ' Any other data-prefixed name goes to StatisticsFun with the name and the whole
                ' arry, but without n. Only a False return sets IsRun; a True return leaves IsRun
                ' untouched, so the name counts as handled.
                Case Else
                    If StatisticsFun(comment, arry) = False Then
                        IsRun = True
                    End If
            End Select
        ElseIf comment.StartsWith("draw") Then
            ' Every shape command from drawline to drawstar calls DrawFun with two required
            ' arguments and an optional third that defaults to an empty string. Only the integer
            ' shape code differs, running from 1 to 17 in the order of these cases: drawline is 1,
            ' drawcircle 6 and drawstar 17.
            Select Case comment
                Case "drawline"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 1)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 1)
                    Else
                        DispContant("DrawLine只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawcurve"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 2)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 2)
                    Else
                        DispContant("DrawCurve只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawclosedcurve"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 3)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 3)
                    Else
                        DispContant("DrawClosedCurve只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawpolygon"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 4)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 4)
                    Else
                        DispContant("DrawPolygon只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawellipse"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 5)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 5)
                    Else
                        DispContant("DrawEllipse只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawcircle"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 6)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 6)
                    Else
                        DispContant("DrawCircle只接受2-3个参数", False)
                        Exit Sub
                    End If
                ' Shape code 7; a third argument given here replaces the empty-string default.
                Case "drawrectangle"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 7)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 7)
                    Else
                        DispContant("DrawRectangle只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawpie"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 8)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 8)
                    Else
                        DispContant("DrawPie只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawarc"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 9)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 9)
                    Else
                        DispContant("DrawArc只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawdiamond"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 10)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 10)
                    Else
                        DispContant("DrawDiamond只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawgrid"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 11)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 11)
                    Else
                        DispContant("DrawGrid只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawbrace"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 12)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 12)
                    Else
                        DispContant("DrawBrace只接受2-3个参数", False)
                        Exit Sub
                    End If
                ' Shape code 13, continuing the numbering in case order.
                Case "drawparallelogram"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 13)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 13)
                    Else
                        DispContant("DrawParallelogram只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawchamferedrectangle"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 14)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 14)
                    Else
                        DispContant("DrawChamferedRectangle只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawarrow"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 15)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 15)
                    Else
                        DispContant("DrawArrow只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawregularpolygon"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 16)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 16)
                    Else
                        DispContant("DrawRegularPolygon只接受2-3个参数", False)
                        Exit Sub
                    End If
                Case "drawstar"
                    If n = 2 Then
                        Call DrawFun(arry(0), arry(1), "", 17)
                    ElseIf n = 3 Then
                        DrawFun(arry(0), arry(1), arry(2), 17)
                    Else
                        DispContant("DrawStar只接受2-3个参数", False)
                        Exit Sub
                    End If
                ' Each argument left out is passed as an empty string, so n = 1 gives
                ' DrawCreateBit(a, "", ""). Counts above 3 get the range message.
                Case "drawcreatebit"
                    If n = 1 Then
                        Call DrawCreateBit(arry(0), "", "")
                    ElseIf n = 2 Then
                        DrawCreateBit(arry(0), arry(1), "")
                    ElseIf n = 3 Then
                        DrawCreateBit(arry(0), arry(1), arry(2))
                    Else
                        DispContant("DrawCreateBit只接受0-3个参数", False)
                        Exit Sub
                    End If
                Case "drawcreategraphics"
                    If n = 1 Then
                        Call DrawCreateGraphics(arry(0))
                    Else
                        DispContant("DrawCreateGraphics只接受1个参数", False)
                        Exit Sub
                    End If
                ' DrawCreatePen fills its optional second argument with an empty string.
                Case "drawcreatepen"
                    If n = 1 Then
                        Call DrawCreatePen(arry(0), "")
                    ElseIf n = 2 Then
                        DrawCreatePen(arry(0), arry(1))
                    Else
                        DispContant("DrawCreatePen只接受0-2个参数", False)
                        Exit Sub
                    End If
                ' DrawString needs at least three arguments and pads the remaining four slots with
                ' empty strings. For example, n = 5 gives DrawString(p1, p2, p3, p4, p5, "", "").
                ' Its count message has no Exit Sub after it, but since the Select is the last
                ' statement reached, the method ends the same way.
                Case "drawstring"
                    Select Case n
                        Case 3
                            Call DrawString(arry(0), arry(1), arry(2), "", "", "", "")
                        Case 4
                            Call DrawString(arry(0), arry(1), arry(2), arry(3), "", "", "")
                        Case 5
                            Call DrawString(arry(0), arry(1), arry(2), arry(3), arry(4), "", "")
                        Case 6
                            Call DrawString(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "")
                        Case 7
                            Call DrawString(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6))
                        Case Else
                            DispContant("DrawString只接受3-7个参数", False)
                    End Select
                ' Unlike the data branch, an unknown draw-prefixed name is not handed to
                ' StatisticsFun; it only sets IsRun.
                Case Else
                    IsRun = True
            End Select
        Else
            ' All names outside both prefixes are matched exactly here.
            Select Case comment
                Case "det"
                    If n = 1 Then
                        Call OneVarFun1(arry(0), 29)
                    Else
                        DispContant("Det只接受1个参数", False)
                        Exit Sub
                    End If
                ' MathCalculate and OneParamFun are both driven by an APIFunType_E member. This
                ' table uses MathCalculate for DHT, DegreeToRadian, DirichletEta and
                ' DirichletBeta, and OneParamFun for Digamma and Dawson.
                Case "dht"
                    If n = 1 Then
                        Call MathCalculate(arry(0), APIFunType_E.DHT_E)
                    Else
                        DispContant("DHT只接受1个参数.", False)
                        Exit Sub
                    End If
                ' Diag accepts one or three arguments but not two. With one, the other two are
                ' empty strings.
                Case "diag"
                    If n = 1 Then
                        Call Diag(arry(0), "", "")
                    ElseIf n = 3 Then
                        Diag(arry(0), arry(1), arry(2))
                    Else
                        DispContant("Diag只接受1、3个参数", False)
                        Exit Sub
                    End If
                ' With one argument, the second defaults to "1". The last argument is -1 for
                ' dwthaar and 1 for dwthaar2, and that sign is the only difference between the two
                ' commands.
                Case "dwthaar"
                    If n = 1 Then
                        Call WaveletTransform(arry(0), "1", -1)
                    ElseIf n = 2 Then
                        WaveletTransform(arry(0), arry(1), -1)
                    Else
                        DispContant("DWTHaar只接受1-2个参数", False)
                        Exit Sub
                    End If
                Case "dwthaar2"
                    If n = 1 Then
                        Call WaveletTransform(arry(0), "1", 1)
                    ElseIf n = 2 Then
                        Call WaveletTransform(arry(0), arry(1), 1)
                    Else
                        DispContant("DWTHaar2只接受1-2个参数", False)
                        Exit Sub
                    End If
                ' die gets the whole arry and the key event. No count is checked here, so any
                ' count, including zero, reaches it.
                Case "die"
                    Call die(arry, e)
                Case "digamma"
                    If n = 1 Then
                        Call OneParamFun(arry(0), APIFunType_E.Digamma_E)
                    Else
                        DispContant("概率统计的特殊函数Digamma只接受1个参数", False)
                        Exit Sub
                    End If
                ' Defaults fill from the right. With n = 2 the call is DiffFirstOrder(a, b,
                ' "1e-3", "1e-12", "4", Names(0)), and each extra argument replaces the leftmost
                ' remaining default.
                Case "difffirstorder"
                    Select Case n
                        Case 2
                            Call DiffFirstOrder(arry(0), arry(1), "1e-3", "1e-12", "4", Names(0))
                        Case 3
                            Call DiffFirstOrder(arry(0), arry(1), arry(2), "1e-12", "4", Names(0))
                        Case 4
                            Call DiffFirstOrder(arry(0), arry(1), arry(2), arry(3), "4", Names(0))
                        Case 5
                            Call DiffFirstOrder(arry(0), arry(1), arry(2), arry(3), arry(4), Names(0))
                        Case Else
                            DispContant("函数DiffFirstOrder只接受2-5个参数", False)
                            Exit Sub
                    End Select
                ' difffirstorder2 and diffsecondorder both call DiffOrder with the same defaults
                ' and differ only in the final order value, 1 or 2. For example, n = 3 gives
                ' DiffOrder(a, b, c, "1e-12", "x", "0.16", Names(0), 1). The default "x" is passed
                ' as a string like the numeric defaults.
                Case "difffirstorder2"
                    Select Case n
                        Case 2
                            Call DiffOrder(arry(0), arry(1), "20", "1e-12", "x", "0.16", Names(0), 1)
                        Case 3
                            Call DiffOrder(arry(0), arry(1), arry(2), "1e-12", "x", "0.16", Names(0), 1)
                        Case 4
                            Call DiffOrder(arry(0), arry(1), arry(2), arry(3), "x", "0.16", Names(0), 1)
                        Case 5
                            Call DiffOrder(arry(0), arry(1), arry(2), arry(3), arry(4), "0.16", Names(0), 1)
                        Case 6
                            Call DiffOrder(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), Names(0), 1)
                        Case Else
                            DispContant("函数DiffFirstOrder2只接受2-6个参数", False)
                            Exit Sub
                    End Select
                Case "diffsecondorder"
                    Select Case n
                        Case 2
                            Call DiffOrder(arry(0), arry(1), "20", "1e-12", "x", "0.16", Names(0), 2)
                        Case 3
                            Call DiffOrder(arry(0), arry(1), arry(2), "1e-12", "x", "0.16", Names(0), 2)
                        Case 4
                            Call DiffOrder(arry(0), arry(1), arry(2), arry(3), "x", "0.16", Names(0), 2)
                        Case 5
                            Call DiffOrder(arry(0), arry(1), arry(2), arry(3), arry(4), "0.16", Names(0), 2)
                        Case 6
                            Call DiffOrder(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), Names(0), 2)
                        Case Else
                            DispContant("函数DiffSecondOrder只接受2-6个参数", False)
                            Exit Sub
                    End Select
                Case "dawson"
                    If n = 1 Then
                        Call OneParamFun(arry(0), APIFunType_E.Dawson_E)
                    Else
                        DispContant("Dawson函数只接受1个参数", False)
                        Exit Sub
                    End If
                ' With one argument, the other three are "0". With two, the second argument fills
                ' both the second and third slots, so DiracDelta(a, b) arrives as DiracDelta(a, b,
                ' b, "0", Names(0)). From three arguments on, each slot gets its own value.
                Case "diracdelta"
                    Select Case n
                        Case 1
                            Call DiracDelta(arry(0), "0", "0", "0", Names(0))
                        Case 2
                            Call DiracDelta(arry(0), arry(1), arry(1), "0", Names(0))
                        Case 3
                            Call DiracDelta(arry(0), arry(1), arry(2), "0", Names(0))
                        Case 4
                            Call DiracDelta(arry(0), arry(1), arry(2), arry(3), Names(0))
                        Case Else
                            DispContant("DiracDelta只接受1-4个参数", False)
                            Exit Sub
                    End Select
                ' DisplayVariable gets the whole arry when n is positive. With n = 0 nothing is
                ' called, no message is given and IsRun is not set.
                Case "displayvariable"
                    If n > 0 Then
                        Call DisplayVariable(arry)
                    End If
                ' All ten arguments are required, with no defaults.
                Case "dynamicwave1d"
                    If n = 10 Then
                        Call DynamicWave1D(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9))
                    Else
                        DispContant("DynamicWave1D只接受10个参数", False)
                        Exit Sub
                    End If
                ' dynamicwaveu and dynamicwavev share DynamicWavePropagation and differ only in
                ' the final Boolean, True for U and False for V. The first four arguments are
                ' required, and up to four more replace "4200", "2700", "2490" and "500" from the
                ' left. For example, n = 6 keeps only "2490" and "500".
                Case "dynamicwaveu"
                    Select Case n
                        Case 4
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), "4200", "2700", "2490", "500", Names(0), True)
                        Case 5
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), arry(4), "2700", "2490", "500", Names(0), True)
                        Case 6
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2490", "500", Names(0), True)
                        Case 7
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "500", Names(0), True)
                        Case 8
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), Names(0), True)
                        Case Else
                            DispContant("DynamicWaveU只接受4-8个参数", False)
                            Exit Sub
                    End Select
                Case "dynamicwavev"
                    Select Case n
                        Case 4
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), "4200", "2700", "2490", "500", Names(0), False)
                        Case 5
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), arry(4), "2700", "2490", "500", Names(0), False)
                        Case 6
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2490", "500", Names(0), False)
                        Case 7
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "500", Names(0), False)
                        Case 8
                            Call DynamicWavePropagation(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), Names(0), False)
                        Case Else
                            DispContant("DynamicWaveV只接受4-8个参数", False)
                            Exit Sub
                    End Select
                Case "duplicate"
                    If n = 2 Then
                        Call Duplicate(arry(0), arry(1))
                    Else
                        DispContant("Duplicate只接受2个参数", False)
                        Exit Sub
                    End If
                ' DialogShow receives the key event along with one or two arguments; a missing
                ' second argument becomes an empty string.
                Case "dialogshow"
                    If n = 1 Then
                        Call DialogShow(arry(0), "", e)
                    ElseIf n = 2 Then
                        Call DialogShow(arry(0), arry(1), e)
                    Else
                        DispContant("DialogShow只接受1-2个参数", False)
                        Exit Sub
                    End If
                ' Two arguments are required and two more are optional, each missing one passed as
                ' an empty string.
                Case "directorysearchtext"
                    Select Case n
                        Case 2
                            Call DirectorySearchText(arry(0), arry(1), "", "")
                        Case 3
                            Call DirectorySearchText(arry(0), arry(1), arry(2), "")
                        Case 4
                            Call DirectorySearchText(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("DirectorySearchText只接受2-4个参数", False)
                            Exit Sub
                    End Select
                ' API_Function takes an integer code set by the command: 40 for directorycreate,
                ' 41 for directorydelete, 42 for directorydialog, 43 for directorydrive, 8 for
                ' directoryparent, 10 for directoryname and 16 for directoryisexit. API_Fun takes
                ' two arguments, with code 2 for directoryresetname and directorymove and code 4
                ' for directorycopy.
                Case "directorycreate"
                    If n = 1 Then
                        Call API_Function(arry(0), 40)
                    Else
                        DispContant("DirectoryCreate只接受1个参数", False)
                        Exit Sub
                    End If
                Case "directorydialog"
                    If n = 1 Then
                        Call API_Function(arry(0), 42)
                    Else
                        DispContant("DirectoryDialog只接受0-1个参数", False)
                        Exit Sub
                    End If
                ' Both directory time commands pass False as the last argument to GetTimeFun or
                ' SetTimeFun, and an omitted optional argument becomes an empty string.
                Case "directorygettime"
                    If n = 1 Then
                        Call GetTimeFun(arry(0), "", False)
                    ElseIf n = 2 Then
                        Call GetTimeFun(arry(0), arry(1), False)
                    Else
                        DispContant("DirectoryGetTime函数只接受1-2个参数", False)
                        Exit Sub
                    End If
                Case "directorysettime"
                    If n = 2 Then
                        Call SetTimeFun(arry(0), arry(1), "", False)
                    ElseIf n = 3 Then
                        Call SetTimeFun(arry(0), arry(1), arry(2), False)
                    Else
                        DispContant("DirectorySetTime函数只接受1-2个参数", False)
                        Exit Sub
                    End If
                ' Only the first argument is required. Each of the four optional ones becomes an
                ' empty string when omitted, so n = 2 gives FileSearch(a, b, "", "", "").
                Case "directorysearch"
                    Select Case n
                        Case 1
                            Call FileSearch(arry(0), "", "", "", "")
                        Case 2
                            Call FileSearch(arry(0), arry(1), "", "", "")
                        Case 3
                            Call FileSearch(arry(0), arry(1), arry(2), "", "")
                        Case 4
                            Call FileSearch(arry(0), arry(1), arry(2), arry(3), "")
                        Case 5
                            Call FileSearch(arry(0), arry(1), arry(2), arry(3), arry(4))
                        Case Else
                            DispContant("DirectorySearch只接受1-5个参数", False)
                            Exit Sub
                    End Select
                ' directorydrive takes no arguments and n is not checked. A local empty string is
                ' passed as API_Function's first argument instead of an element of arry, so this
                ' branch never indexes arry, even when it is empty.
                Case "directorydrive"
                    Dim temp As String = ""
                    Call API_Function(temp, 43)
                Case "directoryresetname"
                    If n = 2 Then
                        Call API_Fun(arry(0), arry(1), 2)
                    Else
                        DispContant("DirectoryResetName只接受2个参数", False)
                        Exit Sub
                    End If
                ' DirectoryFun takes True for the subfile command and False for the subdirectory
                ' command. Only the subfile command accepts the optional second argument.
                Case "directorysubfile"
                    If n = 1 Then
                        Call DirectoryFun(arry(0), "", True)
                    ElseIf n = 2 Then
                        Call DirectoryFun(arry(0), arry(1), True)
                    Else
                        DispContant("DirectorySubFile只接受1-2个参数", False)
                        Exit Sub
                    End If
                Case "directorysubdirectory"
                    If n = 1 Then
                        Call DirectoryFun(arry(0), "", False)
                    Else
                        DispContant("DirectorySubDirectory只接受1个参数", False)
                        Exit Sub
                    End If
                Case "directorymove"
                    If n = 2 Then
                        Call API_Fun(arry(0), arry(1), 2)
                    Else
                        DispContant("DirectoryMove只接受2个参数", False)
                        Exit Sub
                    End If
                Case "directorycopy"
                    If n = 2 Then
                        Call API_Fun(arry(0), arry(1), 4)
                    Else
                        DispContant("DirectoryCopy只接受2个参数", False)
                        Exit Sub
                    End If
                Case "directorydelete"
                    If n = 1 Then
                        Call API_Function(arry(0), 41)
                    Else
                        DispContant("DirectoryDelete只接受1个参数", False)
                        Exit Sub
                    End If
                Case "directoryparent"
                    If n = 1 Then
                        Call API_Function(arry(0), 8)
                    Else
                        DispContant("DirectoryParent只接受1个参数", False)
                        Exit Sub
                    End If
                Case "directoryname"
                    If n = 1 Then
                        Call API_Function(arry(0), 10)
                    Else
                        DispContant("DirectoryName只接受1个参数", False)
                        Exit Sub
                    End If
                Case "directoryisexit"
                    If n = 1 Then
                        Call API_Function(arry(0), 16)
                    Else
                        DispContant("DirectoryIsExit只接受1个参数", False)
                        Exit Sub
                    End If
                ' disp accepts only the single argument all, compared exactly, and any other value
                ' or count gets the same message. ShowAllMatrixVar is called with no arguments.
                Case "disp"
                    If n = 1 Then
                        If arry(0) = "all" Then
                            Call ShowAllMatrixVar()
                        Else
                            DispContant("错误的参数", False)
                            Exit Sub
                        End If
                    Else
                        DispContant("错误的参数", False)
                        Exit Sub
                    End If
                ' DownLoadFile pads up to three optional arguments with empty strings. These calls
                ' omit Call, which in Visual Basic behaves the same.
                Case "downloadfile"
                    Select Case n
                        Case 1
                            DownLoadFile(arry(0), "", "", "")
                        Case 2
                            DownLoadFile(arry(0), arry(1), "", "")
                        Case 3
                            DownLoadFile(arry(0), arry(1), arry(2), "")
                        Case 4
                            DownLoadFile(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("DownLoadFile只接受1-4个参数", False)
                            Exit Sub
                    End Select
                ' DownLoadInfo is shared through a mode: 0 for downloadinfo, 1 for downloadpause
                ' and 2 for downloadcontinue.
                Case "downloadinfo"
                    If n = 1 Then
                        DownLoadInfo(arry(0), 0)
                    Else
                        DispContant("DownLoadInfo只接受1个参数", False)
                        Exit Sub
                    End If
                Case "downloadpause"
                    If n = 1 Then
                        DownLoadInfo(arry(0), 1)
                    Else
                        DispContant("DownLoadPause只接受1个参数", False)
                        Exit Sub
                    End If
                Case "downloadcontinue"
                    If n = 1 Then
                        DownLoadInfo(arry(0), 2)
                    Else
                        DispContant("DownLoadContinue只接受1个参数", False)
                        Exit Sub
                    End If
                Case "degreetoradian"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.DegreeToRadian_E)
                    Else
                        DispContant("DegreeToRadian只接受1个参数", False)
                        Exit Sub
                    End If
                Case "dirichleteta"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.DirichletEta_E)
                    Else
                        DispContant("DirichletEta只接受1个参数.", False)
                        Exit Sub
                    End If
                Case "dirichletbeta"
                    If n = 1 Then
                        MathCalculate(arry(0), APIFunType_E.DirichletBeta_E)
                    Else
                        DispContant("DirichletBeta只接受1个参数.", False)
                        Exit Sub
                    End If
                ' As in the draw table, an unknown name here calls no handler and only sets IsRun.
                Case Else
                    IsRun = True
            End Select
        End If
    End Sub

End Class
