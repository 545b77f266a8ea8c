''' <summary>
''' Stores a sparse matrix of at most elementNum_ entries. Each entry sits in vecData_ in the order
''' it was added and is linked into two singly linked lists: one per row, sorted by column, and one
''' per column, sorted by row. row_ and col_ hold the heads of these lists. addIndex is the only way
''' to add entries. element and value search a row list, clone rebuilds both sets of links in a copy
''' by slot position, and updateRowCol unlinks small values from the lists but leaves them in
''' vecData_.
''' </summary>
Public Class ClassSparseMatrix_c
    ''' <summary>
    ''' Slots are filled from 0 upward by addIndex, and elementIndex_ counts the filled slots.
    ''' </summary>
    Public vecData_(0) As ClassElement_c
    ''' <summary>
    ''' Head of each row's list, holding the lowest column index; Nothing while the row has no
    ''' entry.
    ''' </summary>
    Public row_(0) As ClassElement_c
    ''' <summary>
    ''' Head of each column's list, holding the lowest row index; Nothing while the column has no
    ''' entry.
    ''' </summary>
    Public col_(0) As ClassElement_c
    Public rowNum_ As Integer
    Public colNum_ As Integer
    Public elementNum_ As Integer
    ''' <summary>
    ''' Next free slot in vecData_, which is also the number of entries accepted so far.
    ''' </summary>
    Public elementIndex_ As Integer = 0

    ''' <summary>
    ''' All three arrays start filled with Nothing; entries only appear through addIndex.
    ''' </summary>
    Public Sub New(elementNum As Integer, rowNum As Integer, colNum As Integer)
        elementNum_ = elementNum
        rowNum_ = rowNum
        colNum_ = colNum
        ReDim vecData_(0 To elementNum - 1)
        ReDim row_(0 To rowNum - 1)
        ReDim col_(0 To colNum - 1)
    End Sub
    ''' <summary>
    ''' The value is changed in place on the shared element objects, so both the row lists and the
    ''' column lists see it.
    ''' </summary>
    Public Sub setConst(v As Double)
        Dim e As ClassElement_c
        For Each e In vecData_
            e.value = v
        Next
    End Sub
    ''' <summary>
    ''' Returns False for an out-of-range row or column or a full store. A repeated (row, col) pair
    ''' is caught while walking the row list and returns False before anything is linked. Because
    ''' elementIndex_ is not advanced, the slot already written is reused by the next call.
    ''' </summary>
    Public Function addIndex(rowIndex As Integer, colIndex As Integer, v As Double)
        If rowIndex < 0 Or rowIndex >= rowNum_ Or colIndex < 0 Or colIndex >= colNum_ Or elementIndex_ >= elementNum_ Then
            Return False
        End If
        Dim data = New ClassElement_c
        data.rowIndex = rowIndex
        data.colIndex = colIndex
        data.value = v
        ' The slot is written before the duplicate checks, but it only counts once the counter
        ' advances at the end.
        vecData_(elementIndex_) = data
        If row_(rowIndex) Is Nothing Then
            row_(rowIndex) = data
        Else
            Dim e As ClassElement_c
            Dim pre As ClassElement_c = row_(rowIndex)
            ' A column lower than the current head's column makes the new entry the new head.
            If pre.colIndex > colIndex Then
                data.rowNextElement = pre
                row_(rowIndex) = data
            Else
                ' Walks pre along the row until the entry fits. For example, if the row holds
                ' columns 1, 4 and 7 and column 5 is added, pre moves from 1 to 4, then sees 7 > 5
                ' and links 5 between 4 and 7.
                Do
                    e = pre.rowNextElement
                    If pre.colIndex = colIndex Then
                        Return False
                    End If
                    ' Reached the end of the row, so the new entry is appended as the tail.
                    If e Is Nothing Then
                        pre.rowNextElement = data
                        Exit Do
                    End If
                    If e.colIndex > colIndex Then
                        pre.rowNextElement = data
                        data.rowNextElement = e
                        Exit Do
                    End If
                    pre = e
                Loop
            End If
        End If
        ' Same ordered insertion for the column list, keyed by row index instead of column index.
        If col_(colIndex) Is Nothing Then
            col_(colIndex) = data
        Else
            Dim e As ClassElement_c
            Dim pre As ClassElement_c = col_(colIndex)
            If pre.rowIndex > rowIndex Then
                col_(colIndex) = data
                data.colNextElement = pre
            Else
                Do
                    e = pre.colNextElement
                    If pre.rowIndex = rowIndex Then
                        Return False
                    End If
                    If e Is Nothing Then
                        pre.colNextElement = data
                        Exit Do
                    End If
                    If e.rowIndex > rowIndex Then
                        pre.colNextElement = data
                        data.colNextElement = e
                        Exit Do
                    End If
                    pre = e
                Loop
            End If
        End If
        ' The count advances only after the entry is linked into both its row and its column.
        elementIndex_ += 1
        Return True
    End Function
    ''' <summary>
    ''' Searches row i from its head and stops as soon as the column passes j, which relies on the
    ''' row list being sorted. i is not range-checked, so it must be a valid row index. A j outside
    ''' the matrix simply finds nothing.
    ''' </summary>
    Public Function element(i As Integer, j As Integer) As ClassElement_c
        Dim e As ClassElement_c = row_(i)
        If e Is Nothing Then
            Return Nothing
        End If
        ' If the head's column is already greater than j, the loop never runs and Nothing is
        ' returned.
        Do While e.colIndex <= j
            If e.colIndex = j Then
                Return e
            End If
            e = e.rowNextElement
            If e Is Nothing Then
                Return Nothing
            End If
            If e.colIndex > j Then
                Return Nothing
            End If
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' A position with no stored entry reads as 0.
    ''' </summary>
    Public Function value(i As Integer, j As Integer) As Double
        Dim e As ClassElement_c = element(i, j)
        If e Is Nothing Then
            Return 0
        Else
            Return e.value
        End If
    End Function
    ''' <summary>
    ''' Copies in three passes. The first pass copies each entry and writes its slot number into the
    ''' source entry's index field, which changes the source object. The second pass uses those
    ''' numbers to point each copy's links at the matching copy slots. The last pass sets the row
    ''' and column heads the same way.
    ''' </summary>
    Public Function clone() As ClassSparseMatrix_c
        Dim index As Integer
        Dim eData As ClassElement_c
        Dim obj As ClassSparseMatrix_c = New ClassSparseMatrix_c(elementNum_, rowNum_, colNum_)
        For index = 0 To elementNum_ - 1
            eData = New ClassElement_c
            eData.rowIndex = Me.vecData_(index).rowIndex
            eData.colIndex = Me.vecData_(index).colIndex
            eData.value = Me.vecData_(index).value
            Me.vecData_(index).index = index
            obj.vecData_(index) = eData
        Next index
        For index = 0 To elementNum_ - 1
            ' For example, if source slot 2's next row entry lives in slot 5, the copy's slot 2 is
            ' linked to the copy's slot 5.
            If Me.vecData_(index).rowNextElement IsNot Nothing Then
                obj.vecData_(index).rowNextElement = obj.vecData_(Me.vecData_(index).rowNextElement.index)
            End If
            If Me.vecData_(index).colNextElement IsNot Nothing Then
                obj.vecData_(index).colNextElement = obj.vecData_(Me.vecData_(index).colNextElement.index)
            End If
        Next index
        For index = 0 To rowNum_ - 1
            If Me.row_(index) IsNot Nothing Then
                obj.row_(index) = obj.vecData_(Me.row_(index).index)
            End If
        Next index
        For index = 0 To colNum_ - 1
            If Me.col_(index) IsNot Nothing Then
                obj.col_(index) = obj.vecData_(Me.col_(index).index)
            End If
        Next index
        Return obj
    End Function
    ''' <summary>
    ''' For every row and every column, unlinks following entries whose value is below v. The head
    ''' itself is never tested, so a head below v stays in place. Each row_ and col_ entry is
    ''' dereferenced without a Nothing check, so every row and column must have a head when this
    ''' runs.
    ''' </summary>
    Public Sub updateRowCol(v As Double)
        Dim e As ClassElement_c
        Dim pre As ClassElement_c
        Dim i As Integer
        For i = 0 To rowNum_ - 1
            pre = row_(i)
            e = pre.rowNextElement
            Do While e IsNot Nothing
                ' When an entry is removed, pre stays put, so a run of small entries is skipped in
                ' one go. For example, row values 3, 1, 0.5, 4 with v = 2 keep 3 as the head,
                ' unlink 1 and 0.5, and link 4 directly after 3.
                If e.value < v Then
                    e = e.rowNextElement
                    pre.rowNextElement = e
                Else
                    pre = e
                    e = pre.rowNextElement
                End If
            Loop
        Next i
        For i = 0 To colNum_ - 1
            pre = col_(i)
            e = pre.colNextElement
            Do While e IsNot Nothing
                If e.value < v Then
                    e = e.colNextElement
                    pre.colNextElement = e
                Else
                    pre = e
                    e = pre.colNextElement
                End If
            Loop
        Next i
    End Sub
End Class
