' Builds one label in code that fills a borderless form. A three-second timer starts when the form
' loads, and the form closes on the timer's first tick or on a click of the label.
Option Strict Off
Option Explicit On

''' <summary>
''' Start-up splash: the program name and revision, shown modally by ShowSplash. It closes itself
''' after three seconds, or at a touch.
''' </summary>
Public Class frmSplash
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Private WithEvents tmrClose As New Timer With {.Interval = 3000}

    Public Sub New()
        MyBase.New()
        lblVersion = New System.Windows.Forms.Label
        ' Filling the form means a touch anywhere on the splash reaches lblVersion_Click, the only
        ' way to close it early.
        lblVersion.Dock = DockStyle.Fill
        lblVersion.Font = New System.Drawing.Font("Arial", 21.75!, System.Drawing.FontStyle.Bold)
        lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        lblVersion.Text = "DORVONIA" & vbCrLf & VERSION
        Me.Controls.Add(lblVersion)
        Me.ClientSize = New System.Drawing.Size(480, 240)
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
    End Sub

    Private Sub frmSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tmrClose.Start()
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        tmrClose.Stop()
        Me.Close()
    End Sub

    Private Sub lblVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVersion.Click
        Me.Close()
    End Sub
End Class
