Partial Public Class FrmAlarmMain
    Inherits System.Windows.Forms.Form

End Class
