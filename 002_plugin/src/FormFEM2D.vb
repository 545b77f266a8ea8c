' Lets the user load a 2D four-node mesh and its boundary loads from text files, preview them, run
' a finite-element solve through ClassFEM, and view or export the results. Imported data lives in
' the form's Node, Element and load arrays. GetMaxMin derives the screen transform (MinX, MinY,
' Zoom) that every drawing routine shares. The load tab is built in layers: GetBitMesh caches the
' bare mesh, GetBitLoad copies it and adds arrows, and BitDispNodeAndElement copies either one and
' adds labels. Button_Run_Click needs a node/element import first; it fills the result fields that
' DrawCloud, Button1_Click and ExportFEM read, and sets IsSimlationOK to unlock them.
Imports System.Drawing.Drawing2D
Public Class FormFEM2D
    ''' <summary>
    ''' Re-entrancy guard for TextBoxTextChanged. Rewriting a text box's Text raises TextChanged
    ''' again, and this flag makes that nested call do nothing.
    ''' </summary>
    Dim IsOK As Boolean = False
    ''' <summary>
    ''' Set while CheckBox_Load_CheckedChanged ticks CheckBox_Import, so that
    ''' CheckBox_Import_CheckedChanged skips its own redraw during that change.
    ''' </summary>
    Dim IsCheck As Boolean = False
    ''' <summary>
    ''' The imported mesh. Each array starts with one Nothing entry, and the code reads a single
    ''' entry (Length 1) or a Nothing first entry as "nothing imported".
    ''' </summary>
    Dim Node() As Class_FEM_Node = New Class_FEM_Node(0) {}
    Dim Element() As Class_FEM_Element = New Class_FEM_Element(0) {}
    ''' <summary>
    ''' The load lists use the same marker. LoadForce(0) or LoadDisplacement(0) being Nothing means
    ''' there are no loads of that kind, and every draw and export path checks this before looping.
    ''' </summary>
    Dim LoadForce() As Class_FEM_LoadForce = New Class_FEM_LoadForce(0) {}
    Dim LoadDisplacement() As Class_FEM_Displacement = New Class_FEM_Displacement(0) {}
    ''' <summary>
    ''' Screen transform shared by all drawing: screen x = 20 + (x - MinX) * Zoom and screen y =
    ''' bottom - (y - MinY) * Zoom. Model y therefore points up on screen.
    ''' </summary>
    Dim MinY As Double
    Dim MinX As Double
    Dim Zoom As Double
    ''' <summary>
    ''' BitMesh holds the bare mesh drawing and BitLoad holds the mesh plus load arrows. Both are
    ''' kept unlabelled and are copied before labels are drawn; Nothing means the bitmap must be
    ''' rebuilt.
    ''' </summary>
    Dim BitMesh As Bitmap
    Dim BitLoad As Bitmap
    ''' <summary>
    ''' These are passed through the solve sequence in Button_Run_Click and written out by
    ''' ExportFEM. They keep their last contents between runs.
    ''' </summary>
    Dim Kv() As Double = New Double(0) {}
    Dim L() As Double = New Double(0) {}
    Dim KvIndex() As Integer = New Integer(0) {}
    Dim StartIndex() As Integer = New Integer(0) {}
    ''' <summary>
    ''' Thickness and IsPlaneStress are read from the form at each run. ExportFEM reuses them, so
    ''' the file matches the model that was solved.
    ''' </summary>
    Dim Thickness As Double
    ''' <summary>
    ''' Resized in Button_Run_Click to two slots per node plus index 0, before the solver calls
    ''' receive them.
    ''' </summary>
    Dim LoadP() As Double = New Double(0) {}
    Dim LoadU() As Double = New Double(0) {}
    Dim IsLoad() As Boolean = New Boolean(0) {}
    Dim IsPlaneStress As Boolean
    ''' <summary>
    ''' True only after a successful solve. Any new import or the start of a run resets it, and it
    ''' gates DrawCloud and the export button.
    ''' </summary>
    Dim IsSimlationOK As Boolean = False
    Private Sub FormFEM2D_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The window copies its always-on-top setting from FormNumber, and the export format list
        ' starts on its first entry.
        Me.TopMost = FormNumber.TopMost
        ComboBox_Export.SelectedIndex = 0
    End Sub
    Private Sub TextBoxTextChanged(sender As Object, e As EventArgs) Handles TextBox_Thickss.TextChanged, TextBox_Zoom.TextChanged
        If IsOK = False Then
            IsOK = True
            ' The regex keeps only the first numeric run, trying decimal and exponent forms before
            ' bare digits. For example, "12.5kg" becomes "12.5" and "3e-2x" becomes "3e-2". A
            ' minus sign is never matched, so "-4" becomes "4", and text with no digits becomes
            ' empty. Partial forms such as "2e" survive, so the value is parsed again with
            ' TryParse where it is used.
            Dim regex As New System.Text.RegularExpressions.Regex("(?i)\d+\.\d*e-\d*|\d+e-\d*|\d+\.\d*e\d*|\d+e\d*|\d+\.\d*|\d+")
            ' The caret position is saved and restored around the Text replacement so typing is
            ' not thrown to another position. Because sender is late-bound, this works for both
            ' handled text boxes.
            Dim Old As Integer = sender.SelectionStart
            sender.Text = regex.Match(sender.Text).Value
            sender.SelectionStart = Old
            IsOK = False
        End If
    End Sub
    ''' <summary>
    ''' Asks for the node file and then the element file. Cancelling either dialog leaves all
    ''' current data unchanged.
    ''' </summary>
    Private Sub Button_ImportNodeElement_Click(sender As Object, e As EventArgs) Handles Button_ImportNodeElement.Click
        Dim O1 As New OpenFileDialog
        O1.Filter = "*.txt|*.txt|*.*|*.*"
        O1.Title = "打开节点存储文件"
        If O1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim O2 As New OpenFileDialog
            O2.Filter = "*.txt|*.txt|*.*|*.*"
            O2.Title = "打开单元存储文件"
            If O2.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim M As New ClassFEM
                ' Loads and the solved flag are cleared before the import is even attempted,
                ' because load entries index into Node by node number. A failed import therefore
                ' still leaves the loads empty.
                ReDim LoadForce(0)
                ReDim LoadDisplacement(0)
                IsSimlationOK = False
                ' Node and Element are handed to ImportNodeElement. A False result only shows the
                ' format message; no bounds or bitmaps are updated.
                If M.ImportNodeElement(O1.FileName, O2.FileName, Node, Element) = False Then
                    MessageBox.Show("导入数据格式有误")
                Else
                    ' Bounds and Zoom are recomputed for the new mesh and both cached bitmaps are
                    ' dropped. The preview is redrawn now only when the import box is ticked;
                    ' otherwise CheckBox_Import_CheckedChanged or CheckBox_Load_CheckedChanged
                    ' rebuilds it later.
                    GetMaxMin()
                    BitMesh = Nothing
                    BitLoad = Nothing
                    If CheckBox_Import.Checked = True Then
                        GetBitMesh()
                        BitDispNodeAndElement()
                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds the mesh's bounding box and picks the largest Zoom that fits it in PictureBox_Load.
    ''' The horizontal room is the width minus 20 px margins on each side, and the vertical room is
    ''' the height minus 20 + 50 + 20 px. The smaller of the two axis scales wins, so the mesh keeps
    ''' its aspect ratio. Example: a 400x300 box and a mesh spanning 10 by 5 give 360/10 = 36 and
    ''' 210/5 = 42, so Zoom is 36.
    ''' </summary>
    Private Sub GetMaxMin()
        Dim TempNode As Class_FEM_Node
        Dim maxX As Double, maxY As Double
        ' Seeding both min and max with the first node makes ElseIf correct, since a value above
        ' the running max cannot also be below the running min. Node(0) must exist here; both
        ' callers run only after a successful import or solve.
        maxX = Node(0).x : MinX = maxX
        maxY = Node(0).y : MinY = maxY
        For Each TempNode In Node
            If TempNode.x > maxX Then
                maxX = TempNode.x
            ElseIf TempNode.x < MinX Then
                MinX = TempNode.x
            End If
            If TempNode.y > maxY Then
                maxY = TempNode.y
            ElseIf TempNode.y < MinY Then
                MinY = TempNode.y
            End If
        Next
        maxX = maxX - MinX
        maxY = maxY - MinY
        ' A zero span (all nodes on one vertical or horizontal line) gets 1e200, so the other axis
        ' decides the scale. If both spans are zero, Zoom stays above 1e190 and is reset to 1.
        If maxX = 0 Then
            maxX = 1.0E+200
        Else
            maxX = (PictureBox_Load.Width - 20 - 20) / maxX
        End If
        If maxY = 0 Then
            maxY = 1.0E+200
        Else
            maxY = (PictureBox_Load.Height - 20 - 50 - 20) / maxY
        End If
        If maxX > maxY Then
            Zoom = maxY
        Else
            Zoom = maxX
        End If
        If Zoom > 1.0E+190 Then
            Zoom = 1
        End If
    End Sub
    ''' <summary>
    ''' Draws load arrows over a copy of BitMesh and stores the result in BitLoad; without a mesh
    ''' bitmap it does nothing. Forces are red and displacement loads blue. Type 0 gives a
    ''' horizontal arrow and any other Type a vertical one, each with an 18 px shaft and the head
    ''' touching the node.
    ''' </summary>
    Private Sub GetBitLoad()
        If Not BitMesh Is Nothing Then
            Dim g As Drawing.Graphics, TempLoadForce As Class_FEM_LoadForce, TempLoadDispacement As Class_FEM_Displacement
            Dim tempY As Integer, tempX As Integer, Height As Integer
            ' Height loses the same 20 px bottom margin that GetBitMesh uses, so arrows land on
            ' the drawn nodes. The initial tempX value is overwritten inside the loops.
            Height = PictureBox_Load.Height
            tempX = PictureBox_Load.Width
            Height = Height - 20
            BitLoad = New Bitmap(BitMesh)
            g = Drawing.Graphics.FromImage(BitLoad)
            SetHQForGraph(g)
            If Not LoadForce(0) Is Nothing Then
                For Each TempLoadForce In LoadForce
                    ' LoadNodeIndex is 1-based, hence the -1: node 5 is Node(4).
                    tempX = 20 + (Node(TempLoadForce.LoadNodeIndex - 1).x - MinX) * Zoom
                    tempY = Height - (Node(TempLoadForce.LoadNodeIndex - 1).y - MinY) * Zoom
                    If TempLoadForce.Type = 0 Then
                        ' Non-negative values point along the positive axis. For Type 0 the shaft
                        ' lies left of the node and the head points right.
                        If TempLoadForce.F >= 0 Then
                            g.DrawLine(Pens.Red, tempX - 18, tempY, tempX, tempY)
                            g.DrawLine(Pens.Red, tempX - 8, tempY + 3, tempX, tempY)
                            g.DrawLine(Pens.Red, tempX - 8, tempY - 3, tempX, tempY)
                        Else
                            g.DrawLine(Pens.Red, tempX + 18, tempY, tempX, tempY)
                            g.DrawLine(Pens.Red, tempX, tempY, tempX + 8, tempY + 3)
                            g.DrawLine(Pens.Red, tempX, tempY, tempX + 8, tempY - 3)
                        End If
                    Else
                        ' Screen y grows downward, so for a non-negative vertical value the shaft
                        ' hangs below the node and the head points up, which matches model y.
                        If TempLoadForce.F >= 0 Then
                            g.DrawLine(Pens.Red, tempX, tempY, tempX, tempY + 18)
                            g.DrawLine(Pens.Red, tempX, tempY, tempX + 3, tempY + 8)
                            g.DrawLine(Pens.Red, tempX, tempY, tempX - 3, tempY + 8)
                        Else
                            g.DrawLine(Pens.Red, tempX, tempY, tempX, tempY - 18)
                            g.DrawLine(Pens.Red, tempX, tempY, tempX + 3, tempY - 8)
                            g.DrawLine(Pens.Red, tempX, tempY, tempX - 3, tempY - 8)
                        End If
                    End If
                Next
            End If
            ' Same arrow layout as for forces, keyed on D instead of F and drawn in blue.
            If Not LoadDisplacement(0) Is Nothing Then
                For Each TempLoadDispacement In LoadDisplacement
                    tempX = 20 + (Node(TempLoadDispacement.LoadNodeIndex - 1).x - MinX) * Zoom
                    tempY = Height - (Node(TempLoadDispacement.LoadNodeIndex - 1).y - MinY) * Zoom
                    If TempLoadDispacement.Type = 0 Then
                        If TempLoadDispacement.D >= 0 Then
                            g.DrawLine(Pens.Blue, tempX - 18, tempY, tempX, tempY)
                            g.DrawLine(Pens.Blue, tempX - 8, tempY + 3, tempX, tempY)
                            g.DrawLine(Pens.Blue, tempX - 8, tempY - 3, tempX, tempY)
                        Else
                            g.DrawLine(Pens.Blue, tempX + 18, tempY, tempX, tempY)
                            g.DrawLine(Pens.Blue, tempX, tempY, tempX + 8, tempY + 3)
                            g.DrawLine(Pens.Blue, tempX, tempY, tempX + 8, tempY - 3)
                        End If
                    Else
                        If TempLoadDispacement.D >= 0 Then
                            g.DrawLine(Pens.Blue, tempX, tempY, tempX, tempY + 18)
                            g.DrawLine(Pens.Blue, tempX, tempY, tempX + 3, tempY + 8)
                            g.DrawLine(Pens.Blue, tempX, tempY, tempX - 3, tempY + 8)
                        Else
                            g.DrawLine(Pens.Blue, tempX, tempY, tempX, tempY - 18)
                            g.DrawLine(Pens.Blue, tempX, tempY, tempX + 3, tempY - 8)
                            g.DrawLine(Pens.Blue, tempX, tempY, tempX - 3, tempY - 8)
                        End If
                    End If
                Next
            End If
            g.Save()
            ' The picture box gets its own copy, so BitLoad stays an unlabelled base for
            ' BitDispNodeAndElement.
            PictureBox_Load.Image = New Bitmap(BitLoad)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds BitMesh at the picture box's current size: a white canvas with every element drawn
    ''' as a closed black outline through its four nodes in stored order. Element.Node(i) holds node
    ''' objects, so coordinates are read from them directly.
    ''' </summary>
    Private Sub GetBitMesh()
        Dim g As Graphics, i As Integer, TempElement As Class_FEM_Element
        Dim points(3) As Point
        Dim Height As Integer, Width As Integer
        Height = PictureBox_Load.Height
        Width = PictureBox_Load.Width
        BitMesh = New Bitmap(Width, Height)
        ' This is the 20 px bottom margin. With a 300 px box, the node at MinY is drawn at y =
        ' 280, and a node 5 units higher with Zoom 36 is drawn at 280 - 180 = 100.
        Height = Height - 20

        g = Graphics.FromImage(BitMesh)
        g.Clear(Color.White)
        SetHQForGraph(g)
        For Each TempElement In Element
            For i = 0 To 3
                points(i).X = 20 + (TempElement.Node(i).x - MinX) * Zoom
                points(i).Y = Height - (TempElement.Node(i).y - MinY) * Zoom
            Next
            g.DrawPolygon(Pens.Black, points)
        Next

        g.Save()
        ' The displayed image is a copy, so BitMesh itself never receives labels.
        PictureBox_Load.Image = New Bitmap(BitMesh)
    End Sub
    ''' <summary>
    ''' Also handles the node and element checkboxes. It uses BitLoad when load display is on and
    ''' that bitmap exists, otherwise BitMesh, and adds green node numbers and brown element numbers
    ''' to a copy. If neither bitmap exists, it returns without touching the picture.
    ''' </summary>
    Private Sub BitDispNodeAndElement() Handles CheckBox_Element.CheckedChanged, CheckBox_Node.CheckedChanged
        Dim myBit As Bitmap
        If CheckBox_Load.Checked = True And Not BitLoad Is Nothing Then
            myBit = New Bitmap(BitLoad)
        ElseIf Not BitMesh Is Nothing Then
            myBit = New Bitmap(BitMesh)
        Else
            Exit Sub
        End If
        Dim tempY As Integer, tempX As Integer, Height As Integer, Point As Class_FEM_Node, Point2 As Class_FEM_Element, i As Integer
        Dim g As Graphics, myFont As New Font(Font.Name, "10.5")
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        Height = myBit.Height
        ' Labels use a 30 px bottom offset instead of 20, so each centred text box starts 10 px
        ' above its node.
        Height = Height - 20 - 10
        g = Graphics.FromImage(myBit)
        SetHQForGraph(g)
        If CheckBox_Node.Checked = True Then
            For Each Point In Node
                tempX = 20 + (Point.x - MinX) * Zoom
                tempY = Height - (Point.y - MinY) * Zoom
                g.DrawString(Point.NodeIndex.ToString, myFont, Brushes.DarkGreen, tempX, tempY, sf)
            Next
        End If
        If CheckBox_Element.Checked = True Then
            ' Element labels are each element's 1-based position in Element, placed at the average
            ' of its four corner coordinates. For example, a square from (0,0) to (2,2) is
            ' labelled at (1,1).
            i = 1
            For Each Point2 In Element
                tempX = 20 + (((Point2.Node(0).x + Point2.Node(1).x + Point2.Node(2).x + Point2.Node(3).x) / 4) - MinX) * Zoom
                tempY = Height - (((Point2.Node(0).y + Point2.Node(1).y + Point2.Node(2).y + Point2.Node(3).y) / 4) - MinY) * Zoom
                g.DrawString(i.ToString, myFont, Brushes.Brown, tempX, tempY, sf)
                i = i + 1
            Next
        End If
        ' The labelled copy becomes the displayed image, while BitLoad and BitMesh remain
        ' unlabelled.
        PictureBox_Load.Image = myBit
    End Sub
    ''' <summary>
    ''' A mesh counts as present only when Node has more than its single default entry. Ticking
    ''' rebuilds the mesh (and the load layer, if load display is on) only when BitMesh was dropped;
    ''' otherwise it just relabels. Unticking shows a blank bitmap of the box's size. IsCheck
    ''' suppresses all of this while CheckBox_Load_CheckedChanged ticks the box.
    ''' </summary>
    Private Sub CheckBox_Import_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Import.CheckedChanged
        If IsCheck = False Then
            If CheckBox_Import.Checked = True Then
                If Not Node Is Nothing Then
                    If Node.Length > 1 Then
                        If BitMesh Is Nothing = True Then
                            GetBitMesh()
                            If CheckBox_Load.Checked = True Then GetBitLoad()
                            BitDispNodeAndElement()
                        Else
                            BitDispNodeAndElement()
                        End If
                    End If
                End If
            Else
                PictureBox_Load.Image = New Bitmap(PictureBox_Load.Width, PictureBox_Load.Height)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Requires an imported mesh, meaning more than the single default Node entry, because load
    ''' lines refer to node numbers.
    ''' </summary>
    Private Sub Button_ImportLoad_Click(sender As Object, e As EventArgs) Handles Button_ImportLoad.Click
        If Node Is Nothing Then
            MessageBox.Show("请先导入节点单元")
            Exit Sub
        Else
            If Node.Length = 1 Then
                MessageBox.Show("请先导入节点单元")
                Exit Sub
            End If
        End If
        Dim O1 As New OpenFileDialog
        O1.Filter = "*.txt|*.txt|*.*|*.*"
        O1.Title = "打开边界加载文件"
        If O1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim M As New ClassFEM, MessageError As String = ""
            ' ImportLoad receives the current Node array and the load arrays. An empty
            ' MessageError means a format problem and stops here. A filled one is shown, and the
            ' display is still refreshed afterwards.
            If M.ImportLoad(O1.FileName, MessageError, Node, LoadForce, LoadDisplacement) = False Then
                If MessageError = "" Then
                    MessageBox.Show("数据格式有误")
                    Exit Sub
                Else
                    MessageBox.Show("导入失败, " & MessageError)
                End If
            End If
            ' Arrows are redrawn only when load display is ticked; otherwise they appear the next
            ' time that box is ticked.
            If CheckBox_Load.Checked = True Then
                GetBitLoad()
                BitDispNodeAndElement()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ticking with at least one kind of load forces the import box on (IsCheck keeps its handler
    ''' quiet), ensures a mesh bitmap exists and rebuilds the load layer. Ticking with no loads
    ''' returns without redrawing. Unticking falls through to BitDispNodeAndElement, which then
    ''' draws over BitMesh.
    ''' </summary>
    Private Sub CheckBox_Load_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Load.CheckedChanged
        If CheckBox_Load.Checked = True Then
            If Not (LoadForce(0) Is Nothing) Or Not (LoadDisplacement(0) Is Nothing) Then
                IsCheck = True : CheckBox_Import.Checked = True : IsCheck = False
                If BitMesh Is Nothing Then GetBitMesh()
                GetBitLoad()
            Else
                Exit Sub
            End If
        End If
        BitDispNodeAndElement()
    End Sub
    ''' <summary>
    ''' The flag is cleared first, so a failed or rejected run also locks the result view and export
    ''' until a later run succeeds.
    ''' </summary>
    Private Sub Button_Run_Click(sender As Object, e As EventArgs) Handles Button_Run.Click
        Dim M As New ClassFEM
        IsSimlationOK = False
        If TextBox_Thickss.Text = "" Then
            MessageBox.Show("请填写模型厚度")
            Exit Sub
        End If
        ' A Nothing first entry is the marker for "no mesh imported".
        If Node(0) Is Nothing Then
            MessageBox.Show("请先导入节点单元数据")
            Exit Sub
        End If
        ' An upper bound of Node.Length * 2 gives two slots per node plus index 0. For example, 4
        ' nodes give bounds of 8, which is nine entries.
        ReDim LoadP(Node.Length * 2)
        ReDim LoadU(Node.Length * 2)
        ReDim IsLoad(Node.Length * 2)
        ' The empty case is rejected above; text the filter keeps that is not yet a full number is
        ' rejected here.
        If Double.TryParse(TextBox_Thickss.Text, Thickness) = False Then
            MessageBox.Show("请填写模型厚度")
            Exit Sub
        End If
        ' The analysis type is read from the radio button at run time and stored for later export.
        IsPlaneStress = RadioButton_IsStress.Checked
        ' These ClassFEM calls share the form's arrays and run in this fixed order. LLT's Boolean
        ' result decides whether the solve and the strain and stress steps run at all.
        M.FEM2D_GetK(Node, Element, Thickness, IsPlaneStress, Kv, KvIndex)
        M.GetLoadU(LoadDisplacement, IsLoad, LoadU)
        M.GetLoadF(LoadForce, LoadP)
        M.CopyK(Kv, L)
        M.GetStartIndex(KvIndex, StartIndex)
        M.PTromU(L, KvIndex, StartIndex, IsLoad, LoadU, LoadP)
        ' The system size passed here is two per node, matching the arrays sized above.
        If M.LLT(L, KvIndex, StartIndex, IsLoad, Node.Length * 2) Then
            M.LLT_Solve(L, KvIndex, StartIndex, Node.Length * 2, LoadP, LoadU)
            M.GetUFromData(Node, LoadU)
            M.GetStrain(Node, Element, Thickness)
            M.GetStress(Element, IsPlaneStress)
            ' The flag is set before the tab and draw type change, because changing
            ' ComboBox_DrawType's index reaches DrawCloud, which exits while the flag is False.
            ' Index 6 selects the Mises view.
            IsSimlationOK = True
            TabControl1.SelectedIndex = 1
            ComboBox_DrawType.SelectedIndex = 6
        Else
            MessageBox.Show("求解失败")
        End If
    End Sub
    ''' <summary>
    ''' Returns, via ByRef, the minimum and maximum of the quantity selected in ComboBox_DrawType.
    ''' Indexes 1 and 2 scan nodal displacements, and indexes 3 to 12 scan per-element stress and
    ''' strain values. Index 0 matches no branch, so both arguments keep the caller's values. Each
    ''' branch seeds with the first item, so Node(0) or Element(0) must exist.
    ''' </summary>
    Private Sub GetMaxMinZ(ByRef MaxColor As Double, ByRef MinColor As Double)
        Dim TempNode As Class_FEM_Node, TempElement As Class_FEM_Element
        If ComboBox_DrawType.SelectedIndex = 1 Then
            MaxColor = Node(0).Ux : MinColor = MaxColor
            For Each TempNode In Node
                If TempNode.Ux > MaxColor Then
                    MaxColor = TempNode.Ux
                ElseIf TempNode.Ux < MinColor Then
                    MinColor = TempNode.Ux
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 2 Then
            MaxColor = Node(0).Uy : MinColor = MaxColor
            For Each TempNode In Node
                If TempNode.Uy > MaxColor Then
                    MaxColor = TempNode.Uy
                ElseIf TempNode.Uy < MinColor Then
                    MinColor = TempNode.Uy
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 3 Then
            MaxColor = Element(0).Stress_X : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.Stress_X > MaxColor Then
                    MaxColor = TempElement.Stress_X
                ElseIf TempElement.Stress_X < MinColor Then
                    MinColor = TempElement.Stress_X
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 4 Then
            MaxColor = Element(0).Stress_Y : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.Stress_Y > MaxColor Then
                    MaxColor = TempElement.Stress_Y
                ElseIf TempElement.Stress_Y < MinColor Then
                    MinColor = TempElement.Stress_Y
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 5 Then
            MaxColor = Element(0).Stress_XY : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.Stress_XY > MaxColor Then
                    MaxColor = TempElement.Stress_XY
                ElseIf TempElement.Stress_XY < MinColor Then
                    MinColor = TempElement.Stress_XY
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 6 Then
            MaxColor = Element(0).StressMisses : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.StressMisses > MaxColor Then
                    MaxColor = TempElement.StressMisses
                ElseIf TempElement.StressMisses < MinColor Then
                    MinColor = TempElement.StressMisses
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 7 Then
            MaxColor = Element(0).StressMainFirst : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.StressMainFirst > MaxColor Then
                    MaxColor = TempElement.StressMainFirst
                ElseIf TempElement.StressMainFirst < MinColor Then
                    MinColor = TempElement.StressMainFirst
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 8 Then
            MaxColor = Element(0).StressMaxShear : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.StressMaxShear > MaxColor Then
                    MaxColor = TempElement.StressMaxShear
                ElseIf TempElement.StressMaxShear < MinColor Then
                    MinColor = TempElement.StressMaxShear
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 9 Then
            MaxColor = Element(0).Strain_X : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.Strain_X > MaxColor Then
                    MaxColor = TempElement.Strain_X
                ElseIf TempElement.Strain_X < MinColor Then
                    MinColor = TempElement.Strain_X
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 10 Then
            MaxColor = Element(0).Strain_Y : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.Strain_Y > MaxColor Then
                    MaxColor = TempElement.Strain_Y
                ElseIf TempElement.Strain_Y < MinColor Then
                    MinColor = TempElement.Strain_Y
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 11 Then
            MaxColor = Element(0).Strain_XY : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.Strain_XY > MaxColor Then
                    MaxColor = TempElement.Strain_XY
                ElseIf TempElement.Strain_XY < MinColor Then
                    MinColor = TempElement.Strain_XY
                End If
            Next
        ElseIf ComboBox_DrawType.SelectedIndex = 12 Then
            MaxColor = Element(0).StrainMainFirst : MinColor = MaxColor
            For Each TempElement In Element
                If TempElement.StrainMainFirst > MaxColor Then
                    MaxColor = TempElement.StrainMainFirst
                ElseIf TempElement.StrainMainFirst < MinColor Then
                    MinColor = TempElement.StrainMainFirst
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Maps 0..1020 onto a blue–cyan–green–yellow–red scale in 256-step bands: 0 is blue, 255 cyan,
    ''' 511 green, 767 yellow, and 1020 almost red (255, 3, 0); 1023 and above give pure red. For
    ''' example, 300 falls in the second band, z becomes 44, and the colour is (0, 255, 211). Inputs
    ''' must not be negative, since Color.FromArgb rejects components below 0.
    ''' </summary>
    Private Function GetColor(ByVal z As Integer) As SolidBrush '输入 0-1020的整数
        If z < 256 Then
            Return New SolidBrush(Color.FromArgb(0, z, 255))
        Else
            z = z - 256
            If z < 256 Then
                Return New SolidBrush(Color.FromArgb(0, 255, 255 - z))
            Else
                z = z - 256
                If z < 256 Then
                    Return New SolidBrush(Color.FromArgb(z, 255, 0))
                Else
                    If z < 511 Then
                        Return New SolidBrush(Color.FromArgb(255, 511 - z, 0))
                    Else
                        Return New SolidBrush(Color.FromArgb(255, 0, 0))
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Redraws PictureBox_Result whenever the result type or a result checkbox changes, and does
    ''' nothing before a successful solve. Each element is drawn in its deformed shape, with every
    ''' node shifted by its displacement times DispZoom, using the MinX, MinY and Zoom of the load
    ''' view. Index 0 draws outlines only; the other indexes fill elements through GetColor and add
    ''' a colour legend.
    ''' </summary>
    Private Sub DrawCloud() Handles ComboBox_DrawType.SelectedIndexChanged, CheckBox_Result_Element.CheckedChanged, CheckBox_Result_Node.CheckedChanged
        If IsSimlationOK = False Then Exit Sub
        Dim TempNode As Class_FEM_Node, TempElement As Class_FEM_Element, g As Graphics
        Dim Height As Integer, Width As Integer, tempX As Integer, tempY As Integer
        Dim DispZoom As Double, myBit As Bitmap, MinColor As Double, MaxColor As Double, i As Integer
        Dim TempColorZ As Double, tempColor As Double, points() As Point = New Point(3) {}, j As Integer
        Dim sf As New StringFormat(), myFont As New Font(Font.Name, "10.5")
        myBit = New Bitmap(PictureBox_Result.Width, PictureBox_Result.Height)
        g = Graphics.FromImage(myBit)
        SetHQForGraph(g)
        sf.Alignment = StringAlignment.Center
        g.Clear(Color.White)
        ' When no mesh preview exists, the transform is recomputed from Node here.
        If BitMesh Is Nothing Then GetMaxMin()
        ' Height is taken from PictureBox_Load, with the same 20 px bottom margin, even though the
        ' drawing goes into a bitmap sized to PictureBox_Result.
        Height = PictureBox_Load.Height - 20
        ' An empty or unparsable magnification falls back to 1, which draws displacements at true
        ' scale; 0 would draw the undeformed shape.
        If TextBox_Zoom.Text = "" Then
            DispZoom = 1
        Else
            If Double.TryParse(TextBox_Zoom.Text, DispZoom) = False Then DispZoom = 1
        End If
        GetMaxMinZ(MaxColor, MinColor)
        ' TempColorZ keeps the raw maximum for the legend text, because MaxColor is reused below
        ' as the colour scale.
        TempColorZ = MaxColor
        ' The scale maps the range onto 0..1020. When all values are equal, the scale is 1 and
        ' every value maps to 0, so the whole plot is blue.
        If MaxColor = MinColor Then
            MaxColor = 1
        Else
            MaxColor = (255 * 4) / (MaxColor - MinColor)
        End If

        i = 1
        If ComboBox_DrawType.SelectedIndex = 0 Then '变形
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    ' tempY collects the x sum and tempX the y sum. Their averages give the
                    ' label's centre, passed to DrawString as (x, y), and labels are 1-based
                    ' element positions.
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.DrawPolygon(Pens.Black, points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.DrawPolygon(Pens.Black, points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 1 Then 'x位移云图
            ' Displacement views colour each element by the sum of its four nodal values, so the
            ' minimum is multiplied by 4 and the scale divided by 4; (sum - 4·min)·scale/4 equals
            ' (average - min)·scale. Example: Ux of 1, 1, 3, 3 with min 0 and max 4 gives a scale
            ' of 255, then 63.75, so the sum 8 maps to 510 (green).
            MaxColor = MaxColor / 4
            MinColor = MinColor * 4
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempColor = 0 : tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempColor = tempColor + TempElement.Node(j).Ux
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    ' GetColor takes an Integer, so the scaled Double is rounded on conversion.
                    g.FillPolygon(GetColor((tempColor - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    tempColor = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempColor = tempColor + TempElement.Node(j).Ux
                    Next
                    g.FillPolygon(GetColor((tempColor - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 2 Then 'y位移云图
            ' Same four-node averaging as the x view, using Uy for both the range and the colour.
            MaxColor = MaxColor / 4
            MinColor = MinColor * 4
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0 : tempColor = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempColor = tempColor + TempElement.Node(j).Uy
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((tempColor - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    tempColor = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempColor = tempColor + TempElement.Node(j).Uy
                    Next
                    g.FillPolygon(GetColor((tempColor - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 3 Then 'x应力云图
            ' Stress and strain views colour each element from its single value, so no averaging
            ' and no factor of 4 apply. Example: min -2 and max 3 give a scale of 204, and a value
            ' of 0.5 maps to (0.5 + 2)·204 = 510.
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((TempElement.Stress_X - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.Stress_X - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 4 Then 'y应力云图
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((TempElement.Stress_Y - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.Stress_Y - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 5 Then 'xy应力云图
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((TempElement.Stress_XY - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.Stress_XY - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 6 Then 'Mises应力云图
            ' This Mises branch is the view selected automatically after a solve.
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((TempElement.StressMisses - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.StressMisses - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 7 Then '最大拉应力云图
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((TempElement.StressMainFirst - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.StressMainFirst - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 8 Then '最大切应力云图
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((TempElement.StressMaxShear - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.StressMaxShear - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 9 Then 'x应变云图
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((TempElement.Strain_X - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.Strain_X - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 10 Then 'y应变云图
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((TempElement.Strain_Y - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.Strain_Y - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 11 Then 'xy应变云图
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    g.FillPolygon(GetColor((TempElement.Strain_XY - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.Strain_XY - MinColor) * MaxColor), points)
                Next
            End If
        ElseIf ComboBox_DrawType.SelectedIndex = 12 Then '最大拉应变云图
            If CheckBox_Result_Element.Checked = True Then
                For Each TempElement In Element
                    tempY = 0 : tempX = 0
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                        tempY = tempY + points(j).X
                        tempX = tempX + points(j).Y
                    Next
                    ' Its range came from the index-12 branch of GetMaxMinZ, so the element with
                    ' the largest value gets 1020 and the smallest gets 0.
                    g.FillPolygon(GetColor((TempElement.StrainMainFirst - MinColor) * MaxColor), points)
                    tempY = tempY / 4
                    tempX = tempX / 4
                    g.DrawString(i.ToString, myFont, Brushes.Brown, tempY, tempX, sf)
                    i = i + 1
                Next
            Else
                For Each TempElement In Element
                    For j = 0 To 3
                        points(j).X = 20 + ((TempElement.Node(j).x + TempElement.Node(j).Ux * DispZoom) - MinX) * Zoom
                        points(j).Y = Height - ((TempElement.Node(j).y + TempElement.Node(j).Uy * DispZoom) - MinY) * Zoom
                    Next
                    g.FillPolygon(GetColor((TempElement.StrainMainFirst - MinColor) * MaxColor), points)
                Next
            End If
        End If
        ' Node labels use the load view's extra 10 px offset and follow the deformed positions.
        If CheckBox_Result_Node.Checked = True Then
            Height = Height - 10
            For Each TempNode In Node
                tempX = 20 + ((TempNode.x + TempNode.Ux * DispZoom) - MinX) * Zoom
                tempY = Height - ((TempNode.y + TempNode.Uy * DispZoom) - MinY) * Zoom
                g.DrawString(TempNode.NodeIndex.ToString, myFont, Brushes.DarkGreen, tempX, tempY, sf)
            Next
        End If
        ' The legend is a row of 10 px swatches starting at x = 20, between y = 30 and 50. The
        ' colour input steps down from 1020 by 17, giving 61 swatches that end at x = 630. The
        ' maximum is written above the left end and the minimum right-aligned at x = 630.
        If ComboBox_DrawType.SelectedIndex > 0 Then
            points(0).Y = 30
            points(1).Y = 50
            points(2).Y = 50
            points(3).Y = 30
            points(0).X = 20
            points(1).X = 20
            points(2).X = 30
            points(3).X = 30
            sf.Alignment = StringAlignment.Near
            ' TempColorZ is the unscaled maximum captured before MaxColor became the scale.
            g.DrawString(TempColorZ.ToString, myFont, Brushes.Black, 20, 10, sf)
            i = 255 * 4 '最大值
            Do
                g.FillPolygon(GetColor(i), points)
                points(0).X = points(2).X
                points(1).X = points(2).X
                points(2).X += 10
                points(3).X = points(2).X
                i = i - 17
            Loop While i >= 0
            sf.Alignment = StringAlignment.Far
            ' Indexes 1 and 2 quadrupled MinColor for the colour formula, so the raw minimum is restored.
            If ComboBox_DrawType.SelectedIndex <= 2 Then MinColor = MinColor / 4
            g.DrawString(MinColor.ToString, myFont, Brushes.Black, points(0).X, 10, sf)
        End If
        ' The old image is disposed only after the new one is assigned, so the picture box never
        ' shows a disposed bitmap.
        g.Save()
        g.Dispose()
        myFont.Dispose()
        sf.Dispose()
        Dim OldImage As Image = PictureBox_Result.Image
        PictureBox_Result.Image = myBit
        If Not OldImage Is Nothing Then OldImage.Dispose()
    End Sub
    ''' <summary>
    ''' Export index 2 writes the binary file through ExportFEM with an .FEM filter. Any other index
    ''' is passed to ExprotData as its format choice with a .txt filter, and the file is then opened
    ''' with its associated program; if that throws, GotoFileAndSelectFile gets the path instead.
    ''' Any exception from writing shows the failure message.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim M As New ClassFEM
        If IsSimlationOK = False Then
            MessageBox.Show("请先求解模型")
        Else
            Dim O As New SaveFileDialog
            If ComboBox_Export.SelectedIndex = 2 Then
                O.Filter = "*.FEM|*.FEM"
            Else
                O.Filter = "*.txt|*.txt"
            End If

            ' The suggested file name comes from GetTimeString.
            O.FileName = GetTimeString()
            If O.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    If ComboBox_Export.SelectedIndex = 2 Then
                        ExportFEM(O.FileName)
                    Else
                        M.ExprotData(O.FileName, Node, Element, ComboBox_Export.SelectedIndex)
                        Try
                            Process.Start(O.FileName)
                        Catch ex As Exception
                            GotoFileAndSelectFile(O.FileName)
                        End Try
                    End If
                Catch ex As Exception
                    MessageBox.Show("导出失败")
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the solved model as binary with BitConverter, in the machine's byte order. The layout
    ''' is: six 4-byte header values, then Kv and L from index 1, KvIndex from index 1, node
    ''' records, element records, force records, displacement records, Thickness as 8 bytes and a
    ''' 4-byte analysis flag. Any reader must follow this exact order.
    ''' </summary>
    Private Sub ExportFEM(ByRef f As String)
        Dim i As Integer
        Dim bv4() As Byte = New Byte(3) {}, bv8() As Byte = New Byte(7) {} '定义字节组
        ' FileMode.CreateNew throws when the file already exists, so choosing an existing file
        ' ends in the caller's failure message.
        Dim M As New IO.FileStream(f, IO.FileMode.CreateNew, IO.FileAccess.Write)
        ' Header values are Kv.Length - 2, KvIndex.Length - 2, Node.Length - 1, Element.Length - 1
        ' and each load list's Length - 1. The load values are written as -1 when a list holds
        ' only its Nothing marker.
        bv4 = BitConverter.GetBytes(Kv.Length - 2)
        '写入文件
        M.Write(bv4, 0, 4)

        bv4 = BitConverter.GetBytes(KvIndex.Length - 2)
        M.Write(bv4, 0, 4)

        bv4 = BitConverter.GetBytes(Node.Length - 1)
        M.Write(bv4, 0, 4)

        bv4 = BitConverter.GetBytes(Element.Length - 1)
        M.Write(bv4, 0, 4)

        If LoadForce(0) Is Nothing = False Then
            bv4 = BitConverter.GetBytes(LoadForce.Length - 1)
        Else
            bv4 = BitConverter.GetBytes(-1)
        End If
        M.Write(bv4, 0, 4)

        If LoadDisplacement(0) Is Nothing = False Then
            bv4 = BitConverter.GetBytes(LoadDisplacement.Length - 1)
        Else
            bv4 = BitConverter.GetBytes(-1)
        End If
        M.Write(bv4, 0, 4)
        '刚度矩阵
        For i = 1 To Kv.Length - 1
            bv8 = BitConverter.GetBytes(Kv(i))
            M.Write(bv8, 0, 8)
        Next
        ' L is written over the same index range as Kv, so both blocks have the same length.
        For i = 1 To Kv.Length - 1
            bv8 = BitConverter.GetBytes(L(i))
            M.Write(bv8, 0, 8)
        Next
        For i = 1 To KvIndex.Length - 1
            bv4 = BitConverter.GetBytes(KvIndex(i))
            M.Write(bv4, 0, 4)
        Next
        '节点
        For i = 0 To Node.Length - 1
            ' Each node record is 36 bytes: a 4-byte NodeIndex followed by x, y, Ux and Uy at 8
            ' bytes each.
            bv4 = BitConverter.GetBytes(Node(i).NodeIndex)
            M.Write(bv4, 0, 4)
            bv8 = BitConverter.GetBytes(Node(i).x)
            M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Node(i).y)
            M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Node(i).Ux)
            M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Node(i).Uy)
            M.Write(bv8, 0, 8)
        Next
        '单元
        For i = 0 To Element.Length - 1
            ' Each element record is 116 bytes: a 4-byte Index and the four node numbers (not
            ' array positions) at 4 bytes each, then twelve 8-byte values: E, v, six stress values
            ' and four strain values in the order written.
            bv4 = BitConverter.GetBytes(Element(i).Index)
            M.Write(bv4, 0, 4)
            bv4 = BitConverter.GetBytes(Element(i).Node(0).NodeIndex)
            M.Write(bv4, 0, 4)
            bv4 = BitConverter.GetBytes(Element(i).Node(1).NodeIndex)
            M.Write(bv4, 0, 4)
            bv4 = BitConverter.GetBytes(Element(i).Node(2).NodeIndex)
            M.Write(bv4, 0, 4)
            bv4 = BitConverter.GetBytes(Element(i).Node(3).NodeIndex)
            M.Write(bv4, 0, 4)
            bv8 = BitConverter.GetBytes(Element(i).Material_E)
            M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).Material_v)
            M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).Stress_X) : M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).Stress_Y) : M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).Stress_XY) : M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).StressMainFirst) : M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).StressMisses) : M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).StressMaxShear) : M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).Strain_X) : M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).Strain_Y) : M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).Strain_XY) : M.Write(bv8, 0, 8)
            bv8 = BitConverter.GetBytes(Element(i).StrainMainFirst) : M.Write(bv8, 0, 8)
        Next
        '加载
        If LoadForce(0) Is Nothing = False Then
            ' Each load record is 16 bytes: node number, Type, then the value. A list holding only
            ' the Nothing marker writes no records, matching its -1 header value.
            For i = 0 To LoadForce.Length - 1
                bv4 = BitConverter.GetBytes(LoadForce(i).LoadNodeIndex)
                M.Write(bv4, 0, 4)
                bv4 = BitConverter.GetBytes(LoadForce(i).Type)
                M.Write(bv4, 0, 4)
                bv8 = BitConverter.GetBytes(LoadForce(i).F)
                M.Write(bv8, 0, 8)
            Next
        End If
        If LoadDisplacement(0) Is Nothing = False Then
            For i = 0 To LoadDisplacement.Length - 1
                bv4 = BitConverter.GetBytes(LoadDisplacement(i).LoadNodeIndex)
                M.Write(bv4, 0, 4)
                bv4 = BitConverter.GetBytes(LoadDisplacement(i).Type)
                M.Write(bv4, 0, 4)
                bv8 = BitConverter.GetBytes(LoadDisplacement(i).D)
                M.Write(bv8, 0, 8)
            Next
        End If
        '厚度
        bv8 = BitConverter.GetBytes(Thickness)
        M.Write(bv8, 0, 8)
        '平面应力
        If IsPlaneStress = True Then
            ' The analysis flag is stored as 1 for plane stress and 0 otherwise.
            bv4 = BitConverter.GetBytes(1)
        Else
            bv4 = BitConverter.GetBytes(0)
        End If
        M.Write(bv4, 0, 4)

        M.Close()
    End Sub
    ''' <summary>
    ''' Double-clicking either picture box saves its current image and does nothing when the box is
    ''' empty. A name ending in .png (any case) is saved as PNG and anything else as JPEG. The saved
    ''' file is then opened, with GotoFileAndSelectFile used if opening throws. Because sender is
    ''' late-bound, one handler serves both boxes.
    ''' </summary>
    Private Sub PictureBox_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox_Load.DoubleClick, PictureBox_Result.DoubleClick
        If sender.Image Is Nothing Then Exit Sub
        Dim O As New SaveFileDialog
        O.Filter = "*.PNG|*.PNG|*.JPEG|*.JPEG"
        O.FileName = GetTimeString()
        If O.ShowDialog = Windows.Forms.DialogResult.OK Then
            If O.FileName.ToLower.EndsWith(".png") Then
                sender.Image.Save(O.FileName, System.Drawing.Imaging.ImageFormat.Png)
            Else
                sender.Image.Save(O.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            End If
            Try
                Process.Start(O.FileName)
            Catch ex As Exception
                GotoFileAndSelectFile(O.FileName)
            End Try
        End If
    End Sub
End Class
