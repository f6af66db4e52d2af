Option Strict Off
Option Explicit On
Imports System.Drawing
Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form
#Region "Upgrade Support "
#Region "Upgrade Support "

#End Region
#End Region
End Class
