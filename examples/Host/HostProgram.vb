Imports System
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Does a host program's part: loads the built plugin.exe, creates the class plugin, calls Name,
''' Description and Open, and runs the message loop until the opened window closes.
''' Usage: mono Host.exe path/to/plugin.exe
''' </summary>
Module HostProgram
    <STAThread>
    Sub Main(args As String())
        Dim asm As Assembly = Assembly.LoadFrom(args(0))
        Dim p As Object = asm.CreateInstance("plugin.plugin")
        Dim t As Type = p.GetType()
        Console.WriteLine(t.GetMethod("Name").Invoke(p, Nothing))
        Console.WriteLine(t.GetMethod("Description").Invoke(p, Nothing))
        t.GetMethod("Open").Invoke(p, Nothing)
        Application.Run(Application.OpenForms(0))
    End Sub
End Module
