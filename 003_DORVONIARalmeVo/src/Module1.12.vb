Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.io
Imports System.Management
Imports System.Xml
Imports B310CTRL
Imports SequenceController
Imports DordaFen

Partial Module Module1

#Region " Module Level Declarations "

#End Region

#Region " Module Public Functions "

    ''' <summary>
    ''' Builds and writes the full controller configuration for one unit: a [CONTROLLER] header from
    ''' the unit's settings, then sections [00] to [31] (one per loop slot), then [END]. Loops go
    ''' into consecutive slots in a fixed order. Which loops exist depends on unit type, control
    ''' mode, hardware module 1, the aux pH module, the TMFC count and the gas mix mode.
    ''' Calibrations come from the calibration store, the database, the GUI loop array or the unit's
    ''' TMFC settings. After the file is written and backed up, 415 and 510 units get their
    ''' sequencer file checked, and only when ActivateChgs is set is the sequencer recreated and
    ''' everything sent to the controller.
    ''' </summary>
    Public Function BuildCfgInfo(ByVal Unit As Integer, ByVal ActivateChgs As Boolean) As String
        ' Fixed table of 32 loop slots, indexes 0 to 31. Each slot becomes one numbered section of
        ' the written file and one call to SendFileDBtoDLL, so the slot a loop lands in is also
        ' its loop number on the controller.
        Dim loops(31) As clsLoopConfig
        ' These hold the slot indexes of the loops that the cascade and control-mode steps at the
        ' end refer to. The value -1 means that loop was not created in this build, and several of
        ' those final steps test for it before indexing the table.
        Dim AgiLp As Integer = -1
        Dim DOLp As Integer = -1
        Dim TmpInt As Integer
        Dim TmpSng As Single
        Dim pHLp As Integer = -1
        Dim ExhstHeaterLp As Integer = -1
        Dim AirFloLp As Integer = -1
        Dim Air1Lp As Integer = -1
        Dim CO2Lp As Integer = -1
        Dim N2Lp As Integer = -1
        Dim OxyLp As Integer = -1
        Dim NH3Lp As Integer = -1

        ' These hold the three calibration strings read from the store for one loop. If any one of
        ' them is empty, that loop falls back to its built-in calibration set. strTmp2 is also
        ' reused to build the TMFC key names in the header.
        Dim strTmp0 As String
        Dim strTmp1 As String
        Dim strTmp2 As String

        Dim objHdwMod As B310CTRL.clsB310HdwModule

        ' strTmp gathers the whole file text in memory and is written in one call. strFile first
        ' holds the configuration file path. For 415 and 510 units it is then changed to the
        ' sequencer XML path, which the activation step passes to the new sequencer.
        Dim strTmp As String
        Dim strFile As String
        ' BasicAirSet is True only in the "Cell Culture" control mode. It selects the narrower
        ' agitation ranges and enables the 510 overlay loops. Its negation is passed to every
        ' GetDefGain call, which keys the default gains.
        Dim BasicAirSet As Boolean

        ' Any exception in building, writing, backing up or activating lands in the single Catch
        ' at the end. The step that failed and every step after it are then skipped. Changes
        ' already made, such as the capped MixFlow or saved default calibrations, stay in place.
        Try

            ' Each header line is key=value with CRLF endings. The values use their default string
            ' conversion, so numbers appear as the runtime formats them.
            strTmp = "[CONTROLLER]" & vbCrLf
            strTmp = strTmp & "Revision=" & UnitIni(Unit).CfgFileRev & vbCrLf
            strTmp = strTmp & "UnitType=" & UnitIni(Unit).UnitType & vbCrLf
            strTmp = strTmp & "UnitName=" & UnitIni(Unit).UnitName & vbCrLf
            strTmp = strTmp & "VesselSize=" & UnitIni(Unit).VesselSize & vbCrLf
            strTmp = strTmp & "ControlMode=" & UnitIni(Unit).ControlMode & vbCrLf
            strTmp = strTmp & "GasMixMode=" & UnitIni(Unit).GasMixMode & vbCrLf
            strTmp = strTmp & "AuxpHMode=" & UnitIni(Unit).AuxpHMode & vbCrLf
            strTmp = strTmp & "RecipeFile=" & UnitIni(Unit).RecipeFile & vbCrLf
            strTmp = strTmp & "AFSAddress=" & UnitIni(Unit).AFSAddress & vbCrLf
            strTmp = strTmp & "ModbusAddress=" & UnitIni(Unit).ModbusAddress & vbCrLf
            ' MixFlow is capped at the TMFC range. The capped value is also stored back into the
            ' unit settings, so the settings change even if the build later fails. Example:
            ' MixFlow 25 with TMFCRange 20 writes MixFlow=20 and leaves UnitIni MixFlow at 20.
            TmpSng = UnitIni(Unit).MixFlow
            If TmpSng > UnitIni(Unit).TMFCRange Then
                TmpSng = UnitIni(Unit).TMFCRange
                UnitIni(Unit).MixFlow = TmpSng
            End If
            strTmp = strTmp & "MixFlow=" & TmpSng & vbCrLf
            strTmp = strTmp & "OverlayMix=" & UnitIni(Unit).OvlyMix & vbCrLf
            strTmp = strTmp & "OverlayTMFC=" & UnitIni(Unit).OvlyTMFC & vbCrLf
            strTmp = strTmp & "GasMixCycleTime=" & UnitIni(Unit).GasMixCycleTime & vbCrLf
            strTmp = strTmp & "GasMixOffTime=" & UnitIni(Unit).GasMixOffTime & vbCrLf
            ' Writes five TMFC calibration triples. Index 0 is keyed as "Ovl" and indexes 1 to 4
            ' by their digit, giving keys such as TMFCOvlOffset, TMFC1ZeroStd and TMFC4CalGain.
            ' The flow loops built later read the same array entries, so header and loops always
            ' agree.
            For TmpInt = 0 To 4
                If TmpInt = 0 Then
                    strTmp2 = "Ovl"
                Else
                    ' Assigning the Integer to a String uses the implicit conversion that Option
                    ' Strict Off allows, giving "1" to "4".
                    strTmp2 = TmpInt
                End If
                strTmp = strTmp & "TMFC" & strTmp2 & "Offset=" & UnitIni(Unit).TMFCOffset(TmpInt) & vbCrLf
                strTmp = strTmp & "TMFC" & strTmp2 & "ZeroStd=" & UnitIni(Unit).TMFCZeroStd(TmpInt) & vbCrLf
                strTmp = strTmp & "TMFC" & strTmp2 & "CalGain=" & UnitIni(Unit).TMFCCalGain(TmpInt) & vbCrLf
            Next
            strTmp = strTmp & "SSpHPort=" & UnitIni(Unit).SSpHPort & vbCrLf
            strTmp = strTmp & "SSDOPort=" & UnitIni(Unit).SSDOPort & vbCrLf
            strTmp = strTmp & "OITLocked=" & UnitIni(Unit).OITLocked & vbCrLf
            strTmp = strTmp & "CoolingMode=" & UnitIni(Unit).CoolingMode & vbCrLf
            strTmp = strTmp & "ExhaustCondenser=" & UnitIni(Unit).ExhaustCondenser & vbCrLf
            strTmp = strTmp & "FermOverlay=" & UnitIni(Unit).FermOverlay & vbCrLf
            strTmp = strTmp & "MagneticDrive=" & UnitIni(Unit).MagneticDrive & vbCrLf
            strTmp = strTmp & "PressureControl=" & UnitIni(Unit).PressureCtrl & vbCrLf
            strTmp = strTmp & "DOAgitCascLinearity=" & UnitIni(Unit).DOAgitCascLin & vbCrLf

            ' Every slot starts as a "None" loop numbered with its own index. Slots that no branch
            ' below fills still produce a complete section in the file and are still sent on
            ' activation.
            For TmpInt = 0 To 31
                loops(TmpInt) = New clsLoopConfig("None")
                loops(TmpInt).LoopNumber = TmpInt
            Next

            ' NextLp is the next free slot. Each loop block below fills loops(NextLp) and then
            ' advances it, so a loop's slot and its DispNum (slot plus one) depend on which
            ' earlier loops were created. Example: without hardware module 1, the exhaust heater
            ' moves from slot 7 to slot 5.
            Dim NextLp As Integer = 0

            ' The comparison is an exact string match. Any other mode, including "Fermentation",
            ' takes the wider agitation limits and the non-cell-culture gain set.
            If UnitIni(Unit).ControlMode = "Cell Culture" Then
                BasicAirSet = True
            Else
                BasicAirSet = False
            End If

            '****************************************
            'Agitator Loop
            AgiLp = NextLp
            ' The agitator always takes slot 0, since AgiLp is set while NextLp is still 0. Every
            ' database lookup and GUI read keyed by AgiLp therefore uses the agitator's entry.
            With loops(NextLp)
                .LpName = "Agit"
                .Units = "RPM"
                .DispNum = NextLp + 1
                .Active = 1
                .InputOffset = 0
                .ZeroStandard = 0
                .DecimalPlaces = 0
                .ControlMode = clsB310Loop.ContMode.CM_AUTO
                .InputModule = 0
                .InputDevice = 1
                .InputType = clsB310Loop.InType.RPM
                .LoopType = clsB310Loop.LpType.LT_AGIT
                .OutputAction = clsB310Loop.Action.AC_REVERSE
                .OutputModuleA = 0
                .OutputADevice = 0
                .OutputMult = 100
                .OutputTypeA = clsB310Loop.OutType.PWM
                ' Boost and span gain are read from the database first. The branches below replace
                ' the span gain for unit type 0 and for a 510, and zero the boost values only for
                ' a new 510. CSng on a value that is not numeric throws, and the build stops in
                ' the Catch.
                .AgitBoostInc = CSng(GetDBValue(Unit, AgiLp, "AgitBoostInc"))
                .AgitBoostStart = CSng(GetDBValue(Unit, AgiLp, "AgitBoostStart"))
                .CalSpanGain = CSng(GetDBValue(Unit, AgiLp, "CalSpanGain"))
                ' Cell-culture ranges: setpoint 25 to 500 RPM with normalising constant 1200, and
                ' display and trend 0 to 500. On a 510 the high and alarm limits then drop to 200,
                ' while the trend high stays 500.
                If BasicAirSet Then
                    .NormConst = 1200
                    .SetpointLowLimit = 25
                    .SetpointHighLimit = 500
                    .ABSHigh = 500
                    .Setpoint = 25
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 500
                    .TrendLow = 0
                    .TrendHigh = 500
                    ' Unit type 0 changes only the span gain here. Its ranges stay as set just
                    ' above.
                    If UnitIni(Unit).UnitType = 0 Then
                        .CalSpanGain = 0.017777778
                    ElseIf UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                        ' New510 chooses the span gain and filter. A new 510 uses span 0.024,
                        ' filter band 0 with gain 1, and zero boost values. An older one uses
                        ' filter band 15 with gain 0.1 and keeps the database boost values.
                        If objController(Unit).New510 Then
                            .CalSpanGain = 0.024
                            .AgitBoostInc = 0
                            .AgitBoostStart = 0
                            .FilterBand = 0
                            .FilterGain = 1
                        Else
                            .CalSpanGain = 0.0048
                            .FilterBand = 15
                            .FilterGain = 0.1
                        End If
                        .SetpointHighLimit = 200
                        .DisplayHighLimit = 200
                        .ABSHigh = 200
                    End If
                Else
                    ' Non-cell-culture ranges: setpoint 50 to 1200 RPM with display and trend 0 to
                    ' 1200. A 510 raises the low limit to 100, shows 0 to 1000 and caps the high
                    ' limit by vessel size.
                    .NormConst = 1200
                    .SetpointLowLimit = 50
                    .SetpointHighLimit = 1200
                    .ABSHigh = 1200
                    .Setpoint = 50
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 1200
                    .TrendLow = 0
                    .TrendHigh = 1200
                    If UnitIni(Unit).UnitType = 0 Then
                        .CalSpanGain = 0.12
                    ElseIf UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                        If objController(Unit).New510 Then
                            .CalSpanGain = 0.024
                            .AgitBoostInc = 0
                            .AgitBoostStart = 0
                            .FilterBand = 0
                            .FilterGain = 1
                            .SetpointLowLimit = 100
                        Else
                            .CalSpanGain = 0.01777778
                            .FilterBand = 15
                            .FilterGain = 0.1
                            .SetpointLowLimit = 100
                        End If
                        .DisplayHighLimit = 1000
                        ' VesselSize 0 allows up to 900 RPM, and any other size allows 700. The
                        ' display range stays at 1000 in both cases. Example: VesselSize 1 gives
                        ' SetpointHighLimit 700 and ABSHigh 700.
                        If UnitIni(Unit).VesselSize = 0 Then
                            .SetpointHighLimit = 900
                            .ABSHigh = 900
                        Else
                            .SetpointHighLimit = 700
                            .ABSHigh = 700
                        End If
                    End If
                End If

                ' These unit-type overrides run after the mode branches, so they win over both. A
                ' 415 is raised to 1000 RPM in every mode, including cell culture. The cascade
                ' high limit set here may be reset by the fermentation cascade step near the end.
                If UnitIni(Unit).UnitType = CUnitTypes.UTYBF415 Then
                    .SetpointHighLimit = 1000
                    .CascadeHighLimit = 1000
                    .TrendHigh = 1000
                    .ABSHigh = 1000

                ElseIf UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                    ' A new 510 drives the agitator through two outputs with Forward action: PWM
                    ' on module 0 device 0, and a DAC on device 9 with a 2000 period. An older 510
                    ' keeps Reverse action, and output B is switched off with module and device
                    ' set to -1.
                    If objController(Unit).New510 Then
                        .OutputAction = clsB310Loop.Action.AC_DIRECT
                        .OutputModuleB = 0
                        .OutputBDevice = 9
                        .OutputTypeB = clsB310Loop.OutType.DAC
                        .PWMPeriod = 2000
                    Else
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleB = -1
                        .OutputBDevice = -1
                        .OutputTypeB = clsB310Loop.OutType.Off
                    End If
                    ' On a 510, magnetic drive overrides every earlier range whatever the control
                    ' mode or vessel size: setpoint 25 to 130 RPM, alarm high 130, and display and
                    ' trend 0 to 200.
                    If UnitIni(Unit).MagneticDrive = 1 Then
                        .SetpointLowLimit = 25
                        .SetpointHighLimit = 130
                        .ABSHigh = 130
                        .Setpoint = 25
                        .DisplayLowLimit = 0
                        .DisplayHighLimit = 200
                        .TrendLow = 0
                        .TrendHigh = 200
                    End If
                End If

                .DGain = 0

                ' get these values from the sql database, instead of using defaults
                .PGain = CSng(GetDBValue(Unit, AgiLp, "PGain"))
                ' A database value that is not numeric makes CSng throw, which ends the whole
                ' build in the Catch.
                .IGain = CSng(GetDBValue(Unit, AgiLp, "IGain"))

                ' Process GUI Settings.
                .ABSAudible = goLoops(Unit, AgiLp).ABSAudible
                ' Alarm flags and limits come from the GUI entry for slot 0. ABSHigh is not read
                ' from it, so the agitator's absolute high alarm stays at the range limit chosen
                ' above.
                .ABSEnable = goLoops(Unit, AgiLp).ABSEnable
                .ABSLow = goLoops(Unit, AgiLp).ABSLowLimit
                .DEVAudible = goLoops(Unit, AgiLp).DEVAudible
                .DEVEnable = goLoops(Unit, AgiLp).DEVEnable
                .DEVHigh = goLoops(Unit, AgiLp).DEVHighLimit
                .DEVLow = goLoops(Unit, AgiLp).DEVLowLimit
            End With
            NextLp = NextLp + 1

            '****************************************
            'Temperature Loop
            With loops(NextLp)
                ' Temperature always takes slot 1, so goLoops(Unit, NextLp) here always reads GUI
                ' slot 1. Its span gain, offset and zero standard come from that GUI entry, not
                ' from the calibration store.
                .LpName = "Temp"
                .Units = "DegC"
                .DispNum = NextLp + 1
                .Active = 1
                .DecimalPlaces = 1
                .ControlMode = clsB310Loop.ContMode.CM_AUTO
                .CalSpanGain = goLoops(Unit, NextLp).CalSpanGain
                .InputOffset = goLoops(Unit, NextLp).InputOffset
                .ZeroStandard = goLoops(Unit, NextLp).ZeroStandard
                .InputModule = 0
                .InputDevice = 0
                .InputType = clsB310Loop.InType.Counts
                ' Dual-output PID. Output A is on device 2 and output B on device 3 of module 0 by
                ' default. Unit type 0 adds an auxiliary DAC on module 4 device 0. A 510 moves
                ' both outputs to module 4.
                .LoopType = clsB310Loop.LpType.LT_TEMP
                .OutputAction = clsB310Loop.Action.AC_2CH_DIRECT
                .OutputModuleA = 0
                .OutputADevice = 2
                .OutputModuleB = 0
                .OutputBDevice = 3
                If UnitIni(Unit).UnitType = 0 Then
                    .AuxOutputModule = 4
                    .AuxOutputDevice = 0
                    .AuxOutType = clsB310Loop.OutType.DAC
                ElseIf UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                    .OutputModuleA = 4
                    .OutputADevice = 0
                    ' On a 510, CoolingMode 0 puts output B on module 4 device 13, and any other
                    ' cooling mode puts it on device 1.
                    If UnitIni(Unit).CoolingMode = 0 Then
                        .OutputModuleB = 4
                        .OutputBDevice = 13
                    Else
                        .OutputModuleB = 4
                        .OutputBDevice = 1
                    End If
                End If
                .OutputMult = 100
                ' Both outputs are DAC, whichever module and device were chosen above, with a
                ' 10000 period and an output multiplier of 100.
                .OutputTypeA = clsB310Loop.OutType.DAC
                .OutputTypeB = clsB310Loop.OutType.DAC
                .PWMPeriod = 10000
                .NormConst = 100
                .SetpointLowLimit = 0
                .SetpointHighLimit = 85
                ' A 510 narrows the setpoint range to 5 to 80 DegC. Other units keep 0 to 85,
                ' which reaches above the 0 to 80 display and trend range.
                If UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                    .SetpointLowLimit = 5
                    .SetpointHighLimit = 80
                End If
                .Setpoint = 20
                .DisplayLowLimit = 0
                .DisplayHighLimit = 80
                .TrendLow = 0
                .TrendHigh = 80
                .DGain = 0
                ' Default gains come from GetDefGain with loop type 0, keyed by unit type, the
                ' negated BasicAirSet and vessel size. They are not read from the GUI or the
                ' database.
                .PGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, 0, UnitIni(Unit).VesselSize, "PGain")
                .IGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, 0, UnitIni(Unit).VesselSize, "IGain")

                ' Process Gui Settings.
                .ABSAudible = goLoops(Unit, NextLp).ABSAudible
                .ABSEnable = goLoops(Unit, NextLp).ABSEnable
                ' Unlike the agitator, the temperature loop takes ABSHigh from the GUI settings
                ' too, so all eight alarm fields follow the GUI.
                .ABSHigh = goLoops(Unit, NextLp).ABSHighLimit
                .ABSLow = goLoops(Unit, NextLp).ABSLowLimit
                .DEVAudible = goLoops(Unit, NextLp).DEVAudible
                .DEVEnable = goLoops(Unit, NextLp).DEVEnable
                .DEVHigh = goLoops(Unit, NextLp).DEVHighLimit
                .DEVLow = goLoops(Unit, NextLp).DEVLowLimit
            End With
            NextLp = NextLp + 1

            '****************************************
            'Pump1 Control Loop
            With loops(NextLp)
                ' The three pumps always occupy slots 2, 3 and 4, so the fixed goLoops indexes 2,
                ' 3 and 4 used for their flow rates match their own slots. Each pump drives one
                ' DAC output on module 0 (devices 4, 5 and 6) with a 0 to 100 % setpoint and no
                ' input.
                .LpName = "Pump1"
                .Units = "%"
                .DispNum = NextLp + 1
                .Active = 1
                .DecimalPlaces = 1
                .ControlMode = clsB310Loop.ContMode.CM_AUTO
                ' Calibrated and total flow rates are copied from GUI slot 2, so a rebuild carries
                ' the pump's current values into the new file.
                .CalFlowRate = goLoops(Unit, 2).PumpCalFlowRate
                .TotalFlowRate = goLoops(Unit, 2).PumpTotalFlowRate
                .LoopType = clsB310Loop.LpType.LT_VSPUMP
                .OutputAction = clsB310Loop.Action.AC_REVERSE
                .OutputModuleA = 0
                .OutputADevice = 4
                .OutputMult = 100
                .OutputTypeA = clsB310Loop.OutType.DAC
                .PWMPeriod = 10000
                .SetpointLowLimit = 0
                .SetpointHighLimit = 100
                .Setpoint = 0
                .DisplayLowLimit = 0
                .DisplayHighLimit = 100
                .TrendLow = 0
                .TrendHigh = 100

                ' Process Gui Settings.
                .ABSAudible = goLoops(Unit, NextLp).ABSAudible
                .ABSEnable = goLoops(Unit, NextLp).ABSEnable
                .ABSHigh = goLoops(Unit, NextLp).ABSHighLimit
                .ABSLow = goLoops(Unit, NextLp).ABSLowLimit
                .DEVAudible = goLoops(Unit, NextLp).DEVAudible
                .DEVEnable = goLoops(Unit, NextLp).DEVEnable
                .DEVHigh = goLoops(Unit, NextLp).DEVHighLimit
                .DEVLow = goLoops(Unit, NextLp).DEVLowLimit
            End With
            NextLp = NextLp + 1

            '****************************************
            'Pump2 Control Loop
            With loops(NextLp)
                ' Same layout as Pump1, but on module 0 device 5, with its flow rates and alarms
                ' from GUI slot 3.
                .LpName = "Pump2"
                .Units = "%"
                .DispNum = NextLp + 1
                .Active = 1
                .DecimalPlaces = 1
                .ControlMode = clsB310Loop.ContMode.CM_AUTO
                .CalFlowRate = goLoops(Unit, 3).PumpCalFlowRate
                .TotalFlowRate = goLoops(Unit, 3).PumpTotalFlowRate
                .LoopType = clsB310Loop.LpType.LT_VSPUMP
                .OutputAction = clsB310Loop.Action.AC_REVERSE
                .OutputModuleA = 0
                .OutputADevice = 5
                .OutputMult = 100
                .OutputTypeA = clsB310Loop.OutType.DAC
                .PWMPeriod = 10000
                .SetpointLowLimit = 0
                .SetpointHighLimit = 100
                .Setpoint = 0
                .DisplayLowLimit = 0
                .DisplayHighLimit = 100
                .TrendLow = 0
                .TrendHigh = 100

                ' Process Gui Settings.
                .ABSAudible = goLoops(Unit, NextLp).ABSAudible
                .ABSEnable = goLoops(Unit, NextLp).ABSEnable
                .ABSHigh = goLoops(Unit, NextLp).ABSHighLimit
                .ABSLow = goLoops(Unit, NextLp).ABSLowLimit
                .DEVAudible = goLoops(Unit, NextLp).DEVAudible
                .DEVEnable = goLoops(Unit, NextLp).DEVEnable
                .DEVHigh = goLoops(Unit, NextLp).DEVHighLimit
                .DEVLow = goLoops(Unit, NextLp).DEVLowLimit

            End With
            NextLp = NextLp + 1

            '****************************************
            'Pump3 Control Loop
            With loops(NextLp)
                ' Same layout as Pump1, but on module 0 device 6, with its flow rates and alarms
                ' from GUI slot 4.
                .LpName = "Pump3"
                .Units = "%"
                .DispNum = NextLp + 1
                .Active = 1
                .DecimalPlaces = 1
                .ControlMode = clsB310Loop.ContMode.CM_AUTO
                .CalFlowRate = goLoops(Unit, 4).PumpCalFlowRate
                .TotalFlowRate = goLoops(Unit, 4).PumpTotalFlowRate
                .LoopType = clsB310Loop.LpType.LT_VSPUMP
                .OutputAction = clsB310Loop.Action.AC_REVERSE
                .OutputModuleA = 0
                .OutputADevice = 6
                .OutputMult = 100
                .OutputTypeA = clsB310Loop.OutType.DAC
                .PWMPeriod = 10000
                .SetpointLowLimit = 0
                .SetpointHighLimit = 100
                .Setpoint = 0
                .DisplayLowLimit = 0
                .DisplayHighLimit = 100
                .TrendLow = 0
                .TrendHigh = 100

                ' Process Gui Settings.
                .ABSAudible = goLoops(Unit, NextLp).ABSAudible
                .ABSEnable = goLoops(Unit, NextLp).ABSEnable
                .ABSHigh = goLoops(Unit, NextLp).ABSHighLimit
                .ABSLow = goLoops(Unit, NextLp).ABSLowLimit
                .DEVAudible = goLoops(Unit, NextLp).DEVAudible
                .DEVEnable = goLoops(Unit, NextLp).DEVEnable
                .DEVHigh = goLoops(Unit, NextLp).DEVHighLimit
                .DEVLow = goLoops(Unit, NextLp).DEVLowLimit

            End With
            NextLp = NextLp + 1

            ' pH-1 and DO-1 are built only when hardware module 1 is present. Without it both are
            ' skipped, pHLp and DOLp stay -1, and every later loop moves up two slots.
            objHdwMod = objController(Unit).HdwModules(1)
            If Not objHdwMod Is Nothing Then
                '****************************************
                'pH Loop - For B310-1
                pHLp = NextLp
                With loops(NextLp)
                    ' pH-1 takes slot 5 and reads module 1 input 0 as a voltage. Primary1 is set
                    ' to 1 for it.
                    .LpName = "pH-1"
                    .Units = "pH"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 2
                    .Primary1 = 1
                    .EnableCalibration = 1
                    ' Store lookup: if any one of the three values is missing, all three reset to
                    ' the defaults (span gain -0.00175, offset 5100, zero standard 7). The
                    ' defaults are written back, so the next build finds a complete set and reads
                    ' it instead.
                    strTmp0 = GetCalibrationItem(Unit, "pH-1", "CalSpanGain")
                    strTmp1 = GetCalibrationItem(Unit, "pH-1", "InputOffset")
                    strTmp2 = GetCalibrationItem(Unit, "pH-1", "ZeroStandard")
                    If (strTmp0 = "") Or (strTmp1 = "") Or (strTmp2 = "") Then
                        .CalSpanGain = -0.00175
                        .InputOffset = 5100
                        .ZeroStandard = 7
                        SaveCalibrationValue(Unit, "pH-1", "CalSpanGain", .CalSpanGain)
                        SaveCalibrationValue(Unit, "pH-1", "InputOffset", .InputOffset)
                        SaveCalibrationValue(Unit, "pH-1", "ZeroStandard", .ZeroStandard)
                    Else
                        ' The stored strings are converted to numbers implicitly under Option
                        ' Strict Off. An entry that is not numeric throws and aborts the build
                        ' through the Catch.
                        .CalSpanGain = strTmp0
                        .InputOffset = strTmp1
                        .ZeroStandard = strTmp2
                    End If

                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .InputModule = 1
                    .InputDevice = 0
                    .InputType = clsB310Loop.InType.Voltage
                    ' pH is a Variable-type loop with setpoint, display and trend ranges of 0 to
                    ' 14, a default setpoint of 7 and a normalising constant of 14.
                    .LoopType = clsB310Loop.LpType.LT_PH
                    .OutputAction = clsB310Loop.Action.AC_2CH_DIRECT
                    .NormConst = 14
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 14
                    .Setpoint = 7
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 14
                    .TrendLow = 0
                    .TrendHigh = 14
                    .DGain = 0
                    ' Gains use the Variable loop type. pH-2 makes the same call below, so both
                    ' probes get the same defaults for a given unit.
                    .PGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_PH, UnitIni(Unit).VesselSize, "PGain")
                    .IGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_PH, UnitIni(Unit).VesselSize, "IGain")

                    ' Process Gui Settings.
                    .ABSAudible = goLoops(Unit, NextLp).ABSAudible
                    .ABSEnable = goLoops(Unit, NextLp).ABSEnable
                    .ABSHigh = goLoops(Unit, NextLp).ABSHighLimit
                    .ABSLow = goLoops(Unit, NextLp).ABSLowLimit
                    .DEVAudible = goLoops(Unit, NextLp).DEVAudible
                    .DEVEnable = goLoops(Unit, NextLp).DEVEnable
                    .DEVHigh = goLoops(Unit, NextLp).DEVHighLimit
                    .DEVLow = goLoops(Unit, NextLp).DEVLowLimit

                End With
                NextLp = NextLp + 1

                '****************************************
                'DO Loop - For B310-1
                DOLp = NextLp
                With loops(NextLp)
                    ' DO-1 takes the slot after pH-1, slot 6, and reads module 1 input 1 as a
                    ' current signal.
                    .LpName = "DO-1"
                    .Units = "%DO"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    .EnableCalibration = 1
                    .Primary1 = 1
                    ' Same store-and-default rule as pH-1. The DO defaults are span gain 0.04,
                    ' offset 880 and zero standard 0, and they are saved back when any stored
                    ' value is missing.
                    strTmp0 = GetCalibrationItem(Unit, "DO-1", "CalSpanGain")
                    strTmp1 = GetCalibrationItem(Unit, "DO-1", "InputOffset")
                    strTmp2 = GetCalibrationItem(Unit, "DO-1", "ZeroStandard")
                    If (strTmp0 = "") Or (strTmp1 = "") Or (strTmp2 = "") Then
                        .CalSpanGain = 0.04
                        .InputOffset = 880
                        .ZeroStandard = 0
                        SaveCalibrationValue(Unit, "DO-1", "CalSpanGain", .CalSpanGain)
                        SaveCalibrationValue(Unit, "DO-1", "InputOffset", .InputOffset)
                        SaveCalibrationValue(Unit, "DO-1", "ZeroStandard", .ZeroStandard)
                    Else
                        .CalSpanGain = strTmp0
                        .InputOffset = strTmp1
                        .ZeroStandard = strTmp2
                    End If
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .InputModule = 1
                    .InputDevice = 1
                    .InputType = clsB310Loop.InType.CurrentMA
                    .LoopType = clsB310Loop.LpType.LT_DO
                    .OutputAction = clsB310Loop.Action.AC_2CH_DIRECT
                    .NormConst = 100
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    ' A 510 allows DO setpoints up to 200 %DO. Display and trend stay at 0 to 100
                    ' for every unit type.
                    If UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                        .SetpointHighLimit = 200
                    End If
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100
                    .DGain = 0
                    .PGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_DO, UnitIni(Unit).VesselSize, "PGain")
                    .IGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_DO, UnitIni(Unit).VesselSize, "IGain")

                    ' Process Gui Settings.
                    .ABSAudible = goLoops(Unit, NextLp).ABSAudible
                    .ABSEnable = goLoops(Unit, NextLp).ABSEnable
                    .ABSHigh = goLoops(Unit, NextLp).ABSHighLimit
                    .ABSLow = goLoops(Unit, NextLp).ABSLowLimit
                    .DEVAudible = goLoops(Unit, NextLp).DEVAudible
                    .DEVEnable = goLoops(Unit, NextLp).DEVEnable
                    .DEVHigh = goLoops(Unit, NextLp).DEVHighLimit
                    .DEVLow = goLoops(Unit, NextLp).DEVLowLimit

                End With
                NextLp = NextLp + 1
            End If

            '****************************************
            'Exhaust Heater Loop
            If UnitIni(Unit).UnitType = CUnitTypes.UTYBF415 Or UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                ' Only 415 and 510 units get the exhaust heater. Its slot is recorded so the
                ' cascade step at the end can link it to the single-TMFC air flow loop.
                ExhstHeaterLp = NextLp

                With loops(NextLp)
                    .LpName = "ExhstHtr"
                    .Units = "%"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    ' Flow-rate fields come from the GUI entry at this loop's own slot. That slot
                    ' moves with the layout: slot 7 when pH-1 and DO-1 exist, otherwise slot 5.
                    .CalFlowRate = goLoops(Unit, NextLp).PumpCalFlowRate
                    .TotalFlowRate = goLoops(Unit, NextLp).PumpTotalFlowRate
                    .LoopType = clsB310Loop.LpType.LT_ANALOG
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    ' A 415 drives the heater from module 4 device 5, and a 510 from module 0
                    ' device 3. Both use a DAC with a 0 to 100 % setpoint.
                    If UnitIni(Unit).UnitType = CUnitTypes.UTYBF415 Then
                        .OutputModuleA = 4
                        .OutputADevice = 5
                    Else
                        .OutputModuleA = 0
                        .OutputADevice = 3
                    End If
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DAC
                    .PWMPeriod = 10000
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100

                    ' Process Gui Settings.
                    .ABSAudible = 0
                    .ABSEnable = 0
                    .ABSHigh = 100
                    .ABSLow = 0
                    .DEVAudible = 0
                    .DEVEnable = 0
                    .DEVHigh = 10
                    .DEVLow = 10
                End With
                NextLp = NextLp + 1
            End If

            ' Volume, and pressure when enabled, exist only on a 510 and come directly after the
            ' exhaust heater.
            If UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                '****************************************
                'Volume Loop
                With loops(NextLp)
                    ' The volume loop is a Smart loop with a Volume input. No output module,
                    ' device or type is set here, so those keep the constructor defaults of the
                    ' "None" loop.
                    .LpName = "Volume"
                    .Units = "L"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 2
                    .EnableCalibration = 1
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .CalFlowRate = goLoops(Unit, NextLp).PumpCalFlowRate
                    .TotalFlowRate = goLoops(Unit, NextLp).PumpTotalFlowRate
                    .LoopType = clsB310Loop.LpType.LT_ANALOG
                    .InputType = clsB310Loop.InType.Volume
                    .SetpointLowLimit = 0
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .TrendLow = 0

                    ' Process GUI Settings.
                    .ABSAudible = 0
                    .ABSEnable = 0
                    .ABSLow = 0
                    .DEVAudible = 0
                    .DEVEnable = 0
                    .DEVHigh = 10
                    .DEVLow = 10

                    ' VesselSize 0 allows setpoints up to 19.5 L on a 20 L display, and VesselSize
                    ' 1 allows up to 40 L. Any other size sets no high limits, so they keep the
                    ' constructor values.
                    If UnitIni(Unit).VesselSize = 0 Then
                        .SetpointHighLimit = 19.5
                        .DisplayHighLimit = 20
                        .TrendHigh = 20
                        .ABSHigh = 20
                    ElseIf UnitIni(Unit).VesselSize = 1 Then
                        .SetpointHighLimit = 40
                        .DisplayHighLimit = 40
                        .TrendHigh = 40
                        .ABSHigh = 40
                    End If

                    ' Volume gains are fixed at P 1.25 and I 15. They are not looked up through
                    ' GetDefGain.
                    .PGain = 1.25
                    .IGain = 15

                End With
                NextLp = NextLp + 1

                '****************************************
                'Pressure Control Loop
                If UnitIni(Unit).PressureCtrl = 1 Then
                    ' The pressure loop is created only when PressureCtrl is exactly 1, and it
                    ' uses Direct output action.
                    With loops(NextLp)
                        .LpName = "Press"
                        .Units = "PSI"
                        .DispNum = NextLp + 1
                        .Active = 1
                        .OutputAction = clsB310Loop.Action.AC_DIRECT
                        ' Gains depend on the TMFC range. Above 15 gives P 2.5 and I 8, and 15 or
                        ' less gives P 8 and I 25. Example: range 20 takes the first pair, range
                        ' 15 the second.
                        If UnitIni(Unit).TMFCRange > 15 Then
                            .PGain = 2.5
                            .IGain = 8
                        Else
                            .PGain = 8
                            .IGain = 25
                        End If
                        .DecimalPlaces = 1
                        .EnableCalibration = 1
                        ' Unlike pH and DO, missing pressure calibration falls back to defaults
                        ' (span gain 0.0005341, offset 0, zero standard 0) without writing them
                        ' back. The store stays empty, so each build applies the defaults again.
                        strTmp0 = GetCalibrationItem(Unit, "Press", "CalSpanGain")
                        strTmp1 = GetCalibrationItem(Unit, "Press", "InputOffset")
                        strTmp2 = GetCalibrationItem(Unit, "Press", "ZeroStandard")
                        If (strTmp0 = "") Or (strTmp1 = "") Or (strTmp2 = "") Then
                            .CalSpanGain = 0.0005341
                            .InputOffset = 0
                            .ZeroStandard = 0
                        Else
                            .CalSpanGain = strTmp0
                            .InputOffset = strTmp1
                            .ZeroStandard = strTmp2
                        End If
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        ' Pressure is read and driven through module 5 device 0 as a DPR9000 loop,
                        ' with output A type None.
                        .LoopType = clsB310Loop.LpType.LT_PRESSURE
                        .InputType = clsB310Loop.InType.DPR9000
                        .OutputTypeA = clsB310Loop.OutType.None
                        .InputModule = 5
                        .InputDevice = 0
                        .OutputModuleA = 5
                        .OutputADevice = 0
                        .SetpointLowLimit = 0
                        ' Setpoints may reach 35 PSI, above the 30 PSI display and trend range.
                        ' The absolute high alarm below matches the 35 limit.
                        .SetpointHighLimit = 35
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .DisplayHighLimit = 30
                        .TrendLow = 0
                        .TrendHigh = 30

                        ' Process Gui Settings.
                        .ABSAudible = 0
                        .ABSEnable = 0
                        .ABSHigh = 35
                        .ABSLow = 0
                        .DEVAudible = 0
                        .DEVEnable = 0
                        .DEVHigh = 2
                        .DEVLow = 2

                    End With
                    NextLp = NextLp + 1
                End If
            End If

            ' The aux pH module adds a second probe pair. AuxpHMode 0 makes its first channel
            ' pH-2, and any other value makes it Redox. DO-2 always follows either one.
            If (UnitIni(Unit).AuxPhModule = 1) Then
                If (UnitIni(Unit).AuxpHMode = 0) Then
                    '****************************************
                    'pH Loop - For B310-2
                    With loops(NextLp)
                        .LpName = "pH-2"
                        .Units = "pH"
                        .DispNum = NextLp + 1
                        .Active = 1
                        .DecimalPlaces = 2
                        .Primary1 = 0
                        .EnableCalibration = 1
                        ' Same store-and-default rule as pH-1, keyed by "pH-2", with the same
                        ' defaults saved back when any value is missing.
                        strTmp0 = GetCalibrationItem(Unit, "pH-2", "CalSpanGain")
                        strTmp1 = GetCalibrationItem(Unit, "pH-2", "InputOffset")
                        strTmp2 = GetCalibrationItem(Unit, "pH-2", "ZeroStandard")
                        If (strTmp0 = "") Or (strTmp1 = "") Or (strTmp2 = "") Then
                            .CalSpanGain = -0.00175
                            .InputOffset = 5100
                            .ZeroStandard = 7
                            SaveCalibrationValue(Unit, "pH-2", "CalSpanGain", .CalSpanGain)
                            SaveCalibrationValue(Unit, "pH-2", "InputOffset", .InputOffset)
                            SaveCalibrationValue(Unit, "pH-2", "ZeroStandard", .ZeroStandard)
                        Else
                            .CalSpanGain = strTmp0
                            .InputOffset = strTmp1
                            .ZeroStandard = strTmp2
                        End If

                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        ' pH-2 reads module 6 input 0 as a voltage, with the same 0 to 14 ranges
                        ' as pH-1. Primary1 is 0 here and 1 on pH-1.
                        .InputModule = 6
                        .InputDevice = 0
                        .InputType = clsB310Loop.InType.Voltage
                        .LoopType = clsB310Loop.LpType.LT_PH
                        .OutputAction = clsB310Loop.Action.AC_2CH_DIRECT
                        .NormConst = 14
                        .SetpointLowLimit = 0
                        .SetpointHighLimit = 14
                        .Setpoint = 7
                        .DisplayLowLimit = 0
                        .DisplayHighLimit = 14
                        .TrendLow = 0
                        .TrendHigh = 14
                        .DGain = 0
                        .PGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_PH, UnitIni(Unit).VesselSize, "PGain")
                        .IGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_PH, UnitIni(Unit).VesselSize, "IGain")

                        ' Process Gui Settings.
                        .ABSAudible = goLoops(Unit, NextLp - 2).ABSAudible
                        .ABSEnable = goLoops(Unit, NextLp - 2).ABSEnable
                        .ABSHigh = goLoops(Unit, NextLp - 2).ABSHighLimit
                        .ABSLow = goLoops(Unit, NextLp - 2).ABSLowLimit
                        .DEVAudible = goLoops(Unit, NextLp - 2).DEVAudible
                        .DEVEnable = goLoops(Unit, NextLp - 2).DEVEnable
                        .DEVHigh = goLoops(Unit, NextLp - 2).DEVHighLimit
                        .DEVLow = goLoops(Unit, NextLp - 2).DEVLowLimit

                    End With
                    NextLp = NextLp + 1
                Else
                    '****************************************
                    '**** Aux pH module set to Redox mode
                    With loops(NextLp)
                        ' Redox uses the same module 6 input 0 that pH-2 would use, in millivolts,
                        ' with a -1200 to 1200 range normalised by 1400 and Primary1 set to 1.
                        .LpName = "Redox"
                        .Units = "mV"
                        .DispNum = NextLp + 1
                        .Active = 1
                        .DecimalPlaces = 0
                        .Primary1 = 1
                        .EnableCalibration = 1
                        ' Missing redox calibration falls back to span gain -0.25, offset 5100 and
                        ' zero standard 0. These defaults are not saved to the store.
                        strTmp0 = GetCalibrationItem(Unit, "Redox", "CalSpanGain")
                        strTmp1 = GetCalibrationItem(Unit, "Redox", "InputOffset")
                        strTmp2 = GetCalibrationItem(Unit, "Redox", "ZeroStandard")
                        If (strTmp0 = "") Or (strTmp1 = "") Or (strTmp2 = "") Then
                            .CalSpanGain = -0.25
                            .InputOffset = 5100
                            .ZeroStandard = 0
                        Else
                            .CalSpanGain = strTmp0
                            .InputOffset = strTmp1
                            .ZeroStandard = strTmp2
                        End If
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .InputModule = 6
                        .InputDevice = 0
                        .InputType = clsB310Loop.InType.Voltage
                        .LoopType = clsB310Loop.LpType.LT_REDOX
                        .PGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_REDOX, UnitIni(Unit).VesselSize, "PGain")
                        .IGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_REDOX, UnitIni(Unit).VesselSize, "IGain")
                        .OutputAction = clsB310Loop.Action.AC_2CH_DIRECT
                        .NormConst = 1400
                        .SetpointLowLimit = -1200
                        .SetpointHighLimit = 1200
                        .Setpoint = 0
                        .DisplayLowLimit = -1200
                        .DisplayHighLimit = 1200
                        .TrendLow = -1200
                        .TrendHigh = 1200
                        .DGain = 0
                        ' Process Gui Settings.
                        .ABSAudible = 0
                        .ABSEnable = 0
                        .ABSHigh = 2000
                        .ABSLow = -2000
                        .DEVAudible = 0
                        .DEVEnable = 0
                        .DEVHigh = 50
                        .DEVLow = 50
                    End With
                    NextLp = NextLp + 1
                End If

                '****************************************
                'DO Loop - For B310-2
                With loops(NextLp)
                    ' DO-2 reads module 6 input 1 as a current signal. It uses the same defaults,
                    ' store rule and 510 setpoint limit of 200 as DO-1.
                    .LpName = "DO-2"
                    .Units = "%DO"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    .EnableCalibration = 1
                    .Primary1 = 0
                    strTmp0 = GetCalibrationItem(Unit, "DO-2", "CalSpanGain")
                    strTmp1 = GetCalibrationItem(Unit, "DO-2", "InputOffset")
                    strTmp2 = GetCalibrationItem(Unit, "DO-2", "ZeroStandard")
                    If (strTmp0 = "") Or (strTmp1 = "") Or (strTmp2 = "") Then
                        .CalSpanGain = 0.04
                        .InputOffset = 880
                        .ZeroStandard = 0
                        SaveCalibrationValue(Unit, "DO-2", "CalSpanGain", .CalSpanGain)
                        SaveCalibrationValue(Unit, "DO-2", "InputOffset", .InputOffset)
                        SaveCalibrationValue(Unit, "DO-2", "ZeroStandard", .ZeroStandard)
                    Else
                        .CalSpanGain = strTmp0
                        .InputOffset = strTmp1
                        .ZeroStandard = strTmp2
                    End If
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .InputModule = 6
                    .InputDevice = 1
                    .InputType = clsB310Loop.InType.CurrentMA
                    .LoopType = clsB310Loop.LpType.LT_DO
                    .OutputAction = clsB310Loop.Action.AC_2CH_DIRECT
                    .NormConst = 100
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    If UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                        .SetpointHighLimit = 200
                    End If
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100
                    .DGain = 0
                    .PGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_DO, UnitIni(Unit).VesselSize, "PGain")
                    .IGain = GetDefGain(UnitIni(Unit).UnitType, Not BasicAirSet, clsB310Loop.LpType.LT_DO, UnitIni(Unit).VesselSize, "IGain")

                    ' Process Gui Settings.
                    .ABSAudible = goLoops(Unit, NextLp - 2).ABSAudible
                    .ABSEnable = goLoops(Unit, NextLp - 2).ABSEnable
                    .ABSHigh = goLoops(Unit, NextLp - 2).ABSHighLimit
                    .ABSLow = goLoops(Unit, NextLp - 2).ABSLowLimit
                    .DEVAudible = goLoops(Unit, NextLp - 2).DEVAudible
                    .DEVEnable = goLoops(Unit, NextLp - 2).DEVEnable
                    .DEVHigh = goLoops(Unit, NextLp - 2).DEVHighLimit
                    .DEVLow = goLoops(Unit, NextLp - 2).DEVLowLimit

                End With
                NextLp = NextLp + 1
            End If

            ' Gas loops split on TMFC count. With fewer than two TMFCs, percentage gas loops drive
            ' module 3 DAC outputs, plus one mass flow loop when there is exactly one TMFC. With
            ' two or more, one flow loop per TMFC is built on module 5.
            If UnitIni(Unit).NumTMFCs < 2 Then

                ' GasMixMode 3 omits the Air loop, so O2 takes its slot and Air1Lp stays -1.
                If UnitIni(Unit).GasMixMode <> 3 Then
                    '****************************************
                    'Air 1 control loop
                    Air1Lp = NextLp
                    With loops(NextLp)
                        ' Air drives module 3 device 3. The O2, N2 and CO2 or NH3 loops below use
                        ' devices 2, 1 and 0.
                        .LpName = "Air   (1)"
                        .Units = "%"
                        .DispNum = NextLp + 1
                        .Active = 1
                        .DecimalPlaces = 1
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_GAS
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 3
                        .OutputADevice = 3
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DAC
                        ' A 415 in GasMixMode 0 or 1 uses a 10000 period, and every other case
                        ' uses 2000. The same rule is repeated for O2, N2 and CO2.
                        If (UnitIni(Unit).GasMixMode < 2) And (UnitIni(Unit).UnitType = CUnitTypes.UTYBF415) Then
                            .PWMPeriod = 10000
                        Else
                            .PWMPeriod = 2000
                        End If
                        .SetpointLowLimit = 0
                        .SetpointHighLimit = 100
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .DisplayHighLimit = 100
                        .TrendLow = 0
                        .TrendHigh = 100

                        ' Process Gui Settings.
                        .ABSHigh = 100
                    End With
                    NextLp = NextLp + 1
                End If

                '****************************************
                'O2 control loop
                OxyLp = NextLp
                With loops(NextLp)
                    .LpName = "O2    (2)"
                    .Units = "%"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .LoopType = clsB310Loop.LpType.LT_GAS
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .OutputModuleA = 3
                    .OutputADevice = 2
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DAC
                    If (UnitIni(Unit).GasMixMode < 2) And (UnitIni(Unit).UnitType = CUnitTypes.UTYBF415) Then
                        .PWMPeriod = 10000
                    Else
                        .PWMPeriod = 2000
                    End If
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100

                    ' Process Gui Settings.
                    .ABSHigh = 100

                End With
                NextLp = NextLp + 1

                '****************************************
                'N2 control loop
                N2Lp = NextLp
                With loops(NextLp)
                    .LpName = "N2    (3)"
                    .Units = "%"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .LoopType = clsB310Loop.LpType.LT_GAS
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .OutputModuleA = 3
                    .OutputADevice = 1
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DAC
                    If (UnitIni(Unit).GasMixMode < 2) And (UnitIni(Unit).UnitType = CUnitTypes.UTYBF415) Then
                        .PWMPeriod = 10000
                    Else
                        .PWMPeriod = 2000
                    End If
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100

                    ' Process Gui Settings.
                    .ABSHigh = 100

                End With
                NextLp = NextLp + 1

                ' CO2 is added in GasMixMode 1 or 5, and NH3 in mode 2. Both use module 3 device
                ' 0, and the mode tests keep them from ever appearing together.
                If (UnitIni(Unit).GasMixMode = 1) Or (UnitIni(Unit).GasMixMode = 5) Then
                    '****************************************
                    'CO2 control loop
                    CO2Lp = NextLp
                    With loops(NextLp)
                        .LpName = "CO2   (4)"
                        .Units = "%"
                        .DispNum = NextLp + 1
                        .Active = 1
                        .DecimalPlaces = 1
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_GAS
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 3
                        .OutputADevice = 0
                        ' The CO2 output multiplier is 20 and its setpoint is capped at 20 %.
                        ' Display and trend keep the full 0 to 100 range.
                        .OutputMult = 20
                        .OutputTypeA = clsB310Loop.OutType.DAC
                        If (UnitIni(Unit).GasMixMode < 2) And (UnitIni(Unit).UnitType = CUnitTypes.UTYBF415) Then
                            .PWMPeriod = 10000
                        Else
                            .PWMPeriod = 2000
                        End If
                        .SetpointLowLimit = 0
                        .SetpointHighLimit = 20
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .DisplayHighLimit = 100
                        .TrendLow = 0
                        .TrendHigh = 100

                        ' Process Gui Settings.
                        .ABSHigh = 100

                    End With
                    NextLp = NextLp + 1
                End If

                If UnitIni(Unit).GasMixMode = 2 Then
                    '****************************************
                    'NH3 control loop
                    NH3Lp = NextLp
                    With loops(NextLp)
                        .LpName = "NH3   (4)"
                        .Units = "%"
                        .DispNum = NextLp + 1
                        .Active = 1
                        .DecimalPlaces = 1
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_GAS
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 3
                        .OutputADevice = 0
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DAC
                        .PWMPeriod = 2000
                        .SetpointLowLimit = 0
                        .SetpointHighLimit = 100
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .DisplayHighLimit = 100
                        .TrendLow = 0
                        .TrendHigh = 100

                        ' Process Gui Settings.
                        .ABSHigh = 100

                    End With
                    NextLp = NextLp + 1
                End If


                ' With exactly one TMFC, a GasFlo mass flow loop follows the gas loops. Its slot
                ' is the only value AirFloLp ever gets, which the exhaust heater cascade needs.
                If UnitIni(Unit).NumTMFCs = 1 Then
                    '****************************************
                    'Air Flow Loop
                    AirFloLp = NextLp
                    With loops(NextLp)
                        .LpName = "GasFlo"
                        .DispNum = NextLp + 1
                        .Active = 1
                        ' SetGasFloParams receives this loop and the TMFC range. Any field it sets
                        ' that is also assigned below ends up with the later value.
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        ' Calibration comes from TMFC index 1 of the unit settings, the same
                        ' values written in the header as TMFC1Offset, TMFC1ZeroStd and
                        ' TMFC1CalGain.
                        .InputOffset = UnitIni(Unit).TMFCOffset(1)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(1)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(1)
                        ' The loop reads and drives module 5 device 4 as DPR9000. Later TMFC loops
                        ' use devices 5, 6 and 7, and the overlay flow loop uses device 3.
                        .InputModule = 5
                        .InputDevice = 4
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 4
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                End If
            Else
                ' The first TMFC loop is Air under fermentation or in any mix mode other than 3.
                ' In mix mode 3 under another control mode, it becomes N2 with two TMFCs or a
                ' generic gas stream with three or more. All variants use TMFC index 1 on module 5
                ' device 4.
                If (UnitIni(Unit).ControlMode = "Fermentation") Or (UnitIni(Unit).GasMixMode <> 3) Then
                    '****************************************
                    'Air 1 Flow Control Loop 1
                    Air1Lp = NextLp
                    With loops(NextLp)
                        .LpName = "AirFlo (1)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(1)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(1)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(1)
                        .InputModule = 5
                        .InputDevice = 4
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 4
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                ElseIf UnitIni(Unit).NumTMFCs = 2 Then
                    ' Only this variant and the Air variant record their slot. The generic stream
                    ' variant below sets no slot variable.
                    N2Lp = NextLp
                    With loops(NextLp)
                        .LpName = "N2Flo  (1)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(1)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(1)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(1)
                        .InputModule = 5
                        .InputDevice = 4
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 4
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                Else
                    '****************************************
                    'Gas Stream 1 Flow Control Loop 1
                    With loops(NextLp)
                        ' The generic stream loop records no slot variable, so no later cascade or
                        ' control-mode step refers to it.
                        .LpName = "Gs1Flo (1)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(1)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(1)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(1)
                        .InputModule = 5
                        .InputDevice = 4
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 4
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                End If

                '****************************************
                'O2 Flow Control Loop 2
                OxyLp = NextLp
                ' O2Flo is always the second TMFC loop, using TMFC index 2 on module 5 device 5,
                ' and OxyLp records its slot.
                With loops(NextLp)
                    .LpName = "O2Flo  (2)"
                    .DispNum = NextLp + 1
                    .Active = 1
                    ' On a 510 with a range above 20 and fewer than four TMFCs, O2 gets a fixed
                    ' range instead of the unit's: 32 when the range is at least 63.9, otherwise
                    ' 15. Example: range 50 gives 15, range 64 gives 32, and range 20 keeps 20.
                    If ((UnitIni(Unit).UnitType = CUnitTypes.UTY51A) And (UnitIni(Unit).TMFCRange > 20) And (UnitIni(Unit).NumTMFCs < 4)) Then
                        If UnitIni(Unit).TMFCRange >= 63.9 Then
                            SetGasFloParams(loops(NextLp), 32)
                        Else
                            SetGasFloParams(loops(NextLp), 15)
                        End If
                    Else
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                    End If
                    .EnableCalibration = 1
                    .PGain = 1
                    .IGain = 1
                    .InputOffset = UnitIni(Unit).TMFCOffset(2)
                    .ZeroStandard = UnitIni(Unit).TMFCZeroStd(2)
                    .CalSpanGain = UnitIni(Unit).TMFCCalGain(2)
                    .InputModule = 5
                    .InputDevice = 5
                    .InputType = clsB310Loop.InType.DPR9000
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .LoopType = clsB310Loop.LpType.LT_FLOW
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .OutputModuleA = 5
                    .OutputADevice = 5
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DPR9000
                    .SetpointLowLimit = 0
                    .CascadeLowLimit = 0
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .TrendLow = 0

                End With
                NextLp = NextLp + 1
            End If

            '********************************************
            'Set loop numbers for 3rd TMFC's
            If UnitIni(Unit).NumTMFCs = 3 Then
                ' The third TMFC uses index 3 on module 5 device 6, named by mix mode: 1 gives
                ' CO2, 2 gives NH3, 0 gives a generic stream and any other mode gives N2. With
                ' only two TMFCs no third loop is built.
                If UnitIni(Unit).GasMixMode = 1 Then
                    '****************************************
                    'CO2 Flow Control Loop 3
                    CO2Lp = NextLp
                    With loops(NextLp)
                        .LpName = "CO2Flo (3)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        ' On a 510 with a range above 20, the CO2 range is fixed at 23.584 or
                        ' 11.055, split at the same 63.9 threshold. Otherwise it is 0.737 times
                        ' the unit range. Example: range 20 gives 14.74.
                        If (UnitIni(Unit).UnitType = CUnitTypes.UTY51A) And (UnitIni(Unit).TMFCRange > 20) Then
                            If UnitIni(Unit).TMFCRange >= 63.9 Then
                                SetGasFloParams(loops(NextLp), 23.584)
                            Else
                                SetGasFloParams(loops(NextLp), 11.055)
                            End If
                        Else
                            '********************************************************************************************************************
                            '*** We want to change the max CO2 scale to 36 slpm, to make the 2.4 turndown in the feedback control mode. ******
                            '*** Rather than get an accurate 1.5 slpm flow we will get 1.48, we are recalibrating for this fact.      *********
                            '********************************************************************************************************************
                            SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange * 0.737)
                        End If
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(3)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                        .InputModule = 5
                        .InputDevice = 6
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 6
                        ' CO2 and NH3 on the third TMFC use an output multiplier of 20. The
                        ' generic and N2 variants use 100.
                        .OutputMult = 20
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                ElseIf UnitIni(Unit).GasMixMode = 2 Then
                    '*****************************************
                    'NH3 Flow Control Loop 3
                    NH3Lp = NextLp
                    With loops(NextLp)
                        .LpName = "NH3Flo (3)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        If (UnitIni(Unit).UnitType = CUnitTypes.UTY51A) And (UnitIni(Unit).TMFCRange > 20) Then
                            If UnitIni(Unit).TMFCRange >= 63.9 Then
                                SetGasFloParams(loops(NextLp), 32)
                            Else
                                SetGasFloParams(loops(NextLp), 15)
                            End If
                        Else
                            SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        End If
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(3)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                        .InputModule = 5
                        .InputDevice = 6
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 6
                        .OutputMult = 20
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                ElseIf UnitIni(Unit).GasMixMode = 0 Then
                    '****************************************
                    'Gas Stream 3 Flow Control Loop
                    With loops(NextLp)
                        .LpName = "Gs3Flo (3)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        If (UnitIni(Unit).UnitType = CUnitTypes.UTY51A) And (UnitIni(Unit).TMFCRange > 20) Then
                            If UnitIni(Unit).TMFCRange >= 63.9 Then
                                SetGasFloParams(loops(NextLp), 32)
                            Else
                                SetGasFloParams(loops(NextLp), 15)
                            End If
                        Else
                            SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        End If
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(3)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                        .InputModule = 5
                        .InputDevice = 6
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 6
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                Else
                    ' In mix modes other than 0, 1 and 2 (for example 5), the third TMFC becomes
                    ' N2 and N2Lp is moved to this slot. No CO2 loop is built with three TMFCs in
                    ' mode 5.
                    N2Lp = NextLp
                    With loops(NextLp)
                        .LpName = "N2Flo  (3)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        If (UnitIni(Unit).UnitType = CUnitTypes.UTY51A) And (UnitIni(Unit).TMFCRange > 20) Then
                            If UnitIni(Unit).TMFCRange >= 63.9 Then
                                SetGasFloParams(loops(NextLp), 32)
                            Else
                                SetGasFloParams(loops(NextLp), 15)
                            End If
                        Else
                            SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        End If
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(3)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                        .InputModule = 5
                        .InputDevice = 6
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 6
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                End If
            ElseIf UnitIni(Unit).NumTMFCs = 4 Then
                ' With four TMFCs, the third loop is N2 in mix modes 3, 4 and 5, and a generic
                ' stream otherwise. Neither variant applies the 510 range override used with three
                ' TMFCs.
                If (UnitIni(Unit).GasMixMode = 3) Or _
                   (UnitIni(Unit).GasMixMode = 4) Or _
                   (UnitIni(Unit).GasMixMode = 5) Then
                    N2Lp = NextLp
                    With loops(NextLp)
                        .LpName = "N2Flo  (3)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(3)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                        .InputModule = 5
                        .InputDevice = 6
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 6
                        .OutputMult = 100.0#
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0
                    End With
                    NextLp = NextLp + 1
                Else
                    '****************************************
                    'Gas Stream 3 Flow Control Loop
                    With loops(NextLp)
                        .LpName = "Gs3Flo (3)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(3)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                        .InputModule = 5
                        .InputDevice = 6
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 6
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                End If
                ' The fourth TMFC uses index 4 on module 5 device 7. It becomes CO2 in mix modes 1
                ' and 5, NH3 in mode 2, and a generic stream otherwise.
                If UnitIni(Unit).GasMixMode = 1 Or _
                   UnitIni(Unit).GasMixMode = 5 Then
                    '****************************************
                    'CO2 Flow Control Loop 4
                    CO2Lp = NextLp
                    With loops(NextLp)
                        .LpName = "CO2Flo (4)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        ' The CO2 range here is 0.737 times the unit range, with no 510 override.
                        ' OutputMult is 20, as for the other CO2 loops.
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange * 0.737)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(4)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(4)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(4)
                        .InputModule = 5
                        .InputDevice = 7
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 7
                        .OutputMult = 20
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                ElseIf UnitIni(Unit).GasMixMode = 2 Then
                    '*****************************************
                    'NH3 Flow Control Loop 4
                    NH3Lp = NextLp
                    With loops(NextLp)
                        .LpName = "NH3Flo (4)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(4)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(4)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(4)
                        .InputModule = 5
                        .InputDevice = 7
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 7
                        .OutputMult = 20
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                Else
                    '****************************************
                    'Gas Stream 4 Flow Control Loop4
                    With loops(NextLp)
                        .LpName = "Gs4Flo (4)"
                        .DispNum = NextLp + 1
                        .Active = 1
                        SetGasFloParams(loops(NextLp), UnitIni(Unit).TMFCRange)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(4)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(4)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(4)
                        .InputModule = 5
                        .InputDevice = 7
                        .InputType = clsB310Loop.InType.DPR9000
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .LoopType = clsB310Loop.LpType.LT_FLOW
                        .OutputAction = clsB310Loop.Action.AC_REVERSE
                        .OutputModuleA = 5
                        .OutputADevice = 7
                        .OutputMult = 100
                        .OutputTypeA = clsB310Loop.OutType.DPR9000
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0

                    End With
                    NextLp = NextLp + 1
                End If
            End If

            ' Unit type 0 gets a 5 SLPM overlay flow loop when an overlay TMFC is set. Otherwise a
            ' cell-culture 510 with overlay mixing gets a 32 or 15 SLPM one. Both read TMFC index
            ' 0, the "Ovl" entries of the header, on module 5 device 3.
            If ((UnitIni(Unit).OvlyTMFC > 0) And (UnitIni(Unit).UnitType = 0)) Then
                '****************************************
                'Overlay Flow Loop
                With loops(NextLp)
                    .LpName = "OvlFlo"
                    .Units = "SLPM"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 2
                    .OnModeScale = 5
                    .SetpointHighLimit = 5
                    .CascadeHighLimit = 5
                    .DisplayHighLimit = 5
                    .TrendHigh = 5
                    ' The expression evaluates to 1/12, about 0.0833, which equals 5/60.
                    .CalFlowRate = ((1 / 12) / 1000) * 1000 '5/60 slpm
                    .FilterBand = 0.075
                    .FilterGain = 0.25
                    .ABSHigh = 5
                    .DEVHigh = 5
                    .DEVLow = 5
                    .EnableCalibration = 1
                    .PGain = 1
                    .IGain = 1
                    .InputOffset = UnitIni(Unit).TMFCOffset(0)
                    .ZeroStandard = UnitIni(Unit).TMFCZeroStd(0)
                    .CalSpanGain = UnitIni(Unit).TMFCCalGain(0)
                    .InputModule = 5
                    .InputDevice = 3
                    .InputType = clsB310Loop.InType.DPR9000
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .LoopType = clsB310Loop.LpType.LT_FLOW
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .OutputModuleA = 5
                    .OutputADevice = 3
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DPR9000
                    .SetpointLowLimit = 0
                    .CascadeLowLimit = 0
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .TrendLow = 0

                End With
                NextLp = NextLp + 1
            ElseIf ((UnitIni(Unit).UnitType = CUnitTypes.UTY51A) And BasicAirSet) And UnitIni(Unit).OvlyMix Then ' 510 only
                '****************************************
                'Overlay Flow Loop
                With loops(NextLp)
                    ' The branch above is taken when OvlyMix is nonzero. With an overlay TMFC the
                    ' scale is 32 SLPM, and without one it is 15 SLPM. One decimal place is used
                    ' here, against two on unit type 0.
                    .LpName = "OvlFlo"
                    .Units = "SLPM"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    If UnitIni(Unit).OvlyTMFC > 0 Then
                        .OnModeScale = 32      ' 32 slpm overlay
                        .SetpointHighLimit = 32
                        .CascadeHighLimit = 32
                        .DisplayHighLimit = 32
                        .TrendHigh = 32
                        ' 32/60 is about 0.533.
                        .CalFlowRate = 32 / 60 '32/60 slpm
                        .FilterBand = 0.45
                        .FilterGain = 0.25
                        .ABSHigh = 32
                        .DEVHigh = 32
                        .DEVLow = 32
                    Else
                        .OnModeScale = 15      ' 15 slpm overlay
                        .SetpointHighLimit = 15
                        .CascadeHighLimit = 15
                        .DisplayHighLimit = 15
                        .TrendHigh = 15
                        ' The expression evaluates to 0.25, which equals 15/60.
                        .CalFlowRate = ((1 / 12) / 1000) * 3000 '15/60 slpm
                        .FilterBand = 0.2
                        .FilterGain = 0.25
                        .ABSHigh = 15
                        .DEVHigh = 15
                        .DEVLow = 15
                    End If
                    .EnableCalibration = 1
                    .PGain = 1
                    .IGain = 1
                    .InputOffset = UnitIni(Unit).TMFCOffset(0)
                    .ZeroStandard = UnitIni(Unit).TMFCZeroStd(0)
                    .CalSpanGain = UnitIni(Unit).TMFCCalGain(0)
                    .InputModule = 5
                    .InputDevice = 3
                    .InputType = clsB310Loop.InType.DPR9000
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .LoopType = clsB310Loop.LpType.LT_FLOW
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .OutputModuleA = 5
                    .OutputADevice = 3
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DPR9000
                    .SetpointLowLimit = 0
                    .CascadeLowLimit = 0
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .TrendLow = 0

                End With
                NextLp = NextLp + 1
            End If

            ' And binds tighter than Or, so this reads: overlay mixing on a unit that is not a
            ' 510, or overlay mixing under cell culture on any unit. A fermentation 510 therefore
            ' gets no overlay gas loops.
            If (UnitIni(Unit).OvlyMix > 0) And (UnitIni(Unit).UnitType <> CUnitTypes.UTY51A) Or (UnitIni(Unit).OvlyMix > 0) And BasicAirSet Then
                '****************************************
                'Overlay Air Loop
                With loops(NextLp)
                    ' Four output-only overlay gas loops follow on module 3 DAC devices 4 to 7.
                    ' Each has no input (module and device -1), calibration disabled, a 2000
                    ' period and a 0 to 100 % range.
                    .LpName = "OvlAir"
                    .Units = "%"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    .EnableCalibration = 0
                    .Primary1 = 0
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .InputModule = -1
                    .InputDevice = -1
                    .InputType = clsB310Loop.InType.None
                    .LoopType = clsB310Loop.LpType.LT_MIX
                    .OutputModuleA = 3
                    .OutputADevice = 4
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DAC
                    .PWMPeriod = 2000
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .NormConst = 100
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100

                End With
                NextLp = NextLp + 1

                '****************************************
                'Overlay O2 loop
                With loops(NextLp)
                    .LpName = "OvlO2"
                    .Units = "%"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    .EnableCalibration = 0
                    .Primary1 = 0
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .InputModule = -1
                    .InputDevice = -1
                    .InputType = clsB310Loop.InType.None
                    .LoopType = clsB310Loop.LpType.LT_MIX
                    .OutputModuleA = 3
                    .OutputADevice = 5
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DAC
                    .PWMPeriod = 2000
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .NormConst = 100
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100

                End With
                NextLp = NextLp + 1

                '****************************************
                'Overlay N2 loop
                With loops(NextLp)
                    .LpName = "OvlN2"
                    .Units = "%"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    .EnableCalibration = 0
                    .Primary1 = 0
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .InputModule = -1
                    .InputDevice = -1
                    .InputType = clsB310Loop.InType.None
                    .LoopType = clsB310Loop.LpType.LT_MIX
                    .OutputModuleA = 3
                    .OutputADevice = 6
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DAC
                    .PWMPeriod = 2000
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .NormConst = 100
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100

                End With
                NextLp = NextLp + 1

                '****************************************
                'Overlay CO2 loop
                With loops(NextLp)
                    .LpName = "OvlCO2"
                    .Units = "%"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .DecimalPlaces = 1
                    .EnableCalibration = 0
                    .Primary1 = 0
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .InputModule = -1
                    .InputDevice = -1
                    .InputType = clsB310Loop.InType.None
                    .LoopType = clsB310Loop.LpType.LT_MIX
                    .OutputModuleA = 3
                    .OutputADevice = 7
                    .OutputMult = 100
                    .OutputTypeA = clsB310Loop.OutType.DAC
                    .PWMPeriod = 2000
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .NormConst = 100
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100

                End With
                NextLp = NextLp + 1
            End If

            '****************************************
            'Fermentation specific loops
            If UnitIni(Unit).ControlMode = "Fermentation" Then
                '****************************************
                'High Foam Level Loop - Level 2
                With loops(NextLp)
                    ' Fermentation adds a level loop that reads digital input 1 of module 2. It
                    ' sets no output, display, gain or alarm fields, so those keep the constructor
                    ' values.
                    .LpName = "HiFoam (Lvl2)"
                    .Units = "%"
                    .DispNum = NextLp + 1
                    .Active = 1
                    .InputModule = 2
                    .InputDevice = 1
                    .InputType = clsB310Loop.InType.DigitalHi
                    .ControlMode = clsB310Loop.ContMode.CM_AUTO
                    .LoopType = clsB310Loop.LpType.LT_LEVEL
                    .OutputAction = clsB310Loop.Action.AC_REVERSE
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                End With
                NextLp = NextLp + 1
            End If

            ' User-defined loops fill the remaining slots in order. Once slot 31 is used the loop
            ' exits, and further user loops are left out of the file. Example: with 28 built-in
            ' loops, only the first 4 of 6 user loops are written.
            If UserLpCount > 0 Then
                Dim i As Integer
                For i = 0 To UserLpCount - 1
                    If NextLp >= 32 Then Exit For
                    With loops(NextLp)
                        .LpName = UserLoops(i).LpName
                        .Units = UserLoops(i).Units
                        .DispNum = NextLp + 1
                        .Active = 1
                        .DecimalPlaces = UserLoops(i).DecimalPlaces
                        .ABSAudible = UserLoops(i).ABSAudible
                        .ABSEnable = UserLoops(i).ABSEnable
                        .ABSHigh = UserLoops(i).ABSHigh
                        .ABSLow = UserLoops(i).ABSLow
                        .DEVAudible = UserLoops(i).DEVAudible
                        .DEVEnable = UserLoops(i).DEVEnable
                        .DEVHigh = UserLoops(i).DEVHigh
                        .DEVLow = UserLoops(i).DEVLow
                        ' Every user loop gets derivative gain 0, deadband 0, output multiplier
                        ' 100, AutoMan control mode, calibration enabled and Primary1 1, whatever
                        ' the stored user loop holds. All other fields are copied as stored.
                        .DGain = 0
                        .CalSpanGain = UserLoops(i).CalSpanGain
                        .CascadeEnable = UserLoops(i).CascadeEnable
                        .CascadeFrom = UserLoops(i).CascadeFrom
                        .CascadeGain = UserLoops(i).CascadeGain
                        .CascadeHighLimit = UserLoops(i).CascadeHighLimit
                        .CascadeLinear = UserLoops(i).CascadeLinear
                        .CascadeLowLimit = UserLoops(i).CascadeLowLimit
                        .CascadeOffset = UserLoops(i).CascadeOffset
                        .Deadband = 0
                        .EnableCalibration = 1
                        .FilterBand = UserLoops(i).FilterBand
                        .FilterGain = UserLoops(i).FilterGain
                        .IGain = UserLoops(i).IGain
                        .PGain = UserLoops(i).PGain
                        .Primary1 = 1
                        .PumpAsgn = UserLoops(i).PumpAsgn
                        .PumpMode = UserLoops(i).PumpMode
                        .PWMPeriod = UserLoops(i).PWMPeriod
                        .InputDevice = UserLoops(i).InputDevice
                        .InputModule = UserLoops(i).InputModule
                        .InputOffset = UserLoops(i).InputOffset
                        .InputType = UserLoops(i).InputType
                        .mAmp0To20 = UserLoops(i).mAmp0To20
                        .NormConst = UserLoops(i).NormConst
                        .AgitBoostInc = UserLoops(i).AgitBoostInc
                        .AgitBoostStart = UserLoops(i).AgitBoostStart
                        .CalFlowRate = UserLoops(i).CalFlowRate
                        .ControlMode = clsB310Loop.ContMode.CM_AUTO
                        .TotalFlowRate = UserLoops(i).TotalFlowRate
                        .LoopType = UserLoops(i).LoopType
                        .OutputAction = UserLoops(i).OutputAction
                        .OutputModuleA = UserLoops(i).OutputModuleA
                        .OutputADevice = UserLoops(i).OutputADevice
                        .OutputMult = 100.0
                        .OutputTypeA = UserLoops(i).OutputTypeA
                        .SerialConfigFile = UserLoops(i).SerialConfigFile
                        .SetpointLowLimit = UserLoops(i).SetpointLowLimit
                        .SetpointHighLimit = UserLoops(i).SetpointHighLimit
                        .Setpoint = UserLoops(i).Setpoint
                        .DisplayLowLimit = UserLoops(i).DisplayLowLimit
                        .DisplayHighLimit = UserLoops(i).DisplayHighLimit
                        .TrendLow = UserLoops(i).TrendLow
                        .TrendHigh = UserLoops(i).TrendHigh
                        .TrendColor = UserLoops(i).TrendColor
                        .ShutDown = UserLoops(i).ShutDown

                    End With
                    NextLp = NextLp + 1
                Next
            End If
            ' Set air loops control mode
            If UnitIni(Unit).NumTMFCs < 2 Then
                ' The range checks skip loops that were not created, whose index is still -1. Only
                ' the gas loops of the fewer-than-two-TMFC layout are touched.
                If (OxyLp >= 0) And (OxyLp < 32) Then loops(OxyLp).ControlMode = clsB310Loop.ContMode.CM_AUTO
                If (N2Lp >= 0) And (N2Lp < 32) Then loops(N2Lp).ControlMode = clsB310Loop.ContMode.CM_AUTO
                If (Air1Lp >= 0) And (Air1Lp < 32) Then loops(Air1Lp).ControlMode = clsB310Loop.ContMode.CM_AUTO
                If (CO2Lp >= 0) And (CO2Lp < 32) Then loops(CO2Lp).ControlMode = clsB310Loop.ContMode.CM_AUTO
            End If

            '****************************************
            'Exhaust Heater cascade control
            If (ExhstHeaterLp <> -1) And (AirFloLp <> -1) Then
                ' The heater cascades from the air flow loop only when both exist, which needs a
                ' 415 or 510 with exactly one TMFC. Cascade output is limited to 25 to 100, with
                ' linear mode and gain 1.
                With loops(ExhstHeaterLp)
                    .CascadeFrom = AirFloLp
                    .CascadeOffset = 0
                    .CascadeLowLimit = 25
                    .CascadeHighLimit = 100
                    .CascadeLinear = 1
                    .CascadeGain = 1
                    .CascadeEnable = 1
                End With
            End If

            '****************************************
            'Agitation cascade setup
            If UnitIni(Unit).ControlMode = "Fermentation" Then
                ' Fermentation cascades agitation from the DO loop with offset -100, gain 0.5 and
                ' limits of 250 to 1000 on a 415, or 1200 otherwise. When pH-1 and DO-1 were not
                ' created, DOLp is -1 and CascadeFrom receives -1.
                With loops(AgiLp)
                    .CascadeFrom = DOLp
                    .CascadeOffset = -100
                    .CascadeLowLimit = 250
                    If UnitIni(Unit).UnitType = CUnitTypes.UTYBF415 Then
                        .CascadeHighLimit = 1000
                    Else
                        .CascadeHighLimit = 1200
                    End If
                    .CascadeLinear = 0
                    .CascadeGain = 0.5
                    .CascadeEnable = 1

                End With

                ' With fewer than two TMFCs the agitation cascade is rewritten. Mix mode 0 uses
                ' gain 0.588235 and also cascades the O2 loop from DO. Any other mode keeps gain
                ' 0.5 with a 1200 high limit and sets the O2 loop's CascadeFrom to -1. OxyLp is
                ' always assigned in this TMFC layout.
                If UnitIni(Unit).NumTMFCs < 2 Then
                    If UnitIni(Unit).GasMixMode = 0 Then
                        With loops(AgiLp)
                            .CascadeFrom = DOLp
                            .CascadeOffset = -100
                            .CascadeLowLimit = 250
                            If UnitIni(Unit).UnitType = CUnitTypes.UTYBF415 Then
                                .CascadeHighLimit = 1000
                            Else
                                .CascadeHighLimit = 1200
                            End If
                            .CascadeLinear = 0
                            .CascadeGain = 0.588235
                            .CascadeEnable = 1

                        End With
                        ' The O2 cascade from DO uses offset 70, gain 3.33, linear mode and an
                        ' output range of 0 to 100.
                        With loops(OxyLp)
                            .CascadeFrom = DOLp
                            .CascadeOffset = 70
                            .CascadeLowLimit = 0
                            .CascadeHighLimit = 100
                            .CascadeLinear = 1
                            .CascadeGain = 3.33
                            .CascadeEnable = 1

                        End With
                    Else
                        With loops(AgiLp)
                            .CascadeFrom = DOLp
                            .CascadeOffset = -100
                            .CascadeLowLimit = 250
                            .CascadeHighLimit = 1200
                            .CascadeLinear = 0
                            .CascadeGain = 0.5
                            .CascadeEnable = 1

                        End With
                        loops(OxyLp).CascadeFrom = -1
                    End If
                End If
            End If
            MainForm.UpdateDelay = 3

            ' The last used slot is stored in the settings and written to the header. Example: 14
            ' loops in slots 0 to 13 leave NextLp at 14 and write LastLoopNumber=13.
            UnitIni(Unit).LastLoopNumber = NextLp - 1
            strTmp = strTmp & "LastLoopNumber=" & NextLp - 1 & vbCrLf

            ' All 32 slots are written as sections [00] to [31], including unused "None" slots,
            ' followed by [END]. Format pads the index to two digits.
            For TmpInt = 0 To 31
                strTmp = strTmp & "[" & Format(TmpInt, "00") & "]" & vbCrLf
                strTmp = strTmp & loops(TmpInt).LpCfgString
            Next
            strTmp = strTmp & "[END]" & vbCrLf

            ' The file name carries the unit number. For example, Unit 2 writes CONTROL2.CFG in
            ' the active directory.
            strFile = "D:\Active\CONTROL" & Unit & ".CFG"
            SaveIniFile(strFile, strTmp)

            ' *** Create a backup copy of the BF510 database file in the same directory
            CopyBF510ToBackup(Unit)

            '** copy the agit cal file to the backup directory
            CopyAgitCalToBackup(Unit)

            ' Handle Sequence If Necessary
            If UnitIni(Unit).UnitType = CUnitTypes.UTYBF415 Or UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                ' For 415 and 510 units, CheckSterSeqFile is called first. strFile is then
                ' switched to the unit's sequencer XML, the path the activation step passes to the
                ' sequencer. For other units strFile keeps the configuration path, but no
                ' sequencer is created.
                CheckSterSeqFile(Unit, True)
                If UnitIni(Unit).UnitType = CUnitTypes.UTYBF415 Then
                    strFile = "D:\Active\415STERCFG" & Unit & ".XML"
                Else
                    strFile = "D:\Active\510STERCFG" & Unit & ".XML"
                End If
            End If

            ' ***
            ' *** Only send this data if user chooses to active changes.
            If (ActivateChgs = True) Then

                ' Instantiate Sterilization Sequencer Class
                If UnitIni(Unit).UnitType = CUnitTypes.UTYBF415 Or UnitIni(Unit).UnitType = CUnitTypes.UTY51A Then
                    ' The old sequencer reference is dropped and a new one is built for this
                    ' controller from the XML path set above. It is then attached to the
                    ' controller, so the controller and gobjSeq refer to the same instance.
                    gobjSeq(Unit) = Nothing
                    gobjSeq(Unit) = New SequenceController.clsSequencer(objController(Unit), strFile)
                    objController(Unit).SeqCtrlr = gobjSeq(Unit)
                    ' Power-up starts only when the new sequencer's phase is not already
                    ' PON_COMPLETE.
                    If gobjSeq(Unit).CurrentPhase <> SequenceController.clsSequencer.ContSeqPhase.FIL Then gobjSeq(Unit).PwrUpStart()
                    objController(Unit).BF415VesselLight(1) = False
                End If

                ' Unit settings are sent first. SendFileDBtoDLL is then called for every slot
                ' index 0 to 31, filled or not.
                SendUnitIniToDLL(Unit)

                For TmpInt = 0 To 31
                    SendFileDBtoDLL(Unit, TmpInt)
                Next

            End If

        Catch except As Exception

            ' The message shows the exception text and stack trace. No step after the failing one
            ' runs, so the controller may not have received the new configuration.
            MsgBox("Error In BuildConfig Info - " & except.ToString & ". Stack trace= " & except.StackTrace)

        End Try

    End Function


#End Region

End Module
