' Builds the word list held by a ClassKeyTip from a pipe-separated string. tips_ is filled either
' from file names in a folder (AddKey) or from the keys of obj_.mapNote_ (UpdateTips). Run then
' rebuilds obj_ from it, optionally adds control names and the word ans, and folds mapNote_ keys
' to lower case. obj_ must be set and tips_ must not be Nothing before Run.
Imports System.Text
Public Class ThreadKeyTip
    Public tips_ As String
    Public obj_ As ClassKeyTip
    Public addAns_ As Boolean = True
    Public isVB_ As Boolean = False
    ''' <summary>
    ''' Appends a |name for each file, with spaces removed and the name cut at its first dot. Names
    ''' starting with a dot are skipped, and a missing folder changes nothing; files "my file.txt"
    ''' and "readme" append |myfile|readme.
    ''' </summary>
    Public Sub AddKey(ByRef dir As String)
        If My.Computer.FileSystem.DirectoryExists(dir) Then
            Dim fileKey As New StringBuilder

            For Each Name As String In My.Computer.FileSystem.GetFiles(dir)
                Dim f_name As String = My.Computer.FileSystem.GetFileInfo(Name).Name
                f_name = f_name.Replace(" ", "")
                Dim si As Integer = f_name.IndexOf(".")
                If si = 0 Then
                    Continue For
                End If
                fileKey.Append("|")
                If si = -1 Then
                    fileKey.Append(f_name)
                Else
                    fileKey.Append(Mid(f_name, 1, si))
                End If
            Next
            tips_ += fileKey.ToString
        End If
    End Sub
    ''' <summary>
    ''' Replaces tips_ with the mapNote_ keys, sorted and each preceded by |.
    ''' </summary>
    Public Sub UpdateTips()

        Dim l As List(Of String) = New List(Of String)
        For Each pair In obj_.mapNote_
            l.Add(pair.Key)
        Next
        l.Sort()
        Dim v As New StringBuilder
        For Each p In l
            v.Append("|")
            v.Append(p)

        Next
        tips_ = v.ToString()
    End Sub
    Public Sub Run()

        ' Commas count as separators like |. Blank items are skipped, and each item becomes a fun
        ' word, so Clear(False) keeps it.
        obj_.Clear(True)
        tips_ = tips_.Replace(",", "|")
        Dim v As String
        Dim tt() As String = tips_.Split("|")
        Dim i As Integer
        For i = 0 To tt.Length - 1
            v = Trim(tt(i))
            If v.Length = 0 Then
                Continue For
            End If
            obj_.AddKey(v, True)
        Next
        If isVB_ Then
            AddControl()
        End If
        If addAns_ Then
            ' ans goes in as an ordinary word, so Clear(False) removes it.
            obj_.AddKey("ans")
        End If
        ' Keys differing only in case merge into one lower-case key; a later non-empty note
        ' replaces an earlier one, an empty one does not. The old dictionary is emptied first, so
        ' code still holding it sees no entries.
        If obj_.mapNote_.Count <> 0 Then
            Dim newMap As New Dictionary(Of String, String)
            For Each pair In obj_.mapNote_
                If newMap.ContainsKey(pair.Key.ToLower) Then
                    If pair.Value.Length <> 0 Then
                        newMap(pair.Key.ToLower) = pair.Value
                    End If
                Else
                    newMap.Add(pair.Key.ToLower, pair.Value)
                End If

            Next
            obj_.mapNote_.Clear()
            obj_.mapNote_ = newMap
        End If

    End Sub
    Private Sub AddControl()
        Dim ll As New Dictionary(Of String, String)
        ' Each instance is created only to get its runtime type.
        Dim types() As Object = New Object() {New Form, New Button, New Label, New PictureBox, New TextBox, New RichTextBox, New ComboBox, New NumericUpDown, New Panel, New TabControl, New TreeView, New Plural}
        Dim i As Integer
        For i = 0 To types.Length - 1
            Dim ff As Object = types(i)
            Dim t As Type = ff.GetType()
            ModuleFun.ReflectionNET(t, ll, False)
            Dim s As String = ff.GetType.ToString
            ' Keeps the text after the last dot: in System.Windows.Forms.Button the last dot is at
            ' 21, so Mid takes the 6 characters Button.
            Dim idx As Integer = InStrRev(s, ".")
            s = Mid(s, idx + 1, s.Length - idx)
            ll.Add(s.ToLower, s)
            ll.Add("as " & s.ToLower, "As " & s)
            ll.Add("as new " & s.ToLower, "As New " & s)
            ll.Add("new " & s.ToLower, "New " & s)
        Next
        ll.Add("real", "Real")
        ll.Add("imag", "Imag")
        ' The original-cased values are added; AddKey lower-cases them for lookup and skips any
        ' already present.
        For Each v In ll
            obj_.AddKey(v.Value, True)
        Next

    End Sub
End Class
