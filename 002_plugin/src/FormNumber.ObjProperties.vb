' Script commands that read and change properties of .NET objects held in ObjVar_, mostly
' controls, and bind their Click and KeyDown events to script code. Each command resolves its
' argument names through GetObjIndex, GetSymIndex or GetMathIndex, then touches the object by late
' binding or reflection inside a Try. Apart from GetVarInfo and the two event handlers, every
' command ends with ObjSetFlag, which reports 1 on success and 0 otherwise. Getters place results
' at output index 0 (0 and 1 for fonts) or in the symbol named Names(0), then put the flag at the
' next index; setters put it at index 0. ObjEvent stores code that ObjClick and ObjKeyDown later
' find by control Name and run.
Imports System.Math
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports TalteVio

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "obj获取信息"

    ''' <summary>
    ''' Describes a name as text and appends it to the symbol named Names(0). Lookup order is
    ''' symbol, then object, then matrix, so the first kind that knows the name wins; an unknown
    ''' name appends an empty string.
    ''' </summary>
    Private Sub GetVarInfo(ByVal a As String)
        Dim v As Integer = GetSymIndex(a)
        Dim s As String = ""
        If v <> -1 Then
            s = "sym , " & SymValue_(v).ArryValue.Count.ToString
        Else
            v = GetObjIndex(a)
            If v <> -1 Then
                s = "obj , " & vbCrLf & Run_Function.GetObjInfo(ObjVar_(v).Value.GetType)
            Else
                v = GetMathIndex(a)
                If v <> -1 Then
                    ' Columns are derived from the element count, e.g. a 3x4 matrix has K1.Length
                    ' 12 and m 3, giving "matrix , 3 , 4".
                    s = "matrix , " & Math1(v).m.ToString & " , " & (Math1(v).K1.Length \ Math1(v).m).ToString
                End If
            End If
        End If
        v = SymIndex(Names(0))
        SymValue_(v).ArryValue.Add(s)
        DispSyms(v)
    End Sub


#End Region

#Region "属性与方法操作属性"
    ''' <summary>
    ''' Reads or writes one public property chosen by reflection, so it works for properties the
    ''' dedicated Set/Get commands below do not cover.
    ''' </summary>
    Private Sub GetObjProperty(ByVal obj As String, ByVal pro As String, ByVal value As String, ByRef isSet As Boolean)
        Dim ex As Integer = GetObjIndex(obj)
        Dim flag As Integer = 0
        Dim b(0, 0) As Double
        If ex <> -1 Then
            ' The property name comes through getSymMatrix and is lowercased, and the loop also
            ' lowercases each PropertyInfo name, so matching ignores case; the first match in
            ' GetProperties order is used.
            pro = getSymMatrix(pro).ToLower
            Dim obj1 As Object = ObjVar_(ex).Value
            Dim objtype As Type = obj1.GetType
            Dim pi As PropertyInfo = Nothing
            Dim found As Boolean = False
            For Each pi In objtype.GetProperties
                If pi.Name.ToLower = pro Then
                    found = True
                    Exit For
                End If
            Next
            Me.Anchor = AnchorStyles.Top
            If found = True Then
                Try
                    ' The property's type name tells CopyObjVar what to convert the script value
                    ' into before SetValue; a failed conversion leaves flag at 0 without throwing.
                    Dim typeName As String = getNetTypeName(pi.PropertyType).ToLower
                    If isSet = True Then
                        Dim newvalue As Object = Nothing
                        If CopyObjVar(value, newvalue, typeName) Then
                            pi.SetValue(obj1, newvalue, Nothing)
                            flag = 1
                        End If
                    Else
                        ' For a read, CopyObjVar stores the value under Names(0), the symbol that
                        ' receives the command's result.
                        Dim i As Object = pi.GetValue(obj1, Nothing)
                        CopyObjVar(i, Names(0))
                        flag = 1
                    End If
                Catch ex1 As Exception

                End Try
            End If
        End If
        ' Setters report the flag at index 0; a read reports it at index 1, after the value.
        If isSet Then
            ObjSetFlag(flag, 0)
        Else
            ObjSetFlag(flag, 1)
        End If
    End Sub
#End Region


#Region "设置控件相关的属性1"
    Private Sub SetObjVisible(ByVal obj As String, ByVal xy As String, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim ex As Integer = GetObjIndex(obj)
        Dim flag As Integer = 0
        If ex <> -1 Then
            xy = getSymMatrix(xy)
            ' Only the exact text "0" hides the control; any other text, including "false", makes
            ' it visible.
            Dim s As Boolean = "0" <> xy
            Try
                ' Value is used late-bound, so an object without a Visible member throws at run
                ' time; the Catch turns that into flag 0.
                ObjVar_(ex).Value.Visible = s
                flag = 1
            Catch ex1 As Exception

            End Try
        End If
        ObjSetFlag(flag, 0)
    End Sub

    Private Sub GetObjVisible(ByVal obj As String)
        Dim flag As Integer = 0
        Dim ex As Integer = GetObjIndex(obj)
        If ex <> -1 Then
            Dim xy(0, 0) As Double
            Try
                If ObjVar_(ex).Value.Visible Then
                    xy(0, 0) = 1
                End If
                flag = 1
            Catch ex1 As Exception

            End Try
            ' The 1x1 matrix is shown even when the read failed, in which case it holds 0 and the
            ' flag is also 0.
            ShowMatrix(xy, 0)
        End If
        ObjSetFlag(flag, 1)
    End Sub

    Private Sub SetObjForeColor(ByVal obj As String, ByVal c As String, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim ex As Integer = GetObjIndex(obj)
        Dim flag As Integer = 0
        If ex > 0 Then
            Dim s As Color
            If CopyObjVar(c, s, "color") Then
                Try
                    ObjVar_(ex).Value.ForeColor = s
                    flag = 1
                Catch ex1 As Exception

                End Try
            End If
        End If
        ObjSetFlag(flag, 0)
    End Sub

    ''' <summary>
    ''' Expects a one-row, two-element matrix holding width then height.
    ''' </summary>
    Private Sub SetObjSize(ByVal obj As String, ByVal xy As String, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim flag As Integer
        Dim ex As Integer = GetObjIndex(obj)
        If ex <> -1 Then
            Dim m As Integer = GetMathIndex(xy)
            If m <> -1 Then
                If Math1(m).m = 1 And Math1(m).K1.Length = 2 Then
                    Try
                        ' The Double elements are converted to Integer with VB rounding, e.g. 10.5
                        ' becomes 10 and 11.5 becomes 12.
                        Dim w As Integer = Math1(m).K1(0, 0)
                        Dim h As Integer = Math1(m).K1(0, 1)
                        ' A negative entry leaves that dimension unchanged, e.g. [-1, 200] changes
                        ' only the height.
                        If w >= 0 Then ObjVar_(ex).Value.Width = w
                        If h >= 0 Then ObjVar_(ex).Value.Height = h
                        flag = 1
                    Catch ex1 As Exception

                    End Try
                End If
            End If
        End If
        ObjSetFlag(flag, 0)
    End Sub

    Private Sub GetObjSize(ByVal obj As String)
        Dim flag As Integer = 0
        Dim ex As Integer = GetObjIndex(obj)
        If ex <> -1 Then
            Dim xy(0, 1) As Double
            Try
                xy(0, 0) = ObjVar_(ex).Value.Width
                xy(0, 1) = ObjVar_(ex).Value.Height
                flag = 1
                ' Unlike GetObjVisible, the matrix is shown only when both reads succeeded.
                ShowMatrix(xy, 0)
            Catch ex1 As Exception

            End Try
        End If
        ObjSetFlag(flag, 1)
    End Sub

    ''' <summary>
    ''' Same one-row, two-element input as SetObjSize, but negative values are applied as given, so
    ''' a control can be placed partly off its parent.
    ''' </summary>
    Private Sub SetObjPosition(ByVal obj As String, ByVal xy As String, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim ex As Integer = GetObjIndex(obj)
        Dim flag As Integer = 0
        If ex <> -1 Then
            Dim m As Integer = GetMathIndex(xy)
            If m <> -1 Then
                If Math1(m).m = 1 And Math1(m).K1.Length = 2 Then
                    Try
                        Dim x As Integer = Math1(m).K1(0, 0)
                        Dim y As Integer = Math1(m).K1(0, 1)
                        ObjVar_(ex).Value.Left = x
                        ObjVar_(ex).Value.Top = y
                        flag = 1
                    Catch ex1 As Exception

                    End Try
                End If
            End If
        End If
        ObjSetFlag(flag, 0)
    End Sub

    Private Sub GetObjPosition(ByVal obj As String)
        Dim flag As Integer = 0
        Dim ex As Integer = GetObjIndex(obj)
        If ex <> -1 Then
            Dim xy(0, 1) As Double
            Try
                xy(0, 0) = ObjVar_(ex).Value.Left
                xy(0, 1) = ObjVar_(ex).Value.Top
                flag = 1
                ShowMatrix(xy, 0)
            Catch ex1 As Exception

            End Try
        End If
        ObjSetFlag(flag, 1)
    End Sub

#End Region

#Region "设置控件相关的属性2"
    Private Sub SetObjText(ByVal obj As String, ByVal x As String, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim ex As Integer = GetObjIndex(obj)
        Dim flag As Integer
        If ex <> -1 Then
            ' The new text goes through getSymMatrix before it is assigned.
            x = getSymMatrix(x)
            Try
                ObjVar_(ex).Value.Text = x
                flag = 1
            Catch ex1 As Exception

            End Try
        End If
        ObjSetFlag(flag, 0)
    End Sub

    Private Sub GetObjText(ByVal obj As String)
        Dim flag As Integer = 0
        Dim ex As Integer = GetObjIndex(obj)
        If ex <> -1 Then
            Try
                Dim s As String = ObjVar_(ex).Value.Text
                ' The text is appended to the result symbol rather than shown as a matrix, because
                ' it is not numeric.
                ex = SymIndex(Names(0))
                SymValue_(ex).ArryValue.Add(s)
                DispSyms(ex)
                flag = 1
            Catch ex1 As Exception

            End Try
        End If
        ObjSetFlag(flag, 1)
    End Sub

    Private Sub GetObjCount(ByVal obj As String)
        Dim flag As Integer = 0
        Dim ex As Integer = GetObjIndex(obj)
        If ex <> -1 Then
            Try
                ' Count is read late-bound, so this works for any object that exposes a Count
                ' member, such as a collection; other objects give flag 0.
                Dim s As Integer = ObjVar_(ex).Value.Count
                ShowMatrix(s, 0)
                flag = 1
            Catch ex1 As Exception

            End Try
        End If
        ObjSetFlag(flag, 1)
    End Sub

    Private Sub GetObjFont(ByVal obj As String)
        Dim flag As Integer = 0
        Dim ex As Integer = GetObjIndex(obj)
        If ex <> -1 Then
            Dim f As Font = Nothing
            Try
                f = ObjVar_(ex).Value.Font
                flag = 1
            Catch ex1 As Exception

            End Try
            ' The font is only shown after a successful read; on failure f is still Nothing.
            If flag = 1 Then
                Dim s As String = f.FontFamily.Name
                ' Family name goes to index 0 and size to index 1, so the flag is reported at
                ' index 2.
                ShowSym(s, 0)
                ShowMatrix(f.Size, 1)
            End If
        End If
        ObjSetFlag(flag, 2)
    End Sub

    Private Sub SetObjFont(ByRef obj As String, ByVal f As String, ByVal s As String, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim ex As Integer = GetObjIndex(obj)
        Dim flag As Integer = 0
        If ex <> -1 Then
            ' If f names an object variable, that object is assigned as the Font directly and the
            ' size argument is ignored.
            Dim exf As Integer = GetObjIndex(f)
            If exf <> -1 Then
                Try
                    ObjVar_(ex).Value.Font = ObjVar_(exf).Value
                    flag = 1
                Catch ex1 As Exception

                End Try
            Else
                exf = GetSymIndex(f)
                If exf <> -1 Then
                    ' A symbol argument supplies the family name from its first element; otherwise
                    ' f is used as the literal family name.
                    f = SymValue_(exf).ArryValue.item(0)
                End If
                s = getSymMatrix(s)
                Dim snum As Single
                ' Text that does not parse leaves snum at 0, and the Font constructor rejects a
                ' size of 0 with an ArgumentException, so the command reports flag 0.
                Single.TryParse(s, snum)
                Try
                    Dim fn As New Font(f, snum)
                    ObjVar_(ex).Value.Font = fn
                    flag = 1
                Catch ex1 As Exception

                End Try
            End If
        End If
        ObjSetFlag(flag, 0)
    End Sub
#End Region



#Region "控件事件操作"
    '设置对象事件发生时触发调用的代码段, 事件声明格式 ObjEvent("obj1" , "事件名" , "回调的代码段")
    'obj1为对象名称,事件名为:click,keydown,
    Private Sub ObjEvent(ByVal obj As String, ByVal s As String, ByRef type_ As Byte, ByRef e As System.Windows.Forms.KeyEventArgs)
        ' The code argument may be a symbol whose elements are joined with vbCrLf, e.g. elements
        ' "a", "b", "c" give "a" & vbCrLf & "b" & vbCrLf & "c"; any other text is used as the code
        ' itself.
        Dim o1 As Integer = GetObjIndex(obj)
        Dim flag As Integer = 0
        If o1 <> -1 Then
            Dim s1 As Integer = GetSymIndex(s)
            If s1 <> -1 Then
                s = SymValue_(s1).ArryValue.Item(0)
                Dim d As Integer = SymValue_(s1).ArryValue.Count - 1
                flag = 1
                ' flag is borrowed as the line index here, running from 1 to Count - 1, and is
                ' reset to 0 afterwards so it again means success.
                Do Until flag > d
                    s &= vbCrLf
                    s += SymValue_(s1).ArryValue.Item(flag)
                    flag += 1
                Loop
                flag = 0
            End If
            Dim ctl As Control
            Try

                ' Assigning to a Control fails for objects that are not controls; the Catch leaves
                ' flag 0.
                ctl = ObjVar_(o1).Value
                ' The click and key handlers find their entry by Name, so an unnamed control is
                ' given a unique name to make it matchable.
                If ctl.Name = "" Then
                    ctl.Name = Guid.NewGuid().ToString("N")
                End If
                Select Case type_
                    Case 0 '点击
                        ObjVar_(o1).ClickCode = s
                        ' Removing before adding keeps a single handler when the event is set
                        ' again, so the code runs once per event; the new code simply replaces
                        ' ClickCode.
                        RemoveHandler ctl.Click, AddressOf ObjClick
                        AddHandler ctl.Click, AddressOf ObjClick
                    Case 1 '键盘
                        ObjVar_(o1).KeyDownCode = s
                        RemoveHandler ctl.KeyDown, AddressOf ObjKeyDown
                        AddHandler ctl.KeyDown, AddressOf ObjKeyDown
                End Select
                flag = 1
            Catch ex1 As Exception

            End Try
        End If
        ObjSetFlag(flag, 0)
    End Sub

    ''' <summary>
    ''' Scans ObjVar_ from the last entry downwards to index 1, skipping objects without a Name
    ''' property; the first entry whose Name matches the sender runs its ClickCode.
    ''' </summary>
    Private Sub ObjClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender Is Nothing Then Exit Sub
        Dim ex As Integer = ObjVar_.Count
        Do Until ex <= 1
            ex -= 1
            If ObjVar_(ex).Value.GetType.GetProperty("Name") Is Nothing Then Continue Do
            If ObjVar_(ex).Value.Name = sender.Name Then
                Dim s As String = ObjVar_(ex).ClickCode
                ' A matching entry with no stored code ends the search without running anything.
                If s = "" Then Exit Do
                RunProgromCode(s, Nothing)
                RichTextBox_math1.AppendText(vbCrLf)
                Exit Sub
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Works like ObjClick but runs KeyDownCode and first gives the code the key that was pressed.
    ''' </summary>
    Public Sub ObjKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If sender Is Nothing Then Exit Sub
        Dim ex As Integer = ObjVar_.Count
        Do Until ex <= 1
            ex -= 1
            If ObjVar_(ex).Value.GetType.GetProperty("Name") Is Nothing Then Continue Do
            If ObjVar_(ex).Value.Name = sender.Name Then
                Dim s As String = ObjVar_(ex).KeyDownCode
                If s = "" Then Exit Do
                Dim k As String = e.KeyValue.ToString
                ' Each standalone word KeyValue, in any letter case, becomes the numeric key code,
                ' e.g. 13 for Enter, before the code runs.
                s = RegReplace(s, "(?i)\bKeyValue\b", k)
                RunProgromCode(s, Nothing)
                RichTextBox_math1.AppendText(vbCrLf)
                Exit Sub
            End If
        Loop
    End Sub

#End Region

#Region "设置控件属性"
    ''' <summary>
    ''' The colour comes either from an object variable that holds a Color or from a one-row matrix.
    ''' </summary>
    Private Sub SetObjBackColor(ByVal obj As String, ByVal c As String)
        Dim ex As Integer = GetObjIndex(obj)
        Dim flag As Integer = 0
        If ex <> -1 Then
            Dim color1 As Color
            Dim c1 As Integer = GetObjIndex(c)
            If c1 <> -1 Then
                Try
                    color1 = ObjVar_(c1).Value
                Catch ex1 As Exception
                    ' Each early exit still reports flag 0 so the command always produces its
                    ' result.
                    ObjSetFlag(flag, 0)
                    Exit Sub
                End Try
            Else
                c1 = GetMathIndex(c)
                If c1 = -1 OrElse Math1(c1).m <> 1 Then
                    ObjSetFlag(flag, 0)
                    Exit Sub
                End If
                Try
                    If Math1(c1).K1.Length = 1 Then
                        ' One element is taken as a packed 32-bit ARGB value.
                        color1 = Color.FromArgb(Math1(c1).K1(0, 0))
                    ElseIf Math1(c1).K1.Length = 3 Then
                        color1 = Color.FromArgb(Math1(c1).K1(0, 0), Math1(c1).K1(0, 1), Math1(c1).K1(0, 2))
                    ElseIf Math1(c1).K1.Length = 4 Then
                        ' With four elements the alpha is the last one, e.g. [255, 0, 0, 128]
                        ' gives red at alpha 128; three elements give an opaque RGB colour.
                        color1 = Color.FromArgb(Math1(c1).K1(0, 3), Math1(c1).K1(0, 0), Math1(c1).K1(0, 1), Math1(c1).K1(0, 2))
                    Else
                        ObjSetFlag(flag, 0)
                        Exit Sub
                    End If
                Catch ex1 As Exception
                    ObjSetFlag(flag, 0)
                    Exit Sub
                End Try
            End If
            Try
                ObjVar_(ex).Value.BackColor = color1
                flag = 1
            Catch ex1 As Exception

            End Try
        End If
        ObjSetFlag(flag, 0)
    End Sub
#End Region

    ''' <summary>
    ''' Shows the success flag k (1 or 0) through ShowMatrix at index j, the position that follows
    ''' any results the caller already placed.
    ''' </summary>
    Private Sub ObjSetFlag(ByRef k As Integer, ByVal j As Integer)
        ShowMatrix(k, j)
    End Sub
End Class
