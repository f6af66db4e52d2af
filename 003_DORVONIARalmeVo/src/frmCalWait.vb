Option Strict Off
Option Explicit On
Public Class frmCalWait
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' A click on a label does not raise the form's Click, so each label must close the form
	''' itself.
	''' </summary>
	Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        Me.Close()
	End Sub
	
	Private Sub frmCalWait_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.Close()
	End Sub

    ''' <summary>
    ''' Seconds waited for the touch. The start loader reads it after the form closes: above 120
    ''' the form closed by itself and the touchscreen was not calibrated.
    ''' </summary>
    Public WaitCount As Integer = 0
    Private WithEvents tmrWait As New Timer With {.Interval = 1000}

    Private Sub tmrWait_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrWait.Tick
        WaitCount += 1
        If WaitCount > 120 Then
            tmrWait.Stop()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The designer text is only a default; these keys replace it on every load.
    ''' </summary>
    Private Sub frmCalWait_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Label1.Text = RM.Rs("TSCAL1")
        Label2.Text = RM.Rs("TSCAL2")
        Label3.Text = RM.Rs("TSCAL3")
        Me.Text = RM.Rs("TSNC")
        WaitCount = 0
        tmrWait.Start()
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        Me.Close()
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        Me.Close()
    End Sub
End Class
