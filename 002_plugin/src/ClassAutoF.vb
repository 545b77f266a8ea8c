' Fits y from the columns of x as a sum of rational terms, built up step by step on the residual.
' Unless numVar resolves to 1, Run first expands each input column through
' ClassFindExpress.CreateFunction. It then merges the generated columns into one matrix and
' records, for each entry of vecFun, which source column that entry came from. Run2 repeatedly
' fits a ClassAutoFindExpress to what is left of y and adds each kept step's predictions into
' dataFity_. NormExpress then turns the kept steps into a ClassExpressResult in objExpress, and
' SumError, R2, dataFity_ and objExpress are rebuilt on every Run.
Option Strict On
Public Class ClassAutoF
    ''' <summary>
    ''' Steps accepted by Run2, in the order they were fitted; NormExpress reads them back in that
    ''' same order.
    ''' </summary>
    Private vecExpress_ As New ArrayList
    ''' <summary>
    ''' Running sum of every accepted step's predictions, one entry per element of y.
    ''' </summary>
    Public dataFity_() As Double = New Double(0) {}
    ''' <summary>
    ''' Checked after each step of Run2, which clears it on entry.
    ''' </summary>
    Public isStop As Boolean
    ''' <summary>
    ''' Squared error of the cumulative fit after Run2; it stays at 1e200 when no step is accepted.
    ''' </summary>
    Public SumError As Double
    Public R2 As Double
    Public objExpress As ClassExpressResult

    ''' <summary>
    ''' Pads findex with index until it holds n entries, so that each vecFun entry added by the
    ''' latest CreateFunction call is tagged with its source column.
    ''' </summary>
    Private Sub Append(ByVal n As Integer, ByRef findex As ArrayList, ByVal index As Integer)
        Do While findex.Count <> n
            findex.Add(index)
        Loop
    End Sub

    ''' <summary>
    ''' Writes into z a new matrix holding x's columns followed by y's, with x's row count; for
    ''' example, 4×2 and 4×3 inputs give a 4×5 result. z is reallocated, so Run alternates two
    ''' target variables and the source is never the one being replaced.
    ''' </summary>
    Private Sub Append(ByRef x(,) As Double, ByRef y(,) As Double, ByRef z(,) As Double)
        Dim xm As Integer = x.GetLength(0)
        Dim xn As Integer = x.Length \ xm
        Dim yn As Integer = y.Length \ xm

        Dim h As Integer = 0
        ReDim z(xm - 1, xn + yn - 1)
        xm -= 1
        xn -= 1
        yn -= 1


        For j As Integer = 0 To xn
            For i As Integer = 0 To xm
                z(i, h) = x(i, j)
            Next
            h += 1
        Next

        For j As Integer = 0 To yn
            For i As Integer = 0 To xm
                z(i, h) = y(i, j)
            Next
            h += 1
        Next
    End Sub

    Private Sub Append(ByRef f As ArrayList, ByRef f1 As ArrayList)
        For i As Integer = 0 To f1.Count - 1
            f.Add(f1(i))
        Next
    End Sub
    ''' <summary>
    ''' Copies column j of x into y, reallocating y only when its length differs from the row count.
    ''' </summary>
    Private Sub getCol(ByRef x(,) As Double, ByVal j As Integer, ByRef y() As Double)
        Dim xm As Integer = x.GetLength(0) - 1
        If y.Length <> xm + 1 Then ReDim y(xm)
        For i As Integer = 0 To xm
            y(i) = x(i, j)
        Next
    End Sub

    '自动配可用函数
    Public Sub Run(ByRef x(,) As Double, ByRef y() As Double, ByVal an As Integer, ByVal bn As Integer, ByVal limitError As Double, ByVal maxDeep As Integer, ByVal numVar As Integer, ByVal fx As ArrayList)
        ' Column count of x, taken as its element count divided by the number of samples.
        Dim xn As Integer = CInt(x.Length / y.Length)
        Dim xData(,) As Double = New Double(0, 0) {}

        
        Dim funName As ArrayList
        Dim indexArray As ArrayList

        Dim objFindExpress As New ClassFindExpress
        Dim value(y.Length - 1) As Double

        Dim numVar_ As Integer = 0
        ' -1 picks the smallest count whose product with the column count reaches 12, that is the
        ' ceiling of 12/xn. For 5 columns, 12\5 = 2 gives only 10, so the count rises to 3.
        If numVar = -1 Then
            numVar_ = 12 \ xn
            If numVar_ * xn < 12 Then numVar_ += 1
        Else
            numVar_ = numVar
        End If

        Dim vecFun As New ArrayList
        Dim vecFunIndex As New ArrayList

        ' With a count of 1 the raw columns are used unchanged, each tagged with its own index.
        If numVar_ = 1 Then
            xData = x
            funName = fx
            For i As Integer = 1 To x.Length \ x.GetLength(0)
                vecFun.Add(1)
                vecFunIndex.Add(i - 1)
            Next
        Else

            funName = New ArrayList
            funName.Clear()
            ' A single column needs no merging.
            If xn = 1 Then
                getCol(x, 0, value)
                objFindExpress.CreateFunction(value, xData, "x", funName, numVar_, vecFun)
                Append(vecFun.Count, vecFunIndex, 0)
            Else
                Dim itemFunName As New ArrayList
                Dim xData1(,) As Double = New Double(0, 0) {}
                Dim xData2(,) As Double = New Double(0, 0) {}

                getCol(x, 0, value)
                objFindExpress.CreateFunction(value, xData1, CStr(fx(0)), funName, numVar_, vecFun)
                Append(vecFun.Count, vecFunIndex, 0)


                getCol(x, 1, value)
                objFindExpress.CreateFunction(value, xData2, CStr(fx(1)), itemFunName, numVar_, vecFun)

                Append(funName, itemFunName)
                Append(vecFun.Count, vecFunIndex, 1)
                Append(xData1, xData2, xData)

                Dim isT As Boolean = True

                ' Each further column is merged by alternating between xData and xData1: the
                ' current result is the source and the other variable is the target.
                For j As Integer = 3 To xn
                    itemFunName.Clear()

                    getCol(x, j - 1, value)
                    objFindExpress.CreateFunction(value, xData2, CStr(fx(j - 1)), itemFunName, numVar_, vecFun)
                    Append(funName, itemFunName)
                    Append(vecFun.Count, vecFunIndex, j - 1)
                    If isT Then
                        Append(xData, xData2, xData1)
                    Else
                        Append(xData1, xData2, xData)
                    End If
                    isT = Not isT
                Next

                ' An odd number of extra merges leaves the result in xData1. For 3 columns, the j
                ' = 3 pass writes xData1 and flips isT to False, so the result is copied back.
                If isT = False Then xData = xData1

            End If
        End If

        ' Caps the term counts at the number of merged columns.
        If an * xData.GetLength(0) > xData.Length Then an = xData.Length \ xData.GetLength(0)
        If bn * xData.GetLength(0) > xData.Length Then bn = xData.Length \ xData.GetLength(0)

        Run2(xData, y, an, bn, limitError, maxDeep)
        ' funName, vecFun and vecFunIndex line up entry for entry with the merged columns.
        NormExpress(funName, vecFun, vecFunIndex)
        If Not objExpress Is Nothing Then
            ' Reports the original column count of x, not the expanded one.
            objExpress.AddXSize(x.Length \ x.GetLength(0))
        End If
    End Sub

    '将解析式标准化
    Private Sub NormExpress(ByRef f As ArrayList, ByRef ft As ArrayList, ByRef findex As ArrayList)
        ' With no accepted steps, objExpress becomes Nothing, which Run checks before calling
        ' AddXSize.
        If vecExpress_.Count() <> 0 Then
            objExpress = New ClassExpressResult
            For i As Integer = 0 To vecExpress_.Count - 1
                Dim obj As New ClassExpress
                Dim objStep As ClassAutoFindExpress
                objStep = CType(vecExpress_(i), ClassAutoFindExpress)
                ' Each step's coefficients and column indices are copied into a fresh
                ' ClassExpress.
                objStep.CopyValueToObject(obj)
                objExpress.AddExpress(obj)
            Next
            objExpress.AddIndex(findex, ft)
            objExpress.SetIndexExpress(f)
        Else
            objExpress = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each pass fits the residual left by the earlier passes and is kept only if its squared error
    ''' beats the best so far. Because the residual is y minus dataFity_, that error is also the
    ''' error of the cumulative fit.
    ''' </summary>
    Private Sub Run2(ByRef x(,) As Double, ByRef y() As Double, ByVal varAN As Integer, ByVal varBN As Integer, ByVal limitError As Double, ByVal maxDeep As Integer)
        Dim objAutoFind As ClassAutoFindExpress
        Dim objArray() As Double = New Double(0) {}

        vecExpress_.Clear()
        isStop = False

        ReDim dataFity_(y.Length - 1)

        ReDim objArray(y.Length - 1)
        ' The residual starts as a copy, so y itself is never modified.
        For i As Integer = 0 To y.Length - 1 : objArray(i) = y(i) : Next

        ' Starts very large so the first pass is compared against a huge error.
        SumError = 1.0E+200


        For deep As Integer = 1 To maxDeep
            objAutoFind = New ClassAutoFindExpress
            objAutoFind.Run(x, objArray, varAN, varBN, limitError)

            If objAutoFind.maxError_ < SumError Then
                SumError = objAutoFind.maxError_
                vecExpress_.Add(objAutoFind)
            Else
                ' A pass that does not improve ends the search without touching the residual or
                ' dataFity_.
                Exit For
            End If
            For i As Integer = 0 To y.Length - 1
                objArray(i) -= objAutoFind.abY(i)
                dataFity_(i) += objAutoFind.abY(i)
            Next
            ' Also stops once limitError is reached; otherwise the loop ends after maxDeep passes.
            If isStop Or SumError <= limitError Then Exit For
        Next

        R2 = calR2(y, dataFity_)

    End Sub

    ''' <summary>
    ''' Returns the squared Pearson correlation of y1 and y2, capped at 1. Example: y1 = 1,2,3 and
    ''' y2 = 2,4,6 give centred sums 2 and 8 and a cross sum of 4, so 16/16 = 1; a fit off by a
    ''' constant factor still scores 1.
    ''' </summary>
    Private Function calR2(ByRef y1() As Double, ByRef y2() As Double) As Double
        Dim n As Integer = y1.Length - 1
        Dim sum1 As Double = 0
        Dim sum2 As Double = 0

        For i As Integer = 0 To n
            sum1 += y1(i)
            sum2 += y2(i)
        Next

        Dim mu1 As Double = sum1 / y1.Length
        Dim mu2 As Double = sum2 / y2.Length

        sum1 = 0
        sum2 = 0
        Dim b As Double = 0
        For i As Integer = 0 To n
            sum1 += (y1(i) - mu1) ^ 2.0
            sum2 += (y2(i) - mu2) ^ 2.0
            b += (y1(i) - mu1) * (y2(i) - mu2)
        Next i
        b *= b

        sum1 *= sum2
        ' Near-zero variance in either series returns 1 instead of dividing by almost zero.
        If sum1 < 0.0000000000000001 Then
            Return 1
        End If
        b /= sum1
        If b > 1 Then
            Return 1
        Else
            Return b
        End If
    End Function
End Class
