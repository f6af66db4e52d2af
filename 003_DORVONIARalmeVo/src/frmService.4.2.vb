' Routes the service form's button clicks to shared handlers, which toggle manual overrides by
' using each button's Tag as a channel number. Forcing a channel adds 100 to that Tag, and
' releasing it takes the 100 off again. Tag arithmetic and the Color and BackColor calls are
' late-bound on Object, so they depend on Option Strict Off. Hiding the form releases every
' override, and each activation clears mMsgFlag.
Option Strict Off
Option Explicit On
Partial Public Class frmService
    Inherits System.Windows.Forms.Form

#Region "Click Event Handlers"

	Private Sub btnOGOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOGOff.Click
        ProcessGasMixClick(sender)
	End Sub

	Private Sub btnOGO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOGO2.Click
        ProcessGasMixClick(sender)
	End Sub

	Private Sub btnOGN2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOGN2.Click
        ProcessGasMixClick(sender)
	End Sub

	Private Sub btnOGCO2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOGCO2.Click
        ProcessGasMixClick(sender)
	End Sub

	Private Sub btnOGAir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOGAir.Click
        ProcessGasMixClick(sender)
	End Sub

	Private Sub lblTMFC1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

	End Sub

	Private Sub btnGS1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGS1.Click
        ProcessTMFCClick(sender)
	End Sub

	''' <summary>
	''' Toggles one channel, telling on and off apart only by the Tag. For example, Tag 3 calls
	''' ChangeControlMode(mUnit, 3, 11), then becomes 103 and turns green. Clicking again sees 103
	''' &gt; 100, drops it to 3, turns red and calls ChangeControlMode(mUnit, 3, 0). Both branches
	''' pass the unoffset number, because the subtraction runs before the call and the addition
	''' after it. A Tag of exactly 100 counts as not forced.
	''' </summary>
	Private Sub ProcessTMFCClick(ByVal source As Object)
		If (source.Tag > 100) Then	'This is a force-off condition
			source.Tag -= 100

            source.BackColor = Color.Red
            ChangeControlMode(mUnit, source.Tag, 0)
		Else	' Ok to force to user control
			ChangeControlMode(mUnit, source.Tag, 11)
			source.Tag += 100
			source.BackColor = Color.LimeGreen
		End If
	End Sub

	''' <summary>
	''' Uses the same Tag offset toggle as ProcessTMFCClick, but asks for mode 2 instead of 11 when
	''' forcing a pump.
	''' </summary>
	Private Sub ProcessVSPumpClick(ByVal source As Object)
		If (source.Tag > 100) Then	'This is a force-off condition
			source.Tag -= 100
			source.BackColor = Color.Red
            ChangeControlMode(mUnit, source.Tag, 0)
		Else	' Ok to force to user control
            ChangeControlMode(mUnit, source.Tag, 2)
			source.Tag += 100
			source.BackColor = Color.LimeGreen
		End If
	End Sub

	Private Sub btnGS2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGS2.Click
        ProcessTMFCClick(sender)
	End Sub

	Private Sub btnGS3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGS3.Click
        ProcessTMFCClick(sender)
	End Sub

	Private Sub btnGS4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGS4.Click
        ProcessTMFCClick(sender)
	End Sub

	Private Sub btnVSP1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVSP1.Click
        ProcessVSPumpClick(sender)
	End Sub

	Private Sub btnVSP2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVSP2.Click
        ProcessVSPumpClick(sender)
	End Sub

	Private Sub btnBuzzOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuzzOff.Click
        ProcessButtonClick(sender)
	End Sub

	Private Sub btnBuzzOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuzzOn.Click
        ProcessButtonClick(sender)
	End Sub

	''' <summary>
	''' Hiding the service form releases any forced channels, so no override outlives the screen
	''' that set it.
	''' </summary>
	Private Sub frmService_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
		If Me.Visible = False Then	'Service is exiting
            ReleaseAllOverrides()
		End If
	End Sub

	Private Sub frmService_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

		'Reset message flag
		mMsgFlag = False
	End Sub

    Private Sub btnCoolOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCoolOff.Click
        ProcessButtonClick(sender)
    End Sub

    Private Sub btnCoolOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCoolOn.Click
        ProcessButtonClick(sender)
    End Sub

    Private Sub btnHeatOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHeatOff.Click
        ProcessButtonClick(sender)
    End Sub

    Private Sub btnHeatOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHeatOn.Click
        ProcessButtonClick(sender)
    End Sub

#End Region

End Class
