Partial Class frmService
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnGS4 As System.Windows.Forms.Button
    Friend WithEvents btnVSP1 As System.Windows.Forms.Button
    Friend WithEvents btnVSP2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBuzzOff As System.Windows.Forms.Button
    Friend WithEvents btnBuzzOn As System.Windows.Forms.Button
    Friend WithEvents cmdSterDn As System.Windows.Forms.Button
    Friend WithEvents cmdSterUp As System.Windows.Forms.Button
End Class
