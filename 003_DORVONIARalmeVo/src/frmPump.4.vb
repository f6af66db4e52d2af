Option Strict Off
Option Explicit On

Imports B310CTRL
Imports B310CTRL.Collection
Imports B310CTRL.Dump

Partial Public Class frmPump
	Inherits System.Windows.Forms.Form
    '===========================================================================
    '============ VARIABLE DECLARATION AND INITIALIZATION ======================
    '===========================================================================
#Region "Windows Form Designer generated code "
#End Region
End Class
