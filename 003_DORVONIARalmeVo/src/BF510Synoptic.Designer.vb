Partial Class BF510Synoptic
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblO2PV As System.Windows.Forms.Label
    Friend WithEvents lblO2 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents lblN2PV As System.Windows.Forms.Label
    Friend WithEvents lblN2 As System.Windows.Forms.Label
    Friend WithEvents lblCO2PV As System.Windows.Forms.Label
    Friend WithEvents lblCO2 As System.Windows.Forms.Label
    Friend WithEvents lblAirPV As System.Windows.Forms.Label
    Friend WithEvents picExCond As System.Windows.Forms.PictureBox
    Friend WithEvents lblTY4 As System.Windows.Forms.Label
    Friend WithEvents lblTY24 As System.Windows.Forms.Label
    Friend WithEvents lblFY23B As System.Windows.Forms.Label
    Friend WithEvents pic23B As System.Windows.Forms.PictureBox
    Friend WithEvents btnPrime As System.Windows.Forms.Button
End Class
