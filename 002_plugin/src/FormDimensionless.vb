''' <summary>
''' Builds a unit-conversion form from a UintDless.ini file and keeps every derived unit's displayed
''' value in step with the chosen base units. LoadForm reads the "main={...}" section to fill six
''' base-dimension combo boxes and their scale factors, then turns each "name=[...]" block into a
''' row of label, text box and combo box stored in Obj. Each row's value is the selected unit factor
''' times the product of the base factors raised to that row's exponents. Changing a base unit
''' recomputes all rows through NewAll, gated by IsOKALL; changing a row's unit recomputes only that
''' row.
''' </summary>
Public Class FormDimensionless
    ''' <summary>
    ''' Current scale factor for each base dimension, taken from the selected entry of its base
    ''' combo box.
    ''' </summary>
    Public Length, Time, Temperature, Weight, Electric, Mol, LightIntensity As Double
    Public LengthObj As New ClassDimensionlessForm
    Public TimeObj As New ClassDimensionlessForm
    Public WeightObj As New ClassDimensionlessForm
    Public ElectricObj As New ClassDimensionlessForm
    Public MolObj As New ClassDimensionlessForm
    Public LightIntensityObj As New ClassDimensionlessForm
    Public Obj(0) As ClassDimensionlessForm
    Private IsOKALL As Boolean = False
    Public Sub NewUint(ByRef P As ClassDimensionlessForm)

        Dim t As Double
        ' For example, if Length = 1000 and P.Length = 2 with the other exponents 0, then t = 1e6,
        ' and a unit factor of 0.5 shows 500000.
        t = Length ^ P.Length * Time ^ P.Time * Temperature ^ P.Temperature * Weight ^ P.Weight * Electric ^ P.Electric * Mol ^ P.Mol * LightIntensity ^ P.LightIntensity
        P.TextBox.Text = (P.Value(P.Combox.SelectedIndex) * t).ToString

    End Sub
    ''' <summary>
    ''' Instead of keeping the user's unit, this picks the row's unit whose scaled value is nearest
    ''' 1 by ratio, using max(v, 1/v) as the distance.
    ''' </summary>
    Public Sub NewUintMatch(ByRef P As ClassDimensionlessForm)
        Dim t, v, jz As Double
        Dim i, j As Integer
        t = Length ^ P.Length * Time ^ P.Time * Temperature ^ P.Temperature * Weight ^ P.Weight * Electric ^ P.Electric * Mol ^ P.Mol * LightIntensity ^ P.LightIntensity
        v = P.Value(0) * t
        ' A zero value is given distance 1e200, so it is picked only if no nonzero entry exists.
        If v = 0 Then jz = 1.0E+200 Else If v > 1 Then jz = v Else jz = 1 / v
        j = 0
        Dim t1, tv As Double
        For i = 1 To P.Value.Length - 1
            tv = P.Value(i) * t
            If tv = 0 Then t1 = 1.0E+200 Else If tv > 1 Then t1 = tv Else t1 = 1 / tv
            ' Because the test is <=, a tie goes to the later index. With t = 1000 and factors {1,
            ' 0.001}, index 0 gives 1000 and index 1 gives 1, so index 1 wins.
            If t1 <= jz Then
                jz = t1
                v = tv
                j = i
            End If
        Next
        P.TextBox.Text = v.ToString
        If P.Combox.SelectedIndex <> j Then
            ' Clearing IsOKALL while the selection changes keeps NewAll from running. The row's
            ' own handler rewrites the text with Value(j)*t, which is the same value. IsOKALL is
            ' left True afterwards whatever it was before.
            IsOKALL = False
            P.Combox.SelectedIndex = j
            IsOKALL = True
        End If
    End Sub
    Private Sub FormDimensionless_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' No "C" line in the ini ever assigns Temperature, so it is fixed at 1. That makes its
        ' exponent have no effect instead of zeroing t.
        Temperature = 1

        LoadForm()
        ComboBox_Temp.SelectedIndex = 0
        ' IsOKALL stays False until loading ends. Selecting index 0 in the base combo boxes during
        ' LoadForm fires their handlers before Obj is filled.
        IsOKALL = True
        Me.TopMost = FormNumber.TopMost
    End Sub
    Private Sub LoadForm()
        ' Rg matches every "name=[..." block up to, but not including, the closing bracket. Rgm
        ' captures the body of "main={...}".
        Dim Rg As New System.Text.RegularExpressions.Regex("(?i)[\u4E00-\u9FA5a-z_\d]+=\[[^\]]+")
        Dim Rgm As New System.Text.RegularExpressions.Regex("(?i)(?<=main\=\{)[^}]+")
        ' Rgc deletes // comments through the end of the line and every space, so names and values
        ' in the ini cannot contain spaces.
        Dim Rgc As New System.Text.RegularExpressions.Regex("//.+| +")
        Dim sF As String = FormNumber.ApplicationDirectoryName & "UintDless.ini"
        Dim s(0), sx(0), S1 As String
        Dim i, j, n, S2 As Integer
        Dim m As System.Text.RegularExpressions.Match = Nothing
        Dim P As ClassDimensionlessForm = Nothing
        If Not My.Computer.FileSystem.FileExists(sF) Then
            MessageBox.Show("文件丢失:" & sF)
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            Exit Sub
        End If
        ' The file is read with the system default ANSI code page.
        sF = My.Computer.FileSystem.ReadAllText(sF, System.Text.Encoding.Default)
        sF = Rgc.Replace(sF, "")
        If Rgm.IsMatch(sF) Then GoTo 2
1:      MessageBox.Show("单位量纲文件有误")
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        Exit Sub
2:      m = Rgm.Match(sF)
        Rgm = New System.Text.RegularExpressions.Regex("\n")
        ' Newlines become "|" separators. The loop below aborts if the section is nothing but
        ' separators.
        S1 = Rgm.Replace(m.Value, "|").Replace(vbCr, "")
        Do While S1.StartsWith("|")
            If S1.Length = 1 Then GoTo 1
            S1 = Mid(S1, 2, S1.Length - 1)
        Loop
        Do While S1.EndsWith("|")
            S1 = Mid(S1, 1, S1.Length - 1)
        Loop
        s = S1.Split("|"c)
        n = 1
        j = s.Length

        ' At least six lines are required, one for each base dimension the Select handles.
        If j < 6 Then GoTo 1
        For i = 0 To j - 1
            S1 = s(i)
            S2 = S1.IndexOf("=")
            If S2 > 0 Then
                Dim LX As String = Mid(S1, 1, S2).ToUpper
                ' S1 becomes everything after the first "=", a ';'-separated list of "name,factor"
                ' pairs passed to AddItem.
                S1 = Mid(S1, S2 + 2, S1.Length - S2 - 1)
                Select Case LX
                    Case "L"
                        If AddItem(ComboBox_Length, S1, LengthObj) Then
                            n += 1 : Length = LengthObj.Value(0)
                        End If
                    Case "W"
                        If AddItem(ComboBox_Weight, S1, WeightObj) Then
                            n += 1 : Weight = WeightObj.Value(0)
                        End If
                    Case "T"
                        If AddItem(ComboBox_Time, S1, TimeObj) Then
                            n += 1 : Time = TimeObj.Value(0)
                        End If
                    Case "C"

                    Case "A"
                        If AddItem(ComboBox_A, S1, ElectricObj) Then
                            n += 1 : Electric = ElectricObj.Value(0)
                        End If
                    Case "M"
                        If AddItem(ComboBox_Mol, S1, MolObj) Then
                            n += 1 : Mol = MolObj.Value(0)
                        End If
                    Case "K"
                        If AddItem(ComboBox_K, S1, LightIntensityObj) Then
                            n += 1 : LightIntensity = LightIntensityObj.Value(0)
                        End If
                End Select
            End If
        Next
        ' n starts at 1 and grows once per accepted dimension, so reaching 7 means L, W, T, A, M
        ' and K were each loaded. A repeated letter is refused by AddItem and is not counted
        ' twice.
        If n <> 7 Then GoTo 1
        P = New ClassDimensionlessForm
        ' The first block reuses the designer controls Label_0, TextBox_0 and ComboBox_0. Later
        ' blocks get new controls that copy their fonts and sizes.
        Obj(0) = P
        P.Label = Label_0
        P.TextBox = TextBox_0
        P.Combox = ComboBox_0
        i = 0
        Rgm = New System.Text.RegularExpressions.Regex("[;\n]+")
        For Each m In Rg.Matches(sF)
            S1 = m.Value
            S1 = S1.Replace(vbCr, "")
            S1 = Rgm.Replace(S1, ";")
            S2 = S1.IndexOf("=")
            If i <> 0 Then
                ReDim Preserve Obj(i)
                P = New ClassDimensionlessForm
                Obj(i) = P
                P.Label = New Label
                P.TextBox = New TextBox
                P.Combox = New ComboBox
                P.Label.Font = Label_0.Font
                P.TextBox.Font = TextBox_0.Font
                P.Combox.Font = ComboBox_0.Font
                P.Combox.Width = ComboBox_0.Width
                P.Combox.Height = ComboBox_0.Height
                P.Combox.DropDownStyle = ComboBoxStyle.DropDownList
                P.TextBox.Width = TextBox_0.Width
                P.TextBox.Height = TextBox_0.Height
            End If
            P.Label.Text = Mid(S1, 1, S2)
            ' Skips the "=[" after the label.
            S1 = Mid(S1, S2 + 3, S1.Length - S2 - 2)
            Do While S1.EndsWith(";")
                S1 = Mid(S1, 1, S1.Length - 1)
            Loop
            Do While S1.StartsWith(";")
                S1 = Mid(S1, 2, S1.Length - 1)
            Loop
            s = S1.Split(";"c)
            j = s.Length - 1
            n = 0
            For S2 = 0 To j
                If s(S2) <> "" Then n += 1
            Next
            ' A block needs at least two non-empty entries: one exponent row and one unit. Value
            ' is sized to hold one slot per unit.
            If n > 1 Then
                n -= 2
                ReDim P.Value(n)
                For S2 = 0 To j - 1
                    If s(S2) <> "" Then Exit For
                Next
                ' The first non-empty entry holds exponents in the order Length, Weight, Time,
                ' Temperature, Electric, Mol, LightIntensity. Trailing ones may be omitted and
                ' keep their default. For example, "Speed=[1,0,-1;m/s,1;km/h,0.2777]" gives Length
                ' 1 and Time -1.
                sx = s(S2).Split(","c)
                If Not Double.TryParse(sx(0), P.Length) Then GoTo 1
                If sx.Length > 1 Then
                    If Not Double.TryParse(sx(1), P.Weight) Then GoTo 1
                    If sx.Length > 2 Then
                        If Not Double.TryParse(sx(2), P.Time) Then GoTo 1
                        If sx.Length > 3 Then
                            If Not Double.TryParse(sx(3), P.Temperature) Then GoTo 1
                            If sx.Length > 4 Then
                                If Not Double.TryParse(sx(4), P.Electric) Then GoTo 1
                                If sx.Length > 5 Then
                                    If Not Double.TryParse(sx(5), P.Mol) Then GoTo 1
                                    If sx.Length > 6 Then
                                        If Not Double.TryParse(sx(6), P.LightIntensity) Then GoTo 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                S2 += 1 : n = 0
                For S2 = S2 To j
                    If s(S2) <> "" Then
                        sx = s(S2).Split(","c)
                        ' Unlike AddItem, a malformed unit pair here aborts the whole load through
                        ' the error label.
                        If sx.Length = 2 AndAlso (sx(0) <> "" And Double.TryParse(sx(1), P.Value(n))) Then
                            n += 1
                            P.Combox.Items.Add(sx(0))
                        Else
                            GoTo 1
                        End If
                    End If
                Next
            Else
                GoTo 1
            End If
            If i <> 0 Then
                ' Rows are stacked 32 pixels apart. A row that would reach the form's bottom
                ' starts a new column 388 pixels to the right, back at ComboBox_0's top.
                P.Combox.Top = Obj(i - 1).Combox.Top + 32
                If P.Combox.Top + 34 >= Me.Height Then
                    P.Combox.Left = Obj(i - 1).Combox.Left + 388
                    P.Combox.Top = ComboBox_0.Top
                Else
                    P.Combox.Left = Obj(i - 1).Combox.Left
                End If
                P.Label.Top = P.Combox.Top + 3
                P.TextBox.Top = P.Combox.Top
                P.Label.Left = P.Combox.Left - ComboBox_0.Left + Label_0.Left
                P.TextBox.Left = P.Combox.Left - ComboBox_0.Left + TextBox_0.Left
                Me.Controls.Add(P.TextBox) : Me.Controls.Add(P.Label) : Me.Controls.Add(P.Combox)
                P.Combox.SelectedIndex = 0
            End If
            ' ComboxSelectIndex reads the row index back from the digits after "S", so this name
            ' must match the row's position in Obj.
            P.Combox.Name = "S" & i.ToString
            AddHandler P.Combox.SelectedIndexChanged, AddressOf Me.ComboxSelectIndex
            ' The handler is attached only now, and the index may already be 0, in which case no
            ' event fires. The next line then computes the text directly.
            P.Combox.SelectedIndex = 0
            If P.TextBox.Text = "" Then ComboxSelectIndex(P.Combox, Nothing)
            i += 1
        Next
    End Sub
    ''' <summary>
    ''' This recomputes only this row, always with NewUint, even when match mode is checked.
    ''' </summary>
    Private Sub ComboxSelectIndex(ByVal f As ComboBox, ByVal e As EventArgs)
        Dim sName As String = f.Name
        Dim I As Integer = sName.Length
        I = CInt(Mid(sName, 2, I - 1))
        NewUint(Obj(I))
    End Sub

    ''' <summary>
    ''' This accepts a combo box that is empty or holds a single empty item. Any other state returns
    ''' False, which is how duplicate dimension lines are refused. Pairs that fail to parse are
    ''' skipped silently.
    ''' </summary>
    Private Function AddItem(ByRef P As ComboBox, ByRef s As String, ByRef PC As ClassDimensionlessForm) As Boolean
        Dim s1(0) As String
        Dim s2(1) As String
        Dim i, j As Integer
        Dim B As Boolean = False
        If P.Items.Count > 1 Then Return False
        If P.Items.Count = 1 Then
            If P.Items(0) <> "" Then Return False
            P.Items.Clear()
        End If
        ReDim PC.Value(0)
        j = 0
        s1 = s.Split(";"c)
        Dim g As Double
        For i = 0 To s1.Length - 1
            s2 = s1(i).Split(","c)
            If s2.Length = 2 AndAlso (s2(0) <> "" And Double.TryParse(s2(1), g)) Then
                B = True
                P.Items.Add(s2(0))
                ' Value starts with one slot and grows one slot at a time as valid pairs arrive,
                ' keeping it index-aligned with the combo items.
                If PC.Value.Length = j Then ReDim Preserve PC.Value(j)
                PC.Value(j) = g
                j += 1
            End If
        Next
        ' Selecting the first item fires that base combo box's handler, which loads its factor
        ' into the matching field.
        If B Then P.SelectedIndex = 0
        Return B
    End Function
    Private Sub NewAll()
        ' This does nothing until loading has finished, and nothing while NewUintMatch is changing
        ' a row's selection.
        If IsOKALL Then
            If CheckBox_Match.Checked Then
                For Each X As ClassDimensionlessForm In Obj
                    NewUintMatch(X)
                Next
            Else
                For Each X As ClassDimensionlessForm In Obj
                    NewUint(X)
                Next
            End If
        End If
    End Sub
    Private Sub ComboBox_Length_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Length.SelectedIndexChanged
        ' The base combo items and Value entries share indices, because AddItem fills both
        ' together.
        Length = LengthObj.Value(ComboBox_Length.SelectedIndex)
        NewAll()
    End Sub

    Private Sub ComboBox_Weight_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Weight.SelectedIndexChanged
        Weight = WeightObj.Value(ComboBox_Weight.SelectedIndex)
        NewAll()
    End Sub

    Private Sub ComboBox_Time_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Time.SelectedIndexChanged
        Time = TimeObj.Value(ComboBox_Time.SelectedIndex)
        NewAll()
    End Sub

    Private Sub ComboBox_A_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_A.SelectedIndexChanged
        Electric = ElectricObj.Value(ComboBox_A.SelectedIndex)
        NewAll()
    End Sub

    Private Sub ComboBox_Mol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Mol.SelectedIndexChanged
        Mol = MolObj.Value(ComboBox_Mol.SelectedIndex)
        NewAll()
    End Sub

    Private Sub ComboBox_K_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_K.SelectedIndexChanged
        LightIntensity = LightIntensityObj.Value(ComboBox_K.SelectedIndex)
        NewAll()
    End Sub
End Class
