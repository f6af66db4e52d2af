Option Strict On

Imports DORVONIA.BasicFunctions
Imports System.IO.Ports
Imports SequenceController
Imports B310CTRL

Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

    '----------------------------------------------

    '-----------------------------------------------------------------------------
    'This handler follows the same procedure for all 3 lines in the Pump Control Screen
    '-----------------------------------------------------------------------------
    Private Sub Mode1Handler(ByVal Mode As Integer)

        ' Any failure below, such as a bad index, an invalid colour cast or an error from
        ' ChangeControlMode, ends in a critical message box and a file log entry rather than
        ' propagating to the button event.
        Try

            Dim iLoopNum As Integer
            ' The loop number is read once before the Select, so every branch acts on the loop row
            ' 1 showed when the button was pressed.
            iLoopNum = PumpData(iDisplay).LoopNum

            ' All three row-1 mode buttons are reset to the default colours first, so after any
            ' branch at most one of them carries a highlight colour.
            cmdOff1.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmdOff1.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmdPrime1.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmdPrime1.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmdManual1.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmdManual1.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            ' Mode codes: 0 turns the pump off, 2 sets manual, &H10 opens the loop dialog, 8 does
            ' nothing further, and anything else only shows a "Fail Case" message with the code.
            Select Case Mode
                Case 0
                    PumpData(iDisplay).ControlMode = 0
                    ' The stored ControlMode is updated before the call; if ChangeControlMode
                    ' throws, PumpData already says 0 while the Off button keeps its default
                    ' colours.
                    ChangeControlMode(m_UnitNumber, iLoopNum, 0)
                    cmdOff1.BackColor = DirectCast(clrOFFBack, System.Drawing.Color)
                    cmdOff1.ForeColor = DirectCast(clrOFFFore, System.Drawing.Color)

                    Exit Sub

                ' Returns after the colour reset above, so all three buttons end up unhighlighted
                ' and no mode change is sent.
                Case 8
                    Exit Sub

                Case 2
                    ' Coming from ControlMode 1, the loop's present OutPercent is copied into
                    ' Setpoint so manual starts at the output the loop was already driving; from
                    ' any other mode the stored Setpoint is kept.
                    If PumpData(iDisplay).ControlMode = 1 Then PumpData(iDisplay).Setpoint = goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).OutPercent
                    PumpData(iDisplay).ControlMode = 2
                    ' Manual maps to a pump-specific mode: PumpAsgn 0–2 sends 2, 3 sends 3, 4
                    ' sends 4 and 5 sends 12; 6 and 7 depend on unit type. Any other PumpAsgn
                    ' sends nothing, although ControlMode is already 2 and Manual is still
                    ' highlighted.
                    Select Case PumpData(iDisplay).PumpAsgn
                        Case 0, 1, 2
                            ChangeControlMode(m_UnitNumber, iLoopNum, 2)
                        Case 3
                            ChangeControlMode(m_UnitNumber, iLoopNum, 3)
                        Case 4
                            ChangeControlMode(m_UnitNumber, iLoopNum, 4)
                        Case 5
                            ChangeControlMode(m_UnitNumber, iLoopNum, 12)
                        Case 6
                            ' For UnitType 2, PumpAsgn 6 sends 19 and 7 sends 20; for other unit
                            ' types they send 13 and 5. For example, PumpAsgn 7 on a unit of type
                            ' 1 results in ChangeControlMode(unit, loop, 5).
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                ChangeControlMode(m_UnitNumber, iLoopNum, 19)
                            Else
                                ChangeControlMode(m_UnitNumber, iLoopNum, 13)
                            End If
                        Case 7
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                ChangeControlMode(m_UnitNumber, iLoopNum, 20)
                            Else
                                ChangeControlMode(m_UnitNumber, iLoopNum, 5)
                            End If
                    End Select
                    ' Manual is highlighted only after the mode is sent, so an exception from
                    ' ChangeControlMode leaves all three buttons in default colours.
                    cmdManual1.BackColor = DirectCast(clrManualBack, System.Drawing.Color)
                    cmdManual1.ForeColor = DirectCast(clrManualFore, System.Drawing.Color)

                    Exit Sub

                ' Opens the loop setup dialog for this row's loop. Unlike the other branches it
                ' does not exit early, but the Select is the last step, so control just falls to
                ' End Try.
                Case &H10

                    Dim lLoopNum As Integer
                    lLoopNum = PumpData(iDisplay).LoopNum
                    Dim oFrmAddLoop As New frmAddLoop
                    ' The dialog receives its unit and loop before ShowDialog, so it opens already
                    ' pointed at this row's loop.
                    oFrmAddLoop.Visible = False
                    oFrmAddLoop.Unit = m_UnitNumber
                    oFrmAddLoop.LoopNum = lLoopNum
                    ' The main form's screen display is switched to the USRSC entry while the
                    ' modal dialog is up and back to PUMPS after it closes; ShowDialog blocks
                    ' between the two calls.
                    MainForm.ChangeScreenDisp(RM.Rs("USRSC"))
                    oFrmAddLoop.ShowDialog()
                    oFrmAddLoop.Dispose()
                    MainForm.ChangeScreenDisp(RM.Rs("PUMPS"))
                    ' The dialog may have changed the loop, so PumpData is rebuilt and the
                    ' controls refilled from the same iDisplay window instead of keeping the stale
                    ' entries.
                    FillPumpData()
                    FillControls(iDisplay)
                Case Else
                    ' Unknown codes leave the buttons in the default colours set above and change
                    ' no pump state.
                    MsgBox("Fail Case aa " & CStr(Mode))
            End Select

        Catch ex As Exception
            ' The user sees only the message, while the log also gets the stack trace appended
            ' directly after it.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR-Mode1 Button")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        End Try

    End Sub

    '-----------------------------------------------------------------------------
    'This handler follows the same procedure for all 3 lines in the Pump Control Screen
    '-----------------------------------------------------------------------------
    Private Sub Mode2Handler(ByVal Mode As Integer)

        Try

            Dim iLoopNum As Integer
            ' Same flow as Mode1Handler, but for row 2, which uses entry iDisplay + 1 and the
            ' row-2 buttons.
            iLoopNum = PumpData(iDisplay + 1).LoopNum

            cmdOff2.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmdOff2.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmdPrime2.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmdPrime2.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmdManual2.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmdManual2.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            ' Codes and meanings match Mode1Handler: 0 off, 2 manual, &H10 loop dialog, 8 no
            ' action.
            Select Case Mode
                Case 0
                    PumpData(iDisplay + 1).ControlMode = 0
                    ChangeControlMode(m_UnitNumber, iLoopNum, 0)
                    cmdOff2.BackColor = DirectCast(clrOFFBack, System.Drawing.Color)
                    cmdOff2.ForeColor = DirectCast(clrOFFFore, System.Drawing.Color)

                    Exit Sub

                Case 8
                    Exit Sub

                Case 2
                    ' Setpoint is captured from goLoops only on a switch out of ControlMode 1,
                    ' using this row's loop number.
                    If PumpData(iDisplay + 1).ControlMode = 1 Then PumpData(iDisplay + 1).Setpoint = goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).OutPercent
                    PumpData(iDisplay + 1).ControlMode = 2
                    ' The PumpAsgn to mode mapping is identical to row 1, including the UnitType 2
                    ' split for 6 and 7.
                    Select Case PumpData(iDisplay + 1).PumpAsgn
                        Case 0, 1, 2
                            ChangeControlMode(m_UnitNumber, iLoopNum, 2)
                        Case 3
                            ChangeControlMode(m_UnitNumber, iLoopNum, 3)
                        Case 4
                            ChangeControlMode(m_UnitNumber, iLoopNum, 4)
                        Case 5
                            ChangeControlMode(m_UnitNumber, iLoopNum, 12)
                        Case 6
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                ChangeControlMode(m_UnitNumber, iLoopNum, 19)
                            Else
                                ChangeControlMode(m_UnitNumber, iLoopNum, 13)
                            End If
                        Case 7
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                ChangeControlMode(m_UnitNumber, iLoopNum, 20)
                            Else
                                ChangeControlMode(m_UnitNumber, iLoopNum, 5)
                            End If
                    End Select
                    cmdManual2.BackColor = DirectCast(clrManualBack, System.Drawing.Color)
                    cmdManual2.ForeColor = DirectCast(clrManualFore, System.Drawing.Color)

                    Exit Sub

                Case &H10

                    Dim lLoopNum As Integer
                    lLoopNum = PumpData(iDisplay + 1).LoopNum
                    Dim oFrmAddLoop As New frmAddLoop
                    oFrmAddLoop.Visible = False
                    oFrmAddLoop.Unit = m_UnitNumber
                    oFrmAddLoop.LoopNum = lLoopNum
                    MainForm.ChangeScreenDisp(RM.Rs("USRSC"))
                    oFrmAddLoop.ShowDialog()
                    oFrmAddLoop.Dispose()
                    MainForm.ChangeScreenDisp(RM.Rs("PUMPS"))
                    FillPumpData()
                    ' FillControls gets iDisplay, not iDisplay + 1, because it refills all three
                    ' rows from the window's first entry.
                    FillControls(iDisplay)
                Case Else
                    MsgBox("Fail Case bb" & CStr(Mode))
            End Select

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR-Mode2 Button")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        End Try

    End Sub
    '-----------------------------------------------------------------------------
    'This handler follows the same procedure for all 3 lines in the Pump Control Screen
    '-----------------------------------------------------------------------------
    Private Sub Mode3Handler(ByVal Mode As Integer)

        Try

            Dim iLoopNum As Integer
            ' Row 3 mirrors the other rows using entry iDisplay + 2, the last entry in the
            ' displayed window.
            iLoopNum = PumpData(iDisplay + 2).LoopNum

            cmdOff3.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmdOff3.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmdPrime3.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmdPrime3.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmdManual3.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmdManual3.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            Select Case Mode
                Case 0
                    PumpData(iDisplay + 2).ControlMode = 0
                    ChangeControlMode(m_UnitNumber, iLoopNum, 0)
                    cmdOff3.BackColor = DirectCast(clrOFFBack, System.Drawing.Color)
                    cmdOff3.ForeColor = DirectCast(clrOFFFore, System.Drawing.Color)

                    Exit Sub

                Case 8
                    Exit Sub

                Case 2
                    ' As in rows 1 and 2, the captured OutPercent becomes the starting manual
                    ' Setpoint only when leaving ControlMode 1.
                    If PumpData(iDisplay + 2).ControlMode = 1 Then PumpData(iDisplay + 2).Setpoint = goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).OutPercent
                    PumpData(iDisplay + 2).ControlMode = 2
                    Select Case PumpData(iDisplay + 2).PumpAsgn
                        Case 0, 1, 2
                            ChangeControlMode(m_UnitNumber, iLoopNum, 2)
                        Case 3
                            ChangeControlMode(m_UnitNumber, iLoopNum, 3)
                        Case 4
                            ChangeControlMode(m_UnitNumber, iLoopNum, 4)
                        Case 5
                            ChangeControlMode(m_UnitNumber, iLoopNum, 12)
                        Case 6
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                ChangeControlMode(m_UnitNumber, iLoopNum, 19)
                            Else
                                ChangeControlMode(m_UnitNumber, iLoopNum, 13)
                            End If
                        Case 7
                            If UnitIni(UnitNumber).UnitType = 2 Then
                                ChangeControlMode(m_UnitNumber, iLoopNum, 20)
                            Else
                                ChangeControlMode(m_UnitNumber, iLoopNum, 5)
                            End If
                    End Select
                    cmdManual3.BackColor = DirectCast(clrManualBack, System.Drawing.Color)
                    cmdManual3.ForeColor = DirectCast(clrManualFore, System.Drawing.Color)

                    Exit Sub

                ' Opens the loop dialog for row 3's loop, then reloads all pump data and redraws
                ' all three rows.
                Case &H10

                    Dim lLoopNum As Integer
                    lLoopNum = PumpData(iDisplay + 2).LoopNum
                    Dim oFrmAddLoop As New frmAddLoop
                    oFrmAddLoop.Visible = False
                    oFrmAddLoop.Unit = m_UnitNumber
                    oFrmAddLoop.LoopNum = lLoopNum
                    MainForm.ChangeScreenDisp(RM.Rs("USRSC"))
                    oFrmAddLoop.ShowDialog()
                    oFrmAddLoop.Dispose()
                    MainForm.ChangeScreenDisp(RM.Rs("PUMPS"))
                    FillPumpData()
                    ' The redraw starts at iDisplay, so the window does not shift even though row
                    ' 3 triggered it.
                    FillControls(iDisplay)
                Case Else
                    MsgBox("Fail Case cc" & CStr(Mode))
            End Select

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR-Mode3 Button")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        End Try

    End Sub

    '--------------------------------------------------------------------
    Private Sub Min1Handler(ByVal Tag As Integer)
        ' Handles a row-1 minute selection: it clears all three minute buttons, then highlights
        ' one and sets iCalMinutes, the bar step and iTime1 to match.
        Try
            cmd15Min1.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmd15Min1.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmd30Min1.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmd30Min1.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmd60Min1.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmd60Min1.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            ' Tag is the minutes value; 15, 30 and 60 are matched and any other value falls back
            ' to the 15 minute settings.
            Select Case Tag
                Case 15
                    cmd15Min1.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd15Min1.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 15
                    ' Step × minutes is always 60 (4×15, 2×30, 1×60), so a bar advanced once per
                    ' minute moves 60 units over any chosen duration; iTime1 grows the other way
                    ' (1, 2, 4).
                    pbrProgress1.Step = 4
                    iTime1 = 1
                Case 30
                    cmd30Min1.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd30Min1.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 30
                    pbrProgress1.Step = 2
                    iTime1 = 2
                Case 60
                    cmd60Min1.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd60Min1.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 60
                    pbrProgress1.Step = 1
                    iTime1 = 4
                ' Fallback for an unexpected Tag: it sets and highlights the 15 minute choice, so
                ' one button always ends up selected.
                Case Else
                    cmd15Min1.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd15Min1.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 15
                    pbrProgress1.Step = 4
                    iTime1 = 1
            End Select

        Catch ex As Exception
            ' Unlike the mode handlers, this box shows the stack trace alongside the message, and
            ' the same text is logged.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:Pump-cmdMin1")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    '--------------------------------------------------------------------
    Private Sub Min2Handler(ByVal Tag As Integer)
        Try
            ' Row-2 version of Min1Handler, acting on the row-2 buttons, pbrProgress2 and iTime2.
            cmd15Min2.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmd15Min2.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmd30Min2.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmd30Min2.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmd60Min2.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmd60Min2.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            Select Case Tag
                Case 15
                    cmd15Min2.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd15Min2.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    ' iCalMinutes is shared, so choosing a duration here replaces any value set
                    ' from rows 1 or 3.
                    iCalMinutes = 15
                    pbrProgress2.Step = 4
                    iTime2 = 1
                Case 30
                    cmd30Min2.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd30Min2.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 30
                    pbrProgress2.Step = 2
                    iTime2 = 2
                Case 60
                    cmd60Min2.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd60Min2.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 60
                    ' For 60 minutes the bar steps by 1 and iTime2 is 4, so 60 × 1 = 60 and 60 /
                    ' 15 = 4.
                    pbrProgress2.Step = 1
                    iTime2 = 4
                Case Else
                    cmd15Min2.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd15Min2.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 15
                    pbrProgress2.Step = 4
                    iTime2 = 1
            End Select
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:Pump-cmdMin2")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    '--------------------------------------------------------------------
    Private Sub Min3Handler(ByVal Tag As Integer)
        ' Row-3 version of the minute handler, acting on the row-3 buttons, pbrProgress3 and
        ' iTime3.
        Try
            cmd15Min3.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmd15Min3.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmd30Min3.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmd30Min3.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            cmd60Min3.BackColor = DirectCast(clrCmdBack, System.Drawing.Color)
            cmd60Min3.ForeColor = DirectCast(clrCmdFore, System.Drawing.Color)

            Select Case Tag
                Case 15
                    cmd15Min3.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd15Min3.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 15
                    ' For 15 minutes the bar steps by 4 and iTime3 is 1, which again gives 15 × 4
                    ' = 60.
                    pbrProgress3.Step = 4
                    iTime3 = 1
                Case 30
                    cmd30Min3.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd30Min3.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 30
                    pbrProgress3.Step = 2
                    iTime3 = 2
                Case 60
                    cmd60Min3.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd60Min3.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 60
                    pbrProgress3.Step = 1
                    iTime3 = 4
                Case Else
                    cmd15Min3.BackColor = DirectCast(clrCmdSelBack, System.Drawing.Color)
                    cmd15Min3.ForeColor = DirectCast(clrcmdSelFore, System.Drawing.Color)
                    iCalMinutes = 15
                    pbrProgress3.Step = 4
                    ' Same 15 minute fallback as rows 1 and 2 for any Tag other than 15, 30 or 60.
                    iTime3 = 1
            End Select
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:Pump-cmdMin3")
            ' The log entry is written only when EvLogger has been created; otherwise the message
            ' box is the only record.
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    '----------------------------------------------------------------------

End Class
