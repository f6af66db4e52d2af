' Runs a three-panel pump screen in which panel 1, 2 and 3 stand for the PumpData entries at
' iDisplay, iDisplay + 1 and iDisplay + 2, and each panel acts on goLoops(m_UnitNumber, that
' entry's LoopNum). Activation reloads the pump data, resets which group boxes are visible, fills
' the controls and starts Timer1, whose ticks refresh the screen through PumpUpdate; deactivation
' disables the timer. Button clicks pass the button's Tag to a per-panel handler, and value entry
' opens the modal frmInNumber dialog bound to the control it edits. Most routines catch and log
' their exceptions to file when EvLogger exists, and none of them rethrow.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports B310CTRL
Partial Public Class frmPump
    Inherits System.Windows.Forms.Form


#Region "Button Animation"
    ''' <summary>
    ''' Starts priming the pump on panel 1 while its button is held down. The button turns blue
    ''' first, and the loop's Prime flag is set only when bHasHdw is true, so without hardware only
    ''' the colour changes. If the PumpData lookup throws, the button keeps its old colour and the
    ''' error is only logged.
    ''' </summary>
    Private Sub StartPrime1()

        Dim lLoopNum As Integer

        Try
            ' Panel 1 always maps to PumpData(iDisplay). Panels 2 and 3 use offsets of 1 and 2, so
            ' with iDisplay = 4 panel 3 reads PumpData(6).
            lLoopNum = PumpData(iDisplay).LoopNum

            cmdPrime1.BackColor = System.Drawing.Color.MediumBlue
            cmdPrime1.ForeColor = System.Drawing.Color.White

            If bHasHdw Then
                goLoops(m_UnitNumber, lLoopNum).Prime = True
            End If

        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Undoes StartPrime1 on mouse release by restoring the default command colours and clearing
    ''' Prime on the same loop. The loop is looked up again from PumpData(iDisplay), so a change to
    ''' iDisplay while the button is held would clear a different loop.
    ''' </summary>
    Private Sub StopPrime1()
        Dim lLoopNum As Integer

        Try
            lLoopNum = PumpData(iDisplay).LoopNum

            ' clrCmdBack and clrCmdFore hold the normal button colours, which also restore the
            ' buttons of the other two panels.
            cmdPrime1.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdPrime1.ForeColor = CType(clrCmdFore, System.Drawing.Color)

            If bHasHdw Then
                goLoops(m_UnitNumber, lLoopNum).Prime = False
            End If
            
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Panel 2 version of StartPrime1, bound to PumpData(iDisplay + 1) and cmdPrime2.
    ''' </summary>
    Private Sub StartPrime2()
        Dim lLoopNum As Integer

        Try
            lLoopNum = PumpData(iDisplay + 1).LoopNum

            cmdPrime2.BackColor = System.Drawing.Color.MediumBlue
            cmdPrime2.ForeColor = System.Drawing.Color.White

            If bHasHdw Then
                goLoops(m_UnitNumber, lLoopNum).Prime = True
            End If
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Panel 2 release handler. It must use the same iDisplay + 1 offset as StartPrime2 so that it
    ''' clears the flag that call set.
    ''' </summary>
    Private Sub StopPrime2()
        Dim lLoopNum As Integer

        Try
            lLoopNum = PumpData(iDisplay + 1).LoopNum

            cmdPrime2.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdPrime2.ForeColor = CType(clrCmdFore, System.Drawing.Color)

            If bHasHdw Then
                goLoops(m_UnitNumber, lLoopNum).Prime = False
            End If

        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Panel 3 version of StartPrime1, bound to PumpData(iDisplay + 2) and cmdPrime3.
    ''' </summary>
    Private Sub StartPrime3()
        Dim lLoopNum As Integer

        Try
            lLoopNum = PumpData(iDisplay + 2).LoopNum

            cmdPrime3.BackColor = System.Drawing.Color.MediumBlue
            cmdPrime3.ForeColor = System.Drawing.Color.White

            If bHasHdw Then
                goLoops(m_UnitNumber, lLoopNum).Prime = True
            End If
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Panel 3 release handler, paired with StartPrime3 through the iDisplay + 2 offset.
    ''' </summary>
    Private Sub StopPrime3()
        Dim lLoopNum As Integer

        Try
            lLoopNum = PumpData(iDisplay + 2).LoopNum

            cmdPrime3.BackColor = CType(clrCmdBack, System.Drawing.Color)
            cmdPrime3.ForeColor = CType(clrCmdFore, System.Drawing.Color)

            If bHasHdw Then
                goLoops(m_UnitNumber, lLoopNum).Prime = False
            End If

        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally

        End Try
    End Sub
#End Region


#Region "Pump Amount"
    ' ---------------------------------------------------------------------
    '   NAME:       Enter Input
    '   PURPOSE:    This routine processes the add amount values and validates that
    '               some value got inserted.
    ' ---------------------------------------------------------------------
    Private Sub EnterInput(ByVal idx As Integer, ByVal objText As System.Windows.Forms.TextBox, ByVal objLabel As System.Windows.Forms.Label)

        Try
            ' The dialog is created hidden and fully configured before ShowDialog, because
            ' ShowDialog blocks until the operator closes it. It is disposed right afterwards
            ' because a new instance is created on every call.
            Dim frmNum As New frmInNumber
            frmNum.Visible = False
            ' The text box becomes the dialog's target control, so the entered amount lands in
            ' objText rather than being returned to this routine.
            frmNum.SetMasterCtl(objText)

            ' The unit and loop come from PumpData(idx). The caller's choice of idx decides which
            ' pump the dialog works on, for example iDisplay + 2 for panel 3.
            frmNum.SetUnitLoop(m_UnitNumber, PumpData(idx).LoopNum)
            frmNum.IsPump(True)
            ' The label's current text serves as the prompt caption, and the text box's current
            ' text is the starting value shown to the operator.
            frmNum.SetExistingValue((objLabel.Text), (objText.Text))
           
            frmNum.ShowDialog()
            frmNum.Dispose()

        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Maps panel numbers 1 to 3 to their PumpData offset and their amount text box and label. Any
    ''' other Index matches no Case, so nothing happens.
    ''' </summary>
    Private Sub AmountHandler(ByVal Index As Integer)
        Try
            Select Case Index
                Case 1
                    EnterInput(iDisplay, txtAmount1, lblAmount1)
                Case 2
                    EnterInput(iDisplay + 1, txtAmount2, lblAmount2)
                Case 3
                    EnterInput(iDisplay + 2, txtAmount3, lblAmount3)
            End Select
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try
    End Sub
#End Region


#Region "Timer Event Handler"

    '----------------------------------------------------------------------
    '   Name:                   Timer 1 Tick Handler
    '   Purpose:                This routine handles the operations which are executed
    '                           at each timer tick.  The operations include updating the
    '                           display and processing the program.
    '----------------------------------------------------------------------
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Everything after the guard runs inside Try, so an error in PumpUpdate is logged and the
        ' tick still ends by clearing the flag.
        Try
            ' TimerFlag is a re-entrancy guard. If a tick arrives while the previous one is still
            ' inside PumpUpdate, the new tick exits at once instead of running a second update on
            ' top of the first. Because that early exit skips the reset at the bottom, the flag
            ' stays owned by the tick that is still running.
            If TimerFlag = True Then
                Exit Sub
            Else
                TimerFlag = True
            End If

            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.EnterExit, clsNBSEventLogger.LogTargets.File, _
                        "frmPump Timer Tick")
            End If

            'Refresh the form and read the inputs
            PumpUpdate()

            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.EnterExit, clsNBSEventLogger.LogTargets.File, _
                        "frmPump Timer Tick Exit")
            End If

        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        End Try

        ' The flag is cleared outside the Try block, so it resets after both success and a logged
        ' exception. Without this reset, every later tick would exit at the guard and the display
        ' would stop updating.
        TimerFlag = False

    End Sub

#End Region

#Region "Calibrate Reset Total"
    ' ---------------------------------------------------------------------
    '   NAME:       Calibrate Reset Handler
    '   PURPOSE:    This routine resets the pump total of the selected panel.
    ' ---------------------------------------------------------------------
    Private Sub CalRstHandler(ByVal Index As Integer)
        ' Stays 0 when Index is not 1, 2 or 3, and in that case the reset call below is made for
        ' loop 0.
        Dim lLoopNum As Integer

        Try

            ' The Index to PumpData offset mapping is the same one that AmountHandler and the
            ' prime routines use.
            Select Case Index
                Case 1
                    lLoopNum = PumpData(iDisplay).LoopNum
                Case 2
                    lLoopNum = PumpData(iDisplay + 1).LoopNum
                Case 3
                    lLoopNum = PumpData(iDisplay + 2).LoopNum
            End Select

            ChangePumpTotalTo0(m_UnitNumber, lLoopNum, 0)

        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Edits the first panel's value through frmInNumber. The loop's LoopType decides whether the
    ''' dialog runs in pump mode (type 2) or not, and the PumpAsgn of the panel's PumpData entry
    ''' decides what is edited. Assignments 1 and 2 edit an output multiplier limited to 0 to 100
    ''' and then push it to the loop. Any other assignment edits the setpoint within the loop's
    ''' SPLowLimit to SPHighLimit range, and no further call is made here after the dialog closes.
    ''' </summary>
    Private Sub Setpt1Handler()
        Dim SetLowLimit As Double
        Dim SetHighLimit As Double
        Dim asgn As Integer
        Dim lLoop As Integer
        Dim iType As Integer
        Dim lUnit As Integer

        Try

            lUnit = m_UnitNumber
            lLoop = PumpData(iDisplay + 0).LoopNum
            ' LoopType, SPLowLimit and SPHighLimit are read from the live goLoops entry before the
            ' dialog opens, so the limits passed in are the ones in force at that moment.
            iType = goLoops(lUnit, lLoop).LoopType
            asgn = PumpData(iDisplay + 0).PumpAsgn
            SetLowLimit = goLoops(lUnit, lLoop).SPLowLimit
            SetHighLimit = goLoops(lUnit, lLoop).SPHighLimit

            Dim frmNum As New frmInNumber

            frmNum.Visible = False
            frmNum.SetMasterCtl(lblSetpt1)
            frmNum.SetUnitLoop(lUnit, lLoop)

            If iType = 2 Then
                frmNum.IsPump(True)
            Else
                frmNum.IsPump(False)
            End If

            ' Both sides are evaluated because this is Or and not OrElse. With plain integers this
            ' makes no difference.
            If asgn = 1 Or asgn = 2 Then 'processing acid or base
                frmNum.SetExistingValue(("Output Multiplier"), (lblSetpt1.Text))
                ' The multiplier range is fixed at 0 to 100 whatever the loop's own setpoint
                ' limits are.
                frmNum.SetLimits(0.0, 100.0)
                frmNum.ShowDialog()
                frmNum.Dispose()

                ' Update the output multiplier.  Ignore if no number was entered.
                If IsNumeric(lblSetpt1.Text) Then
                    ChangeCO2Multiplier(lUnit, lLoop, CType(lblSetpt1.Text, Single))
                End If
            Else                                'any other pump
                frmNum.SetExistingValue(("Setpoint"), (lblSetpt1.Text))
                ' SetChangeItem(0) is only given on the setpoint path; the multiplier path instead
                ' updates the loop itself through ChangeCO2Multiplier.
                frmNum.SetChangeItem(0) 'setpoint
                frmNum.SetLimits(SetLowLimit, SetHighLimit)
                frmNum.ShowDialog()
                frmNum.Dispose()
            End If
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Panel 2 copy of Setpt1Handler. It reads PumpData(iDisplay + 1), edits lblSetpt2 and uses the
    ''' same assignment 1 or 2 split between multiplier and setpoint.
    ''' </summary>
    Private Sub Setpt2Handler()

        Dim Asgn2 As Integer
        Dim lLoop As Integer
        Dim iType As Integer
        Dim lUnit As Integer
        Dim SetLowLimit As Double
        Dim SetHighLimit As Double

        Try

            lUnit = m_UnitNumber
            lLoop = PumpData(iDisplay + 1).LoopNum
            Asgn2 = PumpData(iDisplay + 1).PumpAsgn
            iType = goLoops(lUnit, lLoop).LoopType
            SetLowLimit = goLoops(lUnit, lLoop).SPLowLimit
            SetHighLimit = goLoops(lUnit, lLoop).SPHighLimit

            Dim frmNum As New frmInNumber

            frmNum.Visible = False
            frmNum.SetMasterCtl(lblSetpt2)
            frmNum.SetUnitLoop(lUnit, lLoop)

            If iType = 2 Then
                frmNum.IsPump(True)
            Else
                frmNum.IsPump(False)
            End If                         'check if acid or base

            ' The same split as panel 1. Assignments 1 and 2 go through the multiplier dialog and
            ' ChangeCO2Multiplier, and every other value goes through the setpoint dialog.
            If Asgn2 = 1 Or Asgn2 = 2 Then
                frmNum.SetExistingValue(("Output Multiplier"), (lblSetpt2.Text))
                frmNum.SetLimits(0.0, 100.0)
                frmNum.ShowDialog()
                frmNum.Dispose()

                ' Update the output multiplier. Ignore if no number was entered.
                If IsNumeric(lblSetpt2.Text) = True Then
                    ChangeCO2Multiplier(lUnit, lLoop, CType((lblSetpt2.Text), Single))
                End If
            Else
                frmNum.SetExistingValue(("Setpoint"), (lblSetpt2.Text))
                frmNum.SetChangeItem(0) 'setpoint
                frmNum.SetLimits((SetLowLimit), (SetHighLimit))
               
                frmNum.ShowDialog()
                frmNum.Dispose()
            End If
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Panel 3 copy of Setpt1Handler, bound to PumpData(iDisplay + 2) and lblSetpt3.
    ''' </summary>
    Private Sub Setpt3Handler()

        Dim Asgn3 As Integer
        Dim lLoop As Integer
        Dim iType As Integer
        Dim lUnit As Integer
        Dim SetLowLimit As Double
        Dim SetHighLimit As Double

        Try

            lUnit = m_UnitNumber
            lLoop = PumpData(iDisplay + 2).LoopNum
            Asgn3 = PumpData(iDisplay + 2).PumpAsgn
            iType = goLoops(lUnit, lLoop).LoopType
            SetLowLimit = goLoops(lUnit, lLoop).SPLowLimit
            SetHighLimit = goLoops(lUnit, lLoop).SPHighLimit

            Dim frmNum As New frmInNumber

            frmNum.Visible = False
            frmNum.SetMasterCtl(lblSetpt3)
            frmNum.SetUnitLoop(lUnit, lLoop)

            If iType = 2 Then
                frmNum.IsPump(True)
            Else
                frmNum.IsPump(False)
            End If

            ' The assignment code comes from this panel's own PumpData entry, so one panel can
            ' show the multiplier path while another shows the setpoint path.
            If Asgn3 = 1 Or Asgn3 = 2 Then 'processing acid or base
                frmNum.SetExistingValue(("Output Multiplier"), (lblSetpt3.Text))
                frmNum.SetLimits(0.0, 100.0)
                frmNum.ShowDialog()
                frmNum.Dispose()

                ' Update the output multiplier. Ignore if no number was entered.
                If IsNumeric(lblSetpt3.Text) = True Then
                    ChangeCO2Multiplier(lUnit, lLoop, CType((lblSetpt3.Text), Single))
                End If
            Else
                frmNum.SetExistingValue(("Setpoint"), (lblSetpt3.Text))
                frmNum.SetChangeItem(0) 'setpoint
                frmNum.SetLimits((SetLowLimit), (SetHighLimit))
                
                frmNum.ShowDialog()
                frmNum.Dispose()
            End If
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally

        End Try

    End Sub

#Region "Form Eventhandlers"
    '----------------------------------------------------------------------
    '   Name:                   frmPump_Activated
    '   Purpose:                This routine handles the events that happen when the 
    '                           form is activated ( places on top or loaded ).  
    '                           The main function is to setup the form using the unit
    '                           and panel values.
    '----------------------------------------------------------------------
    Private Sub frmPump_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Activated fires each time the form comes to the front, so this whole sequence runs again
        ' on every return to the screen, not only on first load.
        If EvLogger IsNot Nothing Then
            EvLogger.LogEvent(clsNBSEventLogger.LogType.EnterExit, _
               clsNBSEventLogger.LogTargets.File, _
               "frmPump Activate")
        End If

        ' Read all data
        FillPumpData()

        'Set Pump Panel
        SetPanelDefaults()

        ' Display data
        FillControls(iDisplay)

        m_Active = True

        ' The timer starts only after the data and controls are filled, so the first tick
        ' refreshes a populated form.
        Timer1.Enabled = True
        Timer1.Start()


    End Sub

    '----------------------------------------------------------------------
    '   Name:                   frmPump_Deactivate
    '   Purpose:                This routine handles the events that happen when this
    '                           form is deactivated. The purpose is to stop the timer
    '                           so nothing else happens.
    '----------------------------------------------------------------------
    Private Sub frmPump_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Only the timer is disabled, so no PumpUpdate runs while the form is in the background.
        ' Activated enables it again.
        Timer1.Enabled = False

    End Sub

#End Region

#Region "Button Event Handlers"

    ''' <summary>
    ''' The first digit of each group box name follows the panel number, as the calibrate handlers
    ''' show with GroupBox11/12/14 for panel 1 and GroupBox21/22/24 for panel 2. The default layout
    ''' shows sections 1 and 2 and hides sections 3 and 4 on every panel, and calibration mode shows
    ''' section 4 in their place.
    ''' </summary>
    Private Sub SetPanelDefaults()
        GroupBox13.Visible = False
        GroupBox23.Visible = False
        GroupBox33.Visible = False

        GroupBox14.Visible = False
        GroupBox24.Visible = False
        GroupBox34.Visible = False

        GroupBox11.Visible = True
        GroupBox21.Visible = True
        GroupBox31.Visible = True

        GroupBox12.Visible = True
        GroupBox22.Visible = True
        GroupBox32.Visible = True


    End Sub

    Private Sub cmdAcid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAcid1.Click
        ' The assignment buttons in a panel share one handler and differ only in their Tag. Each
        ' Tag must therefore hold a value that converts to Integer; otherwise the cast throws
        ' here, outside any Try block.
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn1Handler(Index)
    End Sub

    Private Sub cmdBase1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBase1.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn1Handler(Index)
    End Sub

    Private Sub cmdFoam1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFoam1.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn1Handler(Index)
    End Sub

    Private Sub cmdLv2Dry1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLv2Dry1.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn1Handler(Index)
    End Sub

    Private Sub cmdLv2Wet1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLv2Wet1.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn1Handler(Index)
    End Sub
    'Mode
    Private Sub cmdManual1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdManual1.Click
        ' The mode buttons (Manual, Off and Rmv on panel 1) go to Mode1Handler instead of the
        ' assignment handler, again told apart only by Tag.
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Mode1Handler(Index)
    End Sub

    Private Sub cmdNone1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNone1.Click
        ' The None button is part of the same assignment group as Acid, Base, Foam and the Lv2
        ' buttons, and its Tag is its value in that group.
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn1Handler(Index)
    End Sub

    Private Sub cmdAcid2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAcid2.Click
        ' Panel 2 assignment buttons all route to Asgn2Handler by Tag.
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn2Handler(Index)
    End Sub

    Private Sub cmdBase2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBase2.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn2Handler(Index)
    End Sub

    Private Sub cmdFoam2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFoam2.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn2Handler(Index)
    End Sub

    Private Sub cmdLv2Dry2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLv2Dry2.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn2Handler(Index)
    End Sub

    Private Sub cmdLv2Wet2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLv2Wet2.Click

        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn2Handler(Index)
    End Sub

    Private Sub cmdNone2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNone2.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn2Handler(Index)
    End Sub

    Private Sub cmdAcid3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAcid3.Click
        ' Panel 3 assignment buttons all route to Asgn3Handler by Tag.
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn3Handler(Index)
    End Sub

    Private Sub cmdBase3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBase3.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn3Handler(Index)
    End Sub

    Private Sub cmdFoam3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFoam3.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)

        Asgn3Handler(Index)
    End Sub

    Private Sub cmdLv2Dry3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLv2Dry3.Click

        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn3Handler(Index)

    End Sub

    Private Sub cmdLv2Wet3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLv2Wet3.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn3Handler(Index)
    End Sub

    Private Sub cmdNone3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNone3.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Asgn3Handler(Index)
    End Sub
    'Manual On
    Private Sub cmdPrime1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime1.MouseDown

        ' Priming lasts only while the button is held: MouseDown starts it and the matching
        ' MouseUp stops it. A click therefore starts and stops priming almost at once.
        Try
            StartPrime1()
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try
    End Sub
    'Manual Off
    Private Sub cmdPrime1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime1.MouseUp
        Try
            ' Releasing the mouse restores the button and clears Prime for the loop that panel 1
            ' shows at that moment.
            StopPrime1()
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try
    End Sub
    'Manual ON
    Private Sub cmdPrime2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime2.MouseDown

        Try
            ' Panel 2 press, which sets Prime on the loop at PumpData(iDisplay + 1) when hardware
            ' is present.
            StartPrime2()
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try

    End Sub
    'Manual Off
    Private Sub cmdPrime2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime2.MouseUp
        Try
            ' Panel 2 release, which undoes StartPrime2.
            StopPrime2()
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try
    End Sub
    'Manual ON
    Private Sub cmdPrime3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime3.MouseDown
        Try
            ' Panel 3 press, which sets Prime on the loop at PumpData(iDisplay + 2) when hardware
            ' is present.
            StartPrime3()
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try
    End Sub
    'Manual Off
    Private Sub cmdPrime3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPrime3.MouseUp
        Try
            ' Panel 3 release, which undoes StartPrime3.
            StopPrime3()
        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try

    End Sub
    'Mode
    Private Sub cmdOff1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOff1.Click
        ' Off shares Mode1Handler with Manual and Rmv, and its Tag selects the mode.
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Mode1Handler(Index)
    End Sub
    'Mode
    Private Sub cmdManual2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdManual2.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)

        ' Panel 2 mode buttons route to Mode2Handler by Tag.
        Mode2Handler(Index)
    End Sub
    'Mode
    Private Sub cmdManual3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdManual3.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        ' Panel 3 mode buttons route to Mode3Handler by Tag.
        Mode3Handler(Index)
    End Sub
    'Mode
    Private Sub cmdOff2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOff2.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Mode2Handler(Index)
    End Sub
    'Mode
    Private Sub cmdOff3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOff3.Click
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Mode3Handler(Index)
    End Sub
    'Mode
    Private Sub cmdRmv1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRmv1.Click

        ' Rmv is handled as a panel 1 mode button, not as an assignment.
        Dim Index As Integer = CType(CType(sender, System.Windows.Forms.Button).Tag, Integer)
        Mode1Handler(Index)

    End Sub

    Private Sub cmdCalibrate1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalibrate1.Click

        ' iPanel = 255 means no panel is in calibration view. This check lets only one panel
        ' calibrate at a time. For example, while panel 1 is calibrating (iPanel = 0), clicking
        ' Calibrate on panel 2 does nothing.
        If iPanel <> 255 Then Exit Sub

        Try
            ' Sections 1 and 2 are hidden and section 4 is shown, the reverse of the layout set by
            ' SetPanelDefaults.
            GroupBox11.Visible = False
            GroupBox12.Visible = False
            GroupBox14.Visible = True

            ' iPanel records the calibrating panel as a zero-based number, so panel 1 is stored as
            ' 0.
            iPanel = 0

        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try

    End Sub

    Private Sub cmdCalibrate2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalibrate2.Click

        ' Uses the same single-panel rule as cmdCalibrate1_Click; the click is ignored unless
        ' iPanel is 255.
        If iPanel <> 255 Then Exit Sub

        Try
            GroupBox21.Visible = False
            GroupBox22.Visible = False
            GroupBox24.Visible = True

            ' Panel 2 is stored as iPanel = 1.
            iPanel = 1

        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try

    End Sub

    Private Sub cmdCalibrate3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalibrate3.Click

        ' The click is ignored while any panel, including this one, is already in calibration
        ' view.
        If iPanel <> 255 Then Exit Sub

        Try
            GroupBox31.Visible = False
            GroupBox32.Visible = False
            GroupBox34.Visible = True

            ' Panel 3 is stored as iPanel = 2. It takes a reset of iPanel back to 255 before any
            ' Calibrate button works again.
            iPanel = 2

        Catch excep As Exception
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsNBSEventLogger.LogType.Trace, _
                   clsNBSEventLogger.LogTargets.File, _
                   excep.Message + excep.StackTrace)
            End If
        Finally
        End Try

    End Sub
#End Region

End Class
