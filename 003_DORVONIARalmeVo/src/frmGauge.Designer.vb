Partial Class frmGauge
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtMixFlow As System.Windows.Forms.TextBox
    Friend WithEvents lblMixFlow As System.Windows.Forms.Label
    Friend WithEvents lblControlMode As System.Windows.Forms.Label
    Friend WithEvents pnlMixSelect As System.Windows.Forms.Panel
    Friend WithEvents chkCO2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkO2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkN2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAir As System.Windows.Forms.CheckBox
    Friend WithEvents lblMixSel As System.Windows.Forms.Label
    Friend WithEvents lblFG As System.Windows.Forms.Label
    Friend WithEvents lblFB As System.Windows.Forms.Label
    Friend WithEvents txtFBand As System.Windows.Forms.TextBox
    Friend WithEvents txtFGain As System.Windows.Forms.TextBox
    Friend WithEvents lblCycle As System.Windows.Forms.Label
    Friend WithEvents txtCyTime As System.Windows.Forms.TextBox
    Friend WithEvents lblCyTime As System.Windows.Forms.Label
    Friend WithEvents txtOffTime As System.Windows.Forms.TextBox
    Friend WithEvents lblOffTime As System.Windows.Forms.Label
    Friend WithEvents cmdTare As System.Windows.Forms.Button
    Friend WithEvents lblCascLin As System.Windows.Forms.Label
    Friend WithEvents cmbCascLin As System.Windows.Forms.ComboBox
    Friend WithEvents cmdZero As System.Windows.Forms.Button
End Class
