''' <summary>
''' Keeps a word list for prefix completion: each word is stored once in keyWord_, and every
''' lower-cased prefix of it maps, in mapKey_, to a list of slot indexes kept in alphabetical order
''' of the lower-cased words. AddKey fills a slot and threads its index into the list of each
''' prefix. GetTip reads a prefix list back as the words in their original casing. DeleteKey and
''' Clear take indexes out of the lists. Words added with isfun set are also recorded in funKey_;
''' DeleteKey refuses them, Clear without isall keeps them, and InitNote adds the mapNote_ keys as
''' such words.
''' </summary>
Public Class ClassKeyTip
    ''' <summary>
    ''' Slot storage. A deleted word keeps its slot; only Clear lowers currentIndex_, so later words
    ''' overwrite slots.
    ''' </summary>
    Private keyWord_(0) As KeyTip_t
    Private currentIndex_ As Integer
    ''' <summary>
    ''' Maps each prefix of every stored lower-cased word (first letter, first two letters, up to
    ''' the whole word) to its slot indexes.
    ''' </summary>
    Private mapKey_ As New Dictionary(Of String, ArrayList)
    Private funKey_ As New Dictionary(Of String, Integer)
    Public mapNote_ As New Dictionary(Of String, String)
    Public Sub InitNote()
        Dim pair As KeyValuePair(Of String, String)

        For Each pair In mapNote_
            ' AddKey skips a key already present in any casing.
            AddKey(pair.Key, True)
        Next
    End Sub


    Public Function isFunKey(ByRef v As String) As Boolean
        Return funKey_.ContainsKey(v.ToLower)
    End Function
    Public Function AddKey(ByRef v As String, Optional isfun As Boolean = False) As Boolean
        ' Rejecting a word present in any casing also keeps funKey_.Add below from meeting a
        ' duplicate.
        If IsExitKey(v) = True Then
            Return False
        End If
        Dim key As String = v.ToLower
        keyWord_(currentIndex_) = New KeyTip_t(key, v, isfun)
        If isfun = True Then
            funKey_.Add(key, currentIndex_)
        End If
        ' Keeps a spare slot past currentIndex_: from the initial single slot, adding the first
        ' word grows the array to &H101 slots.
        If currentIndex_ + 1 = keyWord_.Length Then
            ReDim Preserve keyWord_(currentIndex_ + &H100)
        End If
        Dim lenKey As Integer = key.Length
        Dim lastKey As String = Mid(key, 1, 1)
        Dim index As Integer
        ' The first-letter list holds every word with that letter, so the new word's sort position
        ' is found here and recorded in the flags used for the longer prefixes below.
        If mapKey_.ContainsKey(lastKey) = True Then

            Dim ar As ArrayList = mapKey_.Item(lastKey)
            Dim preIndex As Integer = 0
            Dim lastIndex As Integer = ar.Count - 1

            index = lastIndex
            ' Equal keys cannot occur, since duplicates were rejected, so only a word between the
            ' first and last entries needs a search.
            If keyWord_(ar.Item(index)).key < key Then
                index = index + 1
            ElseIf keyWord_(ar.Item(0)).key > key Then
                index = 0

            Else
                ' Halves the window until it spans at most eight entries. "/" gives a Double
                ' rounded half to even, so (0+11)/2 becomes 6.
                While preIndex + 8 < lastIndex
                    index = (preIndex + lastIndex) / 2
                    If keyWord_(ar.Item(index)).key > key Then
                        lastIndex = index
                    Else
                        preIndex = index
                    End If
                End While
                ' The scan stops at the first larger word; if none is found, index ends at the old
                ' lastIndex, whose word is known to be larger.
                lastIndex = lastIndex - 1
                For index = preIndex + 1 To lastIndex
                    If keyWord_(ar.Item(index)).key > key Then
                        Exit For
                    End If
                Next
            End If

            ' False marks words sorting before the new one, True those after it. For example, with
            ' abc, abd, azz and new abe, index becomes 2, so only azz is flagged True.
            For i = 0 To index - 1
                keyWord_(ar.Item(i)).flag = False
            Next
            For i = index To ar.Count - 1
                keyWord_(ar.Item(i)).flag = True
            Next
            ar.Insert(index, currentIndex_)
        Else
            Dim keyArr As New ArrayList
            keyArr.Add(currentIndex_)
            mapKey_.Add(lastKey, keyArr)
        End If

        ' Every word in a longer-prefix list is also in the first-letter list, so inserting before
        ' the first flagged entry keeps that list sorted. With none flagged, j ends at Count and
        ' the index is appended; abe goes at the end of list ab (abc, abd).
        For i = 2 To lenKey
            lastKey = Mid(key, 1, i)
            If mapKey_.ContainsKey(lastKey) = True Then
                Dim ar As ArrayList = mapKey_.Item(lastKey)
                Dim j As Integer = 0
                For j = 0 To ar.Count - 1
                    If keyWord_(ar.Item(j)).flag = True Then
                        Exit For
                    End If
                Next
                ar.Insert(j, currentIndex_)

            Else
                Dim keyArr As New ArrayList
                keyArr.Add(currentIndex_)
                mapKey_.Add(lastKey, keyArr)
            End If
        Next
        currentIndex_ += 1
        Return True
    End Function
    Public Function DeleteKey(ByRef v As String) As Boolean


        ' Only a whole stored word can be removed; marking it delete lets the shorter prefix lists
        ' below find it.
        Dim key As String = v.ToLower
        If mapKey_.ContainsKey(key) = False Then
            Return False
        End If
        Dim ar As ArrayList = mapKey_.Item(key)
        Dim i As Integer = 0
        For i = 0 To ar.Count - 1
            If keyWord_(ar.Item(i)).key = key Then
                ' Fun words cannot be deleted.
                If keyWord_(ar.Item(i)).isFun = True Then
                    Return False
                End If
                keyWord_(ar.Item(i)).delete = True
                Exit For
            End If
        Next
        If i = ar.Count Then
            Return False
        End If
        If ar.Count = 1 Then
            mapKey_.Remove(key)
        Else
            ar.RemoveAt(i)
        End If
        Dim lastKey As String = ""
        ' Each shorter prefix list holds this word. A list of one holds only it and is dropped;
        ' otherwise the first delete-marked index is removed, which is this word because earlier
        ' deleted words were already taken out of every list.
        For j = 1 To key.Length - 1
            lastKey = Mid(key, 1, j)
            ar = mapKey_.Item(lastKey)
            If ar.Count = 1 Then
                mapKey_.Remove(lastKey)
            Else
                For i = 0 To ar.Count - 1
                    If keyWord_(ar.Item(i)).delete = True Then
                        ar.RemoveAt(i)
                        Exit For
                    End If
                Next
            End If
        Next
        Return True

    End Function
    Public Function IsExitKey(ByRef v As String) As Boolean
        ' True only when v is a whole stored word in any casing; a prefix of a longer word gives
        ' False.
        Dim key As String = v.ToLower
        If mapKey_.ContainsKey(key) = False Then
            Return False
        End If
        Dim ar As ArrayList = mapKey_.Item(key)
        For Each index In ar
            If keyWord_(index).key = key Then
                Return True
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' Fills ret with the original-cased words starting with tip, in lower-case sort order. Returns
    ''' False and leaves ret untouched when no word has that prefix.
    ''' </summary>
    Public Function GetTip(ByRef tip As String, ByRef ret() As String) As Boolean
        Dim key As String = tip.ToLower
        If mapKey_.ContainsKey(key) = False Then
            Return False
        End If
        Dim ar As ArrayList = mapKey_.Item(key)
        Dim len As Integer = ar.Count - 1
        ReDim ret(len)
        For i = 0 To len
            ret(i) = keyWord_(ar.Item(i)).value
        Next
        Return True

    End Function
    Public Sub Clear(Optional isall As Boolean = False)

        ' The full reset keeps keyWord_ contents and mapNote_; later AddKey calls overwrite slots
        ' from 0.
        If isall Then
            currentIndex_ = 0
            mapKey_.Clear()
            funKey_.Clear()
            Exit Sub

        End If


        ' Each list is walked backwards so RemoveAt does not shift unvisited items. Empty keys are
        ' removed after the loop, since the dictionary cannot change while enumerated.
        Dim removeS As New ArrayList
        For Each pair In mapKey_

            Dim ar As ArrayList = pair.Value
            Dim i As Integer = ar.Count
            While i > 0
                i = i - 1
                If keyWord_(ar.Item(i)).isFun = False Then
                    ar.RemoveAt(i)
                End If
            End While
            If ar.Count = 0 Then
                removeS.Add(pair.Key)
            End If
        Next
        For Each k In removeS
            mapKey_.Remove(k)
        Next
        ' Moves currentIndex_ just past the highest fun slot, so later words overwrite the slots
        ' above it. With no fun slot, it stays unchanged.
        For i = currentIndex_ - 1 To 0 Step -1
            If keyWord_(i).isFun Then
                currentIndex_ = i + 1
                Exit Sub
            End If

        Next

    End Sub


End Class
