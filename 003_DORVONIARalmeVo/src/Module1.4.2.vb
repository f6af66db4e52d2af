' Applies operator changes to the settings and calibration of one control loop, where a loop is
' addressed by a unit index and a loop index into goLoops. Most setters follow one path: when
' bHasHdw is set, they write the value to the live loop object, then persist it with SaveDBValue
' under a fixed column name. The setpoint-limit setters clamp the value first, using the loop
' type, the unit's control mode and its vessel size. The calibration routines let the loop object
' compute its new calibration values and save them to the database and a calibration record; loops
' that feed a TMFC channel are also copied into the unit's control ini values and the UnitIni
' arrays. Every routine catches its own exceptions, shows them in a message box and logs them when
' EvLogger exists, so callers never see a failure.
Option Strict Off
Option Explicit On

Imports B310CTRL
Imports B310CTRL.clsB310General
Imports B310CTRL.clsB310Static
Imports B310CTRL.clsB310Loop
Imports B310CTRL.clsB310Controller
Imports B310CTRL.clsB310Graph
Imports B310CTRL.clsB310Binary

Partial Module Module1

    ''' <summary>
    ''' Holds the value of the Win32 token access right that allows privileges to be enabled or
    ''' disabled.
    ''' </summary>
    Public Const TOKEN_ADJUST_PRIVILEGES As Integer = 32

#Region "SETTINGS CHANGE FUNCTIONS"
    ''' <summary>
    ''' The live loop is updated only when hardware is present, but the database value is written in
    ''' both cases, so settings can still be edited offline.
    ''' </summary>
    Public Sub ChangeIGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "IGain"
        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).IGain = fValue
            End If
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)

        Catch ex As Exception
            ' The caption names the routine so the failing setter can be found. The exception is
            ' swallowed here, so the caller carries on as if the change had worked.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgIGain")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    Public Sub ChangeDGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "DGain"
        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).DGain = fValue
            End If
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgPGain")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Clamps the requested low setpoint limit and applies it. The whole routine runs only with
    ''' hardware present, so nothing is saved offline. The ElseIf chain means the type-specific
    ''' minimum is checked only when the value is not above the current high limit.
    ''' </summary>
    Public Sub ChangeSetLowLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "SetpointLowLimit"
        Dim fCheckValue As Double
        Dim fAvgCurrent As Double
        Dim ctlmode As String
        Dim loopType As Integer
        Try
            If bHasHdw Then

                'check limits
                loopType = CInt(goLoops(iUnit, iLoop).LoopType)
                ctlmode = UnitIni(iUnit).ControlMode

                ' A value above SPHighLimit is pulled down to it. For example, with a high limit
                ' of 37 a request of 40 becomes 37, and the type minimum is skipped.
                fCheckValue = goLoops(iUnit, iLoop).SPHighLimit
                If fValue > fCheckValue Then
                    fValue = fCheckValue
                ElseIf loopType = LpType.TEMP Then
                    ' Temperature loops have a minimum of 4. A request of 2 with a high limit of
                    ' 37 is raised to 4.
                    If fValue < 4 Then fValue = 4
                ElseIf loopType = LpType.DO_ Then
                    ' For DO loops the floor depends on the unit's control mode: 50 in
                    ' "Fermentation" mode, 25 otherwise.
                    If ctlmode = "Fermentation" Then
                        ' POST-R4.04: default DO Set LOW to MIN limit of 50%
                        If fValue < 50 Then fValue = 50
                    Else
                        ' Set default DO Set LOW to MIN limit of 25% [PRE-R4.04]
                        If fValue < 25 Then fValue = 25
                    End If
                ElseIf loopType = LpType.PH Then
                    ' Set pH Set LOW to MIN limit of 2
                    If fValue < 2 Then fValue = 2
                ElseIf loopType = LpType.PRESSURE Then
                    ' Set PRESSURE Set LOW to MIN limit of 0
                    If fValue < 0 Then fValue = 0
                ElseIf loopType = LpType.LEVEL Then
                    ' Set LEVEL Set LOW to MIN limit of 0
                    If fValue < 0 Then fValue = 0
                End If

                ' The loop object holds the limit as a Single, while the database receives the
                ' full Double text of the clamped value. Loop types not named above get only the
                ' high-limit clamp.
                goLoops(iUnit, iLoop).SPLowLimit = CSng(fValue)
                SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgSetLowLimit")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    'all parameters in same units (rpm,%,sccm)
    Public Sub ChangeSetHighLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "SetpointHighLimit"
        Dim fCheckValue As Double
        Dim fLimitValue As Double
        Dim fCurrGain As Double
        Dim isize As Integer
        Dim ctlmode As String
        Dim loopType As Integer
        Try
            If bHasHdw Then
                'check limits
                ctlmode = UnitIni(iUnit).ControlMode
                loopType = CInt(goLoops(iUnit, iLoop).LoopType)

                fCheckValue = goLoops(iUnit, iLoop).SPLowLimit
                If fValue < fCheckValue Then
                    fValue = fCheckValue
                ElseIf loopType = LpType.LEVEL Then
                    fLimitValue = goLoops(iUnit, iLoop).OnModeScale
                    If fValue > fLimitValue Then fValue = fLimitValue
                ElseIf loopType = LpType.DO_ Then
                    ' DO ceilings depend on control mode: 1200 in "Fermentation" mode, 400
                    ' otherwise. A request of 600 outside fermentation is saved as 400.
                    If ctlmode = "Fermentation" Then
                        If fValue > 1200 Then fValue = 1200
                    Else
                        If fValue > 400 Then fValue = 400
                    End If
                ElseIf loopType = LpType.TEMP Then
                    ' The temperature ceiling depends on the unit's VesselSize: 65 when it equals
                    ' 3, 70 for any other size.
                    isize = UnitIni(iUnit).VesselSize
                    If isize = 3 Then
                        If fValue > 65 Then fValue = 65
                    Else
                        If fValue > 70 Then fValue = 70
                    End If
                ElseIf loopType = LpType.PH Then
                    If fValue > 14 Then fValue = 14
                ElseIf loopType = LpType.PRESSURE Then
                    If fValue > 100 Then fValue = 100
                Else
                    ' Any loop type not listed above, like pressure, is capped at 100.
                    If fValue > 100 Then fValue = 100

                End If
                goLoops(iUnit, iLoop).SPHighLimit = CSng(fValue)
                SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgSetHighLimit")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the display high limit at or above the display low limit. Without hardware,
    ''' fCheckValue keeps its default of 0, so a request of -5 is saved as 0.
    ''' </summary>
    Public Sub ChangeDspHighLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "DisplayHighLimit"
        Dim fCheckValue As Double
        Try
            If bHasHdw Then fCheckValue = goLoops(iUnit, iLoop).DisplayLowLimit
            If fValue < fCheckValue Then fValue = fCheckValue  'cannot set LOlimit above HIlimit
            If bHasHdw Then goLoops(iUnit, iLoop).DisplayHighLimit = fValue
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-chgDspHighLimit")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ChangeDspHighLimit. Without hardware, fCheckValue stays 0, so any positive request,
    ''' such as 20, is clamped and saved as 0.
    ''' </summary>
    Public Sub ChangeDspLowLimit(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "DisplayLowLimit"
        Dim fCheckValue As Double
        Try
            If bHasHdw Then fCheckValue = goLoops(iUnit, iLoop).DisplayHighLimit
            If fValue > fCheckValue Then fValue = fCheckValue
            If bHasHdw Then goLoops(iUnit, iLoop).DisplayLowLimit = fValue
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgDspLowLimit")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Writes the normalisation constant to the live loop when hardware is present and always saves
    ''' it to the database.
    ''' </summary>
    Public Sub ChangeNormConst(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "NormConst"

        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).NormConst = fValue
            End If
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgNormConst")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' The filter band is narrowed to Single on the loop object, but the database gets the Double
    ''' text of the value.
    ''' </summary>
    Public Sub ChangeFilterBand(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "FilterBand"

        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).FilterBand = CSng(fValue)
            End If
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgFilterBand")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as ChangeFilterBand, with the gain narrowed to Single on the loop.
    ''' </summary>
    Public Sub ChangeFilterGain(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "FilterGain"

        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).FilterGain = CSng(fValue)
            End If
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgFilterGain")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sets the PWM period of a loop. Gas-mix and foam loops share one period across the unit, so
    ''' changing one of them changes every loop of that type. goLoops is read even without hardware,
    ''' so the array must be filled before this is called.
    ''' </summary>
    Public Sub ChangePWMPeriod(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "PWMPeriod"
        Dim i As Integer
        Try
            If bHasHdw Then
                ' CInt rounds to the nearest even integer on a tie, so 10.5 becomes 10 and 11.5
                ' becomes 12 on the loop. The database still gets "10.5".
                goLoops(iUnit, iLoop).PWMPeriod = CInt(fValue)
            End If
            If goLoops(iUnit, iLoop).LoopType = LpType.GASMIX Then
                ' Walks loop indices 0 to 15 of the unit and rewrites the period in memory and in
                ' the database for every gas-mix loop, including the requested one.
                For i = 0 To 15
                    If goLoops(iUnit, i).LoopType = LpType.GASMIX Then
                        goLoops(iUnit, i).PWMPeriod = CInt(fValue)
                        SaveDBValue(iUnit, i, COLUMN, CStr(fValue), True)
                    End If
                Next
            ElseIf goLoops(iUnit, iLoop).LoopType = LpType.FOAM Then
                For i = 0 To 15
                    If goLoops(iUnit, i).LoopType = LpType.FOAM Then
                        goLoops(iUnit, i).PWMPeriod = CInt(fValue)
                        SaveDBValue(iUnit, i, COLUMN, CStr(fValue), True)
                    End If
                Next
            Else
                ' Any other loop type changes only the requested loop's database row.
                SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgPwmPeriod")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sets the probe sensitivity on the unit's B356 module. The module's probe index and the
    ''' database loop index are both iLoop minus 3; for example, iLoop 5 writes probe 2 and database
    ''' row 2.
    ''' </summary>
    Public Sub ChangeSensitivity(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "Sensitivity"
        Dim oController As clsB310Controller
        Dim cDaughterBoard As clsB310HdwModule
        Try
            If bHasHdw Then
                oController = objController(iUnit)
                cDaughterBoard = oController.HdwModules(HdwType.B356)
                ' When the controller has no B356 module, the hardware write is skipped, but the
                ' value is still saved.
                If Not cDaughterBoard Is Nothing Then cDaughterBoard.ProbeSensitivity(iLoop - 3) = CSng(fValue)
            End If
            SaveDBValue(iUnit, iLoop - 3, COLUMN, CStr(fValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgSensitivity")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Besides the loop and the database, the unit's entry in gLoopFormat is refreshed. It is
    ''' written after the save, so if SaveDBValue throws, the cached format keeps its old value.
    ''' </summary>
    Public Sub ChangeDecimalPlaces(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Integer)
        Const COLUMN As String = "DecimalPlaces"
        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).DecimalPlaces = iValue
            End If
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(iValue), True)
            gLoopFormat(iUnit, iLoop) = iValue
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgDecimalPlaces")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Only a value of exactly 1 turns 0-20 mA mode on; 0, 2 or 0.5 all turn it off. The raw value
    ''' text is stored either way.
    ''' </summary>
    Public Sub ChangemAmp0To20(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As Double)
        Const COLUMN As String = "mAmp0To20"
        Try
            If bHasHdw Then
                If iValue = 1 Then
                    goLoops(iUnit, iLoop).mAmp0To20 = True
                Else
                    goLoops(iUnit, iLoop).mAmp0To20 = False
                End If
            End If
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(iValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgMAmp0to20")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Stores the dead band as a Single on the live loop and as Double text in the database.
    ''' </summary>
    Public Sub ChangeDeadBand(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "Deadband"
        Try

            If bHasHdw Then
                goLoops(iUnit, iLoop).DeadBand = CSng(fValue)
            End If
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgDeadBand")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

#End Region

#Region "CALIBRATION CHANGE FUNCTIONS"
    ''' <summary>
    ''' Performs a zero calibration. The loop object computes new span gain, input offset and zero
    ''' standard from fValue, and those values are then saved in several places. Loop 0 is refused
    ''' by throwing into this routine's own handler, so the caller gets a message box rather than an
    ''' exception.
    ''' </summary>
    Public Sub ChangeZeroCalib(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Single)
        Dim fCalPoint() As Double
        Dim sCalValue(3) As String
        Dim sDevice As String
        Dim LoopDevice As Integer
        Dim [Module] As Integer
        Dim bIsTMFC As Boolean
        Dim sTMFCChar As String
        sCalValue(0) = "CalSpanGain"
        sCalValue(1) = "InputOffset"
        sCalValue(2) = "ZeroStandard"
        Try
            ' Gives four slots, of which indices 0 to 2 carry span gain, input offset and zero
            ' standard, in the same order as the names in sCalValue.
            ReDim fCalPoint(3)
            If iLoop = 0 Then Throw New Exception("Attemp to calibrate Agit Loop")
            If bHasHdw Then
                sDevice = goLoops(iUnit, iLoop).LpName
                ' SetZero must run before the three reads, because the reads return the values it
                ' has just recomputed.
                goLoops(iUnit, iLoop).SetZero(fValue)
                fCalPoint(0) = goLoops(iUnit, iLoop).CalSpanGain
                fCalPoint(1) = goLoops(iUnit, iLoop).InputOffset
                fCalPoint(2) = goLoops(iUnit, iLoop).ZeroStandard
                ' Only the third database write passes True as the last argument; the first two
                ' pass False.
                SaveDBValue(iUnit, iLoop, sCalValue(0), CStr(fCalPoint(0)), False)
                SaveDBValue(iUnit, iLoop, sCalValue(1), CStr(fCalPoint(1)), False)
                SaveDBValue(iUnit, iLoop, sCalValue(2), CStr(fCalPoint(2)), True)
                ' Also writes a calibration record keyed by the loop's LpName for each of the
                ' three values.
                SaveCalibrationValue(iUnit, sDevice, sCalValue(0), CStr(fCalPoint(0)))
                SaveCalibrationValue(iUnit, sDevice, sCalValue(1), CStr(fCalPoint(1)))
                SaveCalibrationValue(iUnit, sDevice, sCalValue(2), CStr(fCalPoint(2)))
            End If
            'Begin TMFC CHANGES
            bIsTMFC = False
            ' The TMFC check reads the loop's input wiring even without hardware, but the results
            ' are used only when hardware is present.
            [Module] = goLoops(iUnit, iLoop).InputModule
            LoopDevice = goLoops(iUnit, iLoop).InputDevice
            ' A B356 input on device 3 to 7 is a TMFC channel. The device is shifted down by
            ' HdwChn.Ch03, and the shifted channel Ch00 is named "Ovl", giving keys such as
            ' "TMFCOvlOffset". Other channels use their number.
            If [Module] = HdwType.B356 And LoopDevice > 2 And LoopDevice < 8 Then
                LoopDevice = LoopDevice - HdwChn.Ch03
                If LoopDevice = HdwChn.Ch00 Then
                    sTMFCChar = "Ovl"
                Else
                    sTMFCChar = CStr(LoopDevice)
                End If
                bIsTMFC = True
            End If
            If [Module] >= HdwType.TMFC1 And [Module] <= HdwType.TMFC4 And LoopDevice = HdwChn.Ch00 Then 'Module changes from an A150THERMO into a Table entry  whose Value - 7 is TMFCn equivalency
                sTMFCChar = CStr([Module] - 7)
                LoopDevice = [Module] - 7
                bIsTMFC = True
            End If
            ' fCalPoint is filled only inside the hardware block above, so this copy is guarded by
            ' bHasHdw too.
            If bIsTMFC And bHasHdw Then
                SaveControlIniValue(iUnit, "TMFC" & sTMFCChar & "Offset", CStr(fCalPoint(1)))
                ' The UnitIni offset is rounded to an integer while the ini text keeps the full
                ' value. An offset of 12.6 is saved as "12.6" but held as 13.
                UnitIni(iUnit).TMFCOffset(LoopDevice) = CInt(fCalPoint(1))
                SaveControlIniValue(iUnit, "TMFC" & sTMFCChar & "ZeroStd", CStr(fCalPoint(2)))
                UnitIni(iUnit).TMFCZeroStd(LoopDevice) = CSng(fCalPoint(2))
                SaveControlIniValue(iUnit, "TMFC" & sTMFCChar & "CalGain", CStr(fCalPoint(0)))
                UnitIni(iUnit).TMFCCalGain(LoopDevice) = CSng(fCalPoint(0))
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" & sTMFCChar & "Offset", CStr(fCalPoint(1)))
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" & sTMFCChar & "ZeroStd", CStr(fCalPoint(2)))
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" & sTMFCChar & "CalGain", CStr(fCalPoint(0)))
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgZeroCalib")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Performs a span calibration with the same save sequence as ChangeZeroCalib, except that it
    ''' runs SetSpan. Loop 0 is refused through the local handler.
    ''' </summary>
    Public Sub ChangeSpanCalib(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Single)
        Dim fCalPoint() As Double
        Dim sCalValue(3) As String
        Dim sTMFCChar As String
        sCalValue(0) = "CalSpanGain"
        sCalValue(1) = "InputOffset"
        sCalValue(2) = "ZeroStandard"
        Dim sDevice As String
        Try
            ReDim fCalPoint(3)
            If iLoop = 0 Then Throw New Exception("Attemp to calibrate Agit Loop")
            ' Despite the indentation below, every save and the whole TMFC step sit inside this
            ' If, which ends just before Catch. Without hardware, this routine changes nothing.
            If bHasHdw Then
                sDevice = goLoops(iUnit, iLoop).LpName
                goLoops(iUnit, iLoop).SetSpan(fValue)
                fCalPoint(0) = goLoops(iUnit, iLoop).CalSpanGain
                fCalPoint(1) = goLoops(iUnit, iLoop).InputOffset
                fCalPoint(2) = goLoops(iUnit, iLoop).ZeroStandard
            SaveDBValue(iUnit, iLoop, sCalValue(0), CStr(fCalPoint(0)), False)
            SaveDBValue(iUnit, iLoop, sCalValue(1), CStr(fCalPoint(1)), False)
            SaveDBValue(iUnit, iLoop, sCalValue(2), CStr(fCalPoint(2)), True)
            SaveCalibrationValue(iUnit, sDevice, sCalValue(0), CStr(fCalPoint(0)))
            SaveCalibrationValue(iUnit, sDevice, sCalValue(1), CStr(fCalPoint(1)))
            SaveCalibrationValue(iUnit, sDevice, sCalValue(2), CStr(fCalPoint(2)))
            Dim [Module] As Integer = goLoops(iUnit, iLoop).InputModule
            Dim LoopDevice As Integer = goLoops(iUnit, iLoop).InputDevice
            Dim bIsTMFC As Boolean = False
            ' Uses the same TMFC channel mapping and key naming as ChangeZeroCalib.
            If [Module] = HdwType.B356 And LoopDevice > 2 And LoopDevice < 8 Then
                LoopDevice = LoopDevice - HdwChn.Ch03
                If LoopDevice = HdwChn.Ch00 Then
                    sTMFCChar = "Ovl"
                Else
                    sTMFCChar = CStr(LoopDevice)
                End If
                bIsTMFC = True
            End If
            If [Module] >= HdwType.TMFC1 And [Module] <= HdwType.TMFC4 And LoopDevice = HdwChn.Ch00 Then
                sTMFCChar = CStr([Module] - 7)
                LoopDevice = [Module] - 7
                bIsTMFC = True
            End If
            If bIsTMFC Then
                SaveControlIniValue(iUnit, "TMFC" & sTMFCChar & "Offset", CStr(fCalPoint(1)))
                ' As in the zero calibration, the offset is rounded by CInt for UnitIni while the
                ' gain and zero standard stay Single.
                UnitIni(iUnit).TMFCOffset(LoopDevice) = CInt(fCalPoint(1))
                SaveControlIniValue(iUnit, "TMFC" & sTMFCChar & "ZeroStd", CStr(fCalPoint(2)))
                UnitIni(iUnit).TMFCZeroStd(LoopDevice) = CSng(fCalPoint(2))
                SaveControlIniValue(iUnit, "TMFC" & sTMFCChar & "CalGain", CStr(fCalPoint(0)))
                UnitIni(iUnit).TMFCCalGain(LoopDevice) = CSng(fCalPoint(0))
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" & sTMFCChar & "Offset", CStr(fCalPoint(1)))
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" & sTMFCChar & "ZeroStd", CStr(fCalPoint(2)))
                SaveCalibrationValue(iUnit, "CONTROLLER", "TMFC" & sTMFCChar & "CalGain", CStr(fCalPoint(0)))
            End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgSpanCalib")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Stores a pump's calibrated flow rate in the CalFlowRate column. The database row is written
    ''' even offline.
    ''' </summary>
    Public Sub ChangePumpCalibration(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal fValue As Double)
        Const COLUMN As String = "CalFlowRate"
        Dim sDevice As String

        Try
            If bHasHdw Then
                goLoops(iUnit, iLoop).PumpCalFlowRate = fValue
                ' The device name is read only when hardware is present. The calibration record is
                ' written only when hardware is present.
                sDevice = goLoops(iUnit, iLoop).LpName
            End If
            SaveDBValue(iUnit, iLoop, COLUMN, CStr(fValue), True)
            If bHasHdw Then SaveCalibrationValue(iUnit, sDevice, COLUMN, CStr(fValue))

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-ChgPumpCalib")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ' pull pump cal out of ini file
    Public Function GetPumpCalibration(ByVal iUnit As Integer, ByVal iLoop As Integer) As String
        Const COLUMN As String = "CalFlowRate"
        Try
            Dim sCalValue(20) As String
            Dim sCal As String = ""
            sCal = GetDBValue(iUnit, iLoop, COLUMN)
            Return (sCal)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Module1-GetPumpCalib")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Function

#End Region


End Module
