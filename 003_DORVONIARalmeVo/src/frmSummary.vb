' When the form loads, it turns white, is positioned by PositionScreen, and gets a gray
' 3D-bordered panel at the top-left, ten pixels smaller than the form in width and height, sized
' only once.
Partial Public Class frmSummary
    Inherits System.Windows.Forms.Form

    Dim oPanel1 As New Panel
    Private Sub frmSummary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Color.White
        PositionScreen(Me)
        oPanel1.Left = 0
        oPanel1.Top = 0
        oPanel1.Width = Me.Width - 10
        oPanel1.Height = Me.Height - 10
        oPanel1.BorderStyle = BorderStyle.Fixed3D

        oPanel1.BackColor = Color.Gray

        Me.Controls.Add(oPanel1)
    End Sub
End Class
