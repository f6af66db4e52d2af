Partial Class Formcolor
	Inherits System.Windows.Forms.Form

    Friend WithEvents lblUN2 As System.Windows.Forms.Label
    Friend WithEvents lblUN3 As System.Windows.Forms.Label
    Friend WithEvents lblUN4 As System.Windows.Forms.Label
    Friend WithEvents lblUN5 As System.Windows.Forms.Label
    Friend WithEvents lblUN6 As System.Windows.Forms.Label
    Friend WithEvents lblUN10 As System.Windows.Forms.Label
    Friend WithEvents lblUN7 As System.Windows.Forms.Label
    Friend WithEvents lblUN8 As System.Windows.Forms.Label
    Friend WithEvents lblUN9 As System.Windows.Forms.Label
    Friend WithEvents lblCM1 As System.Windows.Forms.Label
    Friend WithEvents lblCM2 As System.Windows.Forms.Label
    Friend WithEvents lblCM3 As System.Windows.Forms.Label
    Friend WithEvents lblCM4 As System.Windows.Forms.Label
    Friend WithEvents lblCM5 As System.Windows.Forms.Label
    Friend WithEvents lblCM6 As System.Windows.Forms.Label
    Friend WithEvents lblCM7 As System.Windows.Forms.Label
    Friend WithEvents lblCM8 As System.Windows.Forms.Label
    Friend WithEvents lblCM9 As System.Windows.Forms.Label
    Friend WithEvents lblCM10 As System.Windows.Forms.Label
    Friend WithEvents lblOU1 As System.Windows.Forms.Label
    Friend WithEvents lblOU2 As System.Windows.Forms.Label
    Friend WithEvents lblOU3 As System.Windows.Forms.Label
    Friend WithEvents lblOU4 As System.Windows.Forms.Label
    Friend WithEvents lblOU5 As System.Windows.Forms.Label
    Friend WithEvents lblOU6 As System.Windows.Forms.Label
    Friend WithEvents lblOU7 As System.Windows.Forms.Label
    Friend WithEvents lblOU8 As System.Windows.Forms.Label
    Friend WithEvents lblOU9 As System.Windows.Forms.Label
    Friend WithEvents lblOU10 As System.Windows.Forms.Label
    Friend WithEvents lblLpName As System.Windows.Forms.Label
    Friend WithEvents lblPV As System.Windows.Forms.Label
    Friend WithEvents lblCas As System.Windows.Forms.Label
    Friend WithEvents lblUN As System.Windows.Forms.Label
    Friend WithEvents lblCM As System.Windows.Forms.Label
    Friend WithEvents lblSP As System.Windows.Forms.Label
    Friend WithEvents lblOU As System.Windows.Forms.Label
    Friend WithEvents cmdPageDn As System.Windows.Forms.Button
    Friend WithEvents cmdPageUp As System.Windows.Forms.Button
End Class
