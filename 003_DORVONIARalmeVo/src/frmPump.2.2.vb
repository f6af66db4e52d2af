Option Strict Off
Option Explicit On
Partial Public Class frmPump
    Inherits System.Windows.Forms.Form
#Region "Variables"
    ' === <SUMMARY>
    ' === <SUMMARY>

#End Region

    Private Sub frmPump_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' ===============================================================================
        '   Purpose: Initialize the form and fill with values upon loading.
        ' ===============================================================================
        If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.Info, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, "frmPump Load")
        ' The pump array must be filled before FillControls reads it, so keep this order.
        FillPumpData()
        FillControls(iDisplay)
        m_Active = True
    End Sub

    Private Sub FillPumpData()
        ' ===============================================================================
        '   Purpose: Retrieves data from the instrument and put the voluent pumps information in the 
        '               array pumpdata()
        ' ===============================================================================
        Dim pnpump, pncolumn As Integer
        Dim ctrlmode As Integer
        Dim cfr As Double
        Dim sp As Double
        Dim c1 As Integer
        Dim lpassign, cascadefmloop As Integer
        Dim Volt_pump_Counter As Integer
        Dim LoopType As Integer
        Dim pwmperiodseconds, LpShutdown As Integer
        Dim PWMPeriodmS As Integer

        Volt_pump_Counter = 0
        Try
            'load defaults
            For pncolumn = 0 To 15
                ' 255 marks an unused slot, the same value that excludes a loop at the filter
                ' below.
                PumpData(pncolumn).LoopNum = CInt("255")
                PumpData(pncolumn).PumpAsgn = CInt("0")
                PumpData(pncolumn).ControlMode = CInt("0")
                PumpData(pncolumn).CalFlowRate = CDbl("0")
                PumpData(pncolumn).TotalFlowRate = CDbl("0")
                PumpData(pncolumn).LoopName = ""
                PumpData(pncolumn).Setpoint = CDbl("0")
                PumpData(pncolumn).PWM = 0
                PumpData(pncolumn).LpType = 0
                PumpData(pncolumn).ShutDn = 0
            Next pncolumn

            'load loop data
            For pnpump = 0 To 15
                ' Get the loop number
                c1 = goLoops(m_UnitNumber, pnpump).LpNumber
                ' Get the loop name
                Dim LoopName As String = goLoops(m_UnitNumber, pnpump).LpName
                ' Get the pump assignment
                lpassign = goLoops(m_UnitNumber, pnpump).PumpAssign
                ' Get the Cal flowrate
                cfr = goLoops(m_UnitNumber, pnpump).PumpCalFlowRate
                ' Get the setpoint
                sp = goLoops(m_UnitNumber, pnpump).SetPoint
                ' Get the loop type
                LoopType = goLoops(m_UnitNumber, pnpump).LoopType
                ' Get the control mode
                ctrlmode = goLoops(m_UnitNumber, pnpump).ControlMode
                ' Get the PWM Period
                pwmperiodseconds = goLoops(m_UnitNumber, pnpump).PWMPeriod
                ' Get the supervisory shutdown
                LpShutdown = goLoops(m_UnitNumber, pnpump).SupvShutDown
                ' A period of zero or a negative period is stored as 0 instead of being divided.
                If pwmperiodseconds < 1 Then
                    PWMPeriodmS = 0
                Else
                    PWMPeriodmS = pwmperiodseconds / 1000 '  Convert to seconds
                End If
                ' Filter out loops
                If c1 = 255 Then GoTo Continue_Renamed
                ' Only loop types 2 and 10 are listed. Every other type is skipped and uses no
                ' slot.
                If LoopType = 2 Or LoopType = 10 Then
                    ' Filter out loops with no pump asgn
                    '   and loops which are no STD loops

                    If lpassign = 1 Or lpassign = 2 Then
                        ' A CascadeFrom of -1 means there is no cascade source. Clearing
                        ' PumpAssign here changes the shared loop data, not just this form's copy.
                        cascadefmloop = goLoops(m_UnitNumber, c1).CascadeFrom
                        If cascadefmloop = -1 Then
                            'no sec control pump assgn must be zero
                            lpassign = 0
                            ' the secondary loop was deleted but pump was assigned so we zero it out
                            goLoops(m_UnitNumber, c1).PumpAssign = 0
                        ElseIf goLoops(m_UnitNumber, cascadefmloop).LoopType <> B310CTRL.clsB310Loop.LpType.CASCADEPRIMARY Or goLoops(m_UnitNumber, c1).CascadeEnable = False Then
                            'no primary cascade loop so must be zero
                            lpassign = 0
                            ' invalid assignment for pump must set to zero
                            goLoops(m_UnitNumber, c1).PumpAssign = 0

                        End If
                    ElseIf lpassign <> 0 Then
                        ' Assignments other than 0, 1 or 2 are kept only when FoamMod is 1.
                        ' Otherwise they are cleared in the shared loop data as well.
                        If UnitIni(m_UnitNumber).FoamMod <> 1 Then
                            lpassign = 0
                            ' set to zero if assigned with this system
                            goLoops(m_UnitNumber, c1).PumpAssign = 0
                        End If
                    End If
                    ' Kept loops are packed from slot 0 in loop order. At most 16 are written, one
                    ' per pass, so the counter stays within 0 to 15. Slots past the last kept loop
                    ' keep their defaults.
                    PumpData(Volt_pump_Counter).LoopNum = c1
                    PumpData(Volt_pump_Counter).LpType = LoopType
                    PumpData(Volt_pump_Counter).PumpAsgn = lpassign
                    ' Any nonzero control mode is stored as 2. For example, modes 1 and 3 both
                    ' display as 2.
                    If ctrlmode = 0 Then
                        PumpData(Volt_pump_Counter).ControlMode = ctrlmode
                    Else
                        PumpData(Volt_pump_Counter).ControlMode = 2
                    End If
                    PumpData(Volt_pump_Counter).CalFlowRate = CDbl(AutoFormat(CStr(cfr)))
                    PumpData(Volt_pump_Counter).LoopName = LoopName
                    PumpData(Volt_pump_Counter).Setpoint = sp
                    PumpData(Volt_pump_Counter).PWM = PWMPeriodmS
                    PumpData(Volt_pump_Counter).ShutDn = LpShutdown
                    Volt_pump_Counter = Volt_pump_Counter + 1

                End If
Continue_Renamed:
            Next pnpump

        Catch ex As Exception
            ' Any exception ends the fill early. Slots written before the failure keep their
            ' values, and the rest keep the defaults.
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.Errors, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        End Try
    End Sub

End Class
