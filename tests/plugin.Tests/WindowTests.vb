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

    <Fact>
    Public Sub TipListPutsTheCaretAfterTheChosenWord()
        ' "Re" typed in the code box of either window; "ReDim " picked from its tip list replaces
        ' it, and the caret stands after that word and its space.
        Dim check = Sub(f As Form, box As RichTextBox, tip As ListBox)
                        Try
                            box.Text = "Re"
                            box.SelectionStart = 2
                            f.GetType.GetMethod("Pop", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, Nothing)
                            Dim word = tip.Items.Cast(Of String).First(Function(w) w.EndsWith(" "))
                            tip.SelectedItem = word
                            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tip, {EventArgs.Empty})
                            Assert.Equal(word, box.Text)
                            Assert.Equal(word.Length, box.SelectionStart)
                        Finally
                            f.Close()
                        End Try
                    End Sub
        Dim r = Cmd.Open(Of Global.plugin.FormRCSolver)(Cmd.Main().ToolStripButton_randSolver)
        check(r, r.RichTextBox_code, r.ListBox_Tip)
        Dim s = Cmd.Open(Of Global.plugin.FormSpecialFit)(Cmd.Main().ToolStripButton_SpecilFit)
        check(s, s.RichTextBox_Code, s.ListBox_Tip)
    End Sub

End Class
