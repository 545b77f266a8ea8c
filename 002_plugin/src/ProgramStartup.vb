Module ProgramStartup
    ''' <summary>
    ''' Windows Forms requires a single-threaded apartment.
    ''' </summary>
    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        ' Must precede creating any form. The default instance is the main window, so the
        ' code's FormNumber.X and My.Forms.FormNumber.X reach the window the user sees.
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(My.Forms.FormNumber)
    End Sub
End Module
