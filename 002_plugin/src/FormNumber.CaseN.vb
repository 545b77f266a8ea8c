' Maps one command name and its argument strings onto a call to a handler method on the form. The
' name is first narrowed by its prefix ("nlinf", "nlins", "nlinp", "nor", "net"), with everything
' else falling to a last group, and then matched exactly against lowercase literals. For most
' commands, the argument count n picks a call in which the supplied strings fill the leading
' parameters and fixed string literals fill the rest, so one handler serves every accepted count.
' A count outside a command's range shows a message through DispContant with False. A name that no
' branch knows sets IsRun to True. Many handlers also take Names(0) as a trailing argument.
Partial Public Class FormNumber
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reads arry(0) through arry(n-1) for the chosen case, so arry must hold at least n entries.
	''' Every parameter is ByRef, but the only one written here is IsRun, and it is only ever set to
	''' True. A recognised name with a bad count shows a message and leaves IsRun untouched. e is
	''' forwarded only to the nlinfitautomatch and nlinoptimization handlers.
	''' </summary>
	Private Sub Case_n(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As KeyEventArgs)
		' The prefix tests run in this order, and each name goes to the first group it matches.
		' For example, "nlinoptimization" begins with "nlino", so it misses all three nlin groups
		' and lands in the final Else. "not" and "null" miss "nor" and "net" and also end up
		' there.
		If comment.StartsWith("nlinf") Then
			Select Case comment
				' NLinFitPSO3 takes seventeen strings, then a Boolean, then an integer mode, then
				' Names(0). This command uses mode 1, and nlinfit4 is the same table with mode 2.
				' With n=5, positions six to seventeen receive "", "100", "3000", "1e-16", "2.05",
				' "2", "1", "", "10", "-10", "10000" and "-10000". Each higher count replaces the
				' next default with the user's string, up to n=9.
				Case "nlinfit2"
					Select Case n
						Case 5
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), "", "100", "3000", "1e-16", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 1, Names(0))
						Case 6
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "100", "3000", "1e-16", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 1, Names(0))

						Case 7
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "3000", "1e-16", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 1, Names(0))
						Case 8
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e-16", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 1, Names(0))
						Case 9
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 1, Names(0))
						Case 10
							' From ten arguments on, the fill is no longer positional. The tenth
							' string, arry(9), goes to position sixteen in place of "10000", and
							' position thirteen changes from "" to "1". Positions ten to fifteen
							' keep their defaults.
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2.05", "2", "1", "1", "10", "-10", arry(9), "-10000", False, 1, Names(0))
						Case 11
							' The eleventh string goes to position seventeen in place of "-10000".
							' Position eleven also changes from "2" to "2.05", so the two
							' coefficient-like slots in positions ten and eleven both become
							' "2.05".
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2.05", "2.05", "1", "1", "10", "-10", arry(9), arry(10), False, 1, Names(0))
						Case 12
							' At n=12 the Boolean becomes True, but arry(11) itself is not passed.
							' Only the presence of a twelfth argument matters, not its text.
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2.05", "2.05", "1", "1", "10", "-10", arry(9), arry(10), True, 1, Names(0))

						Case Else
							DispContant("nlinFit2函数只接受5-12个参数", False)
					End Select
				' This case matches the nlinfit2 table argument for argument. The only difference
				' is mode 2 instead of 1 in the second-to-last position.
				Case "nlinfit4"
					Select Case n
						Case 5
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), "", "100", "3000", "1e-16", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 2, Names(0))
						Case 6
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "100", "3000", "1e-16", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 2, Names(0))

						Case 7
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "3000", "1e-16", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 2, Names(0))
						Case 8
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e-16", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 2, Names(0))
						Case 9
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 2, Names(0))
						Case 10
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2.05", "2", "1", "1", "10", "-10", arry(9), "-10000", False, 2, Names(0))
						Case 11
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2.05", "2.05", "1", "1", "10", "-10", arry(9), arry(10), False, 2, Names(0))
						Case 12
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2.05", "2.05", "1", "1", "10", "-10", arry(9), arry(10), True, 2, Names(0))
						Case Else
							DispContant("nlinFit4函数只接受5-12个参数", False)
					End Select
				' NLinFitInt takes twelve strings, a Boolean and mode 0. Arguments fill positions
				' in order. The defaults after the fifth are "", "100", "3000", "1e-16", "1000",
				' "-1000" and "0", so n=9 leaves only the last three as defaults.
				Case "nlinfitint"
					Select Case n
						Case 5
							NLinFitInt(arry(0), arry(1), arry(2), arry(3), arry(4), "", "100", "3000", "1e-16", "1000", "-1000", "0", False, 0)
						Case 6
							NLinFitInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "100", "3000", "1e-16", "1000", "-1000", "0", False, 0)
						Case 7
							NLinFitInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "3000", "1e-16", "1000", "-1000", "0", False, 0)
						Case 8
							NLinFitInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e-16", "1000", "-1000", "0", False, 0)

						Case 9
							NLinFitInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "1000", "-1000", "0", False, 0)
						Case 10
							NLinFitInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "-1000", "0", False, 0)
						Case 11
							NLinFitInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "0", False, 0)
						Case 12
							NLinFitInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), False, 0)
						Case 13
							' As with the other flag-taking commands, a thirteenth argument
							' switches the Boolean to True, while arry(12) is not handed on.
							NLinFitInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), True, 0)
						Case Else
							DispContant("nlinFitInt函数只接受5-13个参数", False)
					End Select
				' This command uses NLinFitPSO3 with mode 4 and needs one fewer argument. Position
				' four is always "", and the user's fourth string goes to position five. Position
				' nine defaults to "1" here, where the other PSO3 fits use "1e-16".
				Case "nlinfitmin"
					Select Case n
						Case 4
							' Worked example with n=4: the call receives (a0, a1, a2, "", a3, "",
							' "100", "3000", "1", ...). The user's fourth value lands in the fifth
							' slot, and the sixth slot is empty.
							NLinFitPSO3(arry(0), arry(1), arry(2), "", arry(3), "", "100", "3000", "1", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 4, Names(0))
						Case 5
							NLinFitPSO3(arry(0), arry(1), arry(2), "", arry(3), arry(4), "100", "3000", "1", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 4, Names(0))
						Case 6
							NLinFitPSO3(arry(0), arry(1), arry(2), "", arry(3), arry(4), arry(5), "3000", "1", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 4, Names(0))
						Case 7
							NLinFitPSO3(arry(0), arry(1), arry(2), "", arry(3), arry(4), arry(5), arry(6), "1", "2.05", "2", "1", "", "10", "-10", "10000", "-10000", False, 4, Names(0))
						Case 8
							' Eight arguments put arry(7) at position sixteen and turn position
							' thirteen into "1". This mirrors what nlinfit2 does with its tenth
							' argument, shifted down by two because nlinfitmin's user arguments
							' map to earlier positions.
							NLinFitPSO3(arry(0), arry(1), arry(2), "", arry(3), arry(4), arry(5), arry(6), "1", "2.05", "2", "1", "1", "10", "-10", arry(7), "-10000", False, 4, Names(0))
						Case 9
							NLinFitPSO3(arry(0), arry(1), arry(2), "", arry(3), arry(4), arry(5), arry(6), "1", "2.05", "2", "1", "1", "10", "-10", arry(7), arry(8), False, 4, Names(0))
						Case 10
							' Ten arguments set the Boolean to True without passing arry(9).
							' arry(8) fills position seventeen, as it does at n=9.
							NLinFitPSO3(arry(0), arry(1), arry(2), "", arry(3), arry(4), arry(5), arry(6), "1", "2.05", "2", "1", "1", "10", "-10", arry(7), arry(8), True, 4, Names(0))
						Case Else
							DispContant("nlinFitMin函数只接受4-10个参数", False)
					End Select
				' NLinFitDE takes twelve strings plus Names(0) and fills them strictly in order.
				' The sixth position defaults to "100000", which appears only when exactly five
				' arguments are given. After that come "100", "3000", "1e-16", "2", "10000" and
				' "-10000".
				Case "nlinfitde"
					Select Case n
						Case 5
							NLinFitDE(arry(0), arry(1), arry(2), arry(3), arry(4), "100000", "100", "3000", "1e-16", "2", "10000", "-10000", Names(0))
						Case 6
							NLinFitDE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "100", "3000", "1e-16", "2", "10000", "-10000", Names(0))
						Case 7
							NLinFitDE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "3000", "1e-16", "2", "10000", "-10000", Names(0))
						Case 8
							NLinFitDE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e-16", "2", "10000", "-10000", Names(0))
						Case 9
							NLinFitDE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2", "10000", "-10000", Names(0))
						Case 10
							NLinFitDE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "10000", "-10000", Names(0))
						Case 11
							NLinFitDE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "-10000", Names(0))
						Case 12
							NLinFitDE(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), Names(0))
						Case Else
							DispContant("nlinFitDE函数只接受5-12个参数", False)
					End Select
				' NLinFitPSO takes seventeen strings, Names(0) and a trailing Boolean, which is
				' False here and True for nlinfitpso2. Position eleven is always "2" in this
				' command, so every user string from arry(10) onward shifts one slot to the right.
				' For example, arry(10) goes to position twelve.
				Case "nlinfitpso"
					Select Case n
						' The maximum of sixteen arguments therefore reaches position seventeen:
						' arry(15) lands there, while position eleven keeps the fixed "2".
						Case 16
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "2", arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), Names(0), False)
						Case 15
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "2", arry(10), arry(11), arry(12), arry(13), arry(14), "", Names(0), False)
						Case 14
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "2", arry(10), arry(11), arry(12), arry(13), "200", "", Names(0), False)
						Case 13
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "2", arry(10), arry(11), arry(12), "1E-14", "200", "", Names(0), False)
						Case 12
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "2", arry(10), arry(11), "3000", "1E-14", "200", "", Names(0), False)
						Case 11
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "2", arry(10), "", "3000", "1E-14", "200", "", Names(0), False)
						Case 10
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "2", "2", "", "3000", "1E-14", "200", "", Names(0), False)
						Case 9
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), False)
						Case 8
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1", "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), False)
						Case 7
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "0", "1", "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), False)
						Case 6
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "10", "-10", "1", "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), False)
						Case 5
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), "", "10", "-10", "1", "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), False)
						Case Else
							DispContant("nlinFitPSO函数只接受5-16个参数", False)
					End Select
				' This is the same handler with the Boolean True. Position eleven is taken from
				' arry(10) instead of being fixed, so arguments map one-to-one onto positions and
				' up to seventeen are accepted. At n=11 and below, the defaults match nlinfitpso's
				' except that position eleven gets "2".
				Case "nlinfitpso2"
					Select Case n
						Case 17
							' Seventeen arguments fill every string position of NLinFitPSO.
							' Nothing is defaulted except the trailing Names(0) and True.
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), arry(16), Names(0), True)
						Case 16
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), "", Names(0), True)
						Case 15
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), "200", "", Names(0), True)
						Case 14
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), "1E-14", "200", "", Names(0), True)
						Case 13
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), "3000", "1E-14", "200", "", Names(0), True)
						Case 12
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), "", "3000", "1E-14", "200", "", Names(0), True)
						Case 11
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "2", "", "3000", "1E-14", "200", "", Names(0), True)
						Case 10
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "2", "2", "", "3000", "1E-14", "200", "", Names(0), True)
						Case 9
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), True)
						Case 8
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1", "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), True)
						Case 7
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "0", "1", "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), True)
						Case 6
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "10", "-10", "1", "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), True)
						Case 5
							NLinFitPSO(arry(0), arry(1), arry(2), arry(3), arry(4), "", "10", "-10", "1", "0.4", "2", "2", "", "3000", "1E-14", "200", "", Names(0), True)
						Case Else
							DispContant("nlinFitPSO2函数只接受5-17个参数", False)
					End Select

				' This uses NLinFitPSO3 with mode 0 and fills positions strictly in order, unlike
				' nlinfit2. The defaults at positions ten and eleven are both "2", where nlinfit2
				' and nlinfit4 use "2.05" for position ten.
				Case "nlinfitpso3"
					Select Case n
						Case 5
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), "", "100", "3000", "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", False, 0, Names(0))
						Case 6
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "100", "3000", "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", False, 0, Names(0))
						Case 7
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "3000", "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", False, 0, Names(0))
						Case 8
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", False, 0, Names(0))
						Case 9
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "2", "2", "1", "", "10", "-10", "10000", "-10000", False, 0, Names(0))
						Case 10
							' Here arry(9) fills position ten directly. The same arry(9) goes to
							' position sixteen under nlinfit2, so the same argument list means
							' different things for the two commands.
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "2", "1", "", "10", "-10", "10000", "-10000", False, 0, Names(0))
						Case 11
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "1", "", "10", "-10", "10000", "-10000", False, 0, Names(0))
						Case 12
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), "", "10", "-10", "10000", "-10000", False, 0, Names(0))
						Case 13
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), "10", "-10", "10000", "-10000", False, 0, Names(0))
						Case 14
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), "-10", "10000", "-10000", False, 0, Names(0))
						Case 15
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), "10000", "-10000", False, 0, Names(0))
						Case 16
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), "-10000", False, 0, Names(0))
						Case 17
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), arry(16), False, 0, Names(0))
						Case 18
							' Eighteen arguments set the Boolean to True. The first seventeen fill
							' every string position, and arry(17) is not passed on.
							NLinFitPSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), arry(16), True, 0, Names(0))
						Case Else
							DispContant("nlinFitPSO3函数只接受5-18个参数", False)
					End Select
				' NLinFitGA takes sixteen strings and Names(0), filled in order. Below sixteen
				' arguments, the missing tail comes from "", "0.9", "0.2", "100", "0", "10000",
				' "-10000", "200", "4000", "1E-15" and "", counted from position six. For example,
				' n=10 leaves positions eleven to sixteen at "-10000" through "".
				Case "nlinfitga"
					Select Case n
						Case 16
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), Names(0))
						Case 15
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), "", Names(0))
						Case 14
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), "1E-15", "", Names(0))
						Case 13
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), "4000", "1E-15", "", Names(0))
						Case 12
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), "200", "4000", "1E-15", "", Names(0))
						Case 11
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 10
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 9
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 8
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "100", "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 7
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "0.2", "100", "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 6
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "0.9", "0.2", "100", "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 5
							NLinFitGA(arry(0), arry(1), arry(2), arry(3), arry(4), "", "0.9", "0.2", "100", "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case Else
							DispContant("nlinFitGA函数只接受5-16个参数", False)
					End Select
				' NLinFit takes eight strings. Any position beyond the supplied count receives "",
				' so the handler itself decides what an empty string means.
				Case "nlinfit"
					Select Case n
						Case 4
							NLinFit(arry(0), arry(1), arry(2), arry(3), "", "", "", "")
						Case 5
							NLinFit(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "")
						Case 6
							NLinFit(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "")
						Case 7
							NLinFit(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "")
						Case 8
							NLinFit(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7))
						Case Else
							DispContant("nlinFit只接受4-8个参数", False)
					End Select
				' This is one of the two commands that forward the key event e. When only two
				' arguments are given, the third defaults to "3".
				Case "nlinfitautomatch"
					Select Case n
						Case 2
							NLinFitAutoMatch(arry(0), arry(1), "3", e)
						Case 3
							NLinFitAutoMatch(arry(0), arry(1), arry(2), e)
						Case Else
							DispContant("nlinFitAutoMatch只接受2-3个参数", False)
					End Select
				' NLinFitLM takes nine strings and Names(0). The defaults from position five on
				' are "", "0", "5000", "1e-12" and "2.5". For example, n=6 passes a0 through a5,
				' then "5000", "1e-12" and "2.5".
				Case "nlinfitlm"
					Select Case n
						Case 9
							NLinFitLM(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), Names(0))
						Case 8
							NLinFitLM(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "2.5", Names(0))
						Case 7
							NLinFitLM(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "1e-12", "2.5", Names(0))
						Case 6
							NLinFitLM(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "5000", "1e-12", "2.5", Names(0))
						Case 5
							NLinFitLM(arry(0), arry(1), arry(2), arry(3), arry(4), "0", "5000", "1e-12", "2.5", Names(0))
						Case 4
							NLinFitLM(arry(0), arry(1), arry(2), arry(3), "", "0", "5000", "1e-12", "2.5", Names(0))
						Case Else
							DispContant("nlinFitLM只接受4-9个参数", False)
					End Select

				' Both plural fit commands hand the whole arry to NLinFitPlural with no
				' per-position mapping. The only check is that n lies between 5 and 11. The
				' integer picks the variant: 0 for the GA name and 1 for the PSO name.
				Case "nlinfitpluralga"
					If n >= 5 And n <= 11 Then
						NLinFitPlural(arry, 0)
					Else
						DispContant("nlinFitPluralGA只接受5-11个参数", False)
					End If

				Case "nlinfitpluralpso"
					If n >= 5 And n <= 11 Then
						NLinFitPlural(arry, 1)
					Else
						DispContant("nlinFitPluralPSO只接受5-11个参数", False)
					End If

				' NLinTool takes nineteen strings. Every position after the supplied ones is "",
				' so counts from four through nineteen each pass their arguments in order.
				Case "nlinfittool"
					Select Case n
						Case 4
							NLinTool(arry(0), arry(1), arry(2), arry(3), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
						Case 5
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "", "", "", "", "", "", "", "", "", "", "", "")
						Case 6
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "", "", "", "", "", "", "", "", "", "", "", "")
						Case 7
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "", "", "", "", "", "", "", "", "", "", "")
						Case 8
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "", "", "", "", "", "", "", "", "", "", "")
						Case 9
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", "", "", "", "", "", "", "", "", "")
						Case 10
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "", "", "", "", "", "", "", "", "")
						Case 11
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "", "", "", "", "", "", "", "")
						Case 12
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), "", "", "", "", "", "", "")
						Case 13
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), "", "", "", "", "", "")
						Case 14
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), "", "", "", "", "")
						Case 15
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), "", "", "", "")
						Case 16
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), "", "", "")
						Case 17
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), arry(16), "", "")
						Case 18
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), arry(16), arry(17), "")
						Case 19
							NLinTool(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), arry(14), arry(15), arry(16), arry(17), arry(18))
						Case Else
							DispContant("nlinFitTool只接受5-19个参数", False)
					End Select

				' An unrecognised "nlinf…" name is not an error here. Setting IsRun to True is the
				' only signal this method gives that the command was not handled.
				Case Else
					IsRun = True
			End Select
		ElseIf comment.StartsWith("nlins") Then
			Select Case comment
				' NLinSolvePSO takes fourteen strings, Names(0) and a Boolean, which is False here
				' and True for nlinsolvepso2. Position eight is fixed at "2.05", so user strings
				' from arry(7) on are shifted one slot to the right.
				Case "nlinsolvepso"
					Select Case n
						Case 13
							' With thirteen arguments, arry(7) through arry(12) land in positions
							' nine to fourteen, which fills the whole call. Smaller counts take
							' defaults from the end: "" at fourteen, "200" at thirteen, "1E-14" at
							' twelve, and so on.
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "2.05", arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), Names(0), False)
						Case 12
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "2.05", arry(7), arry(8), arry(9), arry(10), arry(11), "", Names(0), False)
						Case 11
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "2.05", arry(7), arry(8), arry(9), arry(10), "200", "", Names(0), False)
						Case 10
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "2.05", arry(7), arry(8), arry(9), "1E-14", "200", "", Names(0), False)
						Case 9
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "2.05", arry(7), arry(8), "10000", "1E-14", "200", "", Names(0), False)
						Case 8
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "2.05", arry(7), "", "10000", "1E-14", "200", "", Names(0), False)
						Case 7
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "2.05", "2.05", "", "10000", "1E-14", "200", "", Names(0), False)
						Case 6
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "0.4", "2.05", "2.05", "", "10000", "1E-14", "200", "", Names(0), False)
						Case 5
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), "1", "0.4", "2.05", "2.05", "", "10000", "1E-14", "200", "", Names(0), False)
						Case 4
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), "0", "1", "0.4", "2.05", "2.05", "", "10000", "1E-14", "200", "", Names(0), False)
						Case 3
							NLinSolvePSO(arry(0), arry(1), arry(2), "10", "-10", "1", "0.4", "2.05", "2.05", "", "10000", "1E-14", "200", "", Names(0), False)
						Case 2
							NLinSolvePSO(arry(0), arry(1), "", "10", "-10", "1", "0.4", "2.05", "2.05", "", "10000", "1E-14", "200", "", Names(0), False)
						Case Else
							DispContant("nlinSolvePSO函数只接受2-13个参数", False)
					End Select
				' nlinOpt receives twenty-five arguments with mode 1, and the user's values are
				' placed out of order. arry(1) goes to position two, arry(2) to arry(4) go to
				' positions four to six, and arry(0) goes to position twenty-three. All other
				' slots are "".
				Case "nlinsolve"
					Select Case n
						Case 2
							nlinOpt("", arry(1), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", arry(0), "", 1)
						Case 3
							nlinOpt("", arry(1), "", arry(2), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", arry(0), "", 1)
						Case 4
							nlinOpt("", arry(1), "", arry(2), arry(3), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", arry(0), "", 1)
						Case 5
							nlinOpt("", arry(1), "", arry(2), arry(3), arry(4), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", arry(0), "", 1)
						Case 6
							' Worked example for n=6: the call is ("", a1, a5, a2, a3, a4, then
							' sixteen empty strings, a0, "", 1). The sixth argument is the only
							' one placed in position three.
							nlinOpt("", arry(1), arry(5), arry(2), arry(3), arry(4), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", arry(0), "", 1)
						Case Else
							DispContant("nlinSolve只接受2-6个参数", False)
					End Select
				' NLinSolvePSO3 takes fourteen strings, an integer mode and Names(0). This command
				' uses mode 4. Counts up to six fill positions one to six in order, and later
				' positions stay at "", "100", "3000", "1e-16", "2", "2", "1", "", "10", "-10",
				' "10000" and "-10000".
				Case "nlinsolve2"
					Select Case n
						Case 2
							NLinSolvePSO3(arry(0), arry(1), "", "100", "3000", "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", 4, Names(0))
						Case 3
							NLinSolvePSO3(arry(0), arry(1), arry(2), "100", "3000", "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", 4, Names(0))
						Case 4
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), "3000", "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", 4, Names(0))
						Case 5
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", 4, Names(0))
						Case 6
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", "10000", "-10000", 4, Names(0))
						Case 7
							' The seventh and eighth arguments skip ahead to positions thirteen
							' and fourteen in place of "10000" and "-10000". Positions seven to
							' twelve keep their defaults.
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", arry(6), "-10000", 4, Names(0))
						Case 8
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", arry(6), arry(7), 4, Names(0))
						Case Else
							DispContant("nlinSolve2只接受2-8个参数", False)
					End Select
				' NLinSolveInt takes nine strings, a Boolean and mode 0, filled in order. The
				' defaults after the second argument are "", "100", "3000", "1e-16", "10000",
				' "-10000" and "0".
				Case "nlinsolveint"
					Select Case n
						Case 2
							NLinSolveInt(arry(0), arry(1), "", "100", "3000", "1e-16", "10000", "-10000", "0", False, 0)
						Case 3
							NLinSolveInt(arry(0), arry(1), arry(2), "100", "3000", "1e-16", "10000", "-10000", "0", False, 0)
						Case 4
							NLinSolveInt(arry(0), arry(1), arry(2), arry(3), "3000", "1e-16", "10000", "-10000", "0", False, 0)
						Case 5
							NLinSolveInt(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-16", "10000", "-10000", "0", False, 0)
						Case 6
							NLinSolveInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "10000", "-10000", "0", False, 0)
						Case 7
							NLinSolveInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "-10000", "0", False, 0)
						Case 8
							NLinSolveInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "0", False, 0)
						Case 9
							NLinSolveInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), False, 0)
						Case 10
							' Ten arguments only switch the Boolean to True. arry(9) is not
							' passed.
							NLinSolveInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), True, 0)
						Case Else
							DispContant("nlinSolveInt只接受2-10个参数", False)
					End Select
				' This has the same argument mapping as nlinsolve2 but uses mode 2. Positions four
				' and six default to "128" and "256", where nlinsolve2 uses "100" and "1e-16".
				Case "nlinsolveminga"
					Select Case n
						Case 2
							NLinSolvePSO3(arry(0), arry(1), "", "128", "3000", "256", "2", "2", "1", "", "10", "-10", "10000", "-10000", 2, Names(0))
						Case 3
							NLinSolvePSO3(arry(0), arry(1), arry(2), "128", "3000", "256", "2", "2", "1", "", "10", "-10", "10000", "-10000", 2, Names(0))
						Case 4
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), "3000", "256", "2", "2", "1", "", "10", "-10", "10000", "-10000", 2, Names(0))
						Case 5
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), "256", "2", "2", "1", "", "10", "-10", "10000", "-10000", 2, Names(0))
						Case 6
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", "10000", "-10000", 2, Names(0))
						Case 7
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", arry(6), "-10000", 2, Names(0))
						Case 8
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", arry(6), arry(7), 2, Names(0))
						Case Else
							DispContant("nlinSolveMinGA只接受2-8个参数", False)
					End Select
				' This matches nlinsolveminga in every literal and in how arguments are placed.
				' Only the mode differs: 3 instead of 2.
				Case "nlinsolveminpso"
					Select Case n
						Case 2
							NLinSolvePSO3(arry(0), arry(1), "", "128", "3000", "256", "2", "2", "1", "", "10", "-10", "10000", "-10000", 3, Names(0))
						Case 3
							NLinSolvePSO3(arry(0), arry(1), arry(2), "128", "3000", "256", "2", "2", "1", "", "10", "-10", "10000", "-10000", 3, Names(0))
						Case 4
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), "3000", "256", "2", "2", "1", "", "10", "-10", "10000", "-10000", 3, Names(0))
						Case 5
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), "256", "2", "2", "1", "", "10", "-10", "10000", "-10000", 3, Names(0))
						Case 6
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", "10000", "-10000", 3, Names(0))
						Case 7
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", arry(6), "-10000", 3, Names(0))
						Case 8
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", arry(6), arry(7), 3, Names(0))
						Case Else
							DispContant("nlinSolveMinPSO只接受2-8个参数", False)
					End Select
				' This uses mode 0 and, unlike nlinsolve2, fills all fourteen string positions
				' strictly in order. The seventh argument therefore lands in position seven here,
				' not thirteen.
				Case "nlinsolvepso3"
					Select Case n
						Case 2
							NLinSolvePSO3(arry(0), arry(1), "", "100", "3000", "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", 0, Names(0))
						Case 3
							NLinSolvePSO3(arry(0), arry(1), arry(2), "100", "3000", "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", 0, Names(0))
						Case 4
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), "3000", "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", 0, Names(0))
						Case 5
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), "1e-16", "2", "2", "1", "", "10", "-10", "10000", "-10000", 0, Names(0))
						Case 6
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2", "2", "1", "", "10", "-10", "10000", "-10000", 0, Names(0))
						Case 7
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "2", "1", "", "10", "-10", "10000", "-10000", 0, Names(0))
						Case 8
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1", "", "10", "-10", "10000", "-10000", 0, Names(0))
						Case 9
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", "10", "-10", "10000", "-10000", 0, Names(0))
						Case 10
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "10", "-10", "10000", "-10000", 0, Names(0))
						Case 11
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "-10", "10000", "-10000", 0, Names(0))
						Case 12
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), "10000", "-10000", 0, Names(0))
						Case 13
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), "-10000", 0, Names(0))
						Case 14
							NLinSolvePSO3(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), 0, Names(0))
						Case Else
							DispContant("nlinSolvePSO3只接受2-14个参数", False)
					End Select
				' This is the same NLinSolvePSO call as nlinsolvepso, but with True and with
				' position eight taken from arry(7). Arguments therefore map one-to-one up to
				' fourteen. The defaults at positions eight and nine are "2" rather than "2.05".
				Case "nlinsolvepso2"
					Select Case n
						Case 14
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), arry(13), Names(0), True)
						Case 13
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), "", Names(0), True)
						Case 12
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), "200", "", Names(0), True)
						Case 11
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "1E-14", "200", "", Names(0), True)
						Case 10
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "10000", "1E-14", "200", "", Names(0), True)
						Case 9
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", "10000", "1E-14", "200", "", Names(0), True)
						Case 8
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "2", "", "10000", "1E-14", "200", "", Names(0), True)
						Case 7
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "2", "2", "", "10000", "1E-14", "200", "", Names(0), True)
						Case 6
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "0.4", "2", "2", "", "10000", "1E-14", "200", "", Names(0), True)
						Case 5
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), arry(4), "1", "0.4", "2", "2", "", "10000", "1E-14", "200", "", Names(0), True)
						Case 4
							NLinSolvePSO(arry(0), arry(1), arry(2), arry(3), "0", "1", "0.4", "2", "2", "", "10000", "1E-14", "200", "", Names(0), True)
						Case 3
							NLinSolvePSO(arry(0), arry(1), arry(2), "10", "-10", "1", "0.4", "2", "2", "", "10000", "1E-14", "200", "", Names(0), True)
						Case 2
							NLinSolvePSO(arry(0), arry(1), "", "10", "-10", "1", "0.4", "2", "2", "", "10000", "1E-14", "200", "", Names(0), True)
						Case Else
							DispContant("nlinSolvePSO2函数只接受2-14个参数", False)
					End Select
				' NLinSolveGA takes thirteen strings and Names(0), filled in order. The tail
				' defaults from position three are "", "0.9", "0.2", "100", "0", "10000",
				' "-10000", "200", "4000", "1E-15" and "".
				Case "nlinsolvega"
					Select Case n
						Case 13
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), arry(12), Names(0))
						Case 12
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), arry(11), "", Names(0))
						Case 11
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), arry(10), "1E-15", "", Names(0))
						Case 10
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), "4000", "1E-15", "", Names(0))
						Case 9
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "200", "4000", "1E-15", "", Names(0))
						Case 8
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 7
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 6
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 5
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), arry(4), "100", "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 4
							NLinSolveGA(arry(0), arry(1), arry(2), arry(3), "0.2", "100", "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 3
							NLinSolveGA(arry(0), arry(1), arry(2), "0.9", "0.2", "100", "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case 2
							NLinSolveGA(arry(0), arry(1), "", "0.9", "0.2", "100", "0", "10000", "-10000", "200", "4000", "1E-15", "", Names(0))
						Case Else
							DispContant("nlinSolveGA函数只接受2-13个参数", False)
					End Select
				' NonlinArryLM takes seven strings, Names(0) and an integer mode. The six commands
				' that use it differ in that mode: -1 here, 0 for lm, 3 for rosenbrock, -2 for
				' lm2, 1 for bfs and 2 for bsm. The defaults from position three are "", "0",
				' "1e-8", "3000" and "1".
				Case "nlinsolvedt4"
					Select Case n
						Case 6
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "1", Names(0), -1)
						Case 5
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), arry(4), "3000", "1", Names(0), -1)
						Case 4
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), "1e-8", "3000", "1", Names(0), -1)
						Case 3
							NonlinArryLM(arry(0), arry(1), arry(2), "0", "1e-8", "3000", "1", Names(0), -1)
						Case 2
							NonlinArryLM(arry(0), arry(1), "", "0", "1e-8", "3000", "1", Names(0), -1)
						Case Else
							DispContant("nlinSolveDT4只接受2-6个参数", False)
					End Select
				Case "nlinsolvelm"
					Select Case n
						Case 6
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "1", Names(0), 0)
						Case 5
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), arry(4), "3000", "1", Names(0), 0)
						Case 4
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), "1e-8", "3000", "1", Names(0), 0)
						Case 3
							NonlinArryLM(arry(0), arry(1), arry(2), "0", "1e-8", "3000", "1", Names(0), 0)
						Case 2
							NonlinArryLM(arry(0), arry(1), "", "0", "1e-8", "3000", "1", Names(0), 0)
						Case Else
							DispContant("nlinSolveLM只接受2-6个参数", False)
					End Select
				' This mode-3 call reorders its inputs. arry(3) always goes to position seven, and
				' arry(4) through arry(6) go to positions four to six. When absent, position four
				' defaults to "-0.1" and position seven to "3.56".
				Case "nlinsolverosenbrock"
					Select Case n
						Case 7
							' Worked example for n=5: the call is (a0, a1, a2, a4, "1e-8", "3000",
							' a3). The fourth user value ends up last among the strings.
							NonlinArryLM(arry(0), arry(1), arry(2), arry(4), arry(5), arry(6), arry(3), Names(0), 3)
						Case 6
							NonlinArryLM(arry(0), arry(1), arry(2), arry(4), arry(5), "3000", arry(3), Names(0), 3)
						Case 5
							NonlinArryLM(arry(0), arry(1), arry(2), arry(4), "1e-8", "3000", arry(3), Names(0), 3)
						Case 4
							NonlinArryLM(arry(0), arry(1), arry(2), "-0.1", "1e-8", "3000", arry(3), Names(0), 3)
						Case 3
							NonlinArryLM(arry(0), arry(1), arry(2), "-0.1", "1e-8", "3000", "3.56", Names(0), 3)
						Case 2
							NonlinArryLM(arry(0), arry(1), "", "-0.1", "1e-8", "3000", "3.56", Names(0), 3)
						Case Else
							DispContant("nlinSolveRosenBrock只接受2-7个参数", False)
					End Select
				' Mode -2. At n=7 the seventh argument fills position seven directly.
				Case "nlinsolvelm2"
					Select Case n
						Case 7
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), Names(0), -2)
						Case 6
							' Position seven receives "2.5" only when exactly six arguments are
							' given. With five or fewer it receives "1", as the other NonlinArryLM
							' commands do.
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "2.5", Names(0), -2)
						Case 5
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), arry(4), "3000", "1", Names(0), -2)
						Case 4
							NonlinArryLM(arry(0), arry(1), arry(2), arry(3), "1e-8", "3000", "1", Names(0), -2)
						Case 3
							NonlinArryLM(arry(0), arry(1), arry(2), "0", "1e-8", "3000", "1", Names(0), -2)
						Case 2
							NonlinArryLM(arry(0), arry(1), "", "0", "1e-8", "3000", "1", Names(0), -2)
						Case Else
							DispContant("nlinSolveLM2只接受2-7个参数", False)
					End Select
				' Position four is fixed at "5" for both the bfs and bsm commands. The user's
				' fourth and fifth strings go to positions five and six, and position seven is
				' always "1".
				Case "nlinsolvebfs"
					Select Case n
						Case 5
							NonlinArryLM(arry(0), arry(1), arry(2), "5", arry(3), arry(4), "1", Names(0), 1)
						Case 4
							NonlinArryLM(arry(0), arry(1), arry(2), "5", arry(3), "3000", "1", Names(0), 1)
						Case 3
							NonlinArryLM(arry(0), arry(1), arry(2), "5", "1e-8", "3000", "1", Names(0), 1)
						Case 2
							NonlinArryLM(arry(0), arry(1), "", "5", "1e-8", "3000", "1", Names(0), 1)
						Case Else
							DispContant("nlinsolveBFS只接受2-5个参数", False)
					End Select
				' This has the same mapping as nlinsolvebfs. Only the trailing mode differs: 2
				' instead of 1.
				Case "nlinsolvebsm"
					Select Case n
						Case 5
							NonlinArryLM(arry(0), arry(1), arry(2), "5", arry(3), arry(4), "1", Names(0), 2)
						Case 4
							NonlinArryLM(arry(0), arry(1), arry(2), "5", arry(3), "3000", "1", Names(0), 2)
						Case 3
							NonlinArryLM(arry(0), arry(1), arry(2), "5", "1e-8", "3000", "1", Names(0), 2)
						Case 2
							NonlinArryLM(arry(0), arry(1), "", "5", "1e-8", "3000", "1", Names(0), 2)
						Case Else
							DispContant("nlinsolveBSM只接受2-5个参数", False)
					End Select
				' The plural solve commands pass the whole arry to NLinSolvePlural after checking
				' that n is between 2 and 8. The integer is 0 for the GA name and 1 for the PSO
				' name.
				Case "nlinsolvepluralga"
					If n >= 2 And n <= 8 Then
						NLinSolvePlural(arry, 0)
					Else
						DispContant("nlinSolvePluralGA只接受2-8个参数", False)
					End If

				Case "nlinsolvepluralpso"
					If n >= 2 And n <= 8 Then
						NLinSolvePlural(arry, 1)
					Else
						DispContant("nlinSolvePluralPSO只接受2-8个参数", False)
					End If
				Case Else
					IsRun = True
			End Select
		ElseIf comment.StartsWith("nlinp") Then
			Select Case comment
				' This is the same nlinOpt entry point as nlinsolve, but with mode 2 and one more
				' leading argument. arry(2) goes to position two, arry(3) to arry(5) to positions
				' four to six, arry(1) to position twenty-three and arry(0) to position
				' twenty-four. Position twenty-two is always "-1e200".
				Case "nlinprog"
					Select Case n
						Case 3
							nlinOpt("", arry(2), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "-1e200", arry(1), arry(0), 2)
						Case 4
							nlinOpt("", arry(2), "", arry(3), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "-1e200", arry(1), arry(0), 2)
						Case 5
							nlinOpt("", arry(2), "", arry(3), arry(4), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "-1e200", arry(1), arry(0), 2)
						Case 6
							nlinOpt("", arry(2), "", arry(3), arry(4), arry(5), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "-1e200", arry(1), arry(0), 2)
						Case 7
							' With seven arguments, arry(6) is placed in position three. This
							' matches how nlinsolve places its sixth argument.
							nlinOpt("", arry(2), arry(6), arry(3), arry(4), arry(5), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "-1e200", arry(1), arry(0), 2)
						Case Else
							DispContant("nLinprog只接受3-7个参数", False)
					End Select
				' NLinProgGA takes nine strings, a Boolean and an integer that is 0 for the GA
				' name and 1 for the PSO name. The defaults from position four are "", "200",
				' "3000", "1000", "-1000" and "1e3".
				Case "nlinprogga"
					Select Case n
						Case 3
							NLinProgGA(arry(0), arry(1), arry(2), "", "200", "3000", "1000", "-1000", "1e3", False, 0)
						Case 4
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), "200", "3000", "1000", "-1000", "1e3", False, 0)
						Case 5
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), "3000", "1000", "-1000", "1e3", False, 0)
						Case 6
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "1000", "-1000", "1e3", False, 0)
						Case 7
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "-1000", "1e3", False, 0)
						Case 8
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e3", False, 0)
						Case 9
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), False, 0)
						Case 10
							' Ten arguments set the Boolean to True, and arry(9) is not forwarded.
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), True, 0)
						Case Else
							DispContant("nlinProgGA只接收3-10个参数", False)
					End Select
				' This mirrors nlinprogga exactly except for the final 1.
				Case "nlinprogpso"
					Select Case n
						Case 3
							NLinProgGA(arry(0), arry(1), arry(2), "", "200", "3000", "1000", "-1000", "1e3", False, 1)
						Case 4
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), "200", "3000", "1000", "-1000", "1e3", False, 1)
						Case 5
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), "3000", "1000", "-1000", "1e3", False, 1)
						Case 6
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "1000", "-1000", "1e3", False, 1)
						Case 7
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "-1000", "1e3", False, 1)
						Case 8
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "1e3", False, 1)
						Case 9
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), False, 1)
						Case 10
							NLinProgGA(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), True, 1)
						Case Else
							DispContant("nlinProgPSO只接收3-10个参数", False)
					End Select
				' NLinProgInt takes ten strings, with "" for any not supplied, and an integer. The
				' integer is 1 for this GA name and 0 for the PSO name, which is the reverse of
				' the numbering NLinProgGA gets.
				Case "nlinprogintga"
					Select Case n
						Case 3
							NLinProgInt(arry(0), arry(1), arry(2), "", "", "", "", "", "", "", 1)
						Case 4
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), "", "", "", "", "", "", 1)
						Case 5
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "", "", "", 1)
						Case 6
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "", "", "", 1)
						Case 7
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "", "", 1)
						Case 8
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "", "", 1)
						Case 9
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", 1)
						Case 10
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), 1)
						Case Else
							DispContant("nlinProgIntGA只接受3-10个参数", False)
					End Select
				' This has the same mapping as nlinprogintga, with the trailing integer 0.
				Case "nlinprogintpso"
					Select Case n
						Case 3
							NLinProgInt(arry(0), arry(1), arry(2), "", "", "", "", "", "", "", 0)
						Case 4
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), "", "", "", "", "", "", 0)
						Case 5
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "", "", "", 0)
						Case 6
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "", "", "", 0)
						Case 7
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "", "", "", 0)
						Case 8
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), "", "", 0)
						Case 9
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), "", 0)
						Case 10
							NLinProgInt(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7), arry(8), arry(9), 0)
						Case Else
							DispContant("nlinProgIntPSO只接受3-10个参数", False)
					End Select
				Case Else
					IsRun = True
			End Select
		ElseIf comment.StartsWith("nor") Then
			Select Case comment
				' ConfidenceInterval puts the second argument third and fills the middle position
				' with either "1" or the third argument. The mode records which form was used: 1
				' for two arguments, 2 for three.
				Case "normalconfidenceinterval"
					Select Case n
						Case 2
							ConfidenceInterval(arry(0), "1", arry(1), Names(0), 1)
						Case 3
							' Worked example: with three arguments the call is (a0, a2, a1,
							' Names(0), 2), so the user's second and third values swap places.
							ConfidenceInterval(arry(0), arry(2), arry(1), Names(0), 2)
						Case Else
							DispContant("NormalConfidenceInterval函数只接受2-3个参数", False)
					End Select
				' Only three or five arguments are accepted; four is rejected. With three,
				' positions three and four get "1" each and mode 1. With five, arry(3) and arry(4)
				' fill them, arry(2) moves to position five, and the mode is 2.
				Case "normalconfidenceinterval2"
					Select Case n
						Case 3
							DoubleConfidenceInterval(arry(0), arry(1), "1", "1", arry(2), Names(0), 1)
						Case 5
							DoubleConfidenceInterval(arry(0), arry(1), arry(3), arry(4), arry(2), Names(0), 2)
						Case Else
							DispContant("NormalConfidenceInterval2函数只接受3、5个参数", False)
					End Select
				Case "normaldf"
					If n = 1 Then
						' Beta is called with "1", "1", the single argument and mode 4, so this
						' command reuses the Beta handler.
						Beta("1", "1", arry(0), Names(0), 4)
					Else
						DispContant("NormalDF只接受1个参数", False)
					End If

				' NormalInterval takes (first, second, level, fourth, fifth, mode), and this
				' command's mode depends on the count. With one or two arguments the second slot
				' is "" and the mode is 1, and the level defaults to "0.95". With three, the third
				' argument fills the second slot and the mode becomes 3.
				Case "normalintervalavg"
					Select Case n
						Case 1
							NormalInterval(arry(0), "", "0.95", "", "", 1)
						Case 2
							NormalInterval(arry(0), "", arry(1), "", "", 1)
						Case 3
							' Worked example for n=3: the call is (a0, a2, a1, "", "", 3). The
							' user's second value is treated as the level.
							NormalInterval(arry(0), arry(2), arry(1), "", "", 3)
						Case Else
							DispContant("NormalIntervalAvg只接受1-3个参数", False)
					End Select
				' These are two-series forms with a shared default level of "0.95". Mode 4 is used
				' here, 8 for the "two2" name and 16 for the "two4" name.
				Case "normalintervalavgtwo"
					Select Case n
						Case 2
							NormalInterval(arry(0), arry(1), "0.95", "", "", 4)
						Case 3
							NormalInterval(arry(0), arry(1), arry(2), "", "", 4)

						Case Else
							DispContant("NormalIntervalAvgTwo只接受2-3个参数", False)
					End Select
				' This has the same mapping as normalintervalavgtwo, with mode 8.
				Case "normalintervalavgtwo2"
					Select Case n
						Case 2
							NormalInterval(arry(0), arry(1), "0.95", "", "", 8)
						Case 3
							NormalInterval(arry(0), arry(1), arry(2), "", "", 8)
						Case Else
							DispContant("NormalIntervalAvgTwo2只接受2-3个参数", False)
					End Select
				' Mode 16 uses the fourth and fifth NormalInterval positions as well. The level
				' stays "0.95" unless a fifth argument is given, in which case arry(4) becomes the
				' level while arry(2) and arry(3) fill positions four and five.
				Case "normalintervalavgtwo4"
					Select Case n
						Case 3
							' With three arguments, arry(2) is passed to both the fourth and the
							' fifth position.
							NormalInterval(arry(0), arry(1), "0.95", arry(2), arry(2), 16)
						Case 4
							NormalInterval(arry(0), arry(1), "0.95", arry(2), arry(3), 16)
						Case 5
							NormalInterval(arry(0), arry(1), arry(4), arry(2), arry(3), 16)

						Case Else
							DispContant("NormalIntervalAvgTwo4只接受3-5个参数", False)
					End Select
				Case "normalintervalstd"
					Select Case n
						Case 1
							' Mode 2 is one series' standard deviation; normalintervalstdtwo uses mode
							' 32, the ratio of two series' variances.
							NormalInterval(arry(0), "", "0.95", "", "", 2)
						Case 2
							NormalInterval(arry(0), "", arry(1), "", "", 2)
						Case Else
							DispContant("NormalIntervalStd只接受1-2个参数", False)
					End Select
				Case "normalintervalstdtwo"
					Select Case n
						Case 2
							NormalInterval(arry(0), arry(1), "0.95", "", "", 32)
						Case 3
							NormalInterval(arry(0), arry(1), arry(2), "", "", 32)
						Case Else
							DispContant("NormalIntervalStdTwo只接受2-3个参数", False)
					End Select
				' normQQData takes the single argument and nothing else; it does not receive
				' Names(0).
				Case "normalcpdata"
					If n = 1 Then
						normQQData(arry(0))
					Else
						DispContant("NormalCPData只接受1个参数", False)
					End If

				Case Else
					IsRun = True
			End Select
		ElseIf comment.StartsWith("net") Then
			' Any "netfunby…" name goes to NetFunByOneTwoVar first, before the Select below is
			' reached.
			If comment.StartsWith("netfunby") Then
				' A True result means that handler dealt with the name, so the method returns at
				' once. On False, the Select runs, finds no "netfunby" case and sets IsRun to
				' True.
				If NetFunByOneTwoVar(arry, comment) Then Return
			End If

			' The name is matched against the full lowercase string, so each command listed below
			' has exactly one spelling that reaches it.
			Select Case comment
				' An optional second argument becomes "" when only the name is given.
				Case "netcreatevar"
					If n = 1 Then
						Net_CreateVar(arry(0), "")
					ElseIf n = 2 Then
						Net_CreateVar(arry(0), arry(1))
					Else
						DispContant("NetCreateVar只接受1-2个参数", False)
					End If
				Case "netvarsetvalue"
					If n = 2 Then
						Net_SetVarValue(arry(0), arry(1))
					Else
						DispContant("NetVarSetValue只接受2个参数", False)
					End If
				Case "netvarsetfixed"
					If n = 2 Then
						Net_SetVarFixed(arry(0), arry(1))
					Else
						DispContant("NetVarSetFixed只接受2个参数", False)
					End If
				Case "netvarsetflag"
					If n = 2 Then
						Net_SetVarFlag(arry(0), arry(1))
					Else
						DispContant("NetVarSetFlag只接受2个参数", False)
					End If
				' Net_GetVarInfo uses selector 0 for size, 1 for fixed and 2 for value. Each takes
				' exactly one argument.
				Case "netvargetsize"
					If n = 1 Then
						Net_GetVarInfo(arry(0), 0)
					Else
						DispContant("NetVarGetSize只接受1个参数", False)
					End If
				Case "netvargetfixed"
					If n = 1 Then
						Net_GetVarInfo(arry(0), 1)
					Else
						DispContant("NetVarGetFixed只接受1个参数", False)
					End If
				Case "netvargetvalue"
					If n = 1 Then
						Net_GetVarInfo(arry(0), 2)
					Else
						DispContant("NetVarGetValue只接受1个参数", False)
					End If
				' Exactly two arguments are passed through unchanged.
				Case "netcreatelayer"
					If n = 2 Then
						Net_CreateLayer(arry(0), arry(1))
					Else
						DispContant("NetCreateLayer只接受2个参数", False)
					End If
				' Net_GetLayerInfo selectors used here are 0 for size, 1 for var, 2 for input1, 3
				' for input2, 4 for fun, 5 for value, 6 for pos, 8 for W, 9 for b, 10 for input
				' dim and 11 for window dim.
				Case "netlayergetsize"
					If n = 1 Then
						Net_GetLayerInfo(arry(0), 0)
					Else
						DispContant("NetLayerGetSize只接受1个参数", False)
					End If
				Case "netlayergetvar"
					If n = 1 Then
						Net_GetLayerInfo(arry(0), 1)
					Else
						DispContant("NetLayerGetVar只接受1个参数", False)
					End If
				Case "netlayergetinput1"
					If n = 1 Then
						Net_GetLayerInfo(arry(0), 2)
					Else
						DispContant("NetLayerGetInput1只接受1个参数", False)
					End If
				Case "netlayergetinput2"
					If n = 1 Then
						Net_GetLayerInfo(arry(0), 3)
					Else
						DispContant("NetLayerGetInput2只接受1个参数", False)
					End If
				Case "netlayergetfun"
					If n = 1 Then
						Net_GetLayerInfo(arry(0), 4)
					Else
						DispContant("NetLayerGetFun只接受1个参数", False)
					End If
				Case "netlayergetvalue"
					If n = 1 Then
						Net_GetLayerInfo(arry(0), 5)
					Else
						DispContant("NetLayerGetValue只接受1个参数", False)
					End If
				Case "netlayergetpos"
					If n = 1 Then
						Net_GetLayerInfo(arry(0), 6)
					Else
						DispContant("NetLayerGetPos只接受1个参数", False)
					End If
				Case "netconvlayergetw"
					If n = 1 Then
						Net_GetLayerInfo(arry(0), 8)
					Else
						DispContant("NetConvLayerGetW只接受1个参数", False)
					End If
				Case "netconvlayergetb"
					If n = 1 Then
						Net_GetLayerInfo(arry(0), 9)
					Else
						DispContant("NetConvLayerGetb只接受1个参数", False)
					End If
				' Same one-argument check as the longer blocks above, written as a single-line If.
				Case "netlayergetinputdim"
					if n=1 Then Net_GetLayerInfo(arry(0),10) else DispContant("NetLayerGetInputDim只接受1个参数", False)
				Case "netlayergetwindowdim"
					if n=1 Then Net_GetLayerInfo(arry(0),11) else DispContant("NetLayerGetWindowDim只接受1个参数", False)
				' Net_SetLayerInfo uses the same selector numbers as the getters with matching
				' names: 1 for var, 2 for input1, 3 for input2, 5 for value, 6 for pos, 8 for W
				' and 9 for b.
				Case "netlayersetvar"
					if n=2 Then Net_SetLayerInfo(arry(0),arry(1),1) else DispContant("NetLayerSetVar只接受2个参数", False)
				' Selector 10 is used here for the second var setter. The getter with number 10 is
				' the input dim.
				Case "netlayersetvar2"
					if n=2 Then Net_SetLayerInfo(arry(0),arry(1),10) else DispContant("NetLayerSetVar2只接受2个参数", False)
				Case "netlayersetinput1"
					if n=2 Then Net_SetLayerInfo(arry(0),arry(1),2) else DispContant("NetLayerSetInput1只接受2个参数", False)
				Case "netlayersetinput2"
					if n=2 Then Net_SetLayerInfo(arry(0),arry(1),3) else DispContant("NetLayerSetInput2只接受2个参数", False)
				Case "netlayersetvalue"
					if n=2 Then Net_SetLayerInfo(arry(0),arry(1),5) else DispContant("NetLayerSetValue只接受2个参数", False)
				Case "netlayersetpos"
					if n=2 Then Net_SetLayerInfo(arry(0),arry(1),6) else DispContant("NetLayerSetPos只接受2个参数", False)
				' Net_SetLayer2Var mode 1 is used here and mode 2 for window dim. A missing third
				' argument is sent as "".
				Case "netlayersetinputdim"
					If n = 2 Then
						Net_SetLayer2Var(arry(0), arry(1), "", 1)
					ElseIf n = 3 Then
						Net_SetLayer2Var(arry(0), arry(1), arry(2), 1)
					Else
						DispContant("NetLayerSetInputDim只接受2-3个参数", False)
					End If
				' Net_ReadDataFromFile needs all five arguments. Its last Boolean is True for the
				' training data and False for the evaluation data.
				Case "netoptreadtraindata"
					If n = 5 Then
						Net_ReadDataFromFile(arry(0), arry(1), arry(2), arry(3), arry(4), True)
					Else
						DispContant("NetOptReadTrainData只接受5个参数", False)
					End If
				Case "netoptreadevaldata"
					If n = 5 Then
						Net_ReadDataFromFile(arry(0), arry(1), arry(2), arry(3), arry(4), False)
					Else
						DispContant("NetOptReadEvalData只接受5个参数", False)
					End If
				Case "netlayersetwindowdim"
					If n = 2 Then
						Net_SetLayer2Var(arry(0), arry(1), "", 2)
					Else If n = 3 Then
						Net_SetLayer2Var(arry(0), arry(1), arry(2), 2)
					Else
						DispContant("NetLayerSetWindowDim只接受2-3个参数", False)
					End If

				' These use the same W and b selectors, 8 and 9, as the convolution getters.
				Case "netconvlayersetw"
					If n = 2 Then
						Net_SetLayerInfo(arry(0), arry(1), 8)
					Else
						DispContant("NetConvLayerSetW只接受2个参数", False)
					End If
				Case "netconvlayersetb"
					If n = 2 Then
						Net_SetLayerInfo(arry(0), arry(1), 9)
					Else
						DispContant("NetConvLayerSetb只接受2个参数", False)
					End If
				' Net_CreateWork takes nothing. The branch runs only when n equals 1, and the
				' argument itself is not read.
				Case "netcreatework"
					If n = 1 Then
						Net_CreateWork()
					Else
						DispContant("NetCreateWork不接受参数", False)
					End If
				' Net_GetWorkInfo selectors are 1 for input size, 0 for output size and 2 for diff
				' input.
				Case "networkgetinputsize"
					If n = 1 Then
						Net_GetWorkInfo(arry(0), 1)
					Else
						DispContant("NetWorkGetInputSize只接受1个参数", False)
					End If
				Case "networkgetoutputsize"
					If n = 1 Then
						Net_GetWorkInfo(arry(0), 0)
					Else
						DispContant("NetWorkGetOutputSize只接受1个参数", False)
					End If
				Case "networkgetdiffinput"
					If n = 1 Then
						Net_GetWorkInfo(arry(0), 2)
					Else
						DispContant("NetWorkGetDiffInput只接受1个参数", False)
					End If
				' This needs exactly three arguments, which Net_InitWork receives in order.
				Case "networkinit"
					If n = 3 Then
						Net_InitWork(arry(0), arry(1), arry(2))
					Else
						DispContant("NetWorkInit只接受3个参数", False)
					End If
				' The two prediction arguments are passed unchanged to Net_RunWork.
				Case "networkpredict"
					If n = 2 Then
						Net_RunWork(arry(0), arry(1))
					Else
						DispContant("NetWorkPredict只接受2个参数", False)
					End If
				Case "networkgetvarsize"
					If n = 1 Then
						Net_GetVarSize(arry(0))
					Else
						DispContant("NetWorkGetVarSize只接受1个参数", False)
					End If
				Case "networksetvar"
					If n = 2 Then
						Net_SetVarValue2(arry(0), arry(1))
					Else
						DispContant("NetWorkSetVar只接受2个参数", False)
					End If
				Case "networkgetvar"
					If n = 1 Then
						NetWorkGetVar(arry(0))
					Else
						DispContant("NetWorkGetVar只接受1个参数", False)
					End If
				Case "networkexport"
					If n = 1 Then
						Net_ExportInfo(arry(0), "")
					Else If n = 2 Then
						Net_ExportInfo(arry(0), arry(1))
					Else
						DispContant("NetWorkExport只接受1-2个参数", False)
					End If
				' Net_CreateSolver takes seven strings and a trailing True. Arguments that are not
				' supplied become "".
				Case "netcreatesolver"
					Select Case n
						Case 1
							Net_CreateSolver(arry(0), "", "", "", "", "", "", True)
						Case 2
							Net_CreateSolver(arry(0), arry(1), "", "", "", "", "", True)
						Case 3
							Net_CreateSolver(arry(0), arry(1), arry(2), "", "", "", "", True)
						Case 4
							Net_CreateSolver(arry(0), arry(1), arry(2), arry(3), "", "", "", True)
						Case 5
							Net_CreateSolver(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", True)
						Case 6
							Net_CreateSolver(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", True)
						Case 7
							Net_CreateSolver(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), True)
						Case Else
							DispContant("NetCreateSolver只接受1-7个参数", False)
					End Select
				' This reuses Net_CreateSolver. The seventh position is False instead of a string,
				' since at most six arguments are accepted, and the last value stays True.
				Case "netsolversetparam"
					Select Case n
						Case 2
							Net_CreateSolver(arry(0), arry(1), "", "", "", "", False, True)
						Case 3
							Net_CreateSolver(arry(0), arry(1), arry(2), "", "", "", False, True)
						Case 4
							Net_CreateSolver(arry(0), arry(1), arry(2), arry(3), "", "", False, True)
						Case 5
							Net_CreateSolver(arry(0), arry(1), arry(2), arry(3), arry(4), "", False, True)
						Case 6
							Net_CreateSolver(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), False, True)
						Case Else
							DispContant("NetSolverSetParam只接受2-6个参数", False)
					End Select


				' Net_CreateOptimizer takes nothing, and the branch requires n equal to 1.
				Case "netcreateoptimier"
					If n = 1 Then
						Net_CreateOptimizer()
					Else
						DispContant("NetCreateOptimier不接受参数", False)
					End If
				' Net_SetOptimizerOneVar takes (optimizer, value, selector). The selectors in this
				' block are 0 for eval by class, 1 for squared error, 3 for preprocess, 4 for
				' iteration count, 5 for eval count, 6 for batch number and 7 for max gradient.
				Case "netoptsetevalbyclass"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 0)
					Else
						DispContant("NetOptSetEvalByClass只接受2个参数", False)
					End If
				Case "netoptsetevalbysquarederror"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 1)
					Else
						DispContant("NetOptSetEvalBySquaredError只接受2个参数", False)
					End If
				' Net_SetData needs three arguments. Its Boolean tells training data (True) apart
				' from evaluation data (False), as in the file readers.
				Case "netoptsettraindata"
					If n = 3 Then
						Net_SetData(arry(0), arry(1), arry(2), True)
					Else
						DispContant("NetOptSetTrainData只接受3个参数", False)
					End If
				Case "netoptsetevaldata"
					If n = 3 Then
						Net_SetData(arry(0), arry(1), arry(2), False)
					Else
						DispContant("NetOptSetEvalData只接受3个参数", False)
					End If
				' The loss function uses selector 18.
				Case "netoptsetlossfun"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 18)
					Else
						DispContant("NetOptSetLossFun只接受2个参数", False)
					End If
				Case "netoptsetpreprocess"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 3)
					Else
						DispContant("NetOptSetPreprocess只接受2个参数", False)
					End If
				Case "netoptsetitercount"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 4)
					Else
						DispContant("NetOptSetIterCount只接受2个参数", False)
					End If
				Case "netoptsetevalcount"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 5)
					Else
						DispContant("NetOptSetEvalCount只接受2个参数", False)
					End If
				Case "netoptsetbatchnum"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 6)
					Else
						DispContant("NetOptSetBatchNum只接受2个参数", False)
					End If
				Case "netoptsetmaxgradient"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 7)
					Else
						DispContant("NetOptSetMaxGradient只接受2个参数", False)
					End If

				' The solver uses selector 16, and the network set by netoptsetwork uses selector
				' 17.
				Case "netoptsetsolver"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 16)
					Else
						DispContant("NetOptSetSolvern只接受2个参数", False)
					End If
				' Net_OptSetLookahead takes up to two optional strings, each sent as "" when
				' absent.
				Case "netoptsetlookahead"
					Select Case n
						Case 1
							Net_OptSetLookahead(arry(0), "", "")
						Case 2
							Net_OptSetLookahead(arry(0), arry(1), "")
						Case 3
							Net_OptSetLookahead(arry(0), arry(1), arry(2))
						Case Else
							DispContant("NetOptSetLookahead只接受1-3个参数", False)
					End Select
				' At least three arguments are required, and the count must be odd: 3, 5 and 7
				' pass, while 4 and 6 are rejected. The whole arry goes to NetCreateConnectLayer.
				Case "netcreateconnectlayer"
					' In a single-line If, the colon keeps Return inside Then. The method
					' therefore exits right after the message, and IsRun is left unchanged.
					If n < 3 Then DispContant("NetCreateConnectLayer接收的参数不能少于3个",False) : Return
					' The parity check runs only after the minimum count has passed. A count of 2
					' triggers only the first message.
					If n Mod 2 <> 1 Then DispContant("接收的参数个数有误", False) : Return
					NetCreateConnectLayer(arry)
				' NetCreateConvLayer takes eight strings. Five are required, and the last three
				' default to "".
				Case "netcreateconvolutionlayer"
					Select Case n
						Case 5
							NetCreateConvLayer(arry(0), arry(1), arry(2), arry(3), arry(4), "", "", "")
						Case 6
							NetCreateConvLayer(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), "", "")
						Case 7
							NetCreateConvLayer(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), "")
						Case 8
							NetCreateConvLayer(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5), arry(6), arry(7))
						Case Else
							DispContant("NetCreateConvolutionLayer只接受5-8个参数", False)
					End Select
				' No count check is done here; the full arry is handed over as given.
				Case "netcreateassemblylayer"
					NetCreateAssemblyLayer(arry)
				' An optional third argument is sent as "".
				Case "netcreatezoomlayer"
					Select Case n
						Case 2
							NetCreateZoomLayer(arry(0), arry(1), "")
						Case 3
							NetCreateZoomLayer(arry(0), arry(1), arry(2))
						Case Else
							DispContant("NetCreateZoomLayer只接受2-3个参数", False)
					End Select
				' Exactly five arguments are required.
				Case "netcreatepoollayer"
					If n = 5 Then
						NetCreatePoolLayer(arry(0), arry(1), arry(2), arry(3), arry(4))
					Else
						DispContant("NetCreatePoolLayer只接受5个参数", False)
					End If

				Case "netcreatesignmaplayer"
					If n = 1 Then
						NetCreateSignMapLayer(arry(0))
					Else
						DispContant("NetCreateSignMapLayer只接受1个参数", False)
					End If
				Case "netcreatenormlayer"
					If n = 2 Then
						NetCreateNormLayer(arry(0), arry(1))
					Else
						DispContant("NetCreateNormLayer只接受2个参数", False)
					End If
				' NetCreateLayerByTwoVar mode 0 is used for the dot layer and mode 1 for the
				' dot-add layer.
				Case "netcreatedotlayer"
					If n = 2 Then
						NetCreateLayerByTwoVar(arry(0), arry(1), 0)
					Else
						DispContant("NetCreateDotLayer只接受2个参数", False)
					End If
				Case "netcreatedotaddlayer"
					If n = 2 Then
						NetCreateLayerByTwoVar(arry(0), arry(1), 1)
					Else
						DispContant("NetCreateDotAddLayer只接受2个参数", False)
					End If
				Case "netoptsetwork"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 17)
					Else
						DispContant("NetOptSetWork只接受2个参数", False)
					End If
				' Selectors 32 to 36 act on the optimizer alone and get "" as their value: 32 for
				' stop, 33 for is-run, 34 for var size, 35 for result and 36 for var value.
				Case "netoptstop"
					If n = 1 Then
						Net_SetOptimizerOneVar(arry(0), "", 32)
					Else
						DispContant("NetOptStop只接受1个参数", False)
					End If
				Case "netoptisrun"
					If n = 1 Then
						Net_SetOptimizerOneVar(arry(0), "", 33)
					Else
						DispContant("NetOptIsRun只接受1个参数", False)
					End If
				Case "netoptgetoptvarsize"
					If n = 1 Then
						Net_SetOptimizerOneVar(arry(0), "", 34)
					Else
						DispContant("NetOptGetOptVarSize只接受1个参数", False)
					End If
				Case "netoptgetresult"
					If n = 1 Then
						Net_SetOptimizerOneVar(arry(0), "", 35)
					Else
						DispContant("NetOptGetResult只接受1个参数", False)
					End If
				Case "netoptgetoptvarvalue"
					If n = 1 Then
						Net_SetOptimizerOneVar(arry(0), "", 36)
					Else
						DispContant("NetOptGetOptVarValue只接受1个参数", False)
					End If
				' Selector 37 is the setting counterpart of 36 and takes a second argument.
				Case "netoptsetoptvarvalue"
					If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 37)
					Else
						DispContant("NetOptSetOptVarValue只接受2个参数", False)
					End If
				' Solve uses selector 64. The second argument is optional and is passed as "" when
				' missing.
				Case "netoptsolve"
					If n = 1 Then
						Net_SetOptimizerOneVar(arry(0), "", 64)
					Else If n = 2 Then
						Net_SetOptimizerOneVar(arry(0), arry(1), 64)
					Else
						DispContant("NetOptSolve只接受1-2个参数", False)
					End If

				' Net_SetOptReg mode 0 sets regularisation on a variable. The third and fourth
				' positions default to "".
				Case "netoptsetregforvar"
					Select Case n
						Case 2
							Net_SetOptReg(arry(0), arry(1), "", "", 0)
						Case 3
							Net_SetOptReg(arry(0), arry(1), arry(2), "", 0)
						Case 4
							Net_SetOptReg(arry(0), arry(1), arry(2), arry(3), 0)
						Case Else
							DispContant("NetOptSetRegForVar只接受2-4个参数", False)
					End Select
				' Mode 1 needs exactly three arguments. arry(2) goes to the fourth position, and
				' the third position stays "".
				Case "netoptsetdropoutforlayer"
					If n = 3 Then
						Net_SetOptReg(arry(0), arry(1), "", arry(2), 1)
					Else
						DispContant("NetOptSetDropoutForLayer只接受3个参数", False)
					End If
				' Up to two optional strings follow the first argument, each sent as "" when
				' absent.
				Case "netreadtrainimage"
					Select Case n
						Case 1
							NetReadTrainImage(arry(0), "", "")
						Case 2
							NetReadTrainImage(arry(0), arry(1), "")
						Case 3
							NetReadTrainImage(arry(0), arry(1), arry(2))
						Case Else
							DispContant("NetReadTrainImage只接受1-3个参数", False)
					End Select
				' The range check uses a strict comparison on both sides, so n from 3 to 8 passes
				' the whole arry to NetReadImage.
				Case "netreadimage"
					If n > 2 And n < 9 Then
						NetReadImage(arry)
					Else
						DispContant("NetReadImage只接受3-8个参数", False)
					End If
				' This has the same optional-tail pattern as netreadtrainimage.
				Case "netreaddata"
					Select Case n
						Case 1
							NetReadData(arry(0), "", "")
						Case 2
							NetReadData(arry(0), arry(1), "")
						Case 3
							NetReadData(arry(0), arry(1), arry(2))
						Case Else
							DispContant("NetReadData只接受1-3个参数", False)
					End Select
				' This accepts one to three arguments, with the missing ones sent as "".
				Case "netcreateimagedata"
					Select Case n
						Case 1
							NetCreateImageData(arry(0), "", "")
						Case 2
							NetCreateImageData(arry(0), arry(1), "")
						Case 3
							NetCreateImageData(arry(0), arry(1), arry(2))
						Case Else
							DispContant("NetCreateImageData只接受1-2个参数", False)
					End Select
				' NetReadMnist's Boolean is True for images and False for labels. The image form
				' never passes a third value, while the label form accepts one.
				Case "netreadmnistimage"
					If n = 1 Then
						NetReadMnist(arry(0), "", "", True)
					Else If n = 2 Then
						NetReadMnist(arry(0), arry(1), "", True)
					Else
						DispContant("NetReadMnistImage只接受1-2个参数", False)
					End If
				Case "netreadmnistlabel"
					If n = 1 Then
						NetReadMnist(arry(0), "", "", False)
					Else If n = 2 Then
						NetReadMnist(arry(0), arry(1), "", False)
					Else If n = 3 Then
						NetReadMnist(arry(0), arry(1), arry(2), False)
					Else
						DispContant("NetReadMnistLabel只接受1-3个参数", False)
					End If

				' An unrecognised "net" name, or a "netfunby" name its handler rejected, ends here
				' with IsRun set to True.
				Case Else
					IsRun = True
			End Select
		Else
			' This final group takes every name that begins with none of the earlier prefixes, so
			' each name here is matched in full.
			Select Case comment
				' Along with nlinfitautomatch, this is the only command that forwards the key
				' event e. The second argument defaults to "".
				Case "nlinoptimization"
					If n = 1 Then
						nlinOptimization(arry(0),"",e)
					Else If n=2 Then
						nlinOptimization(arry(0),arry(1),e)
					Else 
						DispContant("nlinOptimization函数只接收1-2个参数", False)
					End if
				' OneVarFun1 with code 4 handles this single-argument command.
				Case "null"
					If n = 1 Then
						OneVarFun1(arry(0), 4)
					Else
						DispContant("Null只接受1个参数", False)
					End If
				' BitRun gets the argument, a fixed "0" as its second operand, operation 3 and
				' Names(0).
				Case "not"
					If n = 1 Then
						BitRun(arry(0), "0", 3, Names(0))
					Else
						DispContant("Not只接受1个参数", False)
					End If
				' FillNumberGame takes two required strings, then a third defaulting to "210" and
				' a fourth to "1e-8". The mode is 1 here, 2 for numbergame2, -1 for numbergame4
				' and -2 for numbergame8.
				Case "numbergame"
					Select Case n
						Case 2
							FillNumberGame(arry(0), arry(1), "210", "1e-8", Names(0), 1)
						Case 3
							FillNumberGame(arry(0), arry(1), arry(2), "1e-8", Names(0), 1)
						Case 4
							FillNumberGame(arry(0), arry(1), arry(2), arry(3), Names(0), 1)
						Case Else
							DispContant("numbergame只接受2-4个参数", False)
					End Select
				Case "numbergame2"
					Select Case n
						Case 2
							FillNumberGame(arry(0), arry(1), "210", "1e-8", Names(0), 2)
						Case 3
							FillNumberGame(arry(0), arry(1), arry(2), "1e-8", Names(0), 2)
						Case 4
							FillNumberGame(arry(0), arry(1), arry(2), arry(3), Names(0), 2)
						Case Else
							DispContant("numbergame2只接受2-4个参数", False)
					End Select
				' This has the same mapping and defaults as numbergame, with mode -1.
				Case "numbergame4"
					Select Case n
						Case 2
							FillNumberGame(arry(0), arry(1), "210", "1e-8", Names(0), -1)
						Case 3
							FillNumberGame(arry(0), arry(1), arry(2), "1e-8", Names(0), -1)
						Case 4
							FillNumberGame(arry(0), arry(1), arry(2), arry(3), Names(0), -1)
						Case Else
							DispContant("numbergame4只接受2-4个参数", False)
					End Select
				Case "numbergame8"
					Select Case n
						Case 2
							FillNumberGame(arry(0), arry(1), "210", "1e-8", Names(0), -2)
						Case 3
							FillNumberGame(arry(0), arry(1), arry(2), "1e-8", Names(0), -2)
						Case 4
							FillNumberGame(arry(0), arry(1), arry(2), arry(3), Names(0), -2)
						Case Else
							DispContant("numbergame8只接受2-4个参数", False)
					End Select
				' XlsFormatTime is called with False for this number-to-time direction.
				Case "numbertoxlstime"
					If n = 1 Then
						XlsFormatTime(arry(0), False)
					Else
						DispContant("NumberToXlsTime函数只接受1个参数", False)
					End If

				' A name in this last group that matches none of the cases sets IsRun to True, as
				' in every other group.
				Case Else
					IsRun = True
			End Select
		End If
	End Sub
End Class
