Partial Class frmPump
    Inherits System.Windows.Forms.Form

End Class
