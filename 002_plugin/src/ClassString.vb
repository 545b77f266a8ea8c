' Keeps an unmanaged ANSI copy of a string. GetHandle returns its pointer, and Close or Dispose
' frees it.
Imports System.Runtime.InteropServices

Public Class ClassString
    Private handle_ As IntPtr = IntPtr.Zero
    Sub New(ByRef s As String)
        handle_ = Marshal.StringToHGlobalAnsi(s)
    End Sub
    Public Function GetHandle() As IntPtr
        Return handle_
    End Function
    ''' <summary>
    ''' Resetting to Zero makes a repeated Close do nothing; GetHandle then returns Zero.
    ''' </summary>
    Public Sub Close()
        If handle_ <> IntPtr.Zero Then
            Marshal.FreeHGlobal(handle_)
            handle_ = IntPtr.Zero
        End If
    End Sub
    Public Sub Dispose()
        Close()
    End Sub
End Class
