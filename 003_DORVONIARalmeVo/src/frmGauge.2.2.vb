Option Strict Off
Option Explicit On
Imports System.Math
Partial Public Class frmGauge
	Inherits System.Windows.Forms.Form
#Region "Button Control Array code"
#End Region

End Class
