' Routes clicks on the synoptic form's controls to other MainForm screens. Gauge controls and some
' pictures open the gauge screen for a loop number. Valve controls and most labels open the
' sterilize screen. The gas labels open the gauge screen for whichever loop is named OvlAir. Gauge
' controls raise CtrlClick with themselves as sender, so the handlers read LpNum from that Object
' at run time, which depends on Option Strict Off allowing late binding. When the form is hidden,
' both timers stop and CircPrimeOff runs; when it is shown again, mCircPrimeCnt restarts at zero.
Option Strict Off
Option Explicit On

Partial Public Class BF510Synoptic
	Inherits System.Windows.Forms.Form

    Private Sub synP1_CtrlClick(ByVal sender As Object) Handles synP1.CtrlClick
        ' sender is the gauge control that raised CtrlClick, and LpNum on it is resolved by late
        ' binding. A sender without that member would throw at run time instead of failing to
        ' compile. A gauge whose LpNum was never set passes its default of -1 unchanged.
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub synP2_CtrlClick(ByVal sender As Object) Handles synP2.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub synP3_CtrlClick(ByVal sender As Object) Handles synP3.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub synpH1_CtrlClick(ByVal sender As Object) Handles synpH1.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub synpH2_CtrlClick(ByVal sender As Object) Handles synpH2.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub synPress_CtrlClick(ByVal sender As Object) Handles synPress.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub synRedox_CtrlClick(ByVal sender As Object) Handles synRedox.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    Private Sub synVol_CtrlClick(ByVal sender As Object) Handles synVol.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    ''' <summary>
    ''' A picture click has no gauge control as sender, so the handler reads LpNum from the gauge
    ''' paired with this picture. The value is read at click time, so a later change to synP1.LpNum
    ''' is picked up.
    ''' </summary>
    Private Sub picP1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picP1.Click
        MainForm.CallGaugeScreen(synP1.LpNum)
    End Sub

    Private Sub picP2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picP2.Click
        MainForm.CallGaugeScreen(synP2.LpNum)
    End Sub

    Private Sub picP3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picP3.Click
        MainForm.CallGaugeScreen(synP3.LpNum)
    End Sub

    Private Sub picMotor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picMotor.Click
        ' The motor picture is paired with synAgit, so clicking it opens the same loop's gauge
        ' screen as that control would.
        MainForm.CallGaugeScreen(synAgit.LpNum)
    End Sub

    ''' <summary>
    ''' Valve controls raise a CtrlClick with no arguments, so these handlers take none. Every valve
    ''' opens the same sterilize screen, whichever valve was clicked.
    ''' </summary>
    Private Sub valFY23A_CtrlClick() Handles valFY23A.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valFY23B_CtrlClick() Handles valFY23B.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valFY2B_CtrlClick() Handles valFY2B.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valFY3A_CtrlClick() Handles valFY3A.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valPY7B_CtrlClick() Handles valPY7B.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY17A_CtrlClick() Handles valTY17A.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY24A_CtrlClick() Handles valTY24A.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY35A_CtrlClick() Handles valTY35A.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY35B_CtrlClick() Handles valTY35B.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY35C_CtrlClick() Handles valTY35C.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY4A_CtrlClick() Handles valTY4A.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY5A_CtrlClick() Handles valTY5A.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY5B_CtrlClick() Handles valTY5B.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY5C_CtrlClick() Handles valTY5C.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY5E_CtrlClick() Handles valTY5E.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY5H_CtrlClick() Handles valTY5H.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY5K_CtrlClick() Handles valTY5K.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY5L_CtrlClick() Handles valTY5L.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY5M_CtrlClick() Handles valTY5M.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY5N_CtrlClick() Handles valTY5N.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub valTY6A_CtrlClick() Handles valTY6A.CtrlClick
        MainForm.CallSterilizeScreen()
    End Sub

    ''' <summary>
    ''' Same pattern as the other gauge handlers: the clicked control's own LpNum picks the gauge
    ''' screen.
    ''' </summary>
    Private Sub synTemp_CtrlClick(ByVal sender As Object) Handles synTemp.CtrlClick
        MainForm.CallGaugeScreen(sender.LpNum)
    End Sub

    ''' <summary>
    ''' Label clicks here behave like valve clicks and open the sterilize screen. Only the Handles
    ''' clause ties a handler to a control; the method name plays no part.
    ''' </summary>
    Private Sub Label1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label1.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label2.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label31_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label31.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label8.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label9.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label10.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label30_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label30.Click
        MainForm.CallSterilizeScreen()
    End Sub

    ''' <summary>
    ''' The Handles clause decides the control this serves: it runs for clicks on lblFY23B, not on a
    ''' control named after the method.
    ''' </summary>
    Private Sub Label32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblFY23B.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label23.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label22_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label22.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label19_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label19.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label20.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label34_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label34.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label21_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label21.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label27.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label28_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label28.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label29_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label29.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub LabelFY23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LabelFY23.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label3.Click
        MainForm.CallSterilizeScreen()
    End Sub

    Private Sub Label14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label14.Click
        MainForm.CallSterilizeScreen()
    End Sub

    ''' <summary>
    ''' Bound to lblTY4 through its Handles clause, despite the method name.
    ''' </summary>
    Private Sub Label11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblTY4.Click
        MainForm.CallSterilizeScreen()
    End Sub

    ''' <summary>
    ''' Bound to lblTY24 through its Handles clause, despite the method name.
    ''' </summary>
    Private Sub Label12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblTY24.Click
        MainForm.CallSterilizeScreen()
    End Sub

    ''' <summary>
    ''' Scans row 0 of goLoops for the first loop whose LpName is OvlAir and opens its gauge screen
    ''' with that column index. If no column matches, nothing opens and no error is raised. For
    ''' example, if goLoops(0, 12).LpName is OvlAir, CallGaugeScreen(12) runs and the scan stops
    ''' there.
    ''' </summary>
    Private Sub CallOvlMixScreen()
        Dim i As Integer
        ' The bound 28 is inclusive, so 29 columns are checked. Row 0 of goLoops must have at
        ' least that many entries, or indexing throws before a later match could be reached.
        For i = 0 To 28
            If goLoops(0, i).LpName = "OvlAir" Then
                MainForm.CallGaugeScreen(i)
                ' Leaving at the first match means a duplicate OvlAir name further along is never
                ' used.
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' All eight gas labels, names and PV readouts alike, lead to the same OvlAir gauge screen
    ''' through CallOvlMixScreen.
    ''' </summary>
    Private Sub lblAir_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblAir.Click
        CallOvlMixScreen()
    End Sub

    Private Sub lblAirPV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblAirPV.Click
        CallOvlMixScreen()
    End Sub

    Private Sub lblCO2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCO2.Click
        CallOvlMixScreen()
    End Sub

    Private Sub lblCO2PV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCO2PV.Click
        CallOvlMixScreen()
    End Sub

    Private Sub lblN2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblN2.Click
        CallOvlMixScreen()
    End Sub

    Private Sub lblN2PV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblN2PV.Click
        CallOvlMixScreen()
    End Sub

    Private Sub lblO2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblO2.Click
        CallOvlMixScreen()
    End Sub

    Private Sub lblO2PV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblO2PV.Click
        CallOvlMixScreen()
    End Sub

    ''' <summary>
    ''' Ties timer and circulation state to the form's visibility, so nothing keeps ticking while
    ''' the synoptic is off screen.
    ''' </summary>
    Private Sub BF510Synoptic_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = False Then
            Timer1.Enabled = False
            Timer2.Enabled = False
            ' Runs only on hiding, after both timers have been disabled.
            Call CircPrimeOff()
        Else
            ' The counter is reset only when the form becomes visible; hiding leaves its value
            ' alone. The timers are not re-enabled here, so something else must start them again.
            mCircPrimeCnt = 0
        End If
    End Sub
End Class
