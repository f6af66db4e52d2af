Option Strict Off
Option Explicit On
Imports B310CTRL.NBSUtilities

Partial Public Class FrmAlarmMain
    Inherits System.Windows.Forms.Form
End Class
