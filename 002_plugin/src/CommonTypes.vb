''' <summary>
''' Shared plain types: a two-value Byte selector, an error-and-expression record, and a peak-fit
''' record holding two 2-D Double arrays.
''' </summary>
Public Enum GetStockDataType_E As Byte
    XinLang1_E = 0
    XinLang2_E = 1
End Enum

Public Structure ExpressResult
    Dim sumError As Double
    Dim express As String
    Dim varInfo As String
End Structure

Public Structure FitPeak_s
    Dim er As Double
    Dim r As Double
    Dim y0 As Double
    Dim varGauss(,) As Double
    Dim varLorentz(,) As Double
End Structure
