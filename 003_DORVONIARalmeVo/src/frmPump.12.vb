Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Object

Partial Public Class frmPump
    Inherits System.Windows.Forms.Form
#Region "Class Variables"
    '   frmPump.frm
    '-------------------------------------
    'code for the Pump control form.

#End Region
#Region "Public Methods"
    ''' <summary>
    ''' Refreshes the three pump panels and then advances any running calibration prime. When
    ''' bHasHdw is set, each panel reads the loop that PumpData maps to its slot (iDisplay, iDisplay
    ''' + 1 and iDisplay + 2) from goLoops. It fills that panel's setpoint, current value,
    ''' calibrated flow and total flow labels, then colors the Off, Prime and Manual buttons to
    ''' match the loop's ControlMode. After that, the slot named by iRunCal (0, 1 or 2) counts
    ''' iCalMinutes down by one each minute that has passed, steps the fCalWait progress bar with it
    ''' and keeps priming through StartPrime1/2/3 on every call. When the count runs out, StopPrime
    ''' resets the pump and the slot's buttons, and iRunCal goes back to 255, which means no
    ''' calibration is running.
    ''' </summary>
    Public Sub PumpUpdate()
        ' The same three variables are reused for every slot, so each slot's values are
        ' overwritten when the next slot is read.
        Dim dVal, dCVal, dSetPoint As Double
        Dim i As Integer
        Try
            i = 0


            ' Without hardware, no labels or mode colors are touched, but the calibration
            ' countdown below still runs.
            If bHasHdw = True Then
                'handle setpoint label and command buttons
                If PumpData(iDisplay).LoopNum <> 255 Then

                    ' All values come from the goLoops entry indexed by this form's unit and the
                    ' slot's loop number; a LoopNum of 255 skips the slot and leaves its labels as
                    ' they were.
                    dSetPoint = goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).SetPoint
                    dCVal = goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).CurrValue
                    dVal = goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).PumpCalFlowRate

                    ' Setpoint and current value go through FormatDecimal with the unit and loop,
                    ' so their format can depend on the loop, while calibrated and total flow only
                    ' use AutoFormat on the bare string.
                    lblSetpt1.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay).LoopNum, CStr(dSetPoint))
                    lblCVal1.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay).LoopNum, CStr(dCVal))
                    lblCalVal1.Text = AutoFormat(CStr(dVal))
                    lblTotVal1.Text = AutoFormat(CStr(GetPumpTotalFlowRate(m_UnitNumber, PumpData(iDisplay).LoopNum)))
                    ' Each mode lights its own button and puts the other two back to plain command
                    ' colors; a ControlMode other than these three leaves all three buttons as
                    ' they were last painted.
                    Select Case goLoops(m_UnitNumber, PumpData(iDisplay).LoopNum).ControlMode
                        Case ePIDMode.PID_MODE_OFF
                            cmdOff1.BackColor = clrOFFBack
                            cmdOff1.ForeColor = clrOFFFore
                            cmdPrime1.BackColor = clrCmdBack
                            cmdPrime1.ForeColor = clrCmdFore
                            cmdManual1.BackColor = clrCmdBack
                            cmdManual1.ForeColor = clrCmdFore
                        Case ePIDMode.PID_MODE_PRIME
                            cmdPrime1.BackColor = clrPrimeBack
                            cmdPrime1.ForeColor = clrPrimeFore
                            cmdOff1.BackColor = clrCmdBack
                            cmdOff1.ForeColor = clrCmdFore
                            cmdManual1.BackColor = clrCmdBack
                            cmdManual1.ForeColor = clrCmdFore

                        Case ePIDMode.PID_MODE_MANUAL
                            cmdManual1.BackColor = clrManualBack
                            cmdManual1.ForeColor = clrManualFore
                            cmdOff1.BackColor = clrCmdBack
                            cmdOff1.ForeColor = clrCmdFore
                            cmdPrime1.BackColor = clrCmdBack
                            cmdPrime1.ForeColor = clrCmdFore
                    End Select

                End If

                ' Slot 2 repeats slot 1 exactly, for PumpData(iDisplay + 1) and the controls
                ' ending in 2, so a change to one panel's logic has to be made in all three.
                If PumpData(iDisplay + 1).LoopNum <> 255 Then

                    dSetPoint = goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).SetPoint
                    dCVal = goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).CurrValue
                    dVal = goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).PumpCalFlowRate

                    lblSetpt2.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay + 1).LoopNum, CStr(dSetPoint))
                    lblCVal2.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay + 1).LoopNum, CStr(dCVal))
                    lblCalVal2.Text = AutoFormat(CStr(dVal))
                    lblTotVal2.Text = AutoFormat(CStr(GetPumpTotalFlowRate(m_UnitNumber, PumpData(iDisplay + 1).LoopNum)))
                    Select Case goLoops(m_UnitNumber, PumpData(iDisplay + 1).LoopNum).ControlMode
                        Case ePIDMode.PID_MODE_OFF
                            cmdOff2.BackColor = clrOFFBack
                            cmdOff2.ForeColor = clrOFFFore
                            cmdPrime2.BackColor = clrCmdBack
                            cmdPrime2.ForeColor = clrCmdFore
                            cmdManual2.BackColor = clrCmdBack
                            cmdManual2.ForeColor = clrCmdFore
                        Case ePIDMode.PID_MODE_PRIME
                            cmdPrime2.BackColor = clrPrimeBack
                            cmdPrime2.ForeColor = clrPrimeFore
                            cmdOff2.BackColor = clrCmdBack
                            cmdOff2.ForeColor = clrCmdFore
                            cmdManual2.BackColor = clrCmdBack
                            cmdManual2.ForeColor = clrCmdFore

                        Case ePIDMode.PID_MODE_MANUAL
                            cmdManual2.BackColor = clrManualBack
                            cmdManual2.ForeColor = clrManualFore
                            cmdOff2.BackColor = clrCmdBack
                            cmdOff2.ForeColor = clrCmdFore
                            cmdPrime2.BackColor = clrCmdBack
                            cmdPrime2.ForeColor = clrCmdFore
                    End Select

                End If

                ' Slot 3 uses PumpData(iDisplay + 2); if that index is out of range, the exception
                ' handler below ends the whole update, countdown included.
                If PumpData(iDisplay + 2).LoopNum <> 255 Then

                    dSetPoint = goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).SetPoint
                    dCVal = goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).CurrValue
                    dVal = goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).PumpCalFlowRate

                    lblSetpt3.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay + 2).LoopNum, CStr(dSetPoint))
                    lblCVal3.Text = FormatDecimal(m_UnitNumber, PumpData(iDisplay + 2).LoopNum, CStr(dCVal))
                    lblCalVal3.Text = AutoFormat(CStr(dVal))
                    lblTotVal3.Text = AutoFormat(CStr(GetPumpTotalFlowRate(m_UnitNumber, PumpData(iDisplay + 2).LoopNum)))
                    Select Case goLoops(m_UnitNumber, PumpData(iDisplay + 2).LoopNum).ControlMode
                        Case ePIDMode.PID_MODE_OFF
                            cmdOff3.BackColor = clrOFFBack
                            cmdOff3.ForeColor = clrOFFFore
                            cmdPrime3.BackColor = clrCmdBack
                            cmdPrime3.ForeColor = clrCmdFore
                            cmdManual3.BackColor = clrCmdBack
                            cmdManual3.ForeColor = clrCmdFore
                        Case ePIDMode.PID_MODE_PRIME
                            cmdPrime3.BackColor = clrPrimeBack
                            cmdPrime3.ForeColor = clrPrimeFore
                            cmdOff3.BackColor = clrCmdBack
                            cmdOff3.ForeColor = clrCmdFore
                            cmdManual3.BackColor = clrCmdBack
                            cmdManual3.ForeColor = clrCmdFore

                        Case ePIDMode.PID_MODE_MANUAL
                            cmdManual3.BackColor = clrManualBack
                            cmdManual3.ForeColor = clrManualFore
                            cmdOff3.BackColor = clrCmdBack
                            cmdOff3.ForeColor = clrCmdFore
                            cmdPrime3.BackColor = clrCmdBack
                            cmdPrime3.ForeColor = clrCmdFore
                    End Select

                End If
            End If
            ' This block runs after the panel refresh, so StartPrime's blue Prime button overrides
            ' the mode color just painted for the pump being calibrated.
            If iRunCal <> 255 Then
                ' Each call is one tick of the 1-second timer; a minute counts once the clock has
                ' passed dCalMinute (StartHandler sets it a minute after the start). With
                ' iCalMinutes = 15 the fifteenth minute reaches 0, primes once more and then stops,
                ' so ProgVal is advanced fifteen times, once a minute.
                Dim iMinute As Integer = If(Now >= dCalMinute, 1, 0)
                If iMinute = 1 Then dCalMinute = dCalMinute.AddMinutes(1)
                Select Case iRunCal
                    Case 0
                        iCalMinutes = iCalMinutes - iMinute
                        ' The progress window is optional; the countdown and priming go on even
                        ' when fCalWait is Nothing.
                        If Not fCalWait Is Nothing Then
                            fCalWait.ProgVal = fCalWait.ProgVal + iMinute
                        End If
                        ' Prime is set True on every tick, not only the first, so the flag is set
                        ' again on the next call if it was cleared in between.
                        StartPrime1()
                        If iCalMinutes < 1 Then
                            ' Setting both back to 255 marks calibration as idle, so later calls
                            ' skip this block until iRunCal is given a slot number again.
                            iRunCal = 255
                            iCalMinutes = 255
                            StopPrime1()
                            If Not fCalWait Is Nothing Then
                                fCalWait.CloseForm()
                            End If
                            ' This slot's 15, 30 and 60 minute buttons and its Start button return
                            ' to plain command colors.
                            cmd15Min1.BackColor = clrCmdBack
                            cmd15Min1.ForeColor = clrCmdFore
                            cmd30Min1.BackColor = clrCmdBack
                            cmd30Min1.ForeColor = clrCmdFore
                            cmd60Min1.BackColor = clrCmdBack
                            cmd60Min1.ForeColor = clrCmdFore
                            cmdStart1.BackColor = clrCmdBack
                            cmdStart1.ForeColor = clrCmdFore
                        End If
                    ' Same countdown for slot 2, priming through StartPrime2 and StopPrime2.
                    Case 1
                        iCalMinutes = iCalMinutes - iMinute
                        If Not fCalWait Is Nothing Then
                            fCalWait.ProgVal = fCalWait.ProgVal + iMinute
                        End If
                        StartPrime2()
                        If iCalMinutes < 1 Then
                            iRunCal = 255
                            iCalMinutes = 255
                            StopPrime2()
                            If Not fCalWait Is Nothing Then
                                fCalWait.CloseForm()
                            End If
                            cmd15Min2.BackColor = clrCmdBack
                            cmd15Min2.ForeColor = clrCmdFore
                            cmd30Min2.BackColor = clrCmdBack
                            cmd30Min2.ForeColor = clrCmdFore
                            cmd60Min2.BackColor = clrCmdBack
                            cmd60Min2.ForeColor = clrCmdFore
                            cmdStart2.BackColor = clrCmdBack
                            cmdStart2.ForeColor = clrCmdFore
                        End If
                    ' Slot 3 version. An iRunCal value other than 0, 1, 2 or 255 matches no case,
                    ' so nothing counts down and nothing stops.
                    Case 2
                        iCalMinutes = iCalMinutes - iMinute
                        If Not fCalWait Is Nothing Then
                            fCalWait.ProgVal = fCalWait.ProgVal + iMinute
                        End If
                        StartPrime3()
                        If iCalMinutes < 1 Then
                            iRunCal = 255
                            iCalMinutes = 255
                            StopPrime3()
                            If Not fCalWait Is Nothing Then
                                fCalWait.CloseForm()
                            End If
                            cmd15Min3.BackColor = clrCmdBack
                            cmd15Min3.ForeColor = clrCmdFore
                            cmd30Min3.BackColor = clrCmdBack
                            cmd30Min3.ForeColor = clrCmdFore
                            cmd60Min3.BackColor = clrCmdBack
                            cmd60Min3.ForeColor = clrCmdFore
                            cmdStart3.BackColor = clrCmdBack
                            cmdStart3.ForeColor = clrCmdFore
                        End If
                End Select
            End If

        Catch ex As Exception
            ' Any exception ends the rest of the update, countdown included, and is shown in a
            ' critical message box with its stack trace.
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-Update")
            ' The log entry is written only when EvLogger exists, so the message box still appears
            ' if no logger has been created.
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
#End Region
#Region "Private Methods"
    ''' <summary>
    ''' Starts priming the pump in slot 1 (PumpData(iDisplay)); the button turns blue even without
    ''' hardware, so the screen shows the calibration in progress.
    ''' </summary>
    Private Sub StartPrime1()
        Try
            Dim iLoopNum As Integer
            iLoopNum = PumpData(iDisplay).LoopNum

            ' These fixed colors differ from clrPrimeBack/clrPrimeFore, so a calibration prime
            ' looks different from a pump whose mode is prime.
            cmdPrime1.BackColor = System.Drawing.Color.MediumBlue
            cmdPrime1.ForeColor = System.Drawing.Color.White
            ' The loop's Prime flag is written only with hardware; without it, the change is
            ' visual only.
            If bHasHdw = True Then goLoops(m_UnitNumber, iLoopNum).Prime = True
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-StartPrime1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Undoes StartPrime1: the button gets plain colors and, with hardware, Prime is cleared on the
    ''' same loop.
    ''' </summary>
    Private Sub StopPrime1()
        Try
            Dim iLoopNum As Integer
            iLoopNum = PumpData(iDisplay).LoopNum

            ' This restores plain colors even if the loop's ControlMode is prime; the next
            ' PumpUpdate repaints it from the mode.
            cmdPrime1.BackColor = clrCmdBack
            cmdPrime1.ForeColor = clrCmdFore
            If bHasHdw = True Then goLoops(m_UnitNumber, iLoopNum).Prime = False
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-StopPrime1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Slot 2 version of StartPrime1, using PumpData(iDisplay + 1) and cmdPrime2.
    ''' </summary>
    Private Sub StartPrime2()
        Try
            Dim iLoopNum As Integer
            iLoopNum = PumpData(iDisplay + 1).LoopNum

            cmdPrime2.BackColor = System.Drawing.Color.MediumBlue
            cmdPrime2.ForeColor = System.Drawing.Color.White
            If bHasHdw = True Then goLoops(m_UnitNumber, iLoopNum).Prime = True
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-StartPrime2")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Slot 2 version of StopPrime1; it clears Prime on the same loop StartPrime2 set.
    ''' </summary>
    Private Sub StopPrime2()
        Try
            Dim iLoopNum As Integer
            iLoopNum = PumpData(iDisplay + 1).LoopNum

            cmdPrime2.BackColor = clrCmdBack
            cmdPrime2.ForeColor = clrCmdFore
            If bHasHdw = True Then goLoops(m_UnitNumber, iLoopNum).Prime = False
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-StopPrime2")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Slot 3 version of StartPrime1, using PumpData(iDisplay + 2) and cmdPrime3.
    ''' </summary>
    Private Sub StartPrime3()
        Try
            Dim iLoopNum As Integer
            iLoopNum = PumpData(iDisplay + 2).LoopNum

            cmdPrime3.BackColor = System.Drawing.Color.MediumBlue
            cmdPrime3.ForeColor = System.Drawing.Color.White
            If bHasHdw = True Then goLoops(m_UnitNumber, iLoopNum).Prime = True
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-StartPrime3")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Slot 3 version of StopPrime1; it clears Prime on the same loop StartPrime3 set.
    ''' </summary>
    Private Sub StopPrime3()
        Try
            Dim iLoopNum As Integer
            iLoopNum = PumpData(iDisplay + 2).LoopNum

            cmdPrime3.BackColor = clrCmdBack
            cmdPrime3.ForeColor = clrCmdFore
            If bHasHdw = True Then goLoops(m_UnitNumber, iLoopNum).Prime = False
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-StopPrime3")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Opens the number pad for a pump calibration value. idx is the PumpData index of the pump,
    ''' objText is the box the pad is tied to, and objLabel's text is passed in with the box's text
    ''' as the existing value.
    ''' </summary>
    Private Sub EnterInput(ByVal idx As Integer, ByVal objText As TextBox, ByVal objLabel As Label)
        Try
            Dim fInNumber As New frmInNumber
            ' ShowDialog cannot be used on a form that is already visible, so the pad stays hidden
            ' until it is shown modally.
            fInNumber.Visible = False
            ' The text box is handed to the pad as its master control, so the pad is tied to this
            ' box rather than to a copied value.
            fInNumber.SetMasterCtl(objText)
            ' The pad gets this form's unit and the pump's loop number from PumpData, the same
            ' pair PumpUpdate uses to read goLoops.
            fInNumber.SetUnitLoop(m_UnitNumber, PumpData(idx).LoopNum)
            ' The pump flag and the PUMP_CAL change type below are both set before the dialog
            ' opens.
            fInNumber.IsPump(True)
            fInNumber.SetExistingValue(objLabel.Text, objText.Text)
            fInNumber.SetChangeItem(70) 'pump calibration
            ' This blocks until the pad closes, so EnterInput returns only after the entry is
            ' finished or cancelled.
            fInNumber.ShowDialog()
            fInNumber.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Pump-EnterInput")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

#End Region
#Region "Events"

#End Region
End Class
