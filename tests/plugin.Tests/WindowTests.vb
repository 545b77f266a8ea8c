''' <summary>
''' The toolbar buttons and 更多 menu items of the main window open their tool windows.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub FormulaSearchButtonOpensSearch()
        Dim f = Cmd.Open(Of Global.plugin.FormES)(Cmd.Main().ToolStripButton3)
        f.Close()
    End Sub

    <Fact>
    Public Sub FilterButtonOpensFilterDesign()
        Cmd.Open(Of Global.plugin.FormFIR)(Cmd.Main().ToolStripButton_FIR).Close()
    End Sub

    <Fact>
    Public Sub OptimisationButtonsOpenSolvers()
        Cmd.Open(Of Global.plugin.FormRCSolver)(Cmd.Main().ToolStripButton_randSolver).Close()
        Cmd.Open(Of Global.plugin.FormProg)(Cmd.Main().ToolStripButton_Prog).Close()
    End Sub

    <Fact>
    Public Sub DensityItemOpensKernelDensity()
        Cmd.Open(Of Global.plugin.FormKDE)(Cmd.Main().ToolStripMenuItem17).Close()
    End Sub

    <Fact>
    Public Sub LoanItemOpensLoanCalculator()
        Cmd.Open(Of Global.plugin.FormMoney)(Cmd.Main().贷款计算).Close()
    End Sub

    <Fact>
    Public Sub DimensionItemConvertsUnits()
        Dim f = Cmd.Open(Of Global.plugin.FormDimensionless)(Cmd.Main().UnitDLess)
        ' 1 m/s shown in km/h: the first derived quantity with its second unit.
        f.Obj(0).Combox.SelectedIndex = 1
        f.NewUint(f.Obj(0))
        Assert.Equal(3.6, Double.Parse(f.Obj(0).TextBox.Text), 9)
        f.Close()
    End Sub

    <Fact>
    Public Sub SudokuItemOpensGame()
        Cmd.Open(Of Global.plugin.FormGame)(Cmd.Main().ToolStripMenuItem3).Close()
    End Sub

End Class
