Option Strict Off
Option Explicit On

Imports DORVONIA.CTL.FileHandler
Imports DORVONIA.clsConst
Imports System.Math
Imports DORVONIA.CTL.SystemFunction
Imports DORVONIA.Emulator
Imports DORVONIA.CTL.clsSystem
Imports DORVONIA.SystemResource
Imports DORVONIA.commSystemResource
Imports DORVONIA.Parts

Partial Public Class frmCasc1
    Inherits System.Windows.Forms.Form
End Class
