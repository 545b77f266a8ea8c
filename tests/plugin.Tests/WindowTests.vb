''' <summary>
''' The toolbar buttons and 更多 menu items of the main window open their tool windows.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub DimensionItemConvertsUnits()
        Dim f = Cmd.Open(Of Global.plugin.FormDimensionless)(Cmd.Main().UnitDLess)
        ' 1 m/s shown in km/h: the first derived quantity with its second unit.
        f.Obj(0).Combox.SelectedIndex = 1
        f.NewUint(f.Obj(0))
        Assert.Equal(3.6, Double.Parse(f.Obj(0).TextBox.Text), 9)
        f.Close()
    End Sub

End Class
