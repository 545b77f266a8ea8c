Imports System.Math

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Partial Public Class FormFun
	Inherits System.Windows.Forms.Form


End Class
