Imports System.Drawing

''' <summary>
''' 选区: an x range chosen on DrawCurve, A to B in data units and i to j in pixels.
''' </summary>
Public Class ClassSelect
    Public Name As String = ""
    Public A As Double, B As Double
    Public i As Integer, j As Integer
    Public IsShow As Boolean = True
    Public BackColor As SolidBrush = New SolidBrush(Color.FromArgb(80, Color.LightSkyBlue))
    Public Pen As Pen = New Pen(Color.Red, 1)
End Class
