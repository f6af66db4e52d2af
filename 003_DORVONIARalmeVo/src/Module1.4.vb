Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports B310CTRL.clsB310Loop
Imports QUAVOVEXLogType = B310CTRL.clsQUAVOVEXEventLogger.LogType
Imports QUAVOVEXLogTargets = B310CTRL.clsQUAVOVEXEventLogger.LogTargets

Partial Module Module1

    'this module makes changes to the loops CONSTANTS, and setup datebase
    '    records so they go to the MAIN+GAS+ECHEMICAL databases
    Public Sub ChangeLpEnableCalibration(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        ' The flag is normalized only when hardware is present: any positive value becomes 1, and
        ' zero or a negative value becomes 0, so 5 is stored as 1. Without hardware the raw
        ' integer goes to the database unchanged, so 5 would be saved as 5.
        Try
            Dim strDBValueName, sValue As String

            strDBValueName = "EnableCalibration"
            If bHasHdw Then
                If iValue > 0 Then
                    goLoops(iUnit, iLoop).EnableCalibration = True
                    iValue = 1
                Else
                    goLoops(iUnit, iLoop).EnableCalibration = False
                    iValue = 0
                End If
            End If
            SaveDBValue(iUnit, iLoop, strDBValueName, iValue, True)

        Catch ex As Exception
            ' Every handler in this module shows the message and stack trace, writes to the log
            ' file when a logger exists, and then swallows the exception. Callers therefore get no
            ' signal that the hardware write or the save failed.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgLpEnableCalib")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The loop object receives the gain narrowed to Single, while the database gets the full
    ''' Double passed in, so the two can differ in the last digits. The save runs whether or not
    ''' hardware is present.
    ''' </summary>
    Public Sub ChangePGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDBValueName As String

        strDBValueName = "PGain"
        Try
            If bHasHdw Then goLoops(iUnit, iLoop).PGain = CSng(fValue)
            SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgPGain")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as ChangePGain for the integral gain: the hardware write happens only when
    ''' hardware is present, and the database save always runs.
    ''' </summary>
    Public Sub ChangeIGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDBValueName As String

        strDBValueName = "IGain"
        Try
            If bHasHdw Then goLoops(iUnit, iLoop).IGain = CSng(fValue)
            SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgIGain")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as ChangePGain for the derivative gain, with no range check on the value.
    ''' </summary>
    Public Sub ChangeDGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDBValueName As String

        strDBValueName = "DGain"
        Try
            If bHasHdw Then goLoops(iUnit, iLoop).DGain = CSng(fValue)
            SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgDGain")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Clamps a requested setpoint low limit into the range allowed for the loop's type.
    ''' Everything, including the database save, sits inside the hardware check, so with no hardware
    ''' nothing is written or saved.
    ''' </summary>
    Public Sub ChangeSetLowLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim iLoopType, iUnitType, iMagneticDrive As Integer
        Dim fSpHi As Double
        Dim strDBValueName As String
        Dim strControlMode As String

        strDBValueName = "SetpointLowLimit"
        Try
            If bHasHdw Then
                ' LoopType is read as an integer, and several types are then folded onto another
                ' type's rules. The value -1 marks types that get no floor at all.
                iLoopType = CInt(goLoops(iUnit, iLoop).LoopType)
                iUnitType = UnitIni(iUnit).UnitType
                iMagneticDrive = UnitIni(iUnit).MagneticDrive
                strControlMode = UnitIni(iUnit).ControlMode

                If iLoopType = 10 Then iLoopType = 5 '*** treat TQ = press
                If iLoopType = 12 Then iLoopType = -1 '*** cyc & dcyc same as volume
                ' Type 11 depends on its input: only a 4-20 mA input shares type 5's rules. Any
                ' other input becomes -1 and is left without a floor at the bottom.
                If iLoopType = 11 Then
                    If goLoops(iUnit, iLoop).InputType <> InType.intype_input4_20ma Then
                        iLoopType = -1 '*** stpbystep pump volume
                    Else : iLoopType = 5 '*** scale like WeightPressure
                    End If
                End If
                If iLoopType = 15 Then iLoopType = 3 '*** pH like pH
                If iLoopType = 16 Then iLoopType = 4 '*** rH like rH

                ' The value is first capped at the loop's current high limit; for example, a
                ' request of 50 with a high limit of 40 becomes 40 before the type floors below
                ' are checked.
                fSpHi = goLoops(iUnit, iLoop).SPHighLimit
                If fValue > (fSpHi) Then fValue = fSpHi

                ' For type 0, unit type 2 has a floor of 5 and every other unit type a floor of 0,
                ' so a request of 3 on unit type 2 is stored as 5.
                If iLoopType = 0 Then
                    If iUnitType = 2 Then
                        If fValue < 5.0# Then fValue = 5.0#
                    Else
                        If fValue < 0.0# Then fValue = 0.0#
                    End If
                ElseIf iLoopType = 1 Then
                    ' For type 1 on unit type 2, the rule depends on the control mode string,
                    ' which must equal "Fermentation" exactly, case included. In that mode the
                    ' floor is 100, otherwise 25, so 60 becomes 100 in fermentation mode but stays
                    ' 60 in any other mode.
                    If iUnitType = 2 Then
                        If strControlMode = "Fermentation" Then
                            If fValue < 100.0# Then fValue = 100.0#
                        Else
                            If fValue < 25.0# Then fValue = 25.0#
                        End If
                    Else
                        If fValue < 0.0# Then fValue = 0.0#
                    End If
                ElseIf iLoopType = 14 Then
                    ' Type 14 is the only type that may go negative, down to -1200.
                    If fValue < -1200.0# Then fValue = -1200.0#
                Else
                    ' All remaining types are floored at 0, except the types folded to -1 above,
                    ' which keep whatever value came out of the high-limit cap.
                    If iLoopType <> -1 Then
                        If fValue < 0.0# Then
                            fValue = 0.0#
                        End If
                    End If
                End If

                ' The hardware receives a Single while the database keeps the Double.
                goLoops(iUnit, iLoop).SPLowLimit = CSng(fValue)
                SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgSetLowLimit")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ChangeSetLowLimit for the upper bound: the value is first raised to the current low
    ''' limit, then the type's ceiling is applied. The whole routine, save included, is skipped when
    ''' there is no hardware.
    ''' </summary>
    Public Sub ChangeSetHighLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim iLoopType, iUnitType, iMagneticDrive As Integer
        Dim fSpLo, fOnModeScale As Double
        Dim strDBValueName As String
        Dim strControlMode As String

        strDBValueName = "SetpointHighLimit"
        Try
            If bHasHdw Then
                iUnitType = UnitIni(iUnit).UnitType
                iMagneticDrive = UnitIni(iUnit).MagneticDrive
                strControlMode = UnitIni(iUnit).ControlMode
                iLoopType = CInt(goLoops(iUnit, iLoop).LoopType)

                If iLoopType = 10 Then iLoopType = 5 '*** treat TQ = press
                If iLoopType = 12 Then iLoopType = -1 '*** cyc & dcyc same as volume
                If iLoopType = 11 Then
                    If goLoops(iUnit, iLoop).InputType <> InType.intype_input4_20ma Then
                        iLoopType = -1 '*** stpbystep pump volume
                    Else : iLoopType = 5 '*** scale like WeightPressure
                    End If
                End If
                ' Unlike the low-limit routine, type 7 is folded to -1 here, so its high limit
                ' gets no ceiling while its low limit is still floored at 0.
                If iLoopType = 7 Then iLoopType = -1 '*** ODsensor now linear don't limit .1V to 5V
                If iLoopType = 15 Then iLoopType = 3 '*** pH like pH
                If iLoopType = 16 Then iLoopType = 4 '*** rH like rH

                fSpLo = goLoops(iUnit, iLoop).SPLowLimit
                ' Raising to the low limit comes first and the type ceilings come after. For
                ' example, a request of 16 on a type 3 loop with a low limit of 2 ends as 14.
                If fValue < (fSpLo) Then fValue = fSpLo

                ' Type 6 has no fixed ceiling; it is capped by the loop's own OnModeScale, so the
                ' allowed limit follows that scale.
                If iLoopType = 6 Then
                    fOnModeScale = goLoops(iUnit, iLoop).OnModeScale
                    If fValue > fOnModeScale Then fValue = fOnModeScale
                ElseIf iLoopType = 1 Then
                    ' Type 1 ceilings depend on unit type, control mode, vessel size and drive. On
                    ' unit type 2 in "Fermentation" mode, VesselSize 0 caps at 900 and any other
                    ' size at 700. Outside that mode, a MagneticDrive of 0 caps at 200 and any
                    ' other value at 130. Other unit types cap at 1200.
                    If iUnitType = 2 Then
                        If strControlMode = "Fermentation" Then
                            If UnitIni(iUnit).VesselSize = 0 Then
                                If fValue > 900.0# Then fValue = 900.0# '*** 150,300,500,900
                            Else
                                If fValue > 700.0# Then fValue = 700.0# '*** 350 & 700
                            End If
                        Else
                            If iMagneticDrive = 0 Then
                                If fValue > 200.0# Then fValue = 200.0#
                            Else
                                If fValue > 130.0# Then fValue = 130.0#
                            End If
                        End If
                    Else
                        If fValue > 1200.0# Then fValue = 1200.0#
                    End If
                ElseIf iLoopType = 0 Then
                    If iUnitType = 2 Then
                        If fValue > 80.0# Then fValue = 80.0#
                    Else
                        If fValue > 90.0# Then fValue = 90.0#
                    End If
                ElseIf iLoopType = 3 Then
                    '*** pH
                    If fValue > 14.0# Then fValue = 14.0#
                ElseIf iLoopType = 4 Then
                    '*** rH
                    If fValue > 200.0# Then fValue = 200.0#
                ElseIf iLoopType = 14 Then
                    '*** torq
                    If fValue > 1200.0# Then fValue = 1200.0#
                ElseIf iLoopType = 18 Then
                    '*** flow  35
                    If fValue > 35 Then fValue = 35
                ElseIf iLoopType = 17 Then
                    '*** od2 instead of flow
                    If UnitIni(iUnit).VesselSize = 0 Then
                        ' Only vessel sizes 0 and 1 have a ceiling for type 17; any other size
                        ' leaves the value uncapped.
                        If fValue > 19.5 Then fValue = 19.5
                    ElseIf UnitIni(iUnit).VesselSize = 1 Then
                        If fValue > 40 Then fValue = 40
                    End If
                Else
                    ' Every type not handled above is capped at 100, except the -1 group, which
                    ' keeps the value as raised to the low limit.
                    If iLoopType <> -1 Then
                        If fValue > 100.0# Then fValue = 100.0#
                    End If
                End If

                goLoops(iUnit, iLoop).SPHighLimit = CSng(fValue)
                SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgSetHighLimit")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the display high limit at or above the display low limit. With no hardware the low
    ''' limit is never read and stays 0, so the value is only raised to 0; for example, a request of
    ''' -5 is saved as 0. The save runs in both cases.
    ''' </summary>
    Public Sub ChangeDspHighLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim fltLo As Double
        Dim strDBValueName As String

        strDBValueName = "DisplayHighLimit"
        Try
            '*** following assumes both ASPx & ZB Control Boards same 1/2002
            If bHasHdw Then fltLo = goLoops(iUnit, iLoop).DisplayLowLimit
            If fValue < fltLo Then fValue = fltLo
            If bHasHdw Then goLoops(iUnit, iLoop).DisplayHighLimit = fValue
            SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-chgDspHighLimit")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ChangeDspHighLimit by keeping the low limit at or below the high limit. With no
    ''' hardware the high limit stays 0, so any positive request, such as 10, is saved as 0.
    ''' </summary>
    Public Sub ChangeDspLowLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim fltHi As Double
        Dim strDBValueName As String

        strDBValueName = "DisplayLowLimit"
        Try
            '*** following assumes both ASPx & ZB Control Boards same 1/2002
            If bHasHdw Then fltHi = goLoops(iUnit, iLoop).DisplayHighLimit
            If fValue > fltHi Then fValue = fltHi
            If bHasHdw Then goLoops(iUnit, iLoop).DisplayLowLimit = fValue
            SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgDspLowLimit")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the gains: the hardware gets a Single only when present, and the database
    ''' always gets the Double.
    ''' </summary>
    Public Sub ChangeNormConst(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDBValueName As String

        strDBValueName = "NormConst"
        Try
            If bHasHdw Then goLoops(iUnit, iLoop).NormConst = CSng(fValue)
            SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgNormConst")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' There is no range check, so any value, including zero or a negative one, reaches both the
    ''' loop and the database.
    ''' </summary>
    Public Sub ChangeFilterBand(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDBValueName As String

        strDBValueName = "FilterBand"
        Try
            If bHasHdw Then goLoops(iUnit, iLoop).FilterBand = CSng(fValue)
            SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgFilterBand")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same unchecked pattern as ChangeFilterBand, for the filter gain.
    ''' </summary>
    Public Sub ChangeFilterGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDBValueName As String

        strDBValueName = "FilterGain"
        Try
            If bHasHdw Then goLoops(iUnit, iLoop).FilterGain = CSng(fValue)
            SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgFilterGain")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' A PWM period change on a type 5 or type 13 loop is spread to every loop of the same type on
    ''' the unit, scanning indices 0 to 31, so the loop array must hold at least 32 loops per unit.
    ''' A loop of any other type changes alone.
    ''' </summary>
    Public Sub ChangePWMPeriod(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim iLpCount As Integer
        Dim strDBValueName As String

        strDBValueName = "PWMPeriod"
        Try
            ' CInt rounds to the nearest integer, with halves going to the even neighbour, so 2.5
            ' gives 2 on the loop while the database receives 2.5 unchanged.
            If bHasHdw Then goLoops(iUnit, iLoop).PWMPeriod = CInt(fValue)

            ' This type check, and the loop writes inside it, run even when there is no hardware.
            ' The selected loop is also written a second time by the scan, since it matches its
            ' own type.
            If goLoops(iUnit, iLoop).LoopType = 5 Then
                For iLpCount = 0 To 31
                    If goLoops(iUnit, iLpCount).LoopType = 5 Then
                        goLoops(iUnit, iLpCount).PWMPeriod = CInt(fValue)
                        SaveDBValue(iUnit, iLpCount, strDBValueName, fValue, True)
                    End If
                Next iLpCount
            ElseIf goLoops(iUnit, iLoop).LoopType = 13 Then
                For iLpCount = 0 To 31
                    If goLoops(iUnit, iLpCount).LoopType = 13 Then
                        goLoops(iUnit, iLpCount).PWMPeriod = CInt(fValue)
                        SaveDBValue(iUnit, iLpCount, strDBValueName, fValue, True)
                    End If
                Next iLpCount
            Else
                ' For other types only this loop's record is saved; its hardware value was already
                ' set above.
                SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgPwmPeriod")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Probe sensitivity is stored on the controller's temperature-input module rather than on the
    ''' loop object. The loop number is offset by 32 for both the probe index and the database
    ''' record, so a caller passing 33 updates probe 1 and record 1.
    ''' </summary>
    Public Sub ChangeSensitivity(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDBValueName As String
        Dim bOk As Boolean

        strDBValueName = "Sensitivity"
        Try
            If bHasHdw Then
                With objController(iUnit)
                    Dim forModule As B310CTRL.clsB310HdwModule = (.HdwModules(B310CTRL.clsB310Loop.InModule.module_temp))
                    ' If the controller has no module of that kind, the hardware write is skipped,
                    ' but the value is still saved below.
                    If forModule IsNot Nothing Then forModule.ProbeSensitivity(iLoop - 32) = CSng(fValue)
                End With
            End If
            SaveDBValue(iUnit, iLoop - 32, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgSensitivity")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    Public Sub ChangeDecimalPlaces(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Dim strDBValueName As String

        strDBValueName = "DecimalPlaces"
        Try
            ' The hardware gets the count only when present, but the database save and the format
            ' table update below always run.
            If bHasHdw Then goLoops(iUnit, iLoop).DecimalPlaces = iValue
            SaveDBValue(iUnit, iLoop, strDBValueName, iValue, True)
            ' The in-memory format table is updated after the save, so if SaveDBValue throws, this
            ' line is skipped and the table keeps the old count.
            gLoopFormat(iUnit, iLoop) = iValue

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgDecimalPlaces")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, iValue is a Double. Only exactly 1.0 turns the 0-20 mA setting on; any
    ''' other value, such as 1.5 or 2, turns it off, while the database stores the raw number.
    ''' </summary>
    Public Sub ChangemAmp0To20(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Double)
        Dim strDBValueName As String

        strDBValueName = "mAmp0To20"
        Try
            If bHasHdw Then
                If iValue = 1.0# Then
                    goLoops(iUnit, iLoop).mAmp0To20 = True
                Else
                    goLoops(iUnit, iLoop).mAmp0To20 = False
                End If
            End If
            SaveDBValue(iUnit, iLoop, strDBValueName, iValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgMAmp0to20")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same unchecked pattern as the filter settings: the loop gets a Single when hardware is
    ''' present, and the database always gets the Double.
    ''' </summary>
    Public Sub ChangeDeadBand(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Dim strDBValueName As String

        strDBValueName = "Deadband"
        Try
            If bHasHdw Then goLoops(iUnit, iLoop).DeadBand = CSng(fValue)
            SaveDBValue(iUnit, iLoop, strDBValueName, fValue, True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgDeadBand")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

    '*** this routine used to change control board calibration
    Public Sub ChangeZeroCalib(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Single)
        ' Zeroes a loop's input at the given value and stores the three values the loop derives
        ' from it. Loop 0 is refused by throwing, which lands in the handler below, so the user
        ' sees the message and nothing is saved.
        Dim iInputMod, iInputDev As Integer
        Dim strLoopName, s As String

        ' The index order is shared with dvalue: 0 is span gain, 1 is input offset and 2 is zero
        ' standard. The TMFC block below relies on the same order.
        Dim strDBValueName(3) As String
        strDBValueName(0) = "CalSpanGain"
        strDBValueName(1) = "InputOffset"
        strDBValueName(2) = "ZeroStandard"

        Try
            Dim dvalue(3) As Double

            If iLoop = 0 Then
                Throw New Exception("Attemp to calibrate Agit Loop")
            End If

            If bHasHdw Then
                strLoopName = goLoops(iUnit, iLoop).LpName
                ' SetZero must run first, because the three values read next are whatever the loop
                ' holds after it; none of them is computed here.
                goLoops(iUnit, iLoop).SetZero(fValue)
                dvalue(0) = goLoops(iUnit, iLoop).CalSpanGain
                dvalue(1) = goLoops(iUnit, iLoop).InputOffset
                dvalue(2) = goLoops(iUnit, iLoop).ZeroStandard

                ' Only the last of the three saves passes True as the final argument; the first
                ' two pass False.
                SaveDBValue(iUnit, iLoop, strDBValueName(0), dvalue(0), False)
                SaveDBValue(iUnit, iLoop, strDBValueName(1), dvalue(1), False)
                SaveDBValue(iUnit, iLoop, strDBValueName(2), dvalue(2), True)

                ' The same values are also written as calibration records keyed by the loop's
                ' name, rather than by loop index as SaveDBValue uses.
                SaveCalibrationValue(iUnit, strLoopName, strDBValueName(0), dvalue(0))
                SaveCalibrationValue(iUnit, strLoopName, strDBValueName(1), dvalue(1))
                SaveCalibrationValue(iUnit, strLoopName, strDBValueName(2), dvalue(2))
            End If

            '*** If loop is TMFC then change controller.ini(true controller board settings)
            iInputMod = goLoops(iUnit, iLoop).InputModule
            ' This block sits outside the hardware check, so the loop's input module and device
            ' are always read. With no hardware, the three dvalue entries are still 0, so nothing
            ' is written below.
            iInputDev = goLoops(iUnit, iLoop).InputDevice
            ' Only input devices 3 to 7 on the p_mfc module qualify, and they map to slots 0 to 4.
            ' Slot 0 is named "Ovl" and the others by number, so device 5 becomes slot 2 with keys
            ' TMFC2Offset, TMFC2ZeroStd and TMFC2CalGain.
            If bHasHdw And iInputMod = B310CTRL.clsB310Loop.InModule.module_p_mfc And iInputDev > 2 And iInputDev < 8 Then
                'tmfc device 3,4,5,6,7
                iInputDev = iInputDev - 3
                If iInputDev = 0 Then
                    s = "Ovl"
                Else
                    s = CStr(iInputDev)
                End If
                ' Each value goes to the controller settings file and to the in-memory UnitIni
                ' copy so the two agree. The offset is held there as an integer, so CInt turns
                ' 12.5 into 12.
                SaveControlIniValue(iUnit, "TMFC" + s + "Offset", CStr(dvalue(1)))
                UnitIni(iUnit).TMFCOffset(iInputDev) = CInt(dvalue(1))
                SaveControlIniValue(iUnit, "TMFC" + s + "ZeroStd", CStr(dvalue(2)))
                UnitIni(iUnit).TMFCZeroStd(iInputDev) = CSng(dvalue(2))
                SaveControlIniValue(iUnit, "TMFC" + s + "CalGain", CStr(dvalue(0)))
                UnitIni(iUnit).TMFCCalGain(iInputDev) = CSng(dvalue(0))

                'save in database
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" + s + "Offset", CStr(dvalue(1)))
                ' These records use the fixed loop name "CONTROLLER" and pass the values as
                ' strings, unlike the per-loop records above, which pass Doubles.
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" + s + "ZeroStd", CStr(dvalue(2)))
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" + s + "CalGain", CStr(dvalue(0)))
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgZeroCalib")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(QUAVOVEXLogType.ERR, QUAVOVEXLogTargets.FILE, ex.Message + ex.StackTrace)
        Finally
        End Try
    End Sub

End Module
