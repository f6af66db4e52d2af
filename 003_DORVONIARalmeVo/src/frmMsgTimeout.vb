' Shows a modal prompt that ends on whichever comes first, the OK button or the timer. The
' constructor builds the label and button in code. The Load handler starts the countdown. The Tick
' and Click handlers both stop the timer and then close the form, so the two ways out behave the
' same.
Option Strict Off
Option Explicit On

''' <summary>
''' A message box for start-up checks that must not hold the panel forever: it shows Message with
''' an OK button and closes by itself after 30 seconds when nobody answers.
''' </summary>
Public Class frmMsgTimeout
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    ''' <summary>
    ''' The countdown starts in the Load handler, not here, so the 30 seconds run from when the form
    ''' is shown rather than from when it is constructed.
    ''' </summary>
    Private WithEvents tmrTimeout As New Timer With {.Interval = 30000}

    Public Sub New()
        MyBase.New()
        lblMessage = New System.Windows.Forms.Label
        cmdOK = New System.Windows.Forms.Button
        lblMessage.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold)
        lblMessage.Location = New System.Drawing.Point(12, 12)
        lblMessage.Size = New System.Drawing.Size(456, 120)
        lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        cmdOK.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold)
        cmdOK.Location = New System.Drawing.Point(180, 144)
        cmdOK.Size = New System.Drawing.Size(120, 48)
        cmdOK.Text = "OK"
        Me.Controls.Add(lblMessage)
        Me.Controls.Add(cmdOK)
        ' Pressing Enter clicks cmdOK, so the keyboard closes the form through the same handler.
        Me.AcceptButton = cmdOK
        Me.ClientSize = New System.Drawing.Size(480, 204)
        ' With no control box there is no title-bar close, so the form ends only by OK, Enter or
        ' the timer.
        Me.ControlBox = False
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' The text shown; set it before ShowDialog.
    ''' </summary>
    Public Property Message() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal Value As String)
            lblMessage.Text = Value
        End Set
    End Property

    Private Sub frmMsgTimeout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tmrTimeout.Start()
    End Sub

    Private Sub tmrTimeout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTimeout.Tick
        tmrTimeout.Stop()
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        tmrTimeout.Stop()
        Me.Close()
    End Sub
End Class
