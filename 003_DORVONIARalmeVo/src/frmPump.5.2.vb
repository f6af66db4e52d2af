' Handles operator commands for three pump panels shown side by side. Panels 1, 2 and 3 map to
' PumpData entries iDisplay, iDisplay + 1 and iDisplay + 2, and each mode handler recolours its
' panel's buttons and pushes the chosen mode through ChangeControlMode. The calibration handlers
' record a duration in the shared iCalMinutes plus a per-panel iTime value. StartHandler needs
' that duration set before it opens a modal frmPumpCal progress dialog, and a cancelled dialog
' goes to CancelHandler. Every handler catches its own exceptions and logs them through EvLogger
' when one exists, so callers never see a failure.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Management
Imports B310CTRL

Partial Public Class frmPump
    Inherits System.Windows.Forms.Form

#Region "Member Declarations"

	'frmPumpCal Calibrate Times

#End Region

#Region "Control Mode Handlers"

    ''' <summary>
    ''' Applies a mode to the first panel's pump (PumpData(iDisplay)): 0 turns it off, 2 switches it
    ''' to manual, and 8 or any other value only resets the button colours.
    ''' </summary>
    Private Sub Mode1Handler(ByVal Mode As Integer)

        Dim nLoopNum As Integer
        Try
            ' The loop number is read before any colours change, so a bad iDisplay index throws
            ' here and is logged with the buttons left exactly as they were.
            nLoopNum = PumpData(iDisplay).LoopNum
            'Reset all buttons to initial colors
            cmdOff1.BackColor = clrCmdBack
            cmdOff1.ForeColor = clrCmdFore
            cmdPrime1.BackColor = clrCmdBack
            cmdPrime1.ForeColor = clrCmdFore
            cmdManual1.BackColor = clrCmdBack
            cmdManual1.ForeColor = clrCmdFore

            Select Case Mode
                Case 0  'Turn Pump Off
                    ' Off is stored locally as 0 and the same 0 is sent to the controller, keeping
                    ' the cached mode and the loop in step.
                    PumpData(iDisplay).ControlMode = 0
                    ChangeControlMode(m_UnitNumber, nLoopNum, 0)
                    cmdOff1.BackColor = clrOFFBack
                    cmdOff1.ForeColor = clrOFFFore
                ' Mode 8 matches here and does nothing, so its only effect is the colour reset
                ' above, which leaves no button highlighted.
                Case 8
                Case 2  'Turn Pump to Manual
                    ' Only when leaving AUTO is the loop's current OutPercent copied into
                    ' Setpoint. Manual control then starts from the output the automatic loop was
                    ' producing, and a pump already in manual keeps its existing setpoint.
                    If PumpData(iDisplay).ControlMode = GlobalLoopcontrolMode.AUTO Then PumpData(iDisplay).Setpoint = goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).OutPercent
                    PumpData(iDisplay).ControlMode = GlobalLoopcontrolMode.MAN
                    ' The controller mode sent depends on the pump's assignment. An assignment not
                    ' listed here gets no ChangeControlMode call, yet ControlMode is still MAN and
                    ' the Manual button is still highlighted.
                    Select Case PumpData(iDisplay).PumpAsgn
                        Case PumpAssgDef.PurifiedWater, PumpAssgDef.CellGrowth, PumpAssgDef.MediaPump
                            ChangeControlMode(m_UnitNumber, nLoopNum, ControlModeDef.pmManualOff)
                        Case PumpAssgDef.Agitator
                            ChangeControlMode(m_UnitNumber, nLoopNum, ControlModeDef.pmManualOn)
                        Case PumpAssgDef.Anti_foam
                            ' Anti-foam pumps receive the literal mode value 4 rather than a
                            ' ControlModeDef member.
                            ChangeControlMode(m_UnitNumber, nLoopNum, 4)
                        Case PumpAssgDef.Chiller
                            ChangeControlMode(m_UnitNumber, nLoopNum, ControlModeDef.pmManualchiller)
                    End Select
                    cmdManual1.BackColor = clrManualBack
                    cmdManual1.ForeColor = clrManualFore
            End Select
        Catch exc As Exception
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, _
                    exc.Message & exc.StackTrace)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same logic as Mode1Handler, applied to the second panel's pump at PumpData(iDisplay + 1) and
    ''' the cmd*2 buttons.
    ''' </summary>
    Private Sub Mode2Handler(ByVal Mode As Integer)
        Dim nLoopNum As Integer


        Try
            nLoopNum = PumpData(iDisplay + 1).LoopNum
            'Reset all buttons to initial colors
            cmdOff2.BackColor = clrCmdBack
            cmdOff2.ForeColor = clrCmdFore
            cmdPrime2.BackColor = clrCmdBack
            cmdPrime2.ForeColor = clrCmdFore
            cmdManual2.BackColor = clrCmdBack
            cmdManual2.ForeColor = clrCmdFore

            Select Case Mode
                Case 0  'Turn Pump Off
                    PumpData(iDisplay + 1).ControlMode = 0
                    ChangeControlMode(m_UnitNumber, nLoopNum, 0)
                    cmdOff2.BackColor = clrOFFBack
                    cmdOff2.ForeColor = clrOFFFore
                Case 8
                Case 2  'Turn Pump to Manual
                    ' Captures the automatic output as the manual setpoint only on an AUTO to MAN
                    ' change, as in Mode1Handler.
                    If PumpData(iDisplay + 1).ControlMode = GlobalLoopcontrolMode.AUTO Then PumpData(iDisplay + 1).Setpoint = goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).OutPercent
                    PumpData(iDisplay + 1).ControlMode = GlobalLoopcontrolMode.MAN
                    Select Case PumpData(iDisplay + 1).PumpAsgn
                        Case PumpAssgDef.PurifiedWater, PumpAssgDef.CellGrowth, PumpAssgDef.MediaPump
                            ChangeControlMode(m_UnitNumber, nLoopNum, ControlModeDef.pmManualOff)
                        Case PumpAssgDef.Agitator
                            ChangeControlMode(m_UnitNumber, nLoopNum, ControlModeDef.pmManualOn)
                        Case PumpAssgDef.Anti_foam
                            ChangeControlMode(m_UnitNumber, nLoopNum, 4)
                        Case PumpAssgDef.Chiller
                            ChangeControlMode(m_UnitNumber, nLoopNum, ControlModeDef.pmManualchiller)
                    End Select
                    cmdManual2.BackColor = clrManualBack
                    cmdManual2.ForeColor = clrManualFore
            End Select
        Catch exc As Exception
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, _
                    exc.Message & exc.StackTrace)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same logic as Mode1Handler, applied to the third panel's pump at PumpData(iDisplay + 2) and
    ''' the cmd*3 buttons.
    ''' </summary>
    Private Sub Mode3Handler(ByVal Mode As Integer)
        Dim nLoopNum As Integer

        Try
            nLoopNum = PumpData(iDisplay + 2).LoopNum
            'Reset all buttons to initial colors
            cmdOff3.BackColor = clrCmdBack
            cmdOff3.ForeColor = clrCmdFore
            cmdPrime3.BackColor = clrCmdBack
            cmdPrime3.ForeColor = clrCmdFore
            cmdManual3.BackColor = clrCmdBack
            cmdManual3.ForeColor = clrCmdFore

            Select Case Mode
                Case 0  'Turn Pump Off
                    PumpData(iDisplay + 2).ControlMode = 0
                    ChangeControlMode(m_UnitNumber, nLoopNum, 0)
                    cmdOff3.BackColor = clrOFFBack
                    cmdOff3.ForeColor = clrOFFFore
                Case 8
                Case 2  'Turn Pump to Manual
                    ' Captures the automatic output as the manual setpoint only on an AUTO to MAN
                    ' change, as in Mode1Handler.
                    If PumpData(iDisplay + 2).ControlMode = GlobalLoopcontrolMode.AUTO Then PumpData(iDisplay + 2).Setpoint = goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).OutPercent
                    PumpData(iDisplay + 2).ControlMode = GlobalLoopcontrolMode.MAN
                    Select Case PumpData(iDisplay + 2).PumpAsgn
                        Case PumpAssgDef.PurifiedWater, PumpAssgDef.CellGrowth, PumpAssgDef.MediaPump
                            ChangeControlMode(m_UnitNumber, nLoopNum, ControlModeDef.pmManualOff)
                        Case PumpAssgDef.Agitator
                            ChangeControlMode(m_UnitNumber, nLoopNum, ControlModeDef.pmManualOn)
                        Case PumpAssgDef.Anti_foam
                            ChangeControlMode(m_UnitNumber, nLoopNum, 4)
                        Case PumpAssgDef.Chiller
                            ChangeControlMode(m_UnitNumber, nLoopNum, ControlModeDef.pmManualchiller)
                    End Select
                    cmdManual3.BackColor = clrManualBack
                    cmdManual3.ForeColor = clrManualFore
            End Select
        Catch exc As Exception
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, _
                    exc.Message & exc.StackTrace)
            End If
        End Try
    End Sub

#End Region

#Region "Calibrate Handlers"

    ''' <summary>
    ''' Records the calibration duration chosen on panel 1 and highlights the matching button.
    ''' </summary>
    Private Sub Min1Handler(ByVal Tag As Integer)
        Try
            Try
                cmd15Min1.BackColor = clrCmdBack
                cmd15Min1.ForeColor = clrCmdFore
                cmd30Min1.BackColor = clrCmdBack
                cmd30Min1.ForeColor = clrCmdFore
                cmd60Min1.BackColor = clrCmdBack
                cmd60Min1.ForeColor = clrCmdFore
                ' iTime1 is the duration divided by 15: 15 gives 1, 30 gives 2, 60 gives 4.
                ' iCalMinutes is shared by all three panels, so the last duration picked on any
                ' panel is the one StartHandler uses.
                Select Case Tag
                    Case 15
                        cmd15Min1.BackColor = clrCmdSelBack
                        cmd15Min1.ForeColor = clrcmdSelFore
                        iCalMinutes = 15
                        iTime1 = 1
                    Case 30
                        cmd30Min1.BackColor = clrCmdSelBack
                        cmd30Min1.ForeColor = clrcmdSelFore
                        iCalMinutes = 30
                        iTime1 = 2
                    Case 60
                        cmd60Min1.BackColor = clrCmdSelBack
                        cmd60Min1.ForeColor = clrcmdSelFore
                        iCalMinutes = 60
                        iTime1 = 4
                    ' Any Tag other than 15, 30 or 60 falls back to 15 minutes, so after this
                    ' method iCalMinutes always holds a value StartHandler accepts.
                    Case Else
                        cmd15Min1.BackColor = clrCmdSelBack
                        cmd15Min1.ForeColor = clrcmdSelFore
                        iCalMinutes = 15
                        iTime1 = 1
                End Select
            Catch exc As Exception
                If Not EvLogger Is Nothing Then
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, _
                        exc.Message & exc.StackTrace)
                End If
            End Try
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Panel 2 version of Min1Handler. It writes iTime2 but shares iCalMinutes with the other
    ''' panels.
    ''' </summary>
    Private Sub Min2Handler(ByVal Tag As Integer)
        Try
            Try
                cmd15Min2.BackColor = clrCmdBack
                cmd15Min2.ForeColor = clrCmdFore
                cmd30Min2.BackColor = clrCmdBack
                cmd30Min2.ForeColor = clrCmdFore
                cmd60Min2.BackColor = clrCmdBack
                cmd60Min2.ForeColor = clrCmdFore
                Select Case Tag
                    Case 15
                        cmd15Min2.BackColor = clrCmdSelBack
                        cmd15Min2.ForeColor = clrcmdSelFore
                        iCalMinutes = 15
                        iTime2 = 1
                    Case 30
                        cmd30Min2.BackColor = clrCmdSelBack
                        cmd30Min2.ForeColor = clrcmdSelFore
                        iCalMinutes = 30
                        iTime2 = 2
                    Case 60
                        cmd60Min2.BackColor = clrCmdSelBack
                        cmd60Min2.ForeColor = clrcmdSelFore
                        iCalMinutes = 60
                        iTime2 = 4
                    Case Else
                        cmd15Min2.BackColor = clrCmdSelBack
                        cmd15Min2.ForeColor = clrcmdSelFore
                        iCalMinutes = 15
                        iTime2 = 1
                End Select
            Catch exc As Exception
                If Not EvLogger Is Nothing Then
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, _
                        exc.Message & exc.StackTrace)
                End If
            End Try
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Panel 3 version of Min1Handler. It writes iTime3 but shares iCalMinutes with the other
    ''' panels.
    ''' </summary>
    Private Sub Min3Handler(ByVal Tag As Integer)
        Try
            Try
                cmd15Min3.BackColor = clrCmdBack
                cmd15Min3.ForeColor = clrCmdFore
                cmd30Min3.BackColor = clrCmdBack
                cmd30Min3.ForeColor = clrCmdFore
                cmd60Min3.BackColor = clrCmdBack
                cmd60Min3.ForeColor = clrCmdFore
                Select Case Tag
                    Case 15
                        cmd15Min3.BackColor = clrCmdSelBack
                        cmd15Min3.ForeColor = clrcmdSelFore
                        iCalMinutes = 15
                        iTime3 = 1
                    Case 30
                        cmd30Min3.BackColor = clrCmdSelBack
                        cmd30Min3.ForeColor = clrcmdSelFore
                        iCalMinutes = 30
                        iTime3 = 2
                    Case 60
                        cmd60Min3.BackColor = clrCmdSelBack
                        cmd60Min3.ForeColor = clrcmdSelFore
                        iCalMinutes = 60
                        iTime3 = 4
                    Case Else
                        cmd15Min3.BackColor = clrCmdSelBack
                        cmd15Min3.ForeColor = clrcmdSelFore
                        iCalMinutes = 15
                        iTime3 = 1
                End Select
            Catch exc As Exception
                If Not EvLogger Is Nothing Then
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, _
                        exc.Message & exc.StackTrace)
                End If
            End Try
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Starts calibration for panel Index (1 to 3) and blocks while the progress dialog is open.
    ''' </summary>
    Private Sub StartHandler(ByVal Index As Integer)

        Try
            'Verify Cal minutes were selected before starting, else skip
            If iCalMinutes = 15 Or iCalMinutes = 30 Or iCalMinutes = 60 Then
                ' A dialog left from an earlier run is disposed before a new one is built, so each
                ' start gets a fresh form.
                If Not fCalWait Is Nothing Then fCalWait.Dispose()
                fCalWait = New frmPumpCal
                fCalWait.ProgMin = 0
                ' The progress range runs from 0 to the chosen minutes, for example 0 to 30 for a
                ' 30-minute calibration.
                fCalWait.ProgMax = iCalMinutes
                fCalWait.ProgVal = 0
                Select Case Index
                    Case 1
                        ' iRunCal is Index minus 1. An Index outside 1 to 3 leaves iRunCal and the
                        ' Start buttons unchanged, but the dialog still opens without the pump
                        ' label being set here.
                        iRunCal = 0
                        cmdStart1.BackColor = clrCmdSelBack
                        cmdStart1.ForeColor = clrcmdSelFore
                        fCalWait.lblCalPump.Text = "Calibrating " & lblLoop1.Text & " - please wait."
                    Case 2
                        iRunCal = 1
                        cmdStart2.BackColor = clrCmdSelBack
                        cmdStart2.ForeColor = clrcmdSelFore
                        fCalWait.lblCalPump.Text = "Calibrating " & lblLoop2.Text & " - please wait."
                    Case 3
                        iRunCal = 2
                        cmdStart3.BackColor = clrCmdSelBack
                        cmdStart3.ForeColor = clrcmdSelFore
                        fCalWait.lblCalPump.Text = "Calibrating " & lblLoop3.Text & " - please wait."
                End Select
                ' ShowDialog is modal, so execution continues only after the dialog closes. It
                ' then reads the dialog's Canceled flag.
                fCalWait.ShowDialog()
                If fCalWait.Canceled Then
                    ' When the dialog was not cancelled, nothing more happens here.
                    CancelHandler()
                Else
                End If
            End If
        Catch exc As Exception
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, _
                    exc.Message & exc.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Handles a cancelled calibration. The value 255 in iRunCal and iPanel acts as a "none"
    ''' marker.
    ''' </summary>
    Private Sub CancelHandler()

        Try
            ' When no calibration index is recorded (iRunCal = 255), the open panel's group boxes
            ' are restored: boxes x1 and x2 are shown and box x4 is hidden. iPanel is then cleared
            ' to 255, even if it held a value other than 0 to 2.
            If iRunCal = 255 Then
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
                iPanel = 255
            Else
                ' Otherwise only the duration is cleared. After StartHandler sets iRunCal to 0, 1
                ' or 2, a cancel always lands here and forces a new duration choice before the
                ' next start.
                iCalMinutes = 0
            End If
        Catch exc As Exception
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, _
                    exc.Message & exc.StackTrace)
            End If
        Finally

        End Try
    End Sub

#End Region


End Class
