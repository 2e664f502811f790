Option Strict Off
Option Explicit On

Partial Public Class Form1
	Inherits Global.Syreza.BaseForm
End Class
