Imports System
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Does a host program's part: loads the built plugin.exe, creates the class plugin, calls Name,
''' Description and Open, and runs the message loop until the opened window closes.
''' Usage: mono Host.exe (plugin.exe is built beside it; the host hands it no argument of its own)
''' </summary>
Module HostProgram
    <STAThread>
    Sub Main()
        Dim asm As Assembly = Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plugin.exe"))
        Dim p As Object = asm.CreateInstance("plugin.plugin")
        Dim t As Type = p.GetType()
        Console.WriteLine(t.GetMethod("Name").Invoke(p, Nothing))
        Console.WriteLine(t.GetMethod("Description").Invoke(p, Nothing))
        t.GetMethod("Open").Invoke(p, Nothing)
        Application.Run(Application.OpenForms(0))
    End Sub
End Module
