' Wraps a native search session reached through an IntPtr handle. search runs the native search
' with the stored settings and flags isRun while that call runs. When the call returns, it asks
' obj to add a new thread. stopRun asks the native side to stop. getResult reads newly produced
' results and the current best result into managed ES_Result_c objects. free releases the handle.
Imports TalteVio
Friend Class ES_Result_c
	Public handle As IntPtr
	''' <summary>
	''' The very large starting error stands in until a real best result is copied in.
	''' </summary>
	Public squaredError As Double = 1.0E+300
	Public correlationR As Double = 0
	Public addY As Double = 0
	Public mulY As Double = 1
	Public varNum As Integer = 0
	Public searchType As ES_SearchType_E
	Public yType As ES_ZoomYType_E
End Class
Friend Class ES_Work_c
    Public handle As IntPtr
    Public currentResultIndex As Integer = 0
	Public searchType As ES_SearchType_E
	Public yType As ES_ZoomYType_E
	Public varNum As Integer
	Public isRun As Boolean = False
	Public bestResult As New ES_Result_c
	Public obj As ES_ExpressSearch_c
	Private stop_ As Boolean = False
	Public Sub stopRun()
		stop_ = True
		api_ES_Stop(handle)
	End Sub
	Public Sub search()
		isRun = True
        api_ES_Search(handle, varNum, searchType, yType)
        isRun = False
		obj.addNewThread()
	End Sub
	
	Public Function getSearchNum() As Long
		getSearchNum = api_ES_GetSearchNum(handle)
	End Function
	
	Public Function getResultNum() As Integer
		getResultNum = api_ES_GetResultNum(handle)
	End Function
	Public Sub getResult (ByRef res As list(Of ES_Result_c))
        ' Seven slots, indices 0 to 6, are filled by the native calls in the field order used
        ' below.
        Dim ia(6) As Double
        Dim num As Integer = api_ES_GetResultNum(handle)
        ' Only new results are read. With currentResultIndex 3 and 5 reported, indices 3 and 4 are
        ' copied and the index becomes 5.
        If num > currentResultIndex Then
            num -= 1
            For i As Integer = currentResultIndex To num
                Dim result As New ES_Result_c
				result.handle = api_ES_GetResultByIndex(handle, i, ia(0))
				result.searchType = ia(0)
                result.yType = ia(1)
                result.varNum = ia(2)
                result.addY = ia(3)
                result.mulY = ia(4)
                result.squaredError = ia(5)
                result.correlationR = ia(6)
                res.Add(result)
            Next
            currentResultIndex = num + 1
        End If

        bestResult.handle = api_ES_GetBestResult(handle, ia(0))
		' A type value of 255 leaves the best fields unchanged, although the handle is still
		' overwritten.
		If CInt(ia(0)) <> 255 Then
            bestResult.searchType = ia(0)
            bestResult.yType = ia(1)
            bestResult.varNum = ia(2)
            bestResult.addY = ia(3)
            bestResult.mulY = ia(4)
            bestResult.squaredError = ia(5)
            bestResult.correlationR = ia(6)
        End If

    End Sub
	Public Sub free ()
		api_FreeHandle(handle)
	End Sub
    
End Class
