Partial Class frmGauge
    Inherits System.Windows.Forms.Form

End Class
