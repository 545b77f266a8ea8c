' Dispatches one interpreter command to the routine that implements it; every name handled here
' begins with "s". The command name arrives in comment, its argument strings in arry and their
' count in n. For each name the method checks n against the counts that command accepts, fills
' omitted trailing parameters with literal default strings, and forwards the arguments by
' position. A count outside the accepted range reaches no handler and only writes a message
' through DispContant, with False as the second argument. Names are first narrowed by prefix
' ("sol", "sym", "sp", "sur", "sta", "svm", "smatrix", "slam") and then matched exactly; an
' unmatched name sets IsRun to True.
Imports TalteVio
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Runtime

Partial Public Class FormNumber

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All six parameters are ByRef, but only the symvalue branch writes back, overwriting n and
    ''' context before calling SymReplaceValue. Every other branch indexes arry(0) through arry(n-1)
    ''' on the strength of n alone, so the caller must keep n equal to the number of filled entries
    ''' in arry. IsRun is only ever set to True here, never cleared, so a caller that reuses one
    ''' flag across calls must reset it itself. Many handlers also receive Names(0), and the
    ''' plotting and object-setting ones receive e.
    ''' </summary>
    Private Sub Case_s(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef context As String, ByRef IsRun As Boolean, ByRef e As System.Windows.Forms.KeyEventArgs)

        ' The prefix tests run in this order and the first true one wins, so a name is looked up
        ' only inside that one group. For example "sparseeigmax" goes to the "sp" group, while
        ' "sqrt", "svd", "sumadd", "studis", "sort" and "smoothgrid" miss every prefix and reach
        ' the final Else group. StartsWith(String) compares case-sensitively, so these routes
        ' match only lowercase names.
        If comment.StartsWith("sol") = True Then
            ' A name that starts with "sol" but is not listed below falls to this group's Case
            ' Else and only sets IsRun. A new solver command with that prefix must therefore be
            ' added in this group, because it can never reach the final group.
            Select Case comment
                Case "solveequation"
                    If n = 2 Then
                        ' The two arguments are forwarded in the order given, with no defaults and
                        ' no Names(0).
                        SolveEquation(arry(0), arry(1))
                    Else
                        DispContant("SolveEquation只接受2个参数", False)
                    End If
                Case "solvepolyroot"
                    If n = 1 Then
                        ' The integer picks the operation inside OneVarFun1; this method calls it
                        ' with 31 here and with 0, 1, 15, 26, 32, 35, 39 and 54 in the final
                        ' group, and no code is used twice.
                        OneVarFun1(arry(0), 31)
                    Else
                        DispContant("SolvePolyRoot只接受1个参数", False)
                    End If
                Case "solveequationbysylvester"
                    If n = 3 Then
                        ' Exactly three arguments are forwarded in order; any other count gives
                        ' only the message.
                        SolveEquBySylvester(arry(0), arry(1), arry(2))
                    Else
                        DispContant("SolveEquationBySylvester只接受3个参数", False)
                    End If
                Case "solveequationbysum"
                    ' n > 2 means at least three arguments. This branch hands over the whole arry
                    ' together with the form itself (Me) rather than single entries, and n is not
                    ' passed along.
                    If n > 2 Then
                        Dim Sol As ClassSpecialEqu = New ClassSpecialEqu
                        ' Solve returns a Boolean, and the result Sol.x is shown only when it is
                        ' True, with 0 as ShowMatrix's second argument. Dispose is called after
                        ' the If, so it runs on both outcomes.
                        If Sol.Solve(arry, Me) Then
                            ShowMatrix(Sol.x, 0)
                        End If
                        Sol.Dispose()
                    Else
                        DispContant("SolveEquationBySum参数必须大于2个", False)
                    End If
                Case "solverootsearchx"
                    ' Omitted trailing arguments are filled from the right. With three arguments
                    ' the fourth to sixth parameters get "3000", "1e-16" and "x"; with five, only
                    ' the sixth is defaulted to "x". Counts outside 3 to 6 produce only the
                    ' message.
                    Select Case n
                        Case 3
                            Searchx(arry(0), arry(1), arry(2), "3000", "1e-16", "x")
                        Case 4
                            Searchx(arry(0), arry(1), arry(2), arry(3), "1e-16", "x")
                        Case 5
                            Searchx(arry(0), arry(1), arry(2), arry(3), arry(4), "x")
                        Case 6
                            Searchx(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5))
                        Case Else
                            DispContant("SolveRootSearchx只接受3-6个参数", False)
                    End Select
                Case "solveimplicitga"
                    ' The four implicit-function commands share SolveImplicitFunction and differ
                    ' only in the integer 0 to 3. The whole arry is passed and this method checks
                    ' no count for them.
                    SolveImplicitFunction(arry, 0)
                Case "solveimplicitpso"
                    SolveImplicitFunction(arry, 1)
                Case "solveimplicitsf"
                    SolveImplicitFunction(arry, 2)
                Case "solveimplicitdichotomy"
                    SolveImplicitFunction(arry, 3)
                Case "solverootaitken"
                    ' Here the variable-name argument comes last. With five arguments arry(4)
                    ' becomes the second parameter; with one to four the second is the literal
                    ' "x". Example: n = 3 calls Aitken(arry(0), "x", arry(1), arry(2), "1000",
                    ' Names(0)). The Newton, iteration, dichotomy and Steffensen branches instead
                    ' put arry(1) into the second parameter.
                    Select Case n
                        Case 1
                            Aitken(arry(0), "x", "0.3452424", "1e-6", "1000", Names(0))
                        Case 2
                            Aitken(arry(0), "x", arry(1), "1e-6", "1000", Names(0))
                        Case 3
                            Aitken(arry(0), "x", arry(1), arry(2), "1000", Names(0))
                        Case 4
                            Aitken(arry(0), "x", arry(1), arry(2), arry(3), Names(0))
                        Case 5
                            Aitken(arry(0), arry(4), arry(1), arry(2), arry(3), Names(0))
                        Case Else
                            DispContant("SolveRootAitken只接受1-5个参数", False)
                    End Select
                Case "solverootnewton"
                    ' Arguments map position for position onto the first five parameters, and only
                    ' the missing tail is defaulted. With n = 2, arry(1) replaces "x", and the
                    ' third to fifth parameters keep "0.12543446234234", "1e-8" and "1000".
                    Select Case n
                        Case 1
                            Root(arry(0), "x", "0.12543446234234", "1e-8", "1000", Names(0))
                        Case 2
                            Root(arry(0), arry(1), "0.12543446234234", "1e-8", "1000", Names(0))
                        Case 3
                            Root(arry(0), arry(1), arry(2), "1e-8", "1000", Names(0))
                        Case 4
                            Root(arry(0), arry(1), arry(2), arry(3), "1000", Names(0))
                        Case 5
                            Root(arry(0), arry(1), arry(2), arry(3), arry(4), Names(0))
                        Case Else
                            DispContant("SolveRootNewton函数只接受1-5个参数", False)
                    End Select
                Case "solverootnewton2"
                    ' This variant takes one more parameter than Root, defaulted to "8". It uses
                    ' its own starting literal "-4.44236544235464" for the third parameter and
                    ' shares the same "1e-8" and "1000" defaults.
                    Select Case n
                        Case 1
                            SolveRootNewton(arry(0), "x", "-4.44236544235464", "1e-8", "1000", "8", Names(0))
                        Case 2
                            SolveRootNewton(arry(0), arry(1), "-4.44236544235464", "1e-8", "1000", "8", Names(0))
                        Case 3
                            SolveRootNewton(arry(0), arry(1), arry(2), "1e-8", "1000", "8", Names(0))
                        Case 4
                            SolveRootNewton(arry(0), arry(1), arry(2), arry(3), "1000", "8", Names(0))
                        Case 5
                            SolveRootNewton(arry(0), arry(1), arry(2), arry(3), arry(4), "8", Names(0))
                        Case 6
                            SolveRootNewton(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), Names(0))
                        Case Else
                            DispContant("SolveRootNewton2函数只接受1-6个参数", False)
                    End Select
                Case "solverootiteration"
                    ' No Names(0) is passed here. The tail defaults also differ from Root: the
                    ' fourth parameter is "1024" and the fifth "1e-16". Example: n = 2 calls
                    ' SolveRootIteration(arry(0), arry(1), "1.234556", "1024", "1e-16").
                    Select Case n
                        Case 1
                            SolveRootIteration(arry(0), "x", "1.234556", "1024", "1e-16")
                        Case 2
                            SolveRootIteration(arry(0), arry(1), "1.234556", "1024", "1e-16")
                        Case 3
                            SolveRootIteration(arry(0), arry(1), arry(2), "1024", "1e-16")
                        Case 4
                            SolveRootIteration(arry(0), arry(1), arry(2), arry(3), "1e-16")
                        Case 5
                            SolveRootIteration(arry(0), arry(1), arry(2), arry(3), arry(4))
                        Case Else
                            DispContant("SolveRootIteration函数只接受1-5个参数", False)
                    End Select
                Case "solverootdichotomy"
                    ' The third and fourth parameters default to "-1000" and "1000", followed by
                    ' "1e-8" and "1000". Example: n = 3 gives Dichotomy(arry(0), arry(1), arry(2),
                    ' "1000", "1e-8", "1000", Names(0)), so a single user bound replaces only the
                    ' "-1000".
                    Select Case n
                        Case 1
                            Dichotomy(arry(0), "x", "-1000", "1000", "1e-8", "1000", Names(0))
                        Case 2
                            Dichotomy(arry(0), arry(1), "-1000", "1000", "1e-8", "1000", Names(0))
                        Case 3
                            Dichotomy(arry(0), arry(1), arry(2), "1000", "1e-8", "1000", Names(0))
                        Case 4
                            Dichotomy(arry(0), arry(1), arry(2), arry(3), "1e-8", "1000", Names(0))
                        Case 5
                            Dichotomy(arry(0), arry(1), arry(2), arry(3), arry(4), "1000", Names(0))
                        Case 6
                            Dichotomy(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), Names(0))
                        Case Else
                            DispContant("SolveRootDichotomy函数只接受1-6个参数", False)
                    End Select
                Case "solvesparsegpbicg"
                    ' All eighteen solvesparse... commands call SparseSolve, and each passes a
                    ' distinct trailing integer from 0 to 17 (10 here). The third user argument
                    ' arry(2) goes into the seventh parameter, not the third. arry(3) and arry(4)
                    ' fill the third and fourth parameters, and arry(5) and arry(6) fill the fifth
                    ' and sixth. With only two arguments the seventh parameter is the empty
                    ' string.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 10)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 10)
                        Case 4
                            ' Example of the reordering: n = 4 yields SparseSolve(arry(0),
                            ' arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 10). The
                            ' fourth user argument therefore lands in an earlier parameter than
                            ' the third.
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 10)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 10)
                        Case 6
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), arry(5), "1", arry(2), Names(0), 10)
                        Case 7
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), arry(5), arry(6), arry(2), Names(0), 10)
                        Case Else
                            DispContant("SolveSparseGPBICG函数只接受2-7个参数", False)
                    End Select
                Case "solvesparsebcg"
                    ' The same argument layout, with code 17. Up to five arguments are accepted,
                    ' so the fifth and sixth parameters are always the literals "1" and "1".
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 17)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 17)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 17)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 17)
                        Case Else
                            DispContant("SolveSparseBCG函数只接受2-5个参数", False)
                    End Select
                Case "solvesparsesor"
                    ' The code is 8, and the sixth parameter defaults to "1.5". With six
                    ' arguments, arry(5) goes to the sixth parameter while the fifth stays "1".
                    ' This is unlike the gpbicg branch, where arry(5) fills the fifth.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1.5", "", Names(0), 8)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1.5", arry(2), Names(0), 8)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1.5", arry(2), Names(0), 8)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1.5", arry(2), Names(0), 8)
                        Case 6
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", arry(5), arry(2), Names(0), 8)
                        Case Else
                            DispContant("SolveSparseSOR函数只接受2-6个参数", False)
                    End Select
                Case "solvesparsegcr"
                    ' The code is 16, with the fifth parameter defaulting to "15" and the sixth to
                    ' "1.5". A sixth argument arry(5) replaces the fifth parameter.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "15", "1.5", "", Names(0), 16)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "15", "1.5", arry(2), Names(0), 16)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "15", "1.5", arry(2), Names(0), 16)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "15", "1.5", arry(2), Names(0), 16)
                        Case 6
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), arry(5), "1.5", arry(2), Names(0), 16)
                        Case Else
                            DispContant("SolveSparseGCR函数只接受2-6个参数", False)
                    End Select
                Case "solvesparsegmres"
                    ' The code is 15. For two to five arguments the fifth parameter is "16" and
                    ' the sixth "1.5"; a sixth argument arry(5) replaces the fifth parameter.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "16", "1.5", "", Names(0), 15)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "16", "1.5", arry(2), Names(0), 15)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "16", "1.5", arry(2), Names(0), 15)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "16", "1.5", arry(2), Names(0), 15)
                        Case 6
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), arry(5), "1", arry(2), Names(0), 15)
                        Case Else
                            DispContant("SolveSparseGMRES函数只接受2-6个参数", False)
                    End Select
                Case "solvesparsefom"
                    ' Same layout and defaults as the gmres branch above, passing code 11 instead
                    ' of 15.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "16", "1.5", "", Names(0), 11)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "16", "1.5", arry(2), Names(0), 11)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "16", "1.5", arry(2), Names(0), 11)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "16", "1.5", arry(2), Names(0), 11)
                        Case 6
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), arry(5), "1", arry(2), Names(0), 11)
                        Case Else
                            DispContant("SolveSparseFOM函数只接受2-6个参数", False)
                    End Select
                Case "solvesparsernsd"
                    ' The code is 9, with "1" and "1.5" as the fifth and sixth parameters. Only
                    ' counts 2 to 5 reach SparseSolve.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1.5", "", Names(0), 9)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1.5", arry(2), Names(0), 9)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1.5", arry(2), Names(0), 9)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1.5", arry(2), Names(0), 9)
                        Case Else
                            DispContant("SolveSparseRNSD函数只接受2-6个参数", False)
                    End Select
                Case "solvesparsebicgs2"
                    ' The code is 7, with "1" and "1" as the fifth and sixth parameters. Two to
                    ' five arguments are accepted in the standard sparse layout.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 7)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 7)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 7)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 7)
                        Case Else
                            DispContant("SolveSparseBICGS2函数只接受2-5个参数", False)
                    End Select
                Case "solvesparsenesor"
                    ' The argument positions differ from the other sparse branches. arry(3) goes
                    ' to the sixth parameter, arry(4) to the third and arry(5) to the fourth. The
                    ' fifth parameter is "10" for two or three arguments and "1" from four
                    ' arguments on. The third stays "1000" until a fifth argument is given.
                    ' Example: n = 5 gives SparseSolve(arry(0), arry(1), arry(4), "1e-16", "1",
                    ' arry(3), arry(2), Names(0), 13).
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "10", "1.5", "", Names(0), 13)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "10", "1.5", arry(2), Names(0), 13)
                        Case 4
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", arry(3), arry(2), Names(0), 13)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(4), "1e-16", "1", arry(3), arry(2), Names(0), 13)
                        Case 6
                            SparseSolve(arry(0), arry(1), arry(4), arry(5), "1", arry(3), arry(2), Names(0), 13)
                        Case Else
                            DispContant("SolveSparseNESOR函数只接受2-6个参数", False)
                    End Select
                Case "solvesparsenrsor"
                    ' Same argument mapping and defaults as the nesor branch above, passing code
                    ' 14.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "10", "1.5", "", Names(0), 14)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "10", "1.5", arry(2), Names(0), 14)
                        Case 4
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", arry(3), arry(2), Names(0), 14)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(4), "1e-16", "1", arry(3), arry(2), Names(0), 14)
                        Case 6
                            SparseSolve(arry(0), arry(1), arry(4), arry(5), "1", arry(3), arry(2), Names(0), 14)
                        Case Else
                            DispContant("SolveSparseNRSOR函数只接受2-6个参数", False)
                    End Select
                Case "solvesparsetfqmr"
                    ' The code is 12, in the standard layout with "1" and "1" fixed in the fifth
                    ' and sixth parameters.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 12)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 12)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 12)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 12)
                        Case Else
                            DispContant("SolveSparseTFQMR函数只接受2-5个参数", False)
                    End Select
                Case "solvesparsecg"
                    ' The code is 6, in the standard layout; two to five arguments are accepted.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 6)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 6)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 6)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 6)
                        Case Else
                            DispContant("SolveSparseCG函数只接受2-5个参数", False)
                    End Select
                Case "solvesparseldl"
                    ' Only two or three arguments are accepted. The third goes into the fourth
                    ' parameter, replacing "1e-16", not into the seventh as in the other sparse
                    ' branches. The seventh parameter is therefore always the empty string here.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 5)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", arry(2), "1", "1", "", Names(0), 5)
                        Case Else
                            DispContant("SolveSparseLDL函数只接受2-3个参数", False)
                    End Select
                Case "solvesparsebicgs"
                    ' The code is 3, in the standard two-to-five-argument layout.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 3)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 3)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 3)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 3)
                        Case Else
                            DispContant("SolveSparseBICGS函数只接受2-5个参数", False)
                    End Select
                Case "solvesparsecgs"
                    ' The code is 4, in the standard two-to-five-argument layout.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 4)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 4)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 4)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 4)
                        Case Else
                            DispContant("SolveSparseCGS函数只接受2-5个参数", False)
                    End Select
                Case "solvesparsebicg"
                    ' The code is 2, in the standard two-to-five-argument layout.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 2)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 2)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 2)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 2)
                        Case Else
                            DispContant("SolveSparseBICG函数只接受2-5个参数", False)
                    End Select
                Case "solvesparsecgne"
                    ' The code is 1, in the standard two-to-five-argument layout.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 1)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 1)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 1)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 1)
                        Case Else
                            DispContant("SolveSparseCGNE函数只接受2-5个参数", False)
                    End Select
                Case "solvesparsecgnr"
                    ' The code is 0, in the standard two-to-five-argument layout.
                    Select Case n
                        Case 2
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", "", Names(0), 0)
                        Case 3
                            SparseSolve(arry(0), arry(1), "1000", "1e-16", "1", "1", arry(2), Names(0), 0)
                        Case 4
                            SparseSolve(arry(0), arry(1), arry(3), "1e-16", "1", "1", arry(2), Names(0), 0)
                        Case 5
                            SparseSolve(arry(0), arry(1), arry(3), arry(4), "1", "1", arry(2), Names(0), 0)
                        Case Else
                            DispContant("SolveSparseCGNR函数只接受2-5个参数", False)
                    End Select
                Case "solvesparsediagonallu"
                    ' This uses its own routine instead of SparseSolve and receives neither
                    ' Names(0) nor a code.
                    If n = 2 Then
                        SolveSparseDiagonalLU(arry(0), arry(1))
                    Else
                        DispContant("SolveSparseDiagonalLU函数只接受2个参数", False)
                    End If
                Case "solverootsteffensen"
                    ' The positional layout matches the solverootnewton branch, with "x",
                    ' "0.78941312325155", "1e-8" and "1000" filling whatever tail the user omits.
                    Select Case n
                        Case 1
                            SolveRootSteffensen(arry(0), "x", "0.78941312325155", "1e-8", "1000", Names(0))
                        Case 2
                            SolveRootSteffensen(arry(0), arry(1), "0.78941312325155", "1e-8", "1000", Names(0))
                        Case 3
                            SolveRootSteffensen(arry(0), arry(1), arry(2), "1e-8", "1000", Names(0))
                        Case 4
                            SolveRootSteffensen(arry(0), arry(1), arry(2), arry(3), "1000", Names(0))
                        Case 5
                            SolveRootSteffensen(arry(0), arry(1), arry(2), arry(3), arry(4), Names(0))
                        Case Else
                            DispContant("SolveRootSteffensen函数只接受1-5个参数", False)
                    End Select
                Case Else
                    ' Sets the ByRef flag so the caller can see that no "sol" command matched.
                    ' Matched branches in this method leave IsRun untouched.
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("sym") = True Then
            ' Symbolic commands. As in the solver group, an unlisted name beginning with "sym"
            ' only sets IsRun and never reaches the final group.
            Select Case comment
                Case "symexpressionweight"
                    ' Both weight commands pass the whole arry with no count check and differ only
                    ' in the Boolean.
                    SymExpressionWeight(arry, True)
                Case "symexpressionweight2"
                    SymExpressionWeight(arry, False)
                Case "symappend"
                    ' SymAppend and SymIsEqu below receive the whole array and check the count
                    ' themselves, if at all; this method does not check it.
                    SymAppend(arry, Names(0))
                Case "symisequ"
                    SymIsEqu(arry)
                Case "symcreatesum"
                    ' arry(2) fills the fourth parameter, and the optional arry(3) fills the
                    ' third, which defaults to "0". The fifth parameter defaults to "1". Example:
                    ' n = 3 calls SymSumMul(arry(0), arry(1), "0", arry(2), "1", 0). The last
                    ' argument, 0 here and 1 in symcreatemul, is the only difference between the
                    ' two commands.
                    Select Case n
                        Case 3
                            SymSumMul(arry(0), arry(1), "0", arry(2), "1", 0)
                        Case 4
                            SymSumMul(arry(0), arry(1), arry(3), arry(2), "1", 0)
                        Case 5
                            SymSumMul(arry(0), arry(1), arry(3), arry(2), arry(4), 0)
                        Case Else
                            DispContant("SymCreateSum只接收3-5个参数.", False)
                    End Select
                Case "symcreatemul"
                    Select Case n
                        Case 3
                            SymSumMul(arry(0), arry(1), "0", arry(2), "1", 1)
                        Case 4
                            SymSumMul(arry(0), arry(1), arry(3), arry(2), "1", 1)
                        Case 5
                            SymSumMul(arry(0), arry(1), arry(3), arry(2), arry(4), 1)
                        Case Else
                            DispContant("SymCreateMul只接收3-5个参数.", False)
                    End Select
                Case "symmid"
                    ' A missing third argument is passed as the empty string.
                    Select Case n
                        Case 2
                            SymMid(arry(0), arry(1), "")
                        Case 3
                            SymMid(arry(0), arry(1), arry(2))
                        Case Else
                            DispContant("SymMid只接收2-3个参数.", False)
                    End Select
                Case "symvectorappend"
                    ' The whole array is forwarded without a count check.
                    SymVectorAppend(arry)
                Case "symvectoradd"
                    If n = 2 Then
                        SymVectorAdd(arry(0), arry(1))
                    Else
                        DispContant("SymVectorAdd只接收2个参数.", False)
                    End If
                Case "symvectorsort"
                    ' A missing second argument becomes the empty string; symvectorsplit below
                    ' follows the same pattern with SymSpilt.
                    If n = 1 Then
                        SymSort(arry(0), "")
                    ElseIf n = 2 Then
                        SymSort(arry(0), arry(1))
                    Else
                        DispContant("SymVectorSort只接收1-2个参数.", False)
                    End If
                Case "symvectorsplit"
                    If n = 1 Then
                        SymSpilt(arry(0), "")
                    ElseIf n = 2 Then
                        SymSpilt(arry(0), arry(1))
                    Else
                        DispContant("SymVectorSplit只接收1-2个参数.", False)
                    End If
                Case "symremove"
                    ' With one argument the second parameter is a single space and the third is
                    ' empty. With three arguments the order is swapped: arry(2) becomes the second
                    ' parameter and arry(1) the third. Example: n = 2 calls SymRemove(arry(0), "
                    ' ", arry(1)).
                    Select Case n
                        Case 1
                            SymRemove(arry(0), " ", "")
                        Case 2
                            SymRemove(arry(0), " ", arry(1))
                        Case 3
                            SymRemove(arry(0), arry(2), arry(1))
                        Case Else
                            DispContant("SymRemove只接收1-2个参数.", False)
                    End Select
                Case "symfind"
                    ' Two to four arguments are accepted, and each missing trailing parameter is
                    ' the empty string.
                    Select Case n
                        Case 2
                            SymFind(arry(0), arry(1), "", "")
                        Case 3
                            SymFind(arry(0), arry(1), arry(2), "")
                        Case 4
                            SymFind(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("SymFind只接收2-4个参数.", False)
                    End Select
                Case "symfrommatrix"
                    If n = 1 Then
                        SymFromMatrix(arry(0))
                    Else
                        DispContant("SymFromMatrix只接收1个参数.", False)
                    End If
                Case "symfromfile"
                    If n = 1 Then
                        ' This is the only file-reading sym command here that also receives
                        ' Names(0).
                        SymFromFile(arry(0), Names(0))
                    Else
                        DispContant("SymFromFile函数只接受1个参数", False)
                    End If
                Case "symexpressionisok"
                    ' The whole array and Names(0) are forwarded without a count check.
                    ExpressIsOK(arry, Names(0))
                Case "symvectortoobj"
                    If n = 1 Then
                        ' symvectortoobj and symvectorfromobj share Convert and differ only in the
                        ' code, 1 or 4.
                        Convert(arry(0), 1)
                    Else
                        DispContant("SymVectorToObj函数只接受1个参数", False)
                    End If
                Case "symvectorfromobj"
                    If n = 1 Then
                        Convert(arry(0), 4)
                    Else
                        DispContant("SymVectorFromObj函数只接受1个参数", False)
                    End If
                Case "symtomatrix"
                    ' This branch works on the raw context string rather than on arry, and
                    ' performs no count check.
                    SymToMatrix(context, Names(0))
                Case "symvalue"
                    ' With more than two arguments, everything after the first argument is passed
                    ' on as one comma-separated string. With exactly two, a default variable name
                    ' "x" is prefixed. Fewer than two arguments only gives the message.
                    If n > 2 Then
                        ' Example: context "a,x,1,y,2" has its first comma at index 1, so n
                        ' becomes 2 and Mid(context, 3, 7) returns "x,1,y,2", everything after the
                        ' first argument. If context held no comma, n would be 0 and Mid would
                        ' return the whole string. Because both are ByRef, the caller's n and
                        ' context are overwritten.
                        n = context.IndexOf(",") + 1 : context = Mid(context, n + 1, context.Length - n)
                        SymReplaceValue(arry(0), context, Names(0))
                    ElseIf n = 2 Then
                        ' Example: arry(1) = "3" produces the string "x,3".
                        SymReplaceValue(arry(0), "x," & arry(1), Names(0))
                    Else
                        DispContant("symvalue接收的参数个数必须大于1", False)
                    End If
                Case "symconstant"
                    If n = 1 Then
                        SymConstant(arry(0))
                    Else
                        DispContant("SymConstant仅接收1个变量", False)
                    End If
                Case "symvectorcreate"
                    ' The whole array is forwarded without a count check.
                    SymVectorCreate(arry)
                Case "symvectormerge"
                    If n = 1 Then
                        ' With one argument the separator defaults to a comma.
                        SymVectorMerge(arry(0), ",")
                    ElseIf n = 2 Then
                        SymVectorMerge(arry(0), arry(1))
                    Else
                        DispContant("SymVectorMerge仅接收1-2个变量", False)
                    End If
                Case "symvectorfromfile"
                    If n = 1 Then
                        SymVectorFromFile(arry(0))
                    Else
                        DispContant("SymVectorFromFile仅接收1个变量", False)
                    End If
                Case "symvectorremoverepeat"
                    If n = 1 Then
                        SymVectorRemoveRepeat(arry(0))
                    Else
                        DispContant("SymVectorRemoveRepeat仅接收1个变量", False)
                    End If
                Case "symvectorintersect"
                    If n = 2 Then
                        ' Intersect, union and except share SymVectorFun2Var and differ only in
                        ' the code 0, 1 or 2.
                        SymVectorFun2Var(arry(0), arry(1), 0)
                    Else
                        DispContant("SymVectorIntersect仅接收2个变量", False)
                    End If
                Case "symvectorunion"
                    If n = 2 Then
                        SymVectorFun2Var(arry(0), arry(1), 1)
                    Else
                        DispContant("SymVectorUnion仅接收2个变量", False)
                    End If
                Case "symvectorexcept"
                    If n = 2 Then
                        SymVectorFun2Var(arry(0), arry(1), 2)
                    Else
                        DispContant("SymVectorExcept仅接收2个变量", False)
                    End If
                Case "symvectorfind"
                    If n = 2 Then
                        SymVectorFind(arry(0), arry(1))
                    Else
                        DispContant("SymVectorFind仅接收2个变量", False)
                    End If
                Case "symvectorfrommatrix"
                    If n = 1 Then
                        SymVectorFromMatrix(arry(0))
                    Else
                        DispContant("SymVectorFromMatrix仅接收1个变量", False)
                    End If
                Case "symvectorgetbyindex"
                    If n = 2 Then
                        SymVectorGetByIndex(arry(0), arry(1))
                    Else
                        DispContant("SymVectorGetByIndex仅接收2个变量", False)
                    End If
                Case "symvectorsize"
                    If n = 1 Then
                        SymVectorSize(arry(0))
                    Else
                        DispContant("SymVectorSize仅接收1个变量", False)
                    End If
                Case "symvectorreplace"
                    If n = 2 Then
                        ' A missing third argument is passed as the empty string.
                        SymVectorReplace(arry(0), arry(1), "")
                    ElseIf n = 3 Then
                        SymVectorReplace(arry(0), arry(1), arry(2))
                    Else
                        DispContant("SymVectorReplace仅接收2-3个变量", False)
                    End If
                Case "symvectortoupper"
                    If n = 1 Then
                        ' ToUpper and ToLower share one routine and differ only in the Boolean.
                        SymVectorToUpperOrToLower(arry(0), True)
                    Else
                        DispContant("SymVectorToUpper仅接收1个变量", False)
                    End If
                Case "symvectortolower"
                    If n = 1 Then
                        SymVectorToUpperOrToLower(arry(0), False)
                    Else
                        DispContant("SymVectorToLower仅接收1个变量", False)
                    End If
                Case "symvectorreverse"
                    If n = 1 Then
                        SymVectorReverse(arry(0))
                    Else
                        DispContant("SymVectorReverse仅接收1个变量", False)
                    End If
                Case "symvectorcount"
                    If n = 1 Then
                        SymVectorCount(arry(0))
                    Else
                        DispContant("SymVectorCount仅接收1个变量", False)
                    End If
                Case "symmatrixadd"
                    If n = 2 Then
                        ' The two-operand matrix commands (add, sub, dot, cross, mul) all go
                        ' through SymMatrixTwoFun, selected by a ModuleFun2.SymExpressType_E
                        ' value.
                        SymMatrixTwoFun(arry(0), arry(1), ModuleFun2.SymExpressType_E.SumAdd_E)
                    Else
                        DispContant("SymMatrixAdd仅接收2个变量", False)
                    End If
                Case "symmatrixsub"
                    If n = 2 Then
                        SymMatrixTwoFun(arry(0), arry(1), ModuleFun2.SymExpressType_E.Sub_E)
                    Else
                        DispContant("SymMatrixSub仅接收2个变量", False)
                    End If
                Case "symmatrixdot"
                    If n = 2 Then
                        SymMatrixTwoFun(arry(0), arry(1), ModuleFun2.SymExpressType_E.Dot_E)
                    Else
                        DispContant("SymMatrixDot仅接收2个变量", False)
                    End If
                Case "symmatrixcross"
                    If n = 2 Then
                        SymMatrixTwoFun(arry(0), arry(1), ModuleFun2.SymExpressType_E.Cross_E)
                    Else
                        DispContant("SymMatrixCross仅接收2个变量", False)
                    End If
                Case "symmatrixmul"
                    If n = 2 Then
                        SymMatrixTwoFun(arry(0), arry(1), ModuleFun2.SymExpressType_E.SumMul_E)
                    Else
                        DispContant("SymMatrixMul仅接收2个变量", False)
                    End If
                Case "symmatrixtrace"
                    If n = 1 Then
                        ' Trace, det, sum, transpose, inverse and antisym go through
                        ' SymMatrixOneFun. Size and tostring use SymMatrixOneFun2 instead.
                        SymMatrixOneFun(arry(0), ModuleFun2.SymExpressType_E.Trace_E)
                    Else
                        DispContant("SymMatrixTrace仅接收1个变量", False)
                    End If
                Case "symmatrixdet"
                    If n = 1 Then
                        SymMatrixOneFun(arry(0), ModuleFun2.SymExpressType_E.Det_E)
                    Else
                        DispContant("SymMatrixDet仅接收1个变量", False)
                    End If
                Case "symmatrixsum"
                    If n = 1 Then
                        SymMatrixOneFun(arry(0), ModuleFun2.SymExpressType_E.Sum_E)
                    Else
                        DispContant("SymMatrixSum仅接收1个变量", False)
                    End If
                Case "symmatrixtomatrix"
                    If n = 1 Then
                        ' The Boolean True is passed unconditionally here.
                        SymMatrixToMatrix(arry(0), True)
                    Else
                        DispContant("SymMatrixToMatrix仅接收1个变量", False)
                    End If
                Case "symmatrixreplace"
                    ' The accepted counts are odd and at least 3 (3, 5, 7, ...), that is, one
                    ' matrix followed by pairs. Example: n = 4 gives (4 - 1) Mod 2 = 1 and is
                    ' rejected, while n = 5 passes. Or evaluates both sides, which is harmless
                    ' here.
                    If n < 3 Or (n - 1) Mod 2 <> 0 Then
                        DispContant("SymMatrixReplace仅接收1+2n个变量", False)
                    Else
                        SymMatrixReplace(arry)
                    End If
                Case "symmatrixdiff"
                    If n = 1 Then
                        ' The variable defaults to "x" and the third parameter to the empty
                        ' string.
                        SymMatrixDiff(arry(0), "x", "")
                    ElseIf n = 2 Then
                        SymMatrixDiff(arry(0), arry(1), "")
                    ElseIf n = 3 Then
                        SymMatrixDiff(arry(0), arry(1), arry(2))
                    Else
                        DispContant("SymMatrixDiff仅接收1-3个变量", False)
                    End If
                Case "symmatrixsetbyindex"
                    If n = 4 Then
                        ' Exactly four arguments are required, but they are forwarded as the whole
                        ' array.
                        SymMatrixSetByIndex(arry)
                    Else
                        DispContant("SymMatrixSetByIndex仅接收4个变量", False)
                    End If
                Case "symmatrixsize"
                    If n = 1 Then
                        SymMatrixOneFun2(arry(0), ModuleFun2.SymExpressType_E.Size_E)
                    Else
                        DispContant("SymMatrixSize仅接收1个变量", False)
                    End If
                Case "symmatrixtranspose"
                    If n = 1 Then
                        SymMatrixOneFun(arry(0), ModuleFun2.SymExpressType_E.Transpose_E)
                    Else
                        DispContant("SymMatrixTranspose仅接收1个变量", False)
                    End If
                Case "symmatrixtostring"
                    If n = 1 Then
                        SymMatrixOneFun2(arry(0), ModuleFun2.SymExpressType_E.SymMatrixToString_E)
                    Else
                        DispContant("SymMatrixToString仅接收1个变量", False)
                    End If
                Case "symmatrixinv"
                    If n = 1 Then
                        SymMatrixOneFun(arry(0), ModuleFun2.SymExpressType_E.Inverse_E)
                    Else
                        DispContant("SymMatrixInv仅接收1个变量", False)
                    End If
                Case "symmatrixcoldata"
                    If n = 2 Then
                        SymMatrixRowCol(arry(0), arry(1), False)
                    Else
                        DispContant("SymMatrixColData仅接收2个变量", False)
                    End If
                Case "symmatrixrowdata"
                    If n = 2 Then
                        SymMatrixRowCol(arry(0), arry(1), True)
                    Else
                        DispContant("SymMatrixRowData仅接收2个变量", False)
                    End If
                Case "symmatrixaxisso3"
                    If n = 1 Then
                        ' The second parameter defaults to "x" when only one argument is given.
                        SymMatrixAxisSO3(arry(0), "x")
                    ElseIf n = 2 Then
                        SymMatrixAxisSO3(arry(0), arry(1))
                    Else
                        DispContant("SymMatrixAxisSO3仅接收1-2个变量", False)
                    End If
                Case "symmatrixtaylor"
                    Select Case n
                        ' Each missing trailing parameter, up to the fourth, is passed as the
                        ' empty string.
                        Case 1
                            SymMatrixTaylor(arry(0), "", "", "")
                        Case 2
                            SymMatrixTaylor(arry(0), arry(1), "", "")
                        Case 3
                            SymMatrixTaylor(arry(0), arry(1), arry(2), "")
                        Case 4
                            SymMatrixTaylor(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("SymMatrixTaylor仅接收1-4个变量", False)
                    End Select

                Case "symmatrixtolatex"
                    If n = 1 Then
                        SymMatrixToLaTeX(arry(0))
                    Else
                        DispContant("SymMatrixToLaTeX仅接收1个变量", False)
                    End If
                Case "symmatrixshow"
                    If n = 1 Then
                        SymMatrixToShow(arry(0))
                    Else
                        DispContant("SymMatrixShow仅接收1个变量", False)
                    End If
                Case "symmatrixantisym"
                    If n = 1 Then
                        SymMatrixOneFun(arry(0), ModuleFun2.SymExpressType_E.AntiSym_E)
                    Else
                        DispContant("SymMatrixAntiSym仅接收1个变量", False)
                    End If
                Case "symmatrixdiffvector"
                    If n = 2 Then
                        SymMatrixDiffVector(arry(0), arry(1))
                    Else
                        DispContant("SymMatrixDiffVector仅接收2个变量", False)
                    End If
                Case Else
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("sp") Then
            ' This group holds sparse-matrix commands and also "spherefit" and the
            ' "sphericalbessel" functions, since they share the "sp" prefix. Any new "sp" name
            ' must be added here.
            Select Case comment
                Case "sparseeigmax"
                    Select Case n
                        Case 1
                            ' The second and third parameters default to "1000" and "1e-8".
                            SparseMaxEig(arry(0), "1000", "1e-8")
                        Case 2
                            SparseMaxEig(arry(0), arry(1), "1e-8")
                        Case 3
                            SparseMaxEig(arry(0), arry(1), arry(2))
                        Case Else
                            DispContant("SparseEigMax函数只接受1-3个参数", False)
                    End Select
                Case "spherefit"
                    Select Case n
                        Case 2
                            ' A missing third argument is passed as the empty string.
                            SphereFit(arry(0), arry(1), "")
                        Case 3
                            SphereFit(arry(0), arry(1), arry(2))
                        Case Else
                            DispContant("SphereFit函数只接受2-3个参数", False)
                    End Select
                Case "sparsecreate"
                    Select Case n
                        Case 1
                            ' The second parameter defaults to "0".
                            SparseCreate(arry(0), "0", Names(0))
                        Case 2
                            SparseCreate(arry(0), arry(1), Names(0))
                        Case Else
                            DispContant("SparseCreate只接收1-2个参数", False)
                    End Select
                Case "sparsemul"
                    If n = 2 Then
                        ' The four multiply variants share SparseMul and pass codes 0, 1, 2 and 4
                        ' respectively.
                        SparseMul(arry(0), arry(1), Names(0), 0)
                    Else
                        DispContant("SparseMul只接收2个参数", False)
                    End If
                Case "sparsemult"
                    If n = 2 Then
                        SparseMul(arry(0), arry(1), Names(0), 1)
                    Else
                        DispContant("SparseMulT只接收2个参数", False)
                    End If
                Case "sparsemul2"
                    If n = 2 Then
                        SparseMul(arry(0), arry(1), Names(0), 2)
                    Else
                        DispContant("SparseMul2只接收2个参数", False)
                    End If
                Case "sparsemult2"
                    If n = 2 Then
                        SparseMul(arry(0), arry(1), Names(0), 4)
                    Else
                        DispContant("SparseMulT2只接收2个参数", False)
                    End If
                Case "sparsesort"
                    If n = 1 Then
                        SparseSort(arry(0), Names(0))
                    Else
                        DispContant("SparseSort只接收1个参数", False)
                    End If
                Case "sparsereturn"
                    If n = 1 Then
                        ' sparsereturn and sparsetranspose share SparseT and differ only in the
                        ' code, 1 versus 0.
                        SparseT(arry(0), Names(0), 1)
                    Else
                        DispContant("SparseReturn只接收1个参数", False)
                    End If
                Case "sparsetranspose"
                    If n = 1 Then
                        SparseT(arry(0), Names(0), 0)
                    Else
                        DispContant("SparseTranspose只接收1个参数", False)
                    End If
                Case "sphericalbesselj"
                    If n = 2 Then
                        ' TwoParamFun is selected by a ModuleFun2.APIFunType_E value; the struve
                        ' commands in the final group use it the same way.
                        TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.SphericalBesselJ_E)
                    Else
                        DispContant("SphericalBesselJ只接受2个参数", False)
                    End If
                Case "sphericalbessely"
                    If n = 2 Then
                        TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.SphericalBesselY_E)
                    Else
                        DispContant("SphericalBesselY只接受2个参数", False)
                    End If
                Case Else
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("sur") = True Then
            ' Surface commands. surf and surf2 pass the whole array and the key event to Plot3D
            ' with codes 2 and 16, and this method checks no count for them.
            Select Case comment
                Case "surf"
                    Plot3D(arry, 2, e)
                Case "surf2"
                    Plot3D(arry, 16, e)
                Case "surfrota"
                    Select Case n
                        Case 3
                            ' The fourth parameter defaults to the literal "6.28318530718", the
                            ' fifth to the empty string and the sixth to "32".
                            SurfRota(arry(0), arry(1), arry(2), "6.28318530718", "", "32")
                        Case 4
                            SurfRota(arry(0), arry(1), arry(2), arry(3), "", "32")
                        Case 5
                            SurfRota(arry(0), arry(1), arry(2), arry(3), arry(4), "32")
                        Case 6
                            SurfRota(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5))
                        Case Else
                            DispContant("SurfRota只接收3-6个参数", False)
                    End Select
                Case "surfmove"
                    Select Case n
                        Case 6
                            ' With six arguments both trailing parameters get "1". With seven,
                            ' arry(6) fills the seventh and the eighth becomes "-1".
                            SureFaceMove(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "1", "1")
                        Case 7
                            SureFaceMove(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "-1")
                        Case 8
                            SureFaceMove(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7))
                        Case Else
                            DispContant("SurfMove只接收6-8个参数", False)
                    End Select
                Case Else
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("sta") = True Then
            ' All four standardization commands take exactly one argument and differ only in the
            ' code 1 to 4.
            Select Case comment
                Case "standardnorm"
                    If n = 1 Then
                        Standardization(arry(0), 1)
                    Else
                        DispContant("StandardNorm只接受1个参数", False)
                    End If
                Case "standardscore"
                    If n = 1 Then
                        Standardization(arry(0), 2)
                    Else
                        DispContant("StandardScore只接受1个参数", False)
                    End If
                Case "standarddeviation"
                    If n = 1 Then
                        Standardization(arry(0), 3)
                    Else
                        DispContant("StandardDeviation只接受1个参数", False)
                    End If
                Case "standardone"
                    If n = 1 Then
                        Standardization(arry(0), 4)
                    Else
                        DispContant("StandardOne只接受1个参数", False)
                    End If
                Case Else
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("svm") = True Then
            ' Every SVM command passes the whole arry to SVMFun with an integer from 0 to 10, and
            ' only the accepted counts differ.
            Select Case comment
                Case "svmcreate"
                    If n = 1 Then
                        SVMFun(arry, 0)
                    Else
                        DispContant("SVMCreate不只接受参数", False)
                    End If
                Case "svmsolve"
                    If n < 3 Then
                        ' Any count below 3 passes this test, including zero.
                        SVMFun(arry, 1)
                    Else
                        DispContant("SVMSolve只接受1-2个参数", False)
                    End If
                Case "svmgetparam"
                    If n = 1 Then
                        SVMFun(arry, 2)
                    Else
                        DispContant("SVMGetParam只接受1个参数", False)
                    End If
                Case "svmsettype"
                    If n > 1 And n < 6 Then
                        ' Counts 2 through 5 are accepted.
                        SVMFun(arry, 3)
                    Else
                        DispContant("SVMSetType只接受2-5个参数", False)
                    End If
                Case "svmsetpenalty"
                    If n = 2 Then
                        SVMFun(arry, 4)
                    Else
                        DispContant("SVMSetPenalty只接受2个参数", False)
                    End If
                Case "svmsetdata"
                    If n = 3 Then
                        SVMFun(arry, 5)
                    Else
                        DispContant("SVMSetData只接受3个参数", False)
                    End If
                Case "svmpredict"
                    If n = 2 Or n = 3 Then
                        SVMFun(arry, 6)
                    Else
                        DispContant("SVMPredict只接受2-3个参数", False)
                    End If
                Case "svmgetscore"
                    If n = 1 Then
                        SVMFun(arry, 7)
                    Else
                        DispContant("SVMGetScore只接受1个参数", False)
                    End If
                Case "svmstop"
                    If n = 1 Then
                        SVMFun(arry, 8)
                    Else
                        DispContant("SVMStop只接受1个参数", False)
                    End If
                Case "svmsetkerneldata"
                    If n = 3 Then
                        SVMFun(arry, 9)
                    Else
                        DispContant("SVMSetKernelData只接受3个参数", False)
                    End If
                Case "svmsetlimit"
                    If n < 5 And n > 1 Then
                        ' Only counts 2, 3 and 4 satisfy this test.
                        SVMFun(arry, 10)
                    Else
                        DispContant("SVMSetLimit只接受2-5个参数", False)
                    End If
                Case Else
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("smatrix") = True Then
            ' The smatrix commands pass the whole array to SMatrix_Fun with codes 0 to 4, and no
            ' count is checked in this method.
            Select Case comment
                Case "smatrixclose"
                    SMatrix_Fun(arry, 0)
                Case "smatrixset"
                    SMatrix_Fun(arry, 1)
                Case "smatrixmul"
                    SMatrix_Fun(arry, 2)
                Case "smatrixsolve"
                    SMatrix_Fun(arry, 3)
                Case "smatrixinfo"
                    SMatrix_Fun(arry, 4)
                Case Else
                    IsRun = True
            End Select
        ElseIf comment.StartsWith("slam") Then
            ' SLAM commands. Most take one argument and go through SLAMFun, selected by a
            ' ModuleFun2.SLAMFunType_E value; the rest use dedicated routines.
            Select Case comment
                Case "slam_rtov"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_RToV_E)
                    Else
                        DispContant("SLAM_RToV只接受1个参数", False)
                    End If
                Case "slam_rtoq"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_RToQ_E)
                    Else
                        DispContant("SLAM_RToQ只接受1个参数", False)
                    End If
                Case "slam_vtor"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_VToR_E)
                    Else
                        DispContant("SLAM_VToR只接受1个参数", False)
                    End If
                Case "slam_vtoq"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_VToQ_E)
                    Else
                        DispContant("SLAM_VToQ只接受1个参数", False)
                    End If
                Case "slam_se3"
                    If n = 2 Then
                        ' This branch needs two arguments and uses its own routine instead of
                        ' SLAMFun.
                        SLAM_SE3(arry(0), arry(1))
                    Else
                        DispContant("SLAM_SE3只接受2个参数", False)
                    End If
                Case "slam_qtor"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_QToR_E)
                    Else
                        DispContant("SLAM_QToR只接受1个参数", False)
                    End If
                Case "slam_qtov"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_QToV_E)
                    Else
                        DispContant("SLAM_QToV只接受1个参数", False)
                    End If
                Case "slam_antisymmatrix"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_AntiSymMatrix_E)
                    Else
                        DispContant("SLAM_AntiSymMatrix只接受1个参数", False)
                    End If
                Case "slam_so3_jl"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SO3_Jl_E)
                    Else
                        DispContant("SLAM_SO3_Jl只接受1个参数", False)
                    End If
                Case "slam_so3_jr"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SO3_Jr_E)
                    Else
                        DispContant("SLAM_SO3_Jr只接受1个参数", False)
                    End If
                Case "slam_so3_invjl"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SO3_invJl_E)
                    Else
                        DispContant("SLAM_SO3_invJl只接受1个参数", False)
                    End If
                Case "slam_so3_invjr"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SO3_invJr_E)
                    Else
                        DispContant("SLAM_SO3_invJr只接受1个参数", False)
                    End If
                Case "slam_randmatrix"
                    If n = 1 Then
                        ' This branch uses its own routine rather than SLAMFun.
                        SLAM_RandMatrix(arry(0))
                    Else
                        DispContant("SLAM_RandMatrix只接受1个参数", False)
                    End If
                Case "slam_getcenter"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_GetCenter_E)
                    Else
                        DispContant("SLAM_GetCenter只接受1个参数", False)
                    End If
                Case "slam_isrotationmatrix"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_IsRotationMatrix_E)
                    Else
                        DispContant("SLAM_IsRotationMatrix只接受1个参数", False)
                    End If
                Case "slam_se3_vtot"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_VtoT_E)
                    Else
                        DispContant("SLAM_SE3_VtoT只接受1个参数", False)
                    End If
                Case "slam_se3_ttov"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_TtoV_E)
                    Else
                        DispContant("SLAM_SE3_TtoV只接受1个参数", False)
                    End If
                Case "slam_se3_adj"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_Adj_E)
                    Else
                        DispContant("SLAM_SE3_Adj只接受1个参数", False)
                    End If
                Case "slam_se3_jl"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_Jl_E)
                    Else
                        DispContant("SLAM_SE3_Jl只接受1个参数", False)
                    End If
                Case "slam_se3_jr"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_Jr_E)
                    Else
                        DispContant("SLAM_SE3_Jr只接受1个参数", False)
                    End If
                Case "slam_se3_invjl"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_invJl_E)
                    Else
                        DispContant("SLAM_SE3_InvJl只接受1个参数", False)
                    End If
                Case "slam_se3_invjr"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_invJr_E)
                    Else
                        DispContant("SLAM_SE3_InvJr只接受1个参数", False)
                    End If
                Case "slam_se3_antisym"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_AntiSym_E)
                    Else
                        DispContant("SLAM_SE3_AntiSym只接受1个参数", False)
                    End If
                Case "slam_se3_ql"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_Ql_E)
                    Else
                        DispContant("SLAM_SE3_Ql只接受1个参数", False)
                    End If
                Case "slam_se3_qr"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_Qr_E)
                    Else
                        DispContant("SLAM_SE3_Qr只接受1个参数", False)
                    End If
                Case "slam_se3_getr"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_GetR_E)
                    Else
                        DispContant("SLAM_SE3_GetR只接受1个参数", False)
                    End If
                Case "slam_se3_gett"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_GetT_E)
                    Else
                        DispContant("SLAM_SE3_GetT只接受1个参数", False)
                    End If
                Case "slam_se3_antisym2"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_AntiSym2_E)
                    Else
                        DispContant("SLAM_SE3_AntiSym2只接受1个参数", False)
                    End If
                Case "slam_se3_pantisym"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_PAntiSym_E)
                    Else
                        DispContant("SLAM_SE3_PAntiSym只接受1个参数", False)
                    End If
                Case "slam_se3_pantisym2"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_SE3_PAntiSym2_E)
                    Else
                        DispContant("SLAM_SE3_PAntiSym2只接受1个参数", False)
                    End If
                Case "slam_eulertor"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_EulerToR_E)
                    Else
                        DispContant("SLAM_EulerToR只接受1个参数", False)
                    End If
                Case "slam_eulertov"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_EulerToV_E)
                    Else
                        DispContant("SLAM_EulerToV只接受1个参数", False)
                    End If
                Case "slam_eulertoq"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_EulerToQ_E)
                    Else
                        DispContant("SLAM_EulerToQ只接受1个参数", False)
                    End If
                Case "slam_rtoeuler"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_RToEuler_E)
                    Else
                        DispContant("SLAM_RToEuler只接受1个参数", False)
                    End If
                Case "slam_vtoeuler"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_VToEuler_E)
                    Else
                        DispContant("SLAM_VToEuler只接受1个参数", False)
                    End If
                Case "slam_qtoeuler"
                    If n = 1 Then
                        SLAMFun(arry(0), ModuleFun2.SLAMFunType_E.SLAM_QToEuler_E)
                    Else
                        DispContant("SLAM_QToEuler只接受1个参数", False)
                    End If
                Case "slam_reprojection"
                    If n = 2 Or n = 3 Then
                        ' Two or three arguments are accepted, but the whole array is forwarded.
                        SLAMReprojection(arry)
                    Else
                        DispContant("SLAM_Reprojection只接受2-3个参数", False)
                    End If
                Case "slam_plot"
                    ' The whole array and the key event are forwarded without a count check.
                    SLAMPlot(arry, e)
                Case "slam_hmatrixbypoint"
                    If n = 2 Then
                        SLAM_HomographyMatrix(arry(0), arry(1))
                    Else
                        DispContant("SLAM_HMatrixByPoint只接受2个参数", False)
                    End If
                Case "slam_rigidtransformation"
                    If n = 2 Then
                        ' Two to four arguments are accepted, and each missing trailing parameter
                        ' is the empty string.
                        SLAM_RigidTransformation(arry(0), arry(1), "", "")
                    ElseIf n = 3 Then
                        SLAM_RigidTransformation(arry(0), arry(1), arry(2), "")
                    ElseIf n = 4 Then
                        SLAM_RigidTransformation(arry(0), arry(1), arry(2), arry(3))
                    Else
                        DispContant("SLAM_RigidTransformation只接受3-4个参数", False)
                    End If
                Case "slam_posetransform"
                    If n = 2 Then
                        ' The third parameter defaults to the empty string, and the code 0 is
                        ' passed in both cases.
                        SLAMFun2(arry(0), arry(1), "", 0)
                    ElseIf n = 3 Then
                        SLAMFun2(arry(0), arry(1), arry(2), 0)
                    Else
                        DispContant("SLAM_PoseTransform只接受2-3个参数", False)
                    End If
                Case "slam_fundamentalmatrix"
                    Select Case n
                        Case 2
                            ' The third parameter defaults to the empty string, with code 0.
                            SLAM_FEMatrix(arry(0), arry(1), "", 0)
                        Case 3
                            SLAM_FEMatrix(arry(0), arry(1), arry(2), 0)
                        Case Else
                            DispContant("SLAM_FundamentalMatrix只接受2-3个参数", False)
                    End Select
                Case "slam_essentialmatrixtort"
                    Select Case n
                        Case 1
                            ' Every parameter after the first that the user omits is passed as the
                            ' empty string; one to six arguments are accepted.
                            SLAM_EssentialMatrixToRt(arry(0), "", "", "", "", "")
                        Case 2
                            SLAM_EssentialMatrixToRt(arry(0), arry(1), "", "", "", "")
                        Case 3
                            SLAM_EssentialMatrixToRt(arry(0), arry(1), arry(2), "", "", "")
                        Case 4
                            SLAM_EssentialMatrixToRt(arry(0), arry(1), arry(2), arry(3), "", "")
                        Case 5
                            SLAM_EssentialMatrixToRt(arry(0), arry(1), arry(2), arry(3), arry(4), "")
                        Case 6
                            SLAM_EssentialMatrixToRt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5))
                        Case Else
                            DispContant("SLAM_EssentialMatrixToRt只接受1-6个参数", False)
                    End Select
                Case "slam_interpolationr"
                    If n = 3 Then
                        ' InterpolationR and InterpolationT share one routine and differ in the
                        ' Boolean. The R form accepts exactly three arguments and always passes an
                        ' empty fourth.
                        SLAM_Interpolation(arry(0), arry(1), arry(2), "", True)
                    Else
                        DispContant("SLAM_InterpolationR只接受3个参数", False)
                    End If
                Case "slam_interpolationt"
                    If n = 3 Then
                        SLAM_Interpolation(arry(0), arry(1), arry(2), "", False)
                    ElseIf n = 4 Then
                        SLAM_Interpolation(arry(0), arry(1), arry(2), arry(3), False)
                    Else
                        DispContant("SLAM_InterpolationT只接受3-4个参数", False)
                    End If
                Case "slam_loactionbydist"
                    If n = 2 Then
                        ' A missing third argument is passed as the empty string.
                        SLAM_LoactionByDist(arry(0), arry(1), "")
                    ElseIf n = 3 Then
                        SLAM_LoactionByDist(arry(0), arry(1), arry(2))
                    Else
                        DispContant("SLAM_LoactionByDist只接受2-3个参数", False)
                    End If
                Case "slam_pc2dto2d_create"
                    If n = 5 Or n = 6 Then
                        ' Five or six arguments are accepted, and the whole array is forwarded.
                        SLAM_PC2DTo2D_Create(arry)
                    Else
                        DispContant("SLAM_PC2DTo2D_Create只接受5-6个参数", False)
                    End If
                Case "slam_pc2dto2d_sett"
                    If n = 2 Then
                        SLAM_PC2DTo2D_SetT(arry(0), arry(1))
                    Else
                        DispContant("SLAM_PC2DTo2D_SetT只接受2个参数", False)
                    End If
                Case "slam_pc2dto2d_gett"
                    If n = 1 Then
                        SLAM_PC2DTo2D_GetT(arry(0))
                    Else
                        DispContant("SLAM_PC2DTo2D_GetT只接受1个参数", False)
                    End If
                Case "slam_pc2dto2d_geterror2"
                    If n = 1 Then
                        SLAM_PC2DTo2D_GetError2(arry(0))
                    Else
                        DispContant("SLAM_PC2DTo2D_GetError2只接受1个参数", False)
                    End If
                Case Else
                    IsRun = True
            End Select
        Else
            ' Every name beginning with "s" that no prefix above claimed is matched here. An
            ' unlisted name sets IsRun at the end.
            Select Case comment
                Case "svd"
                    If n = 1 Then
                        ' svd and svdvalue use OneVarFun1 with codes 0 and 1, both taking exactly
                        ' one argument.
                        OneVarFun1(arry(0), 0)
                    Else
                        DispContant("Svd只接受1个参数", False)
                    End If
                Case "sin"
                    If n = 1 Then
                        ' The scalar math functions (sin, sign, stepfun, sinh, sqrt, sec, sech and
                        ' the integrals) all call MathCalculate with one argument and a
                        ' ModuleFun2.APIFunType_E value.
                        MathCalculate(arry(0), ModuleFun2.APIFunType_E.Sin_E)
                    Else
                        DispContant("Sin只接受1个参数.", False)
                    End If
                Case "sinm"
                    If n = 1 Then
                        ' The matrix-function variants sinm and sinhm use OneVarFun1 codes 35 and
                        ' 39 instead of MathCalculate.
                        OneVarFun1(arry(0), 35)
                    Else
                        DispContant("SinM只接受1个参数.", False)
                    End If
                Case "sinhm"
                    If n = 1 Then
                        OneVarFun1(arry(0), 39)
                    Else
                        DispContant("SinhM只接受1个参数.", False)
                    End If
                Case "sign"
                    If n = 1 Then
                        MathCalculate(arry(0), ModuleFun2.APIFunType_E.Sign_E)
                    Else
                        DispContant("Sign只接受1个参数.", False)
                    End If
                Case "stepfun"
                    If n = 1 Then
                        MathCalculate(arry(0), ModuleFun2.APIFunType_E.StepFun_E)
                    Else
                        DispContant("StepFun只接受1个参数.", False)
                    End If
                Case "sinh"
                    If n = 1 Then
                        MathCalculate(arry(0), ModuleFun2.APIFunType_E.Sinh_E)
                    Else
                        DispContant("Sinh只接受1个参数.", False)
                    End If
                Case "sqrt"
                    If n = 1 Then
                        MathCalculate(arry(0), ModuleFun2.APIFunType_E.Sqrt_E)
                    Else
                        DispContant("Sqrt只接受1个参数.", False)
                    End If
                Case "sec"
                    If n = 1 Then
                        MathCalculate(arry(0), ModuleFun2.APIFunType_E.Sec_E)
                    Else
                        DispContant("Sec只接受1个参数.", False)
                    End If
                Case "sech"
                    If n = 1 Then
                        MathCalculate(arry(0), ModuleFun2.APIFunType_E.Sech_E)
                    Else
                        DispContant("Sech只接受1个参数.", False)
                    End If
                Case "sinintegral"
                    If n = 1 Then
                        MathCalculate(arry(0), ModuleFun2.APIFunType_E.SineIntegral_E)
                    Else
                        DispContant("SinIntegral只接受1个参数.", False)
                    End If
                Case "sinhintegral"
                    If n = 1 Then
                        MathCalculate(arry(0), ModuleFun2.APIFunType_E.SinhIntegral_E)
                    Else
                        DispContant("SinhIntegral只接受1个参数.", False)
                    End If
                Case "svdvalue"
                    If n = 1 Then
                        OneVarFun1(arry(0), 1)
                    Else
                        DispContant("SvdValue只接受1个参数", False)
                    End If
                Case "sqrtm"
                    Select Case n
                        Case 1
                            ' Codes 32 (sqrtm), 15 (sudoku), 26 (schur) and 54 (superspherefit)
                            ' follow the same one-argument pattern.
                            OneVarFun1(arry(0), 32)
                        Case Else
                            DispContant("Sqrtm只接受1个参数", False)
                    End Select
                Case "sudoku"
                    Select Case n
                        Case 1
                            OneVarFun1(arry(0), 15)
                        Case Else
                            DispContant("Sudoku只接受1个参数", False)
                    End Select
                Case "sort"
                    ' sort and save pass the whole array without a count check.
                    SortNumber(arry)
                Case "save"
                    SaveData(arry)
                Case "schur"
                    If n = 1 Then
                        OneVarFun1(arry(0), 26)
                    Else
                        DispContant("Schur只接受1个参数", False)
                    End If
                Case "superspherefit"
                    If n = 1 Then
                        OneVarFun1(arry(0), 54)
                    Else
                        DispContant("SuperSphereFit只接受1个参数", False)
                    End If
                Case "savetobin"
                    If n > 1 Then
                        ' At least two arguments are required; savepointtoply below applies the
                        ' same rule.
                        SaveToBin(arry)
                    Else
                        DispContant("SaveToBin参数个数不能小于2", False)
                    End If
                Case "savepointtoply"
                    If n > 1 Then
                        SavePointToPly(arry)
                    Else
                        DispContant("SavePointToPly参数个数不能小于2", False)
                    End If
                Case "setdatabyindex"
                    Select Case n
                        Case 3
                            ' The fourth parameter defaults to the empty string.
                            SetValueByIndex(arry(0), arry(1), arry(2), "", Names(0))
                        Case 4
                            SetValueByIndex(arry(0), arry(1), arry(2), arry(3), Names(0))
                        Case Else
                            DispContant("SetDataByIndex只接受3-4个参数", False)
                    End Select
                Case "simulationfem2d"
                    Select Case n
                        Case 3
                            ' The fourth and fifth parameters default to "0" and "1".
                            SimulationFEM2D(arry(0), arry(1), arry(2), "0", "1")
                        Case 4
                            SimulationFEM2D(arry(0), arry(1), arry(2), arry(3), "1")
                        Case 5
                            SimulationFEM2D(arry(0), arry(1), arry(2), arry(3), arry(4))
                        Case Else
                            DispContant("SimulationFEM2D只接受3-5个参数", False)
                    End Select
                Case "setdatabycondition"
                    If n = 4 Then
                        ' Exactly four arguments are required, and Names(0) is appended.
                        SetDataByCondition(arry(0), arry(1), arry(2), arry(3), Names(0))
                    Else
                        DispContant("SetDataByCondition只接受4个参数", False)
                    End If
                Case "setobjproperty"
                    If n = 3 Then
                        ' The three arguments go to GetObjProperty with True as its last argument.
                        GetObjProperty(arry(0), arry(1), arry(2), True)
                    Else
                        DispContant("SetObjProperty只接受2个参数", False)
                    End If
                Case "setobjshow"
                    If n = 1 Then
                        SetObjShow(arry(0))
                    Else
                        DispContant("SetObjShow只接受1个参数", False)
                    End If
                Case "setobjfocus"
                    If n = 1 Then
                        SetObjFocus(arry(0))
                    Else
                        DispContant("SetObjFocus只接受1个参数", False)
                    End If
                Case "setnofreevar"
                    ' arry(0) is read without any count check.
                    SetNoFreeVar(arry(0))
                Case "sigmoidfitga"
                    Select Case n
                        Case 2
                            ' Defaults fill from the right: "0", "10", "-10", "3000", "1e-16" and
                            ' "200" for the third to eighth parameters. Example: n = 4 keeps
                            ' arry(2) and arry(3) and defaults the fifth to eighth parameters.
                            nlinFitSigmoid(arry(0), arry(1), "0", "10", "-10", "3000", "1e-16", "200")
                        Case 3
                            nlinFitSigmoid(arry(0), arry(1), arry(2), "10", "-10", "3000", "1e-16", "200")
                        Case 4
                            nlinFitSigmoid(arry(0), arry(1), arry(2), arry(3), "-10", "3000", "1e-16", "200")
                        Case 5
                            nlinFitSigmoid(arry(0), arry(1), arry(2), arry(3), arry(4), "3000", "1e-16", "200")
                        Case 6
                            nlinFitSigmoid(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "1e-16", "200")
                        Case 7
                            nlinFitSigmoid(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "200")
                        Case 8
                            nlinFitSigmoid(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7))
                        Case Else
                            DispContant("SigmoidFitGA只接受2-8个参数", False)
                    End Select
                Case "setdatabyrange"
                    Select Case n
                        Case 1
                            ' The defaults are "0", "0" and "inf" for the second to fourth
                            ' parameters.
                            SetDataByRange(arry(0), "0", "0", "inf", Names(0))
                        Case 2
                            SetDataByRange(arry(0), arry(1), "0", "inf", Names(0))
                        Case 3
                            SetDataByRange(arry(0), arry(1), arry(2), "inf", Names(0))
                        Case 4
                            SetDataByRange(arry(0), arry(1), arry(2), arry(3), Names(0))
                        Case Else
                            DispContant("SetDataByRange只接受1-4个参数", False)

                    End Select
                Case "sendemail"
                    Select Case n
                        Case 5
                            ' The sixth to ninth parameters default to the empty string, the tenth
                            ' to "1" and the eleventh to the empty string; five to eleven
                            ' arguments are accepted.
                            SendEmail(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "", "", "1", "")
                        Case 6
                            SendEmail(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "", "", "1", "")
                        Case 7
                            SendEmail(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "", "1", "")
                        Case 8
                            SendEmail(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "", "1", "")
                        Case 9
                            SendEmail(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "1", "")
                        Case 10
                            SendEmail(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "")
                        Case 11
                            SendEmail(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10))
                        Case Else
                            DispContant("SendEmail只接受5-11个参数", False)
                    End Select
                Case "smoothgrid"
                    Select Case n
                        Case 1
                            ' The second parameter defaults to "1", and the third is always 0.
                            SmoothGrid(arry(0), "1", 0)
                        Case 2
                            SmoothGrid(arry(0), arry(1), 0)
                        Case Else
                            DispContant("SmoothGrid只接受1-2个参数", False)
                    End Select
                Case "size"
                    If n = 1 Then
                        ' The command named size is routed to SymLength.
                        SymLength(arry(0))
                    Else
                        DispContant("Size只接收1个参数.", False)
                    End If
                Case "setdatatoclipboard"
                    ' The whole array is forwarded without a count check.
                    SymToClipboard(arry)
                Case "setvarmap"
                    If n = 2 Then
                        SetVarMap(arry(0), arry(1))
                    Else
                        DispContant("SetVarMap只接收2个参数.", False)
                    End If
                Case "seq"
                    Select Case n
                        Case 2
                            ' The third parameter defaults to "10". The fifth parameter is Nothing
                            ' for two or three arguments and "1" for four.
                            sequence(arry(0), arry(1), "10", Names(0), Nothing)
                        Case 3
                            sequence(arry(0), arry(1), arry(2), Names(0), Nothing)
                        Case 4
                            sequence(arry(0), arry(1), arry(2), Names(0), "1")
                        Case Else
                            DispContant("seq只接受2-4个参数", False)
                    End Select
                Case "studisp"
                    If n = 2 Then
                        ' The arguments are reordered: arry(1) becomes the first parameter and
                        ' arry(0) the third, with "1" in between and code 7.
                        Beta(arry(1), "1", arry(0), Names(0), 7)
                    Else
                        DispContant("studisp只接受2个参数", False)
                    End If
                Case "seqf"
                    Select Case n
                        Case 2
                            ' The first two arguments are swapped, and the third parameter
                            ' defaults to "10".
                            sequence2(arry(1), arry(0), "10", Names(0))
                        Case 3
                            sequence2(arry(1), arry(0), arry(2), Names(0))
                        Case Else
                            DispContant("seqf只接受2-3个参数", False)
                    End Select
                Case "studis"
                    If n = 2 Then
                        ' This uses ModuleFun.CalFunType_E, not the ModuleFun2 enums used
                        ' elsewhere here.
                        distributionFun(arry(0), arry(1), ModuleFun.CalFunType_E.Studis_E)
                    Else
                        DispContant("Studis只接受2个参数", False)
                    End If
                Case "selectfile"
                    If n = 1 Then
                        ' selectfile and setcurrentdirectory share API_Function with codes 64 and
                        ' 1.
                        API_Function(arry(0), 64)
                    Else
                        DispContant("SelectFile函数只接收1个参数", False)
                    End If
                Case "struveh"
                    If n = 2 Then
                        TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.StruveH_E)
                    Else
                        DispContant("StruveH只接受2个参数", False)
                    End If
                Case "struvel"
                    If n = 2 Then
                        TwoParamFun(arry(0), arry(1), ModuleFun2.APIFunType_E.StruveL_E)
                    Else
                        DispContant("StruveH只接受2个参数", False)
                    End If
                Case "stringtoascii"
                    If n = 1 Then
                        ' The third argument is the constant -1.
                        StringToASCII(arry(0), Names(0), -1)
                    Else
                        DispContant("StringToASCII只接收1个参数", False)
                    End If
                Case "sumadd"
                    If n = 1 Then
                        ' sumadd and sumsub pass arry(0) as both of the first two parameters and
                        ' differ only in the code, 3 or 4.
                        Test(arry(0), arry(0), 3, Names(0))
                    Else
                        DispContant("SumAdd只接受1个参数", False)
                    End If
                Case "sumaddcol"
                    If n = 1 Then
                        SumAddCol(arry(0))
                    Else
                        DispContant("SumAddCol只接受1个参数", False)
                    End If
                Case "sumsub"
                    If n = 1 Then
                        Test(arry(0), arry(0), 4, Names(0))
                    Else
                        DispContant("SumSub只接受1个参数", False)
                    End If
                Case "sumbyrange"
                    Select Case n
                        Case 1
                            ' One to four arguments are accepted, and missing trailing parameters
                            ' are empty strings.
                            SumByRange(arry(0), "", "", "")
                        Case 2
                            SumByRange(arry(0), arry(1), "", "")
                        Case 3
                            SumByRange(arry(0), arry(1), arry(2), "")
                        Case 4
                            SumByRange(arry(0), arry(1), arry(2), arry(3))
                        Case Else
                            DispContant("SumByRange只接受1-4个参数", False)
                    End Select
                Case "setcurrentdirectory"
                    If n = 1 Then
                        API_Function(arry(0), 1)
                    Else
                        DispContant("SetCurrentDirectory只接受1个参数", False)
                    End If
                Case "setobjposition"
                    If n = 2 Then
                        ' The object-setting commands forward the key event e with their
                        ' arguments.
                        SetObjPosition(arry(0), arry(1), e)
                    Else
                        DispContant("SetObjPosition只接受2个参数", False)
                    End If
                Case "setobjsize"
                    If n = 2 Then
                        SetObjSize(arry(0), arry(1), e)
                    Else
                        DispContant("SetObjSize只接受2个参数", False)
                    End If
                Case "setobjtext"
                    If n = 2 Then
                        SetObjText(arry(0), arry(1), e)
                    Else
                        DispContant("SetObjText只接受2个参数", False)
                    End If
                Case "setobjvisible"
                    If n = 1 Then
                        ' The second parameter defaults to "1".
                        SetObjVisible(arry(0), "1", e)
                    ElseIf n = 2 Then
                        SetObjVisible(arry(0), arry(1), e)
                    Else
                        DispContant("SetObjVisible只接受1-2个参数", False)
                    End If
                Case "setobjfont"
                    If n = 2 Then
                        SetObjFont(arry(0), arry(1), "", e)
                    ElseIf n = 3 Then
                        SetObjFont(arry(0), arry(1), arry(2), e)
                    Else
                        DispContant("SetObjFont只接受2-3个参数", False)
                    End If
                Case "setobjclickevent"
                    If n = 1 Then
                        ' Click and key-down events share ObjEvent with codes 0 and 1. Only the
                        ' click form allows omitting the second argument, which then becomes the
                        ' empty string.
                        ObjEvent(arry(0), "", 0, e)
                    ElseIf n = 2 Then
                        ObjEvent(arry(0), arry(1), 0, e)
                    Else
                        DispContant("SetObjClickEvent只接受1-2个参数", False)
                    End If
                Case "setobjkeydownevent"
                    If n = 2 Then
                        ObjEvent(arry(0), arry(1), 1, e)
                    Else
                        DispContant("SetObjKeyDownEvent只接受2个参数", False)
                    End If
                Case "setobjforecolor"
                    If n = 1 Then
                        ' With one argument the color parameter is the literal "-16777216".
                        SetObjForeColor(arry(0), "-16777216", e)
                    ElseIf n = 2 Then
                        SetObjForeColor(arry(0), arry(1), e)
                    Else
                        DispContant("SetObjForeColor只接受1-2个参数", False)
                    End If
                Case "setobjbackcolor"
                    If n = 2 Then
                        SetObjBackColor(arry(0), arry(1))
                    Else
                        DispContant("SetObjBackColor只接受2个参数", False)
                    End If
                Case "setobjbackgroundimage"
                    If n = 2 Then
                        SetObjBackgroundImage(arry(0), arry(1))
                    Else
                        DispContant("SetObjBackgroundImage只接受2个参数", False)
                    End If
                Case "setobjdock"
                    If n = 2 Then
                        SetObjDock(arry(0), arry(1))
                    Else
                        DispContant("SetObjDock只接受2个参数", False)
                    End If
                Case "setobjmenustrip"
                    If n = 2 Then
                        SetObjMenuStrip(arry(0), arry(1))
                    Else
                        DispContant("SetObjMenuStrip只接受2个参数", False)
                    End If
                Case "setobjanchor"
                    If n = 2 Then
                        SetObjAnchor(arry(0), arry(1))
                    Else
                        DispContant("SetObjAnchor只接受2个参数", False)
                    End If
                Case "setobjtopmost"
                    If n = 1 Then
                        ' A missing second argument is passed as the empty string.
                        SetObjTopMost(arry(0), "")
                    ElseIf n = 2 Then
                        SetObjTopMost(arry(0), arry(1))
                    Else
                        DispContant("SetObjTopMost只接受1-2个参数", False)
                    End If
                Case "setobjtofront"
                    If n = 1 Then
                        SetObjToFront(arry(0))
                    Else
                        DispContant("SetObjToFront只接受1个参数", False)
                    End If
                Case "sortrow4"
                    If n = 1 Then
                        SortRow4(arry(0))
                    Else
                        DispContant("SortRow4只接受1个参数", False)
                    End If
                Case "setplotlinecolor"
                    If n = 3 Then
                        ' setplotlinecolor and setplotlinewidth share SetPlotFun. The user's third
                        ' argument goes to the third parameter for color and to the fourth for
                        ' width, and the other is the empty string.
                        SetPlotFun(arry(0), arry(1), arry(2), "")
                    Else
                        DispContant("SetPlotLineColor只接受3个参数", False)
                    End If
                Case "setplotlinewidth"
                    If n = 3 Then
                        SetPlotFun(arry(0), arry(1), "", arry(2))
                    Else
                        DispContant("SetPlotLineWidth只接受3个参数", False)
                    End If
                Case Else
                    ' This is the last fallback: a name that reached the final group but matched
                    ' no label sets IsRun for the caller.
                    IsRun = True
            End Select
        End If
    End Sub
End Class
