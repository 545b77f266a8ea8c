''' <summary>
''' Declares delegate signatures for callbacks; the ByRef parameters let a bound method replace the
''' caller's variables as well as read them.
''' </summary>
Public Delegate Sub Type_Fun(ByRef net As Object)

Public Delegate Function Type_MulVar(ByRef f As String, ByRef var As Object()) As Boolean

Public Delegate Sub Type_Optimizer_Huber(ByRef a As Double, ByRef r As Double, ByRef da As Double)

Public Delegate Function Type_ThreeVar(ByRef A As Double(,), ByRef vecB As Double(), ByRef x As Double()) As Boolean

Public Delegate Function Type_ThreeVar2(ByRef f As String, ByRef data As Double(,)) As Boolean

Public Delegate Sub VoidDelegate()
