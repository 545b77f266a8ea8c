Partial Public Class FormNumber
    Inherits Form

    ' The object and control commands of Case_o (FormNumber.CaseO.vb) and Case_s (FormNumber.CaseS.vb):
    ' they work on object variables (ObjVar_) such as the forms and controls made by objcreate.

    ''' <summary>The object held by variable s; shows an error when s is no object variable.</summary>
    Private Function GetObjArg(ByVal s As String, ByVal k As Integer, ByRef obj As Object) As Boolean
        Dim i As Integer = GetObjIndex(s)
        If i = -1 Then
            DispContant("第" & k.ToString & "个参数不是对象变量", False)
            Return False
        End If
        obj = ObjVar_(i).Value
        Return True
    End Function

    ''' <summary>The child collection of a container: controls, menu items, tree nodes or list items.</summary>
    Private Shared Function ChildList(ByVal parent As Object) As IList
        If TypeOf parent Is ToolStripDropDownItem Then Return CType(parent, ToolStripDropDownItem).DropDownItems
        If TypeOf parent Is ToolStrip Then Return CType(parent, ToolStrip).Items
        If TypeOf parent Is TreeView Then Return CType(parent, TreeView).Nodes
        If TypeOf parent Is TreeNode Then Return CType(parent, TreeNode).Nodes
        If TypeOf parent Is ListBox Then Return CType(parent, ListBox).Items
        If TypeOf parent Is ComboBox Then Return CType(parent, ComboBox).Items
        If TypeOf parent Is Control Then Return CType(parent, Control).Controls
        Return TryCast(parent, IList)
    End Function

    ''' <summary>objcreatebytype(type[,arg]): a new object of the named .NET type, made with arg when given.</summary>
    Private Sub ObjCreateByType(ByVal typeName As String, ByVal arg As String)
        typeName = ArgText(typeName)
        Dim t As Type = Type.GetType(typeName, False, True)
        If t Is Nothing Then
            For Each a As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies
                t = a.GetType(typeName, False, True)
                If t IsNot Nothing Then Exit For
            Next
        End If
        If t Is Nothing Then DispContant("找不到类型:" & typeName, False) : Return
        Try
            If arg = "" Then
                ShowObject(Activator.CreateInstance(t), 0)
            Else
                ShowObject(Activator.CreateInstance(t, CallArgs(New String() {arg}, 0)), 0)
            End If
        Catch ex As Exception
            DispContant("创建对象出错:" & If(ex.InnerException, ex).Message, False)
        End Try
    End Sub

    ''' <summary>objcreatecom(progid): the object CreateObject makes for the ProgId.</summary>
    Private Sub ObjCreateCOM(ByVal progId As String)
        Try
            ShowObject(CreateObject(ArgText(progId)), 0)
        Catch ex As Exception
            DispContant("创建对象出错:" & ex.Message, False)
        End Try
    End Sub

    ''' <summary>objaddcontrol(parent,child1,child2,...): puts the controls into the parent.</summary>
    Private Sub ObjAddControl(ByRef arry() As String)
        Dim parent As Object = Nothing
        If Not GetObjArg(arry(0), 1, parent) Then Return
        If Not TypeOf parent Is Control Then DispContant("第1个参数不是控件", False) : Return
        For i As Integer = 1 To arry.Length - 1
            Dim c As Object = Nothing
            If arry(i) = "" Then Continue For
            If Not GetObjArg(arry(i), i + 1, c) Then Return
            If Not TypeOf c Is Control Then DispContant("第" & (i + 1).ToString & "个参数不是控件", False) : Return
            If TypeOf c Is Form Then CType(c, Form).TopLevel = False
            CType(parent, Control).Controls.Add(CType(c, Control))
        Next
    End Sub

    ''' <summary>objaddchild(parent,child): adds the child to the parent's controls, items or nodes.</summary>
    Private Sub ObjAddChild(ByVal parent0 As String, ByVal child0 As String)
        Dim parent As Object = Nothing, child As Object = Nothing
        If Not GetObjArg(parent0, 1, parent) OrElse Not GetObjArg(child0, 2, child) Then Return
        Dim l As IList = ChildList(parent)
        If l Is Nothing Then DispContant("第1个参数不能添加子对象", False) : Return
        Try
            l.Add(child)
        Catch ex As Exception
            DispContant("添加子对象出错:" & ex.Message, False)
        End Try
    End Sub

    ''' <summary>objremovechild(parent[,child]): removes the child, or all children when none is named.</summary>
    Private Sub ObjRemoveChild(ByVal parent0 As String, ByVal child0 As String)
        Dim parent As Object = Nothing, child As Object = Nothing
        If Not GetObjArg(parent0, 1, parent) Then Return
        Dim l As IList = ChildList(parent)
        If l Is Nothing Then DispContant("第1个参数没有子对象", False) : Return
        If child0 = "" Then l.Clear() : Return
        If Not GetObjArg(child0, 2, child) Then Return
        l.Remove(child)
    End Sub

    ''' <summary>objopendialog(obj): shows a form or common dialog modally; the result (e.g. OK) is shown.</summary>
    Private Sub ObjOpenDialog(ByVal obj0 As String)
        Dim obj As Object = Nothing
        If Not GetObjArg(obj0, 1, obj) Then Return
        Dim r As DialogResult
        If TypeOf obj Is CommonDialog Then
            r = CType(obj, CommonDialog).ShowDialog()
        ElseIf TypeOf obj Is Form Then
            r = CType(obj, Form).ShowDialog()
        Else
            DispContant("第1个参数不是对话框或窗体", False) : Return
        End If
        ShowSym(r.ToString, 0)
    End Sub

    ''' <summary>objisnothing(obj): True when the variable holds no object.</summary>
    Private Sub ObjIsNothing(ByVal obj0 As String)
        Dim i As Integer = GetObjIndex(obj0)
        ShowMatrix(i = -1 OrElse ObjVar_(i).Value Is Nothing, 0)
    End Sub

    ''' <summary>Runs act on the control held by variable s.</summary>
    Private Sub WithControl(ByVal s As String, ByVal act As Action(Of Control))
        Dim obj As Object = Nothing
        If Not GetObjArg(s, 1, obj) Then Return
        If Not TypeOf obj Is Control Then DispContant("第1个参数不是控件", False) : Return
        Try
            act(CType(obj, Control))
        Catch ex As Exception
            DispContant("设置出错:" & ex.Message, False)
        End Try
    End Sub

    ''' <summary>setobjanchor(obj,"top,left,..."): the Anchor sides by name.</summary>
    Private Sub SetObjAnchor(ByVal obj As String, ByVal v As String)
        WithControl(obj, Sub(c) c.Anchor = CType([Enum].Parse(GetType(AnchorStyles), ArgText(v).Replace(" ", ""), True), AnchorStyles))
    End Sub

    ''' <summary>setobjdock(obj,"fill"|"top"|...): the Dock style by name.</summary>
    Private Sub SetObjDock(ByVal obj As String, ByVal v As String)
        WithControl(obj, Sub(c) c.Dock = CType([Enum].Parse(GetType(DockStyle), ArgText(v), True), DockStyle))
    End Sub

    ''' <summary>setobjbackgroundimage(obj,file): the image file as background.</summary>
    Private Sub SetObjBackgroundImage(ByVal obj As String, ByVal f As String)
        WithControl(obj, Sub(c) c.BackgroundImage = Image.FromFile(ArgText(f)))
    End Sub

    Private Sub SetObjFocus(ByVal obj As String)
        WithControl(obj, Sub(c) c.Focus())
    End Sub

    Private Sub SetObjShow(ByVal obj As String)
        WithControl(obj, Sub(c) c.Show())
    End Sub

    Private Sub SetObjToFront(ByVal obj As String)
        WithControl(obj, Sub(c) c.BringToFront())
    End Sub

    ''' <summary>setobjtopmost(form[,flag]): keeps the form above others; flag 0/False turns it off.</summary>
    Private Sub SetObjTopMost(ByVal obj As String, ByVal flag As String)
        Dim v As Double = 1
        If flag <> "" AndAlso Not GetDoubleFromVar(flag, v) Then v = If(ArgText(flag).ToLower = "false", 0, 1)
        WithControl(obj, Sub(c) CType(c, Form).TopMost = (v <> 0))
    End Sub

    ''' <summary>setobjmenustrip(form,menu): makes the MenuStrip the form's main menu and docks it.</summary>
    Private Sub SetObjMenuStrip(ByVal form0 As String, ByVal menu0 As String)
        Dim menu As Object = Nothing
        If Not GetObjArg(menu0, 2, menu) Then Return
        If Not TypeOf menu Is MenuStrip Then DispContant("第2个参数不是菜单", False) : Return
        WithControl(form0, Sub(c)
                               c.Controls.Add(CType(menu, MenuStrip))
                               CType(c, Form).MainMenuStrip = CType(menu, MenuStrip)
                           End Sub)
    End Sub
End Class
