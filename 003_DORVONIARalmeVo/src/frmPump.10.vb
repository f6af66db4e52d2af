#Region " Options "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports Microsoft.VisualBasic.CompilerServices

#End Region

Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

#Region " Pump Startup Functions "

#End Region

#Region " Pump Runtime Variables "

#End Region

#Region " Controls "

#End Region

#Region " Control Handler Functions "

    ''' <summary>
    ''' Index is the pump number from 1 to 3. If the duration is not 15, 30 or 60, the method
    ''' returns without showing anything. ShowDialog blocks until the wait form closes, so the check
    ''' of Canceled sees the final state of that dialog. An Index outside 1 to 3 still shows the
    ''' dialog, but iRunCal, the button colours and the heading are left as they were.
    ''' </summary>
    Private Sub StartHandler(ByVal Index As Integer)
        'This function handles the start buttons and calibration period
        Try
            'Check if a duration has been selected
            If iCalMinutes = 15 Or iCalMinutes = 30 Or iCalMinutes = 60 Then
                'Get ready to show the CalWait form
                If Not fCalWait Is Nothing Then fCalWait.Dispose()
                fCalWait = New frmPumpCal
                With fCalWait
                    'Establish the range of the progress bar
                    .ProgMin = 0
                    ' The bar's maximum equals the minutes chosen, so each progress step stands
                    ' for one minute. For a 30-minute run the bar goes from 0 to 30.
                    .ProgMax = iCalMinutes
                    .ProgVal = 0
                End With
                'Do some stuff based on the pump
                Select Case Index
                    Case 1 'Pump 1
                        ' Storing the pump here takes iRunCal off the 255 normal-operation value,
                        ' so CancelHandler clears the duration instead of closing a panel. This
                        ' holds provided the Pumps value is not itself 255.
                        iRunCal = frmPump.Pumps.Pump1
                        cmdStart1.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdStart1.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                        'Change heading on CalWait to the appropriate pump name
                        fCalWait.lblCalPump.Text = "Calibrating " & lblLoop1.Text & " - please wait."
                    Case 2 'Pump 2
                        iRunCal = frmPump.Pumps.Pump2
                        cmdStart2.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdStart2.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                        'Change heading on CalWait to the appropriate pump name
                        fCalWait.lblCalPump.Text = "Calibrating " & lblLoop2.Text & " - please wait."
                    Case 3 'Pump 3
                        iRunCal = frmPump.Pumps.Pump3
                        cmdStart3.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdStart3.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                        'Change heading on CalWait to the appropriate pump name
                        fCalWait.lblCalPump.Text = "Calibrating " & lblLoop3.Text & " - please wait."
                End Select
                'Show the calibartion time
                dCalMinute = Now.AddMinutes(1)
                fCalWait.ShowDialog()
                'Check to see if the user exited the CalWAit from
                If fCalWait.Canceled = True Then
                    ' This branch runs only when the operator left the wait dialog early.
                    ' CancelHandler then zeroes iCalMinutes, so a cancelled run cannot be
                    ' restarted without choosing a duration again.
                    Call CancelHandler()
                End If
            End If
        Catch ex As Exception
            ' The message box shows the stack trace to the operator as well. The same text goes to
            ' the alarm log only when EvLogger has been created.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdStart")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Has two jobs chosen by iRunCal. In normal operation it closes the open calibration panel of
    ''' the pump in iPanel, showing that pump's normal view again. During a calibration it only
    ''' clears the chosen duration and leaves the screen as it is.
    ''' </summary>
    Private Sub CancelHandler()
        Try
            'Check if normal operation or if a calibration is taking place
            If iRunCal = 255 Then 'Normal operation
                'Go to normal screen state
                Select Case iPanel
                    Case 0
                        GroupBox11.Visible = True
                        GroupBox12.Visible = True
                        GroupBox14.Visible = False
                    Case 1
                        GroupBox21.Visible = True
                        GroupBox22.Visible = True
                        GroupBox24.Visible = False
                    Case 2
                        GroupBox31.Visible = True
                        GroupBox32.Visible = True
                        GroupBox34.Visible = False
                End Select
                ' Storing 255 means no case above matches again, so a second Cancel with no panel
                ' open does nothing.
                iPanel = 255
            Else
                iCalMinutes = 0
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdCancel")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Works only while iRunCal is 255; during a calibration the method does nothing. For the open
    ''' panel it turns the measured amount into a value, sends it with ChangePumpCalibration, then
    ''' reads the controller's value back through GetPumpCalibration. That way PumpData keeps what
    ''' the controller stored rather than what was typed. Whether or not a value was sent, it
    ''' redraws the screen, restores the normal view and sets iPanel to 255.
    ''' </summary>
    Private Sub SetHandler()
        'This function handles the set button for each pump
        Dim SetValue As Double = 0
        Try
            'Check if normal operation or if a calibration is taking place
            If iRunCal = 255 Then 'Normal operation
                'Based on the pump send some data and go to normal screen state
                Select Case iPanel
                    Case 0
                        If iTime1 > 0 Then
                            'Allow a value of zero but not to allow negative numbers
                            If Val(txtAmount1.Text) = 0 Or Val(txtAmount1.Text) < 0 Then
                                ' Val reads only the leading number in the text, so empty or
                                ' non-numeric text gives 0. A negative entry is also sent as 0
                                ' rather than rejected. For example, "12.5ml" is read as 12.5 and
                                ' "-3" is sent as 0.
                                SetValue = 0
                            Else
                                'Change from total value to flow per hour
                                SetValue = (Val(txtAmount1.Text) / (iTime1 * 15))
                            End If

                            'send data to the controller
                            Call ChangePumpCalibration(m_UnitNumber, PumpData(iDisplay).LoopNum, SetValue)
                            'Update the data
                            'NOTE CalFlowRate is an object but some weird stuff happens
                            'if there is not a DoubleType.FromString in front of Val(...).
                            PumpData(iDisplay).CalFlowRate = CType(DoubleType.FromString(AutoFormat(CStr(Val(GetPumpCalibration(m_UnitNumber, PumpData(iDisplay).LoopNum))))), Double)

                        Else
                            ' Reached when no time was chosen for this pump. Nothing is sent, yet
                            ' the code after this still redraws and closes the panel, so the
                            ' operator must reopen it to try again.
                            MsgBox("Please Select A Time Range.", MsgBoxStyle.Critical, "ERROR:PumpSetHandler")
                        End If
                        'Update the screen
                        Call FillControls(iDisplay)
                        GroupBox11.Visible = True
                        GroupBox12.Visible = True
                        GroupBox14.Visible = False
                    ' The same steps as panel 0, but for the second pump: iTime2, txtAmount2 and
                    ' PumpData entry iDisplay + 1. Worked example: an amount of 45 with iTime2 = 3
                    ' gives 45 / (3 * 15) = 1.
                    Case 1
                        If iTime2 > 0 Then
                            'Allow a value of zero but not to allow negative numbers
                            If Val(txtAmount2.Text) = 0 Or Val(txtAmount2.Text) < 0 Then
                                SetValue = 0
                            Else
                                'Change from total value to flow per hour
                                SetValue = (Val(txtAmount2.Text) / (iTime2 * 15))
                            End If

                            'send data to the controller
                            Call ChangePumpCalibration(m_UnitNumber, PumpData(iDisplay + 1).LoopNum, SetValue)
                            'Update the data
                            'NOTE CalFlowRate is an object but some weird stuff happens
                            'if there is not a DoubleType.FromString in front of Val(...).
                            PumpData(iDisplay + 1).CalFlowRate = CType(DoubleType.FromString(AutoFormat(CStr(Val(GetPumpCalibration(m_UnitNumber, PumpData(iDisplay + 1).LoopNum))))), Double)
                        Else
                            MsgBox("Please Select A Time Range.", MsgBoxStyle.Critical, "ERROR:PumpSetHandler")
                        End If
                        'Update the screen
                        Call FillControls(iDisplay)
                        GroupBox21.Visible = True
                        GroupBox22.Visible = True
                        GroupBox24.Visible = False
                    ' The same steps for the third pump, using iTime3, txtAmount3 and PumpData
                    ' entry iDisplay + 2. FillControls still receives iDisplay, so the whole
                    ' on-screen group is redrawn from its first entry.
                    Case 2
                        If iTime3 > 0 Then
                            'Allow a value of zero but not to allow negative numbers
                            If Val(txtAmount3.Text) = 0 Or Val(txtAmount3.Text) < 0 Then
                                SetValue = 0
                            Else
                                'Change from total value to flow per hour
                                SetValue = (Val(txtAmount3.Text) / (iTime3 * 15))
                            End If

                            'send data to the controller
                            Call ChangePumpCalibration(m_UnitNumber, PumpData(iDisplay + 2).LoopNum, SetValue)
                            'Update the data
                            'NOTE CalFlowRate is an object but some weird stuff happens
                            'if there is not a DoubleType.FromString in front of Val(...).
                            PumpData(iDisplay + 2).CalFlowRate = CType(DoubleType.FromString(AutoFormat(CStr(Val(GetPumpCalibration(m_UnitNumber, PumpData(iDisplay + 2).LoopNum))))), Double)
                        Else
                            MsgBox("Please Select A Time Range.", MsgBoxStyle.Critical, "ERROR:PumpSetHandler")
                        End If
                        'Update the screen
                        Call FillControls(iDisplay)
                        GroupBox31.Visible = True
                        GroupBox32.Visible = True
                        GroupBox34.Visible = False
                End Select
                iPanel = 255
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-cmdSet")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Index selects the role: 0 none, 1 acid, 2 base, 3 foam, 4 and 5 for Lv2, 6 and 7 for Lv3. It
    ''' applies only to the pump in PumpData(iDisplay) and only to the cmd...1 buttons. A loop
    ''' number outside 0 to 31 makes the method do nothing at all.
    ''' </summary>
    Private Sub Asgn1Handler(ByVal Index As Integer)
        '   This function handles the Mode 1 buttons for pump assignemnts
        ' pulled from the first iteration of the large amount of functionality
        ' contained in the Group Controls.

        Try
            Dim iAssign As Integer
            Dim iLoopNumber As Integer = PumpData(iDisplay).LoopNum

            ' Make sure the pump number is appropriate
            If iLoopNumber >= 0 And iLoopNumber <= 31 Then
                ' Set iAssign accordingly
                iAssign = Index

                ' Disable cascades from touch screen pumps
                cmdNone1.BackColor = CType(clrCmdBack, System.Drawing.Color)
                ' All eight role buttons go back to the unselected colours first, so only the case
                ' chosen below ends up highlighted.
                cmdNone1.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdAcid1.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdAcid1.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdBase1.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdBase1.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdFoam1.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdFoam1.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdLv2Wet1.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdLv2Wet1.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdLv2Dry1.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdLv2Dry1.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdLv3Wet1.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdLv3Wet1.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                cmdLv3Dry1.BackColor = CType(clrCmdBack, System.Drawing.Color)
                cmdLv3Dry1.ForeColor = CType(clrCmdFore, System.Drawing.Color)
                ' The cascade is switched off before any case runs. This means a role without a
                ' cascade, and an acid or base pump when no primary pH loop is found, both end up
                ' with no cascade left from an earlier role.
                Call ChangeCascFrom(m_UnitNumber, iLoopNumber, -1)
                Call ChangeCascEnable(m_UnitNumber, iLoopNumber, -1, 0)

                Call ChangeLoopInputAssignment(m_UnitNumber, iLoopNumber, 255, 0, 0, True)

                Select Case iAssign
                    ' Change to just a case statement for each button
                    Case 0 'Pump not assigned
                        PumpData(iDisplay).PumpAsgn = 0
                        'If pump was in process control, set its control mode again
                        If PumpData(iDisplay).ControlMode = CM_MANUAL Then
                            Call ChangeControlMode(m_UnitNumber, iLoopNumber, CM_MANUAL)
                        End If
                        cmdNone1.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdNone1.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                    Case 1 'Acid pump
                        ' Uses the first loop from 0 to 31 that is a primary pH loop. Its cascade
                        ' has offset 0, a range of 0 to 100, linear mode, and gain -1 for acid. If
                        ' no loop matches, no cascade is set but the acid role is still recorded.
                        For i As Integer = 0 To 31
                            If goLoops(m_UnitNumber, i).LoopType = B310CTRL.clsB310Loop.LpType.LT_PH _
                            AndAlso goLoops(m_UnitNumber, i).Primary = True Then
                                Call ChangeCascFrom(m_UnitNumber, iLoopNumber, i)
                                Call ChangeCascOffset(m_UnitNumber, iLoopNumber, 0)
                                Call ChangeCascGain(m_UnitNumber, iLoopNumber, -1)
                                Call ChangeCascMinSet(m_UnitNumber, iLoopNumber, 0)
                                Call ChangeCascMaxSet(m_UnitNumber, iLoopNumber, 100)
                                Call ChangeCascLinear(m_UnitNumber, iLoopNumber, 1)
                                Call ChangeCascEnable(m_UnitNumber, iLoopNumber, i, 1)
                                Exit For
                            End If
                        Next
                        PumpData(iDisplay).PumpAsgn = 1
                        'If pump was in process control, set its control mode again
                        If PumpData(iDisplay).ControlMode = CM_MANUAL Then
                            Call ChangeControlMode(m_UnitNumber, iLoopNumber, CM_MANUAL)
                        End If
                        cmdAcid1.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdAcid1.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                    Case 2 'Base pump
                        For i As Integer = 0 To 31
                            If goLoops(m_UnitNumber, i).LoopType = B310CTRL.clsB310Loop.LpType.LT_PH _
                            AndAlso goLoops(m_UnitNumber, i).Primary = True Then
                                Call ChangeCascFrom(m_UnitNumber, iLoopNumber, i)
                                Call ChangeCascOffset(m_UnitNumber, iLoopNumber, 0)
                                ' The base cascade matches the acid one except for the gain of +1,
                                ' so the two pumps respond in opposite directions to the same pH
                                ' error.
                                Call ChangeCascGain(m_UnitNumber, iLoopNumber, 1)
                                Call ChangeCascMinSet(m_UnitNumber, iLoopNumber, 0)
                                Call ChangeCascMaxSet(m_UnitNumber, iLoopNumber, 100)
                                Call ChangeCascLinear(m_UnitNumber, iLoopNumber, 1)
                                Call ChangeCascEnable(m_UnitNumber, iLoopNumber, i, 1)
                                Exit For
                            End If
                        Next
                        PumpData(iDisplay).PumpAsgn = 2
                        'If pump was in process control, set its control mode again
                        If PumpData(iDisplay).ControlMode = CM_MANUAL Then
                            Call ChangeControlMode(m_UnitNumber, iLoopNumber, CM_MANUAL)
                        End If
                        cmdBase1.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdBase1.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                    Case 3 'Foam Pump

                        PumpData(iDisplay).PumpAsgn = 3
                        Call ChangeCascFrom(m_UnitNumber, iLoopNumber, 32)

                        'If pump was in process control set it to play mode
                        If PumpData(iDisplay).ControlMode = CM_MANUAL Then
                            ' For foam and the level roles, only a pump already in process control
                            ' changes mode. A pump in any other mode keeps it, and only the
                            ' cascade source and the stored role change.
                            Call ChangeControlMode(m_UnitNumber, iLoopNumber, CM_FOAM)
                        End If
                        cmdFoam1.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdFoam1.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                    Case 4 'Lv2 safe

                        PumpData(iDisplay).PumpAsgn = 4
                        Call ChangeCascFrom(m_UnitNumber, iLoopNumber, 32)

                        'If pump was in process control set it to play mode
                        If PumpData(iDisplay).ControlMode = CM_MANUAL Then
                            Call ChangeControlMode(m_UnitNumber, iLoopNumber, CM_WET_ON)
                        End If
                        cmdLv2Wet1.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdLv2Wet1.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                    Case 5 'Lv2 drain

                        PumpData(iDisplay).PumpAsgn = 5
                        Call ChangeCascFrom(m_UnitNumber, iLoopNumber, 32)

                        'If pump was in process control set it to play mode
                        If PumpData(iDisplay).ControlMode = CM_MANUAL Then
                            Call ChangeControlMode(m_UnitNumber, iLoopNumber, CM_LVL2_DRY)
                        End If
                        cmdLv2Dry1.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdLv2Dry1.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                    Case 6 'Lv3 influent
                        ' Modified for Telvitor B310
                        PumpData(iDisplay).PumpAsgn = 6
                        Call ChangeCascFrom(m_UnitNumber, iLoopNumber, 32)

                        'If pump was in process control set it to play mode
                        If PumpData(iDisplay).ControlMode = CM_MANUAL Then
                            ' The mode depends on the unit type read from UnitIni: TELVITOR units
                            ' get Lv3Wet, any other type gets Lv3Influent. Case 7 makes the same
                            ' choice between Lv3Dry and Lv3Effluent.
                            If (UnitIni(UnitNumber).UnitType = CUnitTypes.UTY51A) Then
                                Call ChangeControlMode(m_UnitNumber, iLoopNumber, 19)

                            Else
                                Call ChangeControlMode(m_UnitNumber, iLoopNumber, CM_LVL3_WET)

                            End If
                        End If
                        cmdLv3Wet1.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdLv3Wet1.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                    Case 7 'Lv3 effluent
                        ' Modified for Telvitor B310
                        PumpData(iDisplay).PumpAsgn = 7
                        Call ChangeCascFrom(m_UnitNumber, iLoopNumber, 32)
                        'If pump was in process control set it to play mode
                        If PumpData(iDisplay).ControlMode = CM_MANUAL Then
                            If (UnitIni(UnitNumber).UnitType = CUnitTypes.UTY51A) Then
                                Call ChangeControlMode(m_UnitNumber, iLoopNumber, 20)

                            Else
                                Call ChangeControlMode(m_UnitNumber, iLoopNumber, CM_WET_OFF)

                            End If
                        End If
                        cmdLv3Dry1.BackColor = CType(clrCmdSelBack, System.Drawing.Color)
                        cmdLv3Dry1.ForeColor = CType(clrcmdSelFore, System.Drawing.Color)
                    Case Else
                        ' With an unknown Index nothing is highlighted, yet the code after this
                        ' still sends Index to the controller as the assignment and switches the
                        ' panels back.
                        MsgBox("Fail Case Asgn1" & CStr(Index))
                End Select

                ' The controller gets the role only after the cascade and mode changes above.
                ' Assignment values 0 to 7 match the cases of the Select.
                Call ChangePumpAsgn(m_UnitNumber, PumpData(iDisplay).LoopNum, iAssign)


                GroupBox13.Visible = False
                GroupBox11.Visible = True
                GroupBox12.Visible = True

                ' PumpData is reloaded before FillControls runs, so the buttons and labels reflect
                ' what the controller now holds rather than the values set locally above.
                Call FillPumpData()
                Call FillControls(iDisplay)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR-Mode1 Button")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        End Try
    End Sub

#End Region

#Region " Pump Data Variables "

#End Region

End Class
