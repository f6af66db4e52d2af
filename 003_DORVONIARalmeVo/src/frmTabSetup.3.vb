Option Strict Off
Option Explicit On

Imports SequenceController
Imports System.Management

Partial Public Class frmTabSetup
	Inherits System.Windows.Forms.Form
End Class
