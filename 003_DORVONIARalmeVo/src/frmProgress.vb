Option Strict On
Public Class frmProgress

    ''' <summary>
    ''' Runs the designer setup first, so pbProgress and lblStatus exist before any caller updates
    ''' progress or status.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
