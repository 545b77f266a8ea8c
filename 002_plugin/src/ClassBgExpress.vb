''' <summary>
''' Holds two Int64 arrays and a flag, laid out as noted on ValueUp.
''' </summary>
Public Class ClassBgExpress
    Public ValueUp(0) As Int64  'BigEndian  Bottom0; Top1
    Public ValueDown(0) As Int64
    Public IsOverZero As Boolean  '0  true  Running
End Class
