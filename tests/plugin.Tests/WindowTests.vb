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
    Public Sub LoanItemOpensLoanCalculator()
        Cmd.Open(Of Global.plugin.FormMoney)(Cmd.Main().贷款计算).Close()
    End Sub

    <Fact>
    Public Sub SudokuItemOpensGame()
        Cmd.Open(Of Global.plugin.FormGame)(Cmd.Main().ToolStripMenuItem3).Close()
    End Sub

End Class
