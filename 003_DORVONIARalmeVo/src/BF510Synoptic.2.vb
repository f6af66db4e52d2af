Imports System.Threading
Imports DORVONIA.B310CTRL
Imports DORVONIA.B310Ctrl.RunEventArgs
Imports DORVONIA.B310Ctrl.IncubationEventArgs
Imports DORVONIA.SequenceController
Imports DordaFen
Imports DordaFen.SerialPortHandler
Imports DORVONIA.RalmeVo.BF510SynCtrl
Imports System.Resources

Partial Public Class BF510Synoptic
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
