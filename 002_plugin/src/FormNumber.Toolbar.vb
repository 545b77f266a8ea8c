''' <summary>
''' Toolbar buttons and 更多 menu items of the main window that open the tool windows.
''' </summary>
Partial Public Class FormNumber

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ' Empty x and y pick the last matrices; Nothing checks the default functions.
        Dim f As New FormES
        f.objForm = Me
        f.LoadFun("", "", 2, 4, 0.001, 0.9, Nothing, 4)
    End Sub

    Private Sub ToolStripButton_FEM_Click(sender As Object, e As EventArgs) Handles ToolStripButton_FEM.Click
        Dim f As New FormFEM2D
        f.Show()
    End Sub

    Private Sub ToolStripButton_Net_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Net.Click
        ' 网络模型: the network map editor; FormNetFun opens from it for one node's function.
        Dim f As New ClassNetMapApp
        f.calObj = Me
        f.Show(ContextMenuStrip11.Font, Icon)
    End Sub

    Private Sub ToolStripButton_Prog_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Prog.Click
        Dim f As New FormProg
        f.vMain_ = Me
        f.Show()
    End Sub

    Private Sub ToolStripButton_SpecilFit_Click(sender As Object, e As EventArgs) Handles ToolStripButton_SpecilFit.Click
        Dim f As New FormSpecialFit
        f.Show()
    End Sub

    Private Sub ToolStripButton_查找_Click(sender As Object, e As EventArgs) Handles ToolStripButton_查找.Click
        Dim f As New Form_Reg
        f.objMain = Me
        f.Show()
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        Dim f As New FormGame
        f.Show()
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        Dim f As New FormPS
        f.Show()
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        Dim mindMap As New ClassMindMapApp
        mindMap.Show(ContextMenuStrip11.Font, Icon)
    End Sub

    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        Dim f As New FormImageLabel
        f.Show()
    End Sub

    Private Sub UnitDLess_Click(sender As Object, e As EventArgs) Handles UnitDLess.Click
        Dim f As New FormDimensionless
        f.Show()
    End Sub

    Private Sub 贷款计算_Click(sender As Object, e As EventArgs) Handles 贷款计算.Click
        Dim f As New FormMoney
        f.Show()
    End Sub
End Class
