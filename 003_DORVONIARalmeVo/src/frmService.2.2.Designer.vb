Partial Public Class frmService
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblHeat As System.Windows.Forms.Label
    Friend WithEvents lblCool As System.Windows.Forms.Label
    Friend WithEvents btnHeatOff As System.Windows.Forms.Button
    Friend WithEvents btnHeatOn As System.Windows.Forms.Button
    Friend WithEvents lblHeatOut As System.Windows.Forms.Label
    Friend WithEvents btnCoolOff As System.Windows.Forms.Button
    Friend WithEvents btnCoolOn As System.Windows.Forms.Button
    Friend WithEvents lblCoolOut As System.Windows.Forms.Label
    Friend WithEvents grpB115Out As System.Windows.Forms.GroupBox

End Class
