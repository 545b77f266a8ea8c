' Builds Visual Basic source for a delegate type whose parameter and return types come from byte
' codes. It compiles that source in memory with VBCodeProvider and keeps the resulting type in
' AsmFun. ID, IsVar, VarType, IsRet and RetType must be set before Initialization. The generated
' module is named T plus ID and contains a delegate named API.
Imports System.CodeDom.Compiler
Imports Microsoft.VisualBasic
Public Class ClassAPIFun
    Dim Asm As Reflection.Assembly
    Public AsmFun As Type
    Public ID As Integer

    Public IsVar As Boolean
    Public VarType(0) As Byte
    Public IsRet As Boolean
    Public RetType As Byte

    Public Sub Initialization()
        Dim i, j As Integer
        Dim str As String = "Public Delegate "
        If IsRet = True Then str &= "Function API(" Else str &= "Sub API("
        If IsVar = True Then
            j = 0
            For i = 0 To VarType.Length - 1
                str &= "ByVal x" & i.ToString & " As "
                ' Codes: 1 Double, 2 Double(,), 4 Integer, 8 Integer(,), 16 String; the parameters
                ' are named x0, x1 and so on.
                Select Case VarType(i)
                    Case 1 : str &= "Double"
                    Case 2 : str &= "Double(,)"
                    Case 4 : str &= "Integer"
                    Case 8 : str &= "Integer(,)"
                    Case 16 : str &= "String"
                    Case 3
                End Select
                If i < VarType.Length - 1 Then str &= ","
                j += 1
                ' Adds a line continuation after every third parameter, except after the last.
                If j >= 3 And (i < VarType.Length - 1) Then
                    j = 0
                    str &= " _" & vbCrLf
                End If
            Next
        End If
        str &= ")"
        If IsRet = True Then
            str &= "As "
            Select Case RetType
                Case 1 : str &= "Double"
                ' Array and String returns are declared as System.IntPtr.
                Case 2, 16 : str &= "System.IntPtr"
                Case 4 : str &= "Integer"
                Case 8 : str &= "System.IntPtr"
            End Select
        End If
        ' Example: ID 5, IsRet with RetType 1, and VarType {1, 4} yield Module T5 containing
        ' Public Delegate Function API(ByVal x0 As Double,ByVal x1 As Integer)As Double.
        str = "Module T" & ID.ToString & vbCrLf &
             str & vbCrLf &
             "End Module"
        Dim provider As VBCodeProvider = New VBCodeProvider()
        Dim passParams As CompilerParameters = New CompilerParameters()
        passParams.GenerateExecutable = False ' Do not generate an executable. 
        passParams.TreatWarningsAsErrors = False ' Do not   treat warnings as errors. 
        passParams.GenerateInMemory = True
        Dim result As CompilerResults '存储编译后的函数 
        result = provider.CompileAssemblyFromSource(passParams, str)

        Asm = result.CompiledAssembly
        ' A delegate declared inside a module is a nested type, hence the '+' in the reflection
        ' name.
        AsmFun = Asm.GetType("T" & ID.ToString & "+API")
    End Sub

End Class
