Public Class ClassBgInteger
    ''' <summary>
    ''' Each element is one base-10000 limb of four decimal digits, 0 to 9999.
    ''' </summary>
    Public Value(0) As Int64  'BigEndian  Bottom0; Top1 , step10000 (1234,5678,... , 1234) 
    Public IsOver0 As Boolean  '0  true  Running
End Class
