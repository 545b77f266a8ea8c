Module ProgramStartup
    ''' <summary>
    ''' Windows Forms requires a single-threaded apartment.
    ''' </summary>
    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        ' Must precede creating any form.
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New FormNumber)
    End Sub
End Module
