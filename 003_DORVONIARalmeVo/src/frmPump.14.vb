Imports B310CTRL

Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Assign Sheet "

    ''' <summary>
    ''' Switches slot 2 to its assign view by hiding GroupBox21 and GroupBox22 and showing
    ''' GroupBox23.
    ''' </summary>
    Private Sub cmdPopAsgn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPopAsgn2.Click
        Try
            GroupBox21.Visible = False
            GroupBox22.Visible = False
            GroupBox23.Visible = True
        Catch ex As Exception
            ' A failure is shown to the operator with its stack trace, then written to the file
            ' log as a warning, but only when EvLogger has been created.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdPop2")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Warning, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Does the same for slot 3 with GroupBox31, GroupBox32 and GroupBox33.
    ''' </summary>
    Private Sub cmdPopAsgn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPopAsgn3.Click
        Try
            GroupBox31.Visible = False
            GroupBox32.Visible = False
            GroupBox33.Visible = True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdPop3")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Warning, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    Private Sub cmdRmv2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRmv2.Click
        ' The button's Tag carries the number passed to Mode2Handler, so the designer Tag must
        ' hold a value CInt can convert.
        Mode2Handler(CInt(DirectCast(sender, System.Windows.Forms.Button).Tag))
    End Sub

    Private Sub cmdRmv3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRmv3.Click
        Mode3Handler(CInt(DirectCast(sender, System.Windows.Forms.Button).Tag))
    End Sub

#End Region

#Region " Setpoint "
#End Region

    ''' <summary>
    ''' All three set buttons call SetHandler with no argument, so nothing here tells it which slot
    ''' was pressed.
    ''' </summary>
    Private Sub cmdSet1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSet1.Click
        SetHandler()
    End Sub

    Private Sub cmdSet2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSet2.Click
        SetHandler()
    End Sub

    Private Sub cmdSet3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSet3.Click
        SetHandler()
    End Sub

#Region " Control Panel "

    ''' <summary>
    ''' Each start button passes its own Tag, which lets StartHandler tell the slots apart.
    ''' </summary>
    Private Sub cmdStart1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart1.Click
        StartHandler(CInt(DirectCast(sender, System.Windows.Forms.Button).Tag))
    End Sub

    Private Sub cmdStart2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart2.Click
        StartHandler(CInt(DirectCast(sender, System.Windows.Forms.Button).Tag))
    End Sub

    Private Sub cmdStart3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart3.Click
        StartHandler(CInt(DirectCast(sender, System.Windows.Forms.Button).Tag))
    End Sub

    Private Sub txtAmount1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAmount1.TextChanged

    End Sub

    Private Sub txtAmount2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAmount2.TextChanged

    End Sub

    Private Sub txtAmount3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAmount3.TextChanged

    End Sub

    ''' <summary>
    ''' Clicking an amount box opens entry through AmountHandler, with the box's Tag identifying the
    ''' slot.
    ''' </summary>
    Private Sub txtAmount3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAmount3.Click
        AmountHandler(CInt(DirectCast(sender, System.Windows.Forms.TextBox).Tag))
    End Sub

    Private Sub txtAmount2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAmount2.Click
        AmountHandler(CInt(DirectCast(sender, System.Windows.Forms.TextBox).Tag))
    End Sub

    Private Sub txtAmount1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAmount1.Click
        AmountHandler(CInt(DirectCast(sender, System.Windows.Forms.TextBox).Tag))
    End Sub

    ''' <summary>
    ''' Each setpoint label has its own handler instead of a shared one keyed by Tag.
    ''' </summary>
    Private Sub lblSetpt1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSetpt1.Click
        Setpt1Handler()
    End Sub

    Private Sub lblSetpt2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSetpt2.Click
        Setpt2Handler()
    End Sub

    Private Sub lblSetpt3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSetpt3.Click
        Setpt3Handler()
    End Sub

    ''' <summary>
    ''' Next and Prev share PanelHandler, and only the Tag value separates the two directions.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        PanelHandler(CInt(DirectCast(sender, System.Windows.Forms.Button).Tag))
    End Sub

    Private Sub cmdPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrev.Click
        PanelHandler(CInt(DirectCast(sender, System.Windows.Forms.Button).Tag))
    End Sub

#End Region

#Region " Input Numbers "

#Region " Amount Controls "

#End Region

#Region " Setpoints "

#End Region

#Region " PWM "

    ''' <summary>
    ''' Configures a frmInNumber before showing it modally: the box to update, this unit, the loop
    ''' in slot 1, item code 5, and a prompt read from RM with the current text. It is hidden first
    ''' because ShowDialog cannot be called on a form that is already visible. PumpData must already
    ''' be filled up to index iDisplay.
    ''' </summary>
    Private Sub txtPWM1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPWM1.Click
        Dim frmIn As New frmInNumber
        Dim Rx As String
        frmIn.Visible = False
        frmIn.SetMasterCtl(txtPWM1)
        frmIn.SetUnitLoop(m_UnitNumber, PumpData(iDisplay).LoopNum)
        frmIn.SetChangeItem(5)
        Rx = RM.Rs("PWM")
        frmIn.SetExistingValue(Rx, txtPWM1.Text)
        frmIn.ShowDialog()
        frmIn.Dispose()
    End Sub

    ''' <summary>
    ''' Same as slot 1, but for the loop at PumpData(iDisplay + 1); with iDisplay = 3 that is
    ''' PumpData(4).
    ''' </summary>
    Private Sub txtPWM2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPWM2.Click
        Dim frmIn As New frmInNumber
        Dim Rx As String
        frmIn.Visible = False
        frmIn.SetMasterCtl(txtPWM2)
        frmIn.SetUnitLoop(m_UnitNumber, PumpData(iDisplay + 1).LoopNum)
        frmIn.SetChangeItem(5)
        Rx = RM.Rs("PWM")
        frmIn.SetExistingValue(Rx, txtPWM2.Text)
        frmIn.ShowDialog()
        frmIn.Dispose()
    End Sub

    ''' <summary>
    ''' Same again for the loop at PumpData(iDisplay + 2), so PumpData must reach that index.
    ''' </summary>
    Private Sub txtPWM3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPWM3.Click
        Dim frmIn As New frmInNumber
        Dim Rx As String
        frmIn.Visible = False
        frmIn.SetMasterCtl(txtPWM3)
        frmIn.SetUnitLoop(m_UnitNumber, PumpData(iDisplay + 2).LoopNum)
        frmIn.SetChangeItem(5)
        Rx = RM.Rs("PWM")
        frmIn.SetExistingValue(Rx, txtPWM3.Text)
        frmIn.ShowDialog()
        frmIn.Dispose()
    End Sub

#End Region

#End Region

#Region " Unit Changes "

    Public Delegate Sub OpenHardwareEventHandler()

    ''' <summary>
    ''' If the new unit's controller reports OITLocked, the form closes and the main menu is shown.
    ''' Otherwise the form takes the new unit, returns to the first page of loops, and reloads data
    ''' and then controls.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)

        If objController(NewUnit).OITLocked Then
            'Goes to home screen
            Me.Close()
            MainForm.ChangeScreen(0)
        Else
            m_UnitNumber = NewUnit
            ' Resetting to 0 keeps the slot indexes within the new unit's loops instead of
            ' carrying over the old unit's page.
            iDisplay = 0

            FillPumpData()
            ' Must follow FillPumpData, because the controls are filled from PumpData.
            FillControls(iDisplay)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Inside this form an unqualified Point means this structure, not System.Drawing.Point. Being
    ''' a value type, an element read out of PumpData is a copy.
    ''' </summary>
    Public Structure Point
        Dim LoopNum As Integer
        Dim LoopName As String
        Dim ControlMode As Integer
        Dim PumpAsgn As Integer
        Dim CalFlowRate As Double       'Current actual flow rate
        Dim TotalFlowRate As Double     'Accumulated flow rate
        Dim Setpoint As Double
        Dim PWM As Integer
        Dim LpType As Integer
    End Structure

    Private Sub txtPWM2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPWM2.TextChanged

    End Sub

   
    ''' <summary>
    ''' Clearing the selection on every mouse move stops text from staying highlighted while the
    ''' pointer moves over the box.
    ''' </summary>
    Private Sub txtAmount1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAmount1.MouseMove
        txtAmount1.SelectionLength = 0
    End Sub


    Private Sub txtAmount2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAmount2.MouseMove
        txtAmount2.SelectionLength = 0
    End Sub

    Private Sub txtAmount3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAmount3.MouseMove
        txtAmount3.SelectionLength = 0
    End Sub


    Private Sub txtPWM1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPWM1.MouseMove
        txtPWM1.SelectionLength = 0
    End Sub

    Private Sub txtPWM2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPWM2.MouseMove
        txtPWM2.SelectionLength = 0
    End Sub

    Private Sub txtPWM3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPWM3.MouseMove
        txtPWM3.SelectionLength = 0
    End Sub

    Private Sub txtPWM1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPWM1.TextChanged

    End Sub

    ''' <summary>
    ''' Only hiding is handled here: it clears m_Active and stops Timer1, and nothing in this
    ''' handler restarts the timer when the form is shown again.
    ''' </summary>
    Private Sub frmPump_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible = False Then
            m_Active = False
            Timer1.Stop()
            Timer1.Enabled = False
        End If
    End Sub

    Private Sub GroupBox24_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox24.Enter, GroupBox14.Enter, GroupBox22.Enter, GroupBox32.Enter, GroupBox34.Enter

    End Sub

    Private Sub Panel100_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel100.Paint

    End Sub

End Class
